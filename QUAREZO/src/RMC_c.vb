Imports CM_SIGNAL_MATHS_1
''' <summary>
''' The room measurement and correction panel: calibration, test signals, the RMC run and its
''' graph, and the RMC parameter files. The measurements themselves are Wave_c's.
''' </summary>
Public Class RMC_c
    ''' <summary>
    ''' Key line of the RMC section; the name=value lines of RMC_t follow it.
    ''' </summary>
    Friend Const RMC_KEY As String = "[RMCPARAMETERS]"
    ''' <summary>
    ''' Draws into RMCgraph with the plot window's routines.
    ''' </summary>
    Private Plotter As Plot1_c

    ''' <summary>
    ''' InitializeComponent has to run first, because it creates RMCgraph, and the plotter is handed
    ''' that graph on the next lines.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Plotter = New Plot1_c
        Plotter.GraphObject = RMCgraph
    End Sub

#Region "Graph and arrays"
    ''' <summary>
    ''' Passes the array and trace straight to the plotter and returns whatever Plot1_c.PlotResponse
    ''' returns.
    ''' </summary>
    Friend Function GraphSignalArray(ByRef Array1 As SignalArray_t, ByVal Trace As Integer, ByVal Legend As String) As Integer
        Return Plotter.PlotResponse(Array1, Trace, Legend)
    End Function

    Friend Sub Tarray_Plot()
        ' Both plot helpers draw on trace 0, so a Tarray plot and a Farray plot replace each other
        ' there instead of showing side by side.
        GraphSignalArray(FilterDesign_c.Wav.Tarray, 0, "Tarray")
    End Sub

    Friend Sub Farray_Plot()
        GraphSignalArray(FilterDesign_c.Wav.Farray, 0, "Farray")
    End Sub

    ''' <summary>
    ''' Channel -1 clears every trace.
    ''' </summary>
    Friend Sub ClearRMCGraph(ByVal Channel As Integer)
        ' The graph is treated as having four traces, 0 to 3; a Channel above 3 matches none of
        ' them and clears nothing.
        For Trace As Integer = 0 To 3
            If Channel < 0 Or Channel = Trace Then RMCgraph.Channel(Trace).Clear()
        Next
    End Sub

    Friend Sub ClearTextAndGraph()
        ' Used before each RMC run so that its messages and curves start from an empty panel.
        RMCmessages.Clear()
        ClearRMCGraph(-1)
    End Sub

    Friend Sub ClearAllArrays()
        ' Resets the arrays held by the shared Wave_c instance, not any copy held by this panel.
        FilterDesign_c.Wav.ResetSignalArrays()
    End Sub

    Friend Sub Clear_Array(ByRef Array1 As SignalArray_t)
        FilterDesign_c.SIG.ClearSignalArray(Array1)
    End Sub

    Friend Sub DisplayArrayInfo(ByRef Array1 As SignalArray_t)
        ' Flags is shown in hexadecimal so that single bits are easy to read, for example a value
        ' of 26 shows as 1A.
        RMCmessages.Text = "Name=" & Array1.Name & ". Type=" & FilterDesign_c.SIG.GetArrayTypeName(Array1.Type) &
            ". Samples=" & Array1.Samples & ". Fs=" & Array1.Fs & "Hz. Fbin=" & Array1.Fbin & "Hz. Flags=" &
            Hex(Array1.Flags) & ". Scale=" & Array1.Scale
    End Sub
#End Region

#Region "Messages and files"
    Friend Function GetRMCerrorString(ByVal ErrorCode As Integer) As String
        ' Maps RMC result codes to text. Codes named through MRS take whatever values that class
        ' gives them; anything not listed, including positive codes, falls through to "Error "
        ' followed by the number.
        Select Case ErrorCode
            Case 0 : Return "OK"
            Case -1 : Return "Capture and reference differ in sampling rate"
            Case -2 : Return "Ambient noise is above the limit"
            Case FilterDesign_c.MRS.No_Signal_Found : Return "No signal found"
            Case FilterDesign_c.MRS.CLIPPING_OF_DATA : Return "Signal is clipped"
            Case FilterDesign_c.MRS.Noise_is_too_High : Return "Noise is too high"
            Case -6 : Return "Signal is noisy"
            Case FilterDesign_c.MRS.FFT_File_Not_Found : Return "Reference FFT file not found"
            Case FilterDesign_c.MRS.UNABLE_TO_SAVE_DATA_FILE : Return "Unable to divide by the reference FFT"
            Case -9 : Return "Filter calculation failed"
            Case -10 : Return "Unable to write the filter file"
            Case -11 : Return "Reference IFFT file not found"
            Case FilterDesign_c.MRS.Cannot_erase_old_capture : Return "Capture could not be read"
            Case -13 : Return "Calibrated reference not available"
            Case FilterDesign_c.MRS.READING_FILES : Return "Error reading files"
            Case FilterDesign_c.MRS.UNABLE_TO_WRITE_TO_HD : Return "Unable to write to the disk"
            Case FilterDesign_c.MRS.LINEARITY_IS_TOO_LOW : Return "Linearity is too low"
            Case -19 : Return "Capture fault not resolved"
            Case -21 : Return "Error making the tone files"
            Case -22 : Return "Error making the sweep file"
            Case -23 : Return "Error making the sweep FFT file"
            Case -24 : Return "Error making the flipped FFT file"
            Case -25 : Return "Calibrated reference FFT not found: run the loop back calibration"
            Case -26 : Return "Error writing the RMC parameters file"
            Case -27 : Return "Error making the noise file"
            Case -28 : Return "Error loading the sweep file"
            Case Else : Return "Error " & ErrorCode
        End Select
    End Function

    Friend Function GetWaveFileName() As String
        Return FilterDesign_c.Wav.CapturedWave_FileName
    End Function

    ''' <summary>
    ''' The header of the wave file named in HeaderText, or of the capture when it is empty, as
    ''' text; returns its number of frames, 0 when it can't be read.
    ''' </summary>
    Friend Function GetWaveHeader(ByRef HeaderText As String) As Integer
        Dim WH As New WaveFileHeader_t
        ' An empty HeaderText selects the captured wave file; any other text is used as the file
        ' name.
        Dim FileName As String = If(HeaderText = "", GetWaveFileName(), HeaderText)
        GetWaveHeader = FilterDesign_c.Wav.ReadWaveHeaderFromFile(FileName, WH)
        ' HeaderText is overwritten with the description only when frames were read, so on failure
        ' the caller still holds the file name it passed in.
        If GetWaveHeader > 0 Then
            HeaderText = FileName & ": " & WH.SamplingFreq & "Hz, " & WH.NumberOfChannels & " channels, " &
                WH.BitsPerSample & " bits, " & GetWaveHeader & " samples"
        End If
    End Function

    ''' <summary>
    ''' Writes the RMC section into an open file; CloseFile closes it afterwards.
    ''' </summary>
    Friend Function WriteRMCParametersFile(ByVal FileNumber As Integer, ByVal CloseFile As Boolean) As Boolean
        Try
            ' The key line is written first so that LoadRMCparametersFromFile can find the start
            ' of the section.
            PrintLine(FileNumber, RMC_KEY)
            ' Every public field of RMC_t is written by reflection as name=value, so a field added
            ' to the structure is saved without changing this code.
            For Each Field As Reflection.FieldInfo In GetType(Define.RMC_t).GetFields()
                ' The invariant culture writes a decimal point in every locale, which Val in
                ' LoadRMCparametersFromFile reads back no matter what the regional settings are.
                PrintLine(FileNumber, Field.Name & "=" & Convert.ToString(Field.GetValue(DSPSIM.RMCparameters), Globalization.CultureInfo.InvariantCulture))
            Next
            WriteRMCParametersFile = True
        Catch ex As Exception
            WriteRMCParametersFile = False
        End Try
        ' The close runs after the Try, so the file is closed when CloseFile is set even if a
        ' write failed.
        If CloseFile Then FileClose(FileNumber)
    End Function

    Friend Function SaveRMCparameters(ByVal FileName As String) As Boolean
        Try
            ' FreeFile gives an unused file number. If FileOpen throws, the catch returns False
            ' before any number is held open.
            Dim FileNumber As Integer = FreeFile()
            FileOpen(FileNumber, FileName, OpenMode.Output)
            Return WriteRMCParametersFile(FileNumber, True)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function SaveRMCparameters() As Boolean
        Return SaveRMCparameters(FilterDesign_c.Wav.RMC_Parameters_FileName)
    End Function

    ''' <summary>
    ''' Reads the name=value lines after RMC_KEY up to the next section; False when the file or
    ''' the key is missing, and then nothing changes.
    ''' </summary>
    Friend Function LoadRMCparametersFromFile(ByVal FileName As String) As Boolean
        ' An unreadable file is reported as False in the same way as a file that is missing, and
        ' the current parameters stay as they are.
        If Not System.IO.File.Exists(FileName) Then Return False
        ' The structure is boxed into a ValueType so that FieldInfo.SetValue changes this one
        ' boxed copy; called on the unboxed structure, each SetValue would change a temporary copy
        ' and be lost.
        Dim Parameters As ValueType = DSPSIM.RMCparameters
        For Each Line As String In System.IO.File.ReadAllLines(FileName)
            ' The function's return value also tracks whether the key has been seen. Lines before
            ' the first line that contains RMC_KEY (the match ignores case) are skipped.
            If Not LoadRMCparametersFromFile Then
                LoadRMCparametersFromFile = InStr(Line, RMC_KEY, CompareMethod.Text) > 0
            ElseIf Line.TrimStart().StartsWith("[") Then
                Exit For
            ElseIf InStr(Line, "=") > 1 Then
                ' Unknown names give Nothing and are ignored. Val reads the leading number after
                ' "=" and gives 0 for text that is not a number; ChangeType then converts it to
                ' the field's type, for example "Samples=4096" sets Samples to 4096.
                Dim Field As Reflection.FieldInfo = GetType(Define.RMC_t).GetField(Trim(Mid(Line, 1, InStr(Line, "=") - 1)))
                If Field IsNot Nothing Then Field.SetValue(Parameters, Convert.ChangeType(Val(Mid(Line, InStr(Line, "=") + 1)), Field.FieldType))
            End If
        Next
        ' The parameters are copied back only when the key was found, so a file without the
        ' section changes nothing.
        If LoadRMCparametersFromFile Then DSPSIM.RMCparameters = CType(Parameters, Define.RMC_t)
    End Function
#End Region

#Region "Test signals and calibration"
    ''' <summary>
    ''' Tone (True) or noise, looped or once, started (True) or stopped.
    ''' </summary>
    Friend Sub Play_Test_Signal(ByVal Tone_Noise As Boolean, ByVal LoopIt As Boolean, ByVal Start_Stop As Boolean)
        ' When Start_Stop is False the playback is stopped whatever the other two arguments say.
        If Not Start_Stop Then
            FilterDesign_c.Wav.StopPlayWave()
        ElseIf Tone_Noise Then
            ' CInt(True) is -1 in Visual Basic, so SND_LOOP And -1 keeps the loop flag, while
            ' CInt(False) is 0 and clears it; the sound then plays once, asynchronously.
            FilterDesign_c.Wav.PlayTestTone(PlaySoundFlags.SND_ASYNC Or (PlaySoundFlags.SND_LOOP And CInt(LoopIt)))
        Else
            FilterDesign_c.Wav.PlayWhiteNoise(PlaySoundFlags.SND_ASYNC Or (PlaySoundFlags.SND_LOOP And CInt(LoopIt)))
        End If
    End Sub

    Friend Sub Play_Test_Tone(ByVal Start As Boolean)
        Play_Test_Signal(True, True, Start)
    End Sub

    Friend Sub Play_Noise(ByVal Start As Boolean)
        Play_Test_Signal(False, True, Start)
    End Sub

    Friend Sub Play_Test_Sweep(ByVal Start As Boolean)
        If Start Then
            ' The sweep always loops; the only way to end it is StopPlayWave.
            FilterDesign_c.Wav.PlayTestSweep(PlaySoundFlags.SND_ASYNC Or PlaySoundFlags.SND_LOOP)
        Else
            FilterDesign_c.Wav.StopPlayWave()
        End If
    End Sub

    ''' <summary>
    ''' Sets the wave-out volume (0 to 1) and shows it on the given slider and text box.
    ''' </summary>
    Friend Sub SetCalibrationVolume(ByVal Level As Double, ByVal VolumeObject As Object, ByVal VolumeTextBox As TextBox)
        ' The level is clamped to the range 0 to 1 before it is used.
        Level = FilterDesign_c.Wav.Limiter(Level, 1, 0)
        FilterDesign_c.Wav.SetWaveOutVolume(Level)
        ' VolumeObject is late-bound and only needs Value and Maximum, for example a level of 0.5
        ' on a slider with a Maximum of 100 gives a Value of 50. The text box shows the level as a
        ' percentage.
        If VolumeObject IsNot Nothing Then VolumeObject.Value = CInt(Level * VolumeObject.Maximum)
        If VolumeTextBox IsNot Nothing Then VolumeTextBox.Text = FilterDesign_c.MyFormat(Level * 100)
    End Sub

    ''' <summary>
    ''' Plays noise and measures the level until it settles (Auto) or Stop is pressed.
    ''' </summary>
    Friend Sub Calibrate_Procedure(ByVal AutoCalibrate As Boolean)
        RMCmessages.Text = "Calibrating"
        ' SoundCalibrate drives the level meter and volume controls passed to it; a negative
        ' return means the calibration failed.
        Dim Level As Double = FilterDesign_c.Wav.SoundCalibrate(AutoCalibrate, 3, LevelMeter, LevelText, VolumeTrack, VolumeText)
        If Level < 0 Then
            RMCmessages.Text = "Calibration failed"
        Else
            ' The linear level is shown in dB.
            RMCmessages.Text = "Calibrated level = " & FilterDesign_c.MyFormat(FilterDesign_c.SIG.LinearToDB(Level)) & "db"
        End If
    End Sub
#End Region

#Region "Filter optimizer"
    ''' <summary>
    ''' Steps the boost of each peaking RMC filter of one side (Right_Left True: filters 8 to 12,
    ''' else 1 to 5) that the RMC options allow, keeping each step that brings the measured room
    ''' response in Wave_c.Farray times the filters closer to its median over RMClowHz..RMChighHz.
    ''' </summary>
    Friend Sub OptimizeFilters(ByVal Right_Left As Boolean)
        Dim Room As SignalArray_t = FilterDesign_c.Wav.Farray
        ' The first bin optimized is the one after the index of RMClowHz.
        Dim First As Integer = FilterDesign_c.Wav.Get_Index(Room, DSPSIM.RMCparameters.RMClowHz) + 1
        Dim Filters As New List(Of Integer)
        For N As Integer = If(Right_Left, 8, 1) To If(Right_Left, 12, 5)
            ' Only peaking filters that are ticked in the RMC options are changed; a side with
            ' none of these ends at the next check.
            If FilterDesign_c.RMCoptions.GetCheckedFilter(N) And DSPSIM.DSPform.GetFilterType(N) = Define.FilterType.PEAKING Then Filters.Add(N)
        Next
        ' The optimizer needs at least two bins from First to the end, a positive median to divide
        ' by in RoomDeviation, and one filter to change.
        If Room.Samples - 1 <= First Or Room.Scale <= 0 Or Filters.Count = 0 Then
            FilterDesign_c.Wav.PlaceMessage(". No room response or filters to optimize", True)
            Exit Sub
        End If
        ' Rows 0 and 1 receive the real and imaginary response of the filters, and row 2 holds the
        ' frequency of each bin. Its length is Samples - First, covering bins First to Samples-1.
        Dim Response(2, Room.Samples - 1 - First) As Double
        For I As Integer = 0 To Response.GetLength(1) - 1
            ' For example, with Fbin = 10 Hz and First = 3, column 0 is at 30 Hz.
            Response(2, I) = (First + I) * Room.Fbin
        Next
        Dim Deviation As Double = RoomDeviation(Filters.ToArray(), Room, First, Response)
        Dim Improved As Boolean = True
        Dim Pass As Integer = 0
        ' Each pass tries every filter once, and the loop stops after a pass with no gain or after
        ' 40 passes.
        While Improved And Pass < 40
            Improved = False
            Pass += 1
            For Each N As Integer In Filters
                Dim Spec As Filter_Spec = DSPSIM.DSPform.Get_Filter_Spec(N)
                ' +0.5 dB is tried first, and -0.5 dB only when that step did not lower the
                ' deviation.
                For Each StepDB As Double In {0.5, -0.5}
                    Spec.Boost += StepDB
                    If DSPSIM.DSPform.Calculate_StoreFilter(N, Spec) Then
                        Dim NewDeviation As Double = RoomDeviation(Filters.ToArray(), Room, First, Response)
                        ' A step is kept only when it strictly lowers the deviation. Exit For
                        ' skips the undo, so the filter keeps its new boost.
                        If NewDeviation < Deviation Then
                            Deviation = NewDeviation
                            Improved = True
                            Exit For
                        End If
                    End If
                    ' Undoing the step and storing the filter again returns it to the boost it had
                    ' before; this also runs when Calculate_StoreFilter failed.
                    Spec.Boost -= StepDB
                    DSPSIM.DSPform.Calculate_StoreFilter(N, Spec)
                Next
            Next
        End While
        ' The count includes the last pass, which found no gain; a result of 1 pass means nothing
        ' changed.
        FilterDesign_c.Wav.PlaceMessage(". Optimized in " & Pass & " passes", True)
    End Sub

    ''' <summary>
    ''' Sum of the squared dB distances of room times filters from the median (Room.Scale).
    ''' </summary>
    Private Function RoomDeviation(ByVal Filters() As Integer, ByRef Room As SignalArray_t, ByVal First As Integer, ByRef Response(,) As Double) As Double
        ' FreqResponseOfFilters fills rows 0 and 1 of Response from the frequencies in row 2, for
        ' the filters as they are stored now.
        DSPSIM.DSPform.FreqResponseOfFilters(Filters, Response)
        For I As Integer = 0 To Response.GetLength(1) - 1
            ' The level is the room value in row 1 of Room.Signal times the magnitude of the
            ' combined filter response in that bin.
            Dim Level As Double = Room.Signal(1, First + I) * Math.Sqrt(Response(0, I) ^ 2 + Response(1, I) ^ 2)
            ' Each bin adds the square of its dB distance from the median Room.Scale, so a bin
            ' exactly at the median adds 0 and bins above and below weigh alike.
            RoomDeviation += FilterDesign_c.SIG.LinearToDB(Level / Room.Scale) ^ 2
        Next
    End Function
#End Region

#Region "Buttons"
    Private Sub PlayTone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayTone.Click
        Play_Test_Tone(True)
    End Sub

    Private Sub PlayNoise_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlayNoise.Click
        Play_Noise(True)
    End Sub

    Private Sub PlaySweep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaySweep.Click
        Play_Test_Sweep(True)
    End Sub

    Private Sub StopSound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopSound.Click
        FilterDesign_c.Wav.StopPlayWave()
    End Sub

    Private Sub RunRMC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunRMC.Click
        ClearTextAndGraph()
        ' SelectedIndex is -1 when no method is selected; Math.Max turns that into method 0.
        Dim Result As Integer = FilterDesign_c.Wav.StartRMC(Math.Max(FilterDesign_c.RMCoptions.RMCmethod.SelectedIndex, 0))
        ' Math.Min maps every positive result to 0, which is shown as "OK"; negative codes go to
        ' GetRMCerrorString.
        RMCmessages.AppendText(Environment.NewLine & "RMC: " & GetRMCerrorString(Math.Min(Result, 0)))
        ' Farray is plotted after every run, even a failed one.
        Farray_Plot()
    End Sub

    Private Sub Optimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Optimize.Click
        ' Filter flag 15 chooses the side, so optimizing the right EQ needs that flag set.
        OptimizeFilters(FilterDesign_c.RMCoptions.GetCheckedFilter(15))
    End Sub

    Private Sub FFTsetupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FFTsetupButton.Click
        ' The Using block disposes of the dialog once it has closed.
        Using Setup As New FFTsetup
            Setup.ShowDialog(Me)
        End Using
    End Sub

    Private Sub SaveParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveParameters.Click
        RMCmessages.Text = FilterDesign_c.Wav.RMC_Parameters_FileName & IIf(SaveRMCparameters(), " saved", " not saved")
    End Sub

    Private Sub LoadParameters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadParameters.Click
        ' The option boxes are filled from the parameters again whether or not the load succeeded.
        RMCmessages.Text = FilterDesign_c.Wav.RMC_Parameters_FileName & IIf(LoadRMCparametersFromFile(FilterDesign_c.Wav.RMC_Parameters_FileName), " loaded", " not loaded")
        FilterDesign_c.RMCoptions.OptionsInit()
    End Sub

    Private Sub Calibrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Calibrate.Click
        Calibrate_Procedure(False)
    End Sub

    Private Sub AutoCalibrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCalibrate.Click
        Calibrate_Procedure(True)
    End Sub

    Private Sub StopCalibrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopCalibrate.Click
        FilterDesign_c.Wav.CalibrationStop()
    End Sub

    Private Sub VolumeTrack_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VolumeTrack.Scroll
        ' The slider value is read as a percentage, for example 75 gives 0.75. Nothing is passed
        ' for the slider so that it is not set again from inside its own Scroll event.
        SetCalibrationVolume(VolumeTrack.Value / 100, Nothing, VolumeText)
    End Sub
#End Region
End Class
