' Computes and plots the frequency responses of the filter chains in the DSP signal paths, stores
' filter designs in the filter bank, and sends coefficients and gains to the DSP hardware over a
' bit-banged parallel-port serial link. LeftPathFreq and RightPathFreq each build a chain of
' filter numbers in a Silo_t, run CalcFresponse over it, apply gains and a delay response, and add
' the SubPathFreq result. All hardware output goes through SPIout and OutLPT, which change the
' shared PortData byte bit by bit, so each write keeps the bits set by earlier calls.
' InitDSPDevice must set LPTportStatus before any port write has an effect, and a failed port call
' clears it for good.
Option Explicit On
Imports CM_SIGNAL_MATHS_1.Define
Imports CM_IIR_1.Define
Imports DORRODEX
Imports DORRODEX.Define
Imports CM_SIGNAL_MATHS_1.Define.Units
Imports AxiPlotLibrary

Partial Friend Class FilterDesign_c
    Inherits System.Windows.Forms.Form

#Region "Frequency response"
    ''' <summary>
    ''' Multiplies the complex responses of every filter listed in CascadeFilters into FrqResult,
    ''' which starts at unity (1+0j), so the result is the response of the whole cascade. The
    ''' scratch array Tarray gets each section's response from IIRfreq.FreqResponse and is then
    ''' multiplied into the product. Returns the status of the last FreqResponse call, or 0 when the
    ''' silo holds no positive filter number.
    ''' </summary>
    Private Function CalcFresponse(ByRef FilterCoeff(,) As Double, ByRef Scale() As Double, ByRef CascadeFilters As Silo_t, ByRef FrqResult(,) As Double) As Integer
        Dim Coeff() As Double
        Dim Result As Integer
        Dim index As Integer
        Dim CoeffIndex As Integer
        Dim Findex As Integer
        Dim Tarray(2, FrqResult.GetLength(1) - 1) As Double
        Coeff = New Double(4) {}
        Array.Clear(Tarray, 0, Tarray.Length)
        If CheckFreq(FrqResult) Then
            SIG.CopyArrayRows(FrqResult, Tarray, 4)
        End If
        ' The product must start at unity, or the first section would be multiplied into the
        ' caller's stale data.
        SIG.FillArray(FrqResult, SIG.ComplexNumber(1, 0))
        Result = 0
        For index = 0 To CascadeFilters.Silo.Length - 1
            Findex = CascadeFilters.Silo(index)
            ' Filter numbers are 1-based and a zero or negative entry is skipped, so an empty silo
            ' leaves FrqResult at unity.
            If Findex > 0 Then
                Findex -= 1
                For CoeffIndex = 0 To 4
                    Coeff(CoeffIndex) = FilterCoeff(Findex, CoeffIndex)
                Next
                ' With scaling on, coefficients 2 to 4 of the section are divided by its scale
                ' factor. For example, Scale = 2 halves all three, and the stored bank values stay
                ' unchanged.
                If FreqResponseScaling Then
                    Coeff(2) /= Scale(Findex)
                    Coeff(3) /= Scale(Findex)
                    Coeff(4) /= Scale(Findex)
                End If
                Result = IIRfreq.FreqResponse(Coeff, Tarray)
                SIG.MultArrays(FrqResult, Tarray)
            End If
        Next
        SIG.CopyArrayRows(Tarray, FrqResult, 4)
        Return Result
    End Function

    ''' <summary>
    ''' Left output path: the cascade of filters 1–7 and 15–16, times the gain MainLUT × Volumes(0)
    ''' × Various(1), times the delay response for index 6, plus the sub path weighted by
    ''' Various(11).
    ''' </summary>
    Private Function LeftPathFreq(ByRef FilterCoeff(,) As Double, ByRef Scale() As Double, ByRef CascadeFilters As Silo_t, ByRef FrqResult(,) As Double) As Integer
        Dim Gain As Double
        Dim Result As Integer
        Dim Tarray(FrqResult.GetLength(0) - 1, FrqResult.GetLength(1) - 1) As Double
        ' FrqResult is overwritten by CalcFresponse, so its input rows are saved first for the
        ' delay and sub-path calculations.
        SIG.CopyArrayRows(FrqResult, Tarray, 4)
        ' The caller's silo is cleared and refilled here. SubPathFreq then refills it again, so
        ' after the call it holds filters 19–21.
        CascadeFilters.Clear()
        CollectFilters(1, 7, CascadeFilters)
        CollectFilters(15, 16, CascadeFilters)
        Result = CalcFresponse(FilterCoeff, Scale, CascadeFilters, FrqResult)
        Gain = LUTgain.MainLUT
        Gain *= D_S_P.Volumes(0)
        Gain *= D_S_P.Various(1)
        SIG.MultArrayByK(FrqResult, Gain)
        Result = FreqOfDelays(6, Tarray)
        SIG.MultArrays(FrqResult, Tarray)
        ' Tarray holds the delay response at this point, and SubPathFreq overwrites it with the
        ' sub-path response before it is scaled and summed.
        Result = SubPathFreq(FilterCoeff, Scale, CascadeFilters, Tarray)
        SIG.MultArrayByK(Tarray, D_S_P.Various(11))
        SIG.AddArrays(FrqResult, Tarray)
        Return Result
    End Function

    ''' <summary>
    ''' Mirror of LeftPathFreq for the right side: filters 8–14 and 17–18, Volumes(1), delay index
    ''' 7, and sub-path weight Various(12).
    ''' </summary>
    Private Function RightPathFreq(ByRef FilterCoeff(,) As Double, ByRef Scale() As Double, ByRef CascadeFilters As Silo_t, ByRef FrqResult(,) As Double) As Integer
        Dim Gain As Double
        Dim Result As Integer
        Dim Tarray(FrqResult.GetLength(0) - 1, FrqResult.GetLength(1) - 1) As Double
        SIG.CopyArrayRows(FrqResult, Tarray, 4)
        CascadeFilters.Clear()
        CollectFilters(8, 14, CascadeFilters)
        CollectFilters(17, 18, CascadeFilters)
        Result = CalcFresponse(FilterCoeff, Scale, CascadeFilters, FrqResult)
        Gain = LUTgain.MainLUT
        Gain *= D_S_P.Volumes(1)
        Gain *= D_S_P.Various(1)
        SIG.MultArrayByK(FrqResult, Gain)
        Result = FreqOfDelays(7, Tarray)
        SIG.MultArrays(FrqResult, Tarray)
        Result = SubPathFreq(FilterCoeff, Scale, CascadeFilters, Tarray)
        SIG.MultArrayByK(Tarray, D_S_P.Various(12))
        SIG.AddArrays(FrqResult, Tarray)
        Return Result
    End Function

    ''' <summary>
    ''' Sub path: the sum of chain 1–7 weighted by Various(13) and chain 8–14 weighted by
    ''' Various(14), multiplied by chain 19–21 with gain SubLUT × Volumes(2) × Various(4), then by
    ''' the delay for index 8. Various(13) and Various(14) are the same values Send_Mixer_Gains
    ''' writes to the device.
    ''' </summary>
    Private Function SubPathFreq(ByRef FilterCoeff(,) As Double, ByRef Scale() As Double, ByRef CascadeFilters As Silo_t, ByRef FrqResult(,) As Double) As Integer
        Dim Gain As Double
        Dim Result As Integer
        Dim Tarray(FrqResult.GetLength(0) - 1, FrqResult.GetLength(1) - 1) As Double
        SIG.CopyArrayRows(FrqResult, Tarray, 4)
        CascadeFilters.Clear()
        CollectFilters(1, 7, CascadeFilters)
        Result = CalcFresponse(FilterCoeff, Scale, CascadeFilters, FrqResult)
        SIG.MultArrayByK(FrqResult, D_S_P.Various(13))
        CascadeFilters.Clear()
        CollectFilters(8, 14, CascadeFilters)
        ' Tarray still holds the saved input rows, and CalcFresponse resets it to unity before
        ' multiplying.
        Result = CalcFresponse(FilterCoeff, Scale, CascadeFilters, Tarray)
        SIG.MultArrayByK(Tarray, D_S_P.Various(14))
        SIG.AddArrays(FrqResult, Tarray)
        CascadeFilters.Clear()
        CollectFilters(19, 21, CascadeFilters)
        ' Reusing Tarray is possible because CalcFresponse refills it with unity before this chain
        ' is multiplied in.
        Result = CalcFresponse(FilterCoeff, Scale, CascadeFilters, Tarray)
        Gain = LUTgain.SubLUT
        Gain *= D_S_P.Volumes(2)
        Gain *= D_S_P.Various(4)
        SIG.MultArrayByK(Tarray, Gain)
        SIG.MultArrays(FrqResult, Tarray)
        Result = FreqOfDelays(8, Tarray)
        SIG.MultArrays(FrqResult, Tarray)
        Return Result
    End Function

    ''' <summary>
    ''' Sub-path response multiplied by one fixed five-coefficient section. The returned status
    ''' comes only from that section, because the SubPathFreq result is discarded.
    ''' </summary>
    Private Function SubOutput(ByRef FilterCoeff(,) As Double, ByRef Scale() As Double, ByRef CascadeFilters As Silo_t, ByRef FrqResult(,) As Double) As Integer
        Dim Coeff() As Double
        Dim Result As Integer
        Dim Tarray(,) As Double
        Coeff = New Double() {1.596889, -0.665473, 0.01575, 0.03707, 0.01575}
        Tarray = New Double(FrqResult.GetLength(0) - 1, FrqResult.GetLength(1) - 1) {}
        SIG.CopyArrayRows(FrqResult, Tarray, 4)
        SubPathFreq(FilterCoeff, Scale, CascadeFilters, FrqResult)
        Result = IIRfreq.FreqResponse(Coeff, Tarray)
        SIG.MultArrays(FrqResult, Tarray)
        Return Result
    End Function

    ''' <summary>
    ''' Builds a pure-delay response in Farray. Indexes 6 and 7 add the common Various(2) to their
    ''' own Various entry, index 8 uses Various(8) alone, and any other index gives zero delay. For
    ''' example, Various(6) = 1.5 and Various(2) = 0.5 give 2.0, which becomes 0.002 after the
    ''' division by 1000.
    ''' </summary>
    Private Function FreqOfDelays(ByVal DelayIndex As Integer, ByRef Farray(,) As Double) As Integer
        Dim Delay As Double = D_S_P.Various(DelayIndex)
        Select Case DelayIndex
            Case 6, 7
                Delay += D_S_P.Various(2)
            Case 8
                Delay = D_S_P.Various(8)
            Case Else
                Delay = 0
        End Select
        Delay /= 1000
        Dim Result As Integer = IIRfreq.DelayResponse(Delay, Farray)
        Return Result
    End Function

    ''' <summary>
    ''' Appends the inclusive range From_Filter..To_Filter to the silo without clearing it; for
    ''' example, 15 to 16 pushes two entries. Callers clear the silo first when they want a fresh
    ''' chain.
    ''' </summary>
    Private Sub CollectFilters(ByVal From_Filter As Integer, ByVal To_Filter As Integer, ByRef CascadeFilters As Silo_t)
        For index As Integer = From_Filter To To_Filter
            CascadeFilters.Push(index)
        Next
    End Sub

    Private Function LoadRawData() As Integer
        Dim Result As Integer = 0
        Return Result
    End Function
#End Region

#Region "Plots"
    ''' <summary>
    ''' The filter number is passed to Plot_Path negated. An invalid number returns False and
    ''' nothing is plotted.
    ''' </summary>
    Friend Function PlotFilter(ByVal FilterNumber As Integer) As Boolean
        Dim Result As Boolean
        If DSPSIM.CheckFilterNumber(FilterNumber) Then
            Result = Plot_Path(-FilterNumber)
        Else
            Result = False
        End If
        Return Result
    End Function

    Friend Function Plot_Path(ByVal Path As Integer) As Boolean
        Dim Result As Boolean
        Dim Tarray As New CM_SIGNAL_MATHS_1.SignalArray_t(PlotPoints, "TEMP")
        ' The audio frequency grid is set before FreqResOfPath fills the signal array.
        IIRfreq.SetFreqForAudio(7)
        Result = Me.FreqResOfPath(Tarray.Signal, Path)
        Tarray.Fs = Selected_Fs
        ' Row 2 of the signal array is read as the frequency axis, so the bin width is the spacing
        ' of its first two points; for example, 20 and 25 give Fbin = 5.
        Tarray.Fbin = Tarray.Signal(2, 1) - Tarray.Signal(2, 0)
        Tarray.Type = ArrayType.FREQ
        Tarray.Samples = PlotPoints
        Tarray.Flags = 0
        Tarray.Scale = 1
        If Result Then
            Result = PlotArray(Tarray, 0, "Frequency Response")
        Else
            Result = False
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Plots into MyPlot and returns True only when PlotResponse reports a positive count. In the
    ''' OpenRMCGraph mode the plot window is rebuilt if it is missing or already disposed, and it is
    ''' shown after a successful plot. Otherwise the plot is drawn into the existing window without
    ''' Show.
    ''' </summary>
    Friend Function PlotArray(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Trace As Integer, ByVal Legend As String) As Boolean
        Dim Result As Boolean = False
        If MyPlot.OpenRMCGraph Then
            If MyPlot Is Nothing Then MyPlot = New Plot1_c
            If Not MyPlot.Created Then MyPlot = New Plot1_c
            If MyPlot.PlotResponse(Array1, Trace, Legend) > 0 Then
                MyPlot.Show()
                Result = True
            End If
        ElseIf MyPlot.PlotResponse(Array1, Trace, Legend) > 0 Then
            Result = True
        End If
        Return Result
    End Function

    Friend Function PlotSignalArray(ByRef Sarray As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Trace As Integer, ByVal Legend As String) As Boolean
        Return PlotArray(Sarray, Trace, Legend)
    End Function

    ''' <summary>
    ''' FreqResponseOfFilters returns the number of samples it produced. A count of zero or less
    ''' skips the plot.
    ''' </summary>
    Friend Sub PlotFilterCombination(ByRef Filters() As Integer)
        Dim Tarray As New CM_SIGNAL_MATHS_1.SignalArray_t(PlotPoints, "Temp")
        Tarray.Type = ArrayType.FREQ
        Tarray.Flags = 0
        Tarray.Samples = DSPSIM.DSPform.FreqResponseOfFilters(Filters, Tarray.Signal)
        If Tarray.Samples > 0 Then
            PlotArray(Tarray, 0, "RMC Filters")
        End If
    End Sub
#End Region

#Region "Filter calculation"
    ''' <summary>
    ''' Validates the filter number, designs the coefficients, then stores the coefficients and the
    ''' spec, in that order. If any step fails after the number is accepted, FlatFilter resets that
    ''' filter, so a half-stored design does not remain in the bank. An invalid number changes
    ''' nothing.
    ''' </summary>
    Friend Function Calculate_StoreFilter(ByVal FilterNumber As Integer, ByVal Fspec As Filter_Spec) As Boolean
        Dim Result As Boolean = DSPSIM.CheckFilterNumber(FilterNumber)
        If Result Then
            Dim Coeff(4) As Double
            Result = Calculate_Filter(Fspec, Coeff)
            If Result Then
                Result = Set_FilterCoefficients(FilterNumber, Coeff)
                If Result Then
                    Result = Set_FilterSpec(FilterNumber, Fspec)
                End If
            End If
            If Not Result Then
                FlatFilter(FilterNumber)
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Converts the 1-based filter number to a bank row and copies exactly five coefficients, so
    ''' Coeff needs at least five elements.
    ''' </summary>
    Friend Function Set_FilterCoefficients(ByVal FilterNumber As Integer, ByVal Coeff() As Double) As Boolean
        Dim index As Integer
        Dim Result As Boolean
        If DSPSIM.CheckFilterNumber(FilterNumber) Then
            FilterNumber -= 1
            For index = 0 To 4
                Fbank.Coeff(FilterNumber, index) = Coeff(index)
            Next
            Result = True
        Else
            Result = False
        End If
        Return Result
    End Function

    Friend Function Calculate_Filter(ByVal Fspec As Filter_Spec, ByRef Coeff() As Double) As Boolean
        Dim Result As Boolean
        ' CalcFilters writes five values, so a shorter array is refused before the call. The
        ' result then depends on CheckCoeffs accepting the new values.
        If Coeff.Length >= 5 Then
            CalcFilters(Fspec, Coeff)
            Result = CheckCoeffs(Coeff)
        Else
            Result = False
        End If
        Return Result
    End Function

    Friend Function Set_FilterSpec(ByVal FilterNumber As Integer, ByVal Fspec As Filter_Spec) As Boolean
        Dim Result As Boolean = False
        ' The VB And does not short-circuit, so CheckFspec runs even when the filter number is
        ' invalid. Both checks must pass before any field is written.
        If DSPSIM.CheckFilterNumber(FilterNumber) And CheckFspec(Fspec) Then
            FilterNumber -= 1
            Fbank.Spec(FilterNumber).Type = Fspec.Type
            Fbank.Spec(FilterNumber).Fo = Fspec.Fo
            Fbank.Spec(FilterNumber).Q = Fspec.Q
            Fbank.Spec(FilterNumber).Boost = Fspec.Boost
            Fbank.Spec(FilterNumber).Gain = Fspec.Gain
            Fbank.Spec(FilterNumber).FsIndex = Fspec.FsIndex
            Result = True
        End If
        Return Result
    End Function
#End Region

#Region "Configuration wizard"
    Private Sub EditParametersToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditParametersToolStripMenuItem.Click
        Edit_Parameters_File()
    End Sub
    ''' <summary>
    ''' Lets the user pick a parameter text file and opens it in Notepad. The dialog starts in the
    ''' folder of the last file, taken up to and including its last backslash; for example,
    ''' C:\dsp\p.txt gives C:\dsp\. Without a previous file it starts in Wav.WorkDirectory.
    ''' </summary>
    Friend Sub Edit_Parameters_File()
        Dim ofd As New OpenFileDialog
        Dim FTO As String
        If LastParametersFile = "" Then
            ofd.InitialDirectory = Wav.WorkDirectory
        Else
            ofd.InitialDirectory = Mid(LastParametersFile, 1, InStrRev(LastParametersFile, "\"))
        End If

        ofd.Filter = "DSP parameter files (*.txt)|*.txt"
        ofd.FileName = LastParametersFile
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ofd.Title = "Open DSP parameters File"
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FTO = ofd.FileName
            LastParametersFile = FTO
        Else
            FTO = ""
        End If
        ofd.Dispose()

        If FTO <> "" Then
            Try
                ' The path is wrapped in quotes so that file names with spaces reach Notepad as
                ' one argument.
                Process.Start("NOTEPAD.EXE", ControlChars.Quote & FTO & ControlChars.Quote)
            Catch ex As Exception
                MessageBox.Show(FTO & "not found", "File Error 7", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub

#End Region

#Region "Graph Compressor LUT"
    Private Sub GraphComp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphComp.Click
        If Not EnableEvents Then Exit Sub
        MessageBoardClear()
        GraphCompressorLUT()
    End Sub

    ''' <summary>
    ''' Created is False both before the first Show and after the form is disposed, so a closed
    ''' window is replaced by a new instance.
    ''' </summary>
    Friend Sub GraphCompressorLUT()
        If Not GraphLUT.Created Then
            GraphLUT = New PlotLUT_c()
        End If
        GraphLUT.Show()
    End Sub


#End Region

#Region "RMC Frequency clearance"
    ''' <summary>
    ''' Mirrors the checkbox into bit 256 of FDPflags without touching other bits; for example,
    ''' flags 1024 become 1280 when checked and 1024 again when unchecked.
    ''' </summary>
    Private Sub RMCcheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RMCcheck.CheckedChanged
        If Not EnableEvents Then Exit Sub
        If Me.RMCcheck.Checked = True Then
            FDPflags = FDPflags Or 256UI
        Else
            FDPflags = FDPflags And Not 256UI
        End If
    End Sub
#End Region

#Region "Tone control"
    Friend Sub DisplayToneControl()
        If Not MyTC.Created Then MyTC = New ToneControl_c()
        MyTC.Show()
    End Sub
    ''' <summary>
    ''' Close is followed by Dispose, so the next DisplayToneControl finds Created False and builds
    ''' a new form.
    ''' </summary>
    Friend Sub HideToneControl()

        If MyTC.Created Then MyTC.Close() : MyTC.Dispose()
    End Sub

    Private Sub ToneControlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToneControlToolStripMenuItem.Click
        If Not EnableEvents Then Exit Sub
        DisplayToneControl()
    End Sub

    Friend Sub DisplayVolumes()
        If Not DSPSIM.MyVolume.Created Then DSPSIM.MyVolume = New Volume_c()
        DSPSIM.MyVolume.Show()
    End Sub
    Friend Sub HideVolume()

        If DSPSIM.MyVolume.Created Then DSPSIM.MyVolume.Close() : DSPSIM.MyVolume.Dispose()
    End Sub
#End Region

#Region "Set plot freguency(Optimization freq)"
    Private Sub PlotOptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotOptionsToolStripMenuItem.Click
        DisplayPlotOptionsPanel()
    End Sub


#End Region

#Region "RMC options"


    Private Sub RMCOptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RMCOptionsToolStripMenuItem.Click
        ShowRCMoptions()
    End Sub

    Friend Sub ShowRMCPanel()
        If MyRMC Is Nothing Then MyRMC = New RMC_c
        If Not MyRMC.Created Then MyRMC = New RMC_c
        MyRMC.Show() 'Show the RMC operating panel
    End Sub
#End Region

#Region "Clear message board"
    ''' <summary>
    ''' The local MessageBoard is cleared only when the DSP form's message panel exists.
    ''' </summary>
    Private Sub MessageBoardClear()
        If DSPSIM.DSPform.MessagePanel IsNot Nothing Then
            DSPSIM.DSPform.MessagePanel.Clear()
            MessageBoard.Clear()
        End If
    End Sub
#End Region

#Region "Scale Filter"
    Private Sub ScaleFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScaleFilter.Click
        If Not EnableEvents Then Exit Sub
        MessageBoardClear()
        ' New scale factors are computed from the block's coefficients. When bit 1024 of FDPflags
        ' is set, the block is also copied into the bank for the selected filter before the
        ' display is refreshed.
        Fblock.Scale = ScaleCoefficients(Fblock.Coeff)
        If (FDPflags And 1024UI) <> 0 Then
            Me.TransferFromBlockToBank(SelectedFilterNumber)
        End If

        DisplayFilterCoefficients(Fblock.Coeff, Fblock.Scale)
    End Sub
#End Region


    ''' <summary>
    ''' Applies the given colour and text to the button and writes the button's previous colour and
    ''' text back into the ByRef arguments. A second call with the same variables therefore restores
    ''' the button, which is how Optimize_Click shows and then clears its busy state.
    ''' </summary>
    Friend Sub WorkButton(ByRef Abutton As Button, ByRef Workcolor As Color, ByRef Atext As String)
        Dim Oldtext As String
        Dim Oldcolor As Color
        Oldtext = Abutton.Text
        Oldcolor = Abutton.BackColor
        Abutton.BackColor = Workcolor
        Abutton.Text = Atext
        Abutton.Update()
        Workcolor = Oldcolor : Atext = Oldtext
        Abutton.Update()
    End Sub
#Region "RMC optimization"


    ''' <summary>
    ''' Sets both the checkbox and the flag bit. The flag is updated directly so it stays correct
    ''' even when EnableEvents makes the CheckedChanged handler return early.
    ''' </summary>
    Friend Sub SetClearFreqFlag(ByVal On_Off As Boolean)
        If On_Off Then
            Me.RMCcheck.Checked = True
            FDPflags = FDPflags Or 256UI
        Else
            Me.RMCcheck.Checked = False
            FDPflags = FDPflags And Not 256UI
        End If
    End Sub

    Friend Sub ShowRCMoptions()
        If Not RMCoptions.Created Then RMCoptions = New RMCoptions_c
        RMCoptions.Show()
    End Sub

    Friend Sub HideRCMoptions()
        If RMCoptions.Created Then RMCoptions.Close() : RMCoptions.Dispose()
    End Sub
#End Region

#Region "Windows menu"
    Private Sub RMCControlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RMCControlToolStripMenuItem.Click
        If Not EnableEvents Then Exit Sub
        ShowRMCPanel()
    End Sub


    Private Sub VolumeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VolumeToolStripMenuItem.Click
        If Not EnableEvents Then Exit Sub
        DisplayVolumes()
    End Sub

#End Region

    ''' <summary>
    ''' Reads five spec fields from the main form's bank; FsIndex is not read here, so the returned
    ''' spec leaves it at its default value. An invalid number returns Type -1 with all other fields
    ''' zero, and GetFilterType passes that -1 on.
    ''' </summary>
    Friend Function Get_Filter_Spec(ByVal FilterNumber As Integer) As Filter_Spec
        Dim Fspec As Filter_Spec

        If DSPSIM.CheckFilterNumber(FilterNumber) Then
            FilterNumber -= 1
            Fspec.Type = DSPSIM.DSPform.Fbank.Spec(FilterNumber).Type
            Fspec.Fo = DSPSIM.DSPform.Fbank.Spec(FilterNumber).Fo
            Fspec.Q = DSPSIM.DSPform.Fbank.Spec(FilterNumber).Q
            Fspec.Boost = DSPSIM.DSPform.Fbank.Spec(FilterNumber).Boost
            Fspec.Gain = DSPSIM.DSPform.Fbank.Spec(FilterNumber).Gain
        Else
            Fspec.Type = -1
            Fspec.Fo = 0
            Fspec.Q = 0
            Fspec.Boost = 0
            Fspec.Gain = 0
        End If
        Return Fspec
    End Function
    Friend Function GetFilterType(ByVal FilterNumber As Integer) As Integer
        Dim Fspec As Filter_Spec
        Fspec = Get_Filter_Spec(FilterNumber)
        GetFilterType = Fspec.Type
    End Function

    ''' <summary>
    ''' Copies the spec, the five coefficients and the scale of each listed filter from the bank
    ''' into Fsave. Numbers outside 1–22 are skipped, and a duplicate entry only copies the same row
    ''' again. Pop_Filters is the exact reverse copy.
    ''' </summary>
    Friend Sub Push_Filters(ByRef Fsave As FilterData_t, ByVal Filters() As Integer)
        Dim Findex As Integer
        For index As Integer = 0 To Filters.Length - 1
            If ((Filters(index) > 0) And (Filters(index) <= 22)) Then
                Findex = Filters(index) - 1
                Fsave.Spec(Findex).Type = Fbank.Spec(Findex).Type
                Fsave.Spec(Findex).Fo = Fbank.Spec(Findex).Fo
                Fsave.Spec(Findex).Q = Fbank.Spec(Findex).Q
                Fsave.Spec(Findex).Boost = Fbank.Spec(Findex).Boost
                Fsave.Spec(Findex).Gain = Fbank.Spec(Findex).Gain
                Fsave.Coeff(Findex, 0) = Fbank.Coeff(Findex, 0)
                Fsave.Coeff(Findex, 1) = Fbank.Coeff(Findex, 1)
                Fsave.Coeff(Findex, 2) = Fbank.Coeff(Findex, 2)
                Fsave.Coeff(Findex, 3) = Fbank.Coeff(Findex, 3)
                Fsave.Coeff(Findex, 4) = Fbank.Coeff(Findex, 4)
                Fsave.Scale(Findex) = Fbank.Scale(Findex)
            End If
        Next

    End Sub
    Friend Sub Pop_Filters(ByRef Fsave As FilterData_t, ByVal Filters() As Integer)
        Dim Findex As Integer
        For index As Integer = 0 To Filters.Length - 1
            If ((Filters(index) > 0) And (Filters(index) <= 22)) Then
                Findex = Filters(index) - 1
                Fbank.Spec(Findex).Type = Fsave.Spec(Findex).Type
                Fbank.Spec(Findex).Fo = Fsave.Spec(Findex).Fo
                Fbank.Spec(Findex).Q = Fsave.Spec(Findex).Q
                Fbank.Spec(Findex).Boost = Fsave.Spec(Findex).Boost
                Fbank.Spec(Findex).Gain = Fsave.Spec(Findex).Gain
                Fbank.Coeff(Findex, 0) = Fsave.Coeff(Findex, 0)
                Fbank.Coeff(Findex, 1) = Fsave.Coeff(Findex, 1)
                Fbank.Coeff(Findex, 2) = Fsave.Coeff(Findex, 2)
                Fbank.Coeff(Findex, 3) = Fsave.Coeff(Findex, 3)
                Fbank.Coeff(Findex, 4) = Fsave.Coeff(Findex, 4)
                Fbank.Scale(Findex) = Fsave.Scale(Findex)
            End If
        Next

    End Sub
#Region "Optimize"


    ''' <summary>
    ''' Shows the button as busy, picks the side to optimise, runs the optimisation, restores the
    ''' button, and plots the filter combination in Define.LeftRMC_EQ. Selected_Plot 9 means left
    ''' and 10 means right; any other plot falls back to checkbox 15 in the options panel.
    ''' </summary>
    Private Sub Optimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Optimize.Click
        Dim Legend As String = "Busy"
        Dim Backcolor As Color = Color.LightGreen
        Dim Right_Left As Boolean

        If Not EnableEvents Then Exit Sub
        DSPSIM.DSPform.WorkButton(sender, Backcolor, Legend)
        Wav.PlaceMessage("RMC filter set selected from [Plot Path]")
        '   Optimize now
        If Selected_Plot = 9 Then
            Right_Left = False
        ElseIf Selected_Plot = 10 Then
            Right_Left = True
        Else
            Right_Left = RMCoptions.GetCheckedFilter(15)
            Wav.PlaceMessage("RMC filter set selected from [RMC options]")
        End If
        If Not Right_Left Then
            Wav.PlaceMessage("=Left", True)
        Else
            Wav.PlaceMessage("=Right", True)
        End If
        MyRMC.OptimizeFilters(Right_Left)
        DSPSIM.DSPform.WorkButton(sender, Backcolor, Legend)
        DSPSIM.DSPform.PlotFilterCombination(Define.LeftRMC_EQ)
    End Sub
#End Region


#Region "Listen room"
    ''' <summary>
    ''' Captures a room recording and analyses it with a threshold 3 below the stored ambient noise
    ''' level; for example, AmbientNoise 40 gives 37. The analysed data can be plotted afterwards.
    ''' </summary>
    Friend Function ListenRoom(ByVal PlotIt As Boolean) As MinMax_t
        ListenRoom = Wav.ListenTheRoom(Wav.CaptureWave(0, 250), Wav.Tarray, 0, True, RMCparameters.AmbientNoise - 3)
        If PlotIt Then
            MyRMC.Tarray_Plot()
        End If
    End Function
#End Region



    ' DSP Parameter transfer definitions

#Region "DSP Parameter transfer"
    ''' <summary>
    ''' LPTenable &gt; 0 enables the port and runs the start-up sequence. A negative value writes
    ''' 247, disables the port and returns False. Zero returns the current port status without any
    ''' port write. Only LPTenable = 1 also enables the send buttons.
    ''' </summary>
    Friend Function InitDSPDevice(ByVal LPTenable As Integer) As Boolean
        Dim Result As Boolean
        If LPTenable > 0 Then
            LPTportStatus = True
            Result = True
        Else
            If LPTenable < 0 Then
                PortData = 247
                OutLPT(PortData)
                LPTportStatus = False
                Result = False
                Return Result
            End If
            Result = LPTportStatus
            Return Result
        End If
        ' Start-up order with pauses: write 144, then set bit 4 to give 148. Next come register R1
        ' = 0 and R2 = 6, and finally bit 128 is cleared by MuteOnOff(False), which leaves 20.
        PortData = 144
        OutLPT(PortData)
        System.Threading.Thread.Sleep(100)
        PortData = PortData Or CByte(4)
        OutLPT(PortData)
        System.Threading.Thread.Sleep(250)
        SPIR1 = 0
        SPIR2 = 6
        OutR1(SPIR1)
        System.Threading.Thread.Sleep(10)
        OutR2(SPIR2)
        MuteOnOff(False)
        System.Threading.Thread.Sleep(30)
        If LPTenable = 1 Then
            SendAll.Enabled = True
            SendFilter.Enabled = True
            SendRMC.Enabled = True
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Clears bit 16 of PortData, then sets it again only when OnOff is False, because CShort(True)
    ''' is -1 and -1 And 16 = 16. For example, 148 stays 148 for False and becomes 132 for True.
    ''' </summary>
    Friend Sub SPIOnOff(ByVal OnOff As Boolean)
        PortData = PortData And CByte(239)
        PortData = CByte(PortData Or (16 And CShort(Not OnOff)))
        OutLPT(PortData)
    End Sub

    ''' <summary>
    ''' Bit 128 follows OnOff directly; for example, PortData 148 becomes 20 for False and stays 148
    ''' for True.
    ''' </summary>
    Friend Sub MuteOnOff(ByVal OnOff As Boolean)
        PortData = PortData And CByte(127)
        PortData = CByte(PortData Or (128 And CShort(OnOff)))
        OutLPT(PortData)
    End Sub

    ''' <summary>
    ''' Register write: address 256, then the value as a byte with the high bits masked to 6 bits,
    ''' then the low byte. SPIOnOff(False) closes the frame. OutR2 is the same at address 257 with a
    ''' 2-bit high part.
    ''' </summary>
    Private Sub OutR1(ByVal R1data As UShort)
        SendAddress(256, False)
        SPIout(CByte((R1data >> 8) And 63))
        SPIout(CByte(R1data And 255))
        SPIOnOff(False)
        System.Threading.Thread.Sleep(1)
    End Sub

    Private Sub OutR2(ByVal R2data As UShort)
        SendAddress(257, False)
        SPIout(CByte((R2data >> 8) And 3))
        SPIout(CByte(R2data And 255))
        SPIOnOff(False)
        System.Threading.Thread.Sleep(1)
    End Sub

    ''' <summary>
    ''' Sends a 22-bit value as three bytes, most significant first. Negative numbers arrive as
    ''' 22-bit two's complement; for example, -524288 gives the bytes 56, 0, 0, which is 0x380000.
    ''' </summary>
    Private Sub OutputData(ByVal Data22 As Integer)
        SPIout(CByte((Data22 >> 16) And 63))
        SPIout(CByte((Data22 >> 8) And 255))
        SPIout(CByte(Data22 And 255))
    End Sub

    ''' <summary>
    ''' Turns the value into fixed point with 20 fractional bits by multiplying by 1048576; for
    ''' example, 0.5 becomes 524288 and is sent as 8, 0, 0.
    ''' </summary>
    Private Sub OutputParameter(ByVal Data22 As Double)
        OutputData(CInt(Data22 * 1048576))
    End Sub

    Friend Sub OutputParameterToAddress(ByVal Data22 As Double, ByVal Address10 As UShort)
        SendAddress(Address10, False)
        OutputParameter(Data22)
        SPIOnOff(False)
    End Sub

    ''' <summary>
    ''' Clocks one byte out, most significant bit first. Each bit sets bit 32 of PortData to the
    ''' data value and raises bit 64 then lowers it, which gives three port writes per bit. Bits 32
    ''' and 64 are cleared before and after the byte. With the port disabled nothing is sent.
    ''' </summary>
    Friend Sub SPIout(ByVal Data8 As Byte)
        If LPTportStatus Then
            PortData = PortData And CByte(159)
            OutLPT(PortData)
            Dim DataBit As Byte
            For index As Integer = 0 To 7
                DataBit = CByte(CShort((Data8 And 128) <> 0) And 32)
                PortData = PortData And CByte(159)
                PortData = PortData Or DataBit
                OutLPT(PortData)
                PortData = PortData Or CByte(64) Or DataBit
                OutLPT(PortData)
                Data8 <<= 1
                PortData = PortData And CByte(191)
                PortData = PortData Or DataBit
                OutLPT(PortData)
            Next
            PortData = PortData And CByte(159)
            OutLPT(PortData)
        End If
    End Sub

    ''' <summary>
    ''' Writes PortData to the port at PortAddress. Any exception disables the send controls and
    ''' clears both status flags, after which every later port read or write does nothing.
    ''' </summary>
    Friend Sub OutLPT(ByVal Data8 As Byte)
        If LPTportStatus And InOutdllExist Then
            Dim Wait As Integer
            Try
                InpOut32_Declarations.LPTOutput(CShort(PortAddress), Data8)
            Catch ex As Exception
                SendFilter.Enabled = False
                SendAll.Enabled = False
                DSP_Reset.Enabled = False
                SendRMC.Enabled = False
                DSP_Group.Text = "DSP Connect disabled"
                InOutdllExist = False
                LPTportStatus = False
                Exit Sub
            End Try
            For Wait = 5 To 1 Step -1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the port at PortAddress, and InLPT_Status reads PortAddress + 1. Both return 0 when
    ''' the port is disabled or the read fails.
    ''' </summary>
    Friend Function InLPT_Data() As Byte
        Dim Result As Byte
        If LPTportStatus And InOutdllExist Then
            Dim Wait As Integer
            Try
                Result = CByte(InpOut32_Declarations.Inp(CShort(PortAddress)))
            Catch ex As Exception
                SendFilter.Enabled = False
                SendAll.Enabled = False
                DSP_Reset.Enabled = False
                SendRMC.Enabled = False
                DSP_Group.Text = "DSP Connect disabled"
                InOutdllExist = False
                LPTportStatus = False
                Return Result
            End Try
            For Wait = 5 To 1 Step -1
            Next
        End If
        Return Result
    End Function

    Friend Function InLPT_Status() As Byte
        Dim Result As Byte
        If LPTportStatus And InOutdllExist Then
            Dim Wait As Integer
            Try
                Result = CByte(InpOut32_Declarations.Inp(CShort(PortAddress + 1)))
            Catch ex As Exception
                SendFilter.Enabled = False
                SendAll.Enabled = False
                DSP_Reset.Enabled = False
                SendRMC.Enabled = False
                DSP_Group.Text = "DSP Connect disabled"
                InOutdllExist = False
                LPTportStatus = False
                Return Result
            End Try
            For Wait = 5 To 1 Step -1
            Next
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Starts a frame by setting bit 16 and then clearing it, then sends the 10-bit address as a
    ''' 2-bit high byte and a low byte. For example, 189 is sent as 0, 189, and 257 is sent as 1, 1.
    ''' With ReadWrite False the OR adds nothing.
    ''' </summary>
    Private Sub SendAddress(ByVal Address10 As UShort, ByVal ReadWrite As Boolean)
        SPIOnOff(False)
        SPIOnOff(True)
        SPIout(CByte(((Address10 >> 8) And 3) Or (CInt(ReadWrite) And 1024)))
        SPIout(CByte(Address10 And 255))
    End Sub

    Friend Sub Send_Mixer_Gains()
        OutputParameterToAddress(DSPSIM.DSPform.D_S_P.Various(13), 189)
        OutputParameterToAddress(DSPSIM.DSPform.D_S_P.Various(14), 190)
    End Sub

    Friend Sub Send_Mixer_Gain_Left()
        OutputParameterToAddress(DSPSIM.DSPform.D_S_P.Various(13), 189)
    End Sub

    Friend Sub Send_Mixer_Gain_Right()
        OutputParameterToAddress(DSPSIM.DSPform.D_S_P.Various(14), 190)
    End Sub

    ''' <summary>
    ''' Clamping to ±1.999999 keeps the fixed-point value within 22 bits: 1.999999 × 1048576 rounds
    ''' to 2097151, the largest value whose bit 21 stays clear.
    ''' </summary>
    Friend Sub Send_Mixer_Gains(ByVal LeftGain As Double, ByVal RightGain As Double)
        If Math.Abs(LeftGain) > 1.999999 Then
            LeftGain = 1.999999 * Math.Sign(LeftGain)
        End If
        If Math.Abs(RightGain) > 1.999999 Then
            RightGain = 1.999999 * Math.Sign(RightGain)
        End If
        OutputParameterToAddress(LeftGain, 189)
        OutputParameterToAddress(RightGain, 190)
    End Sub

    ''' <summary>
    ''' Writes the five coefficients of a filter to five consecutive addresses starting at (number −
    ''' 1) × 5; filter 3 uses addresses 10–14. The coefficient order comes from Define.ABindexing.
    ''' Afterwards R1 is sent with bit 512 added, while SPIR1 itself is left unchanged.
    ''' </summary>
    Friend Sub Send_Filter(ByVal FilterNumber As Integer)
        If DSPSIM.CheckFilterNumber(FilterNumber) Then
            FilterNumber -= 1
            Dim BaseAddress As UShort = CUShort(FilterNumber * 5)
            Dim index As UShort
            For index = 0 To 4
                OutputParameterToAddress(DSPSIM.DSPform.Fbank.Coeff(FilterNumber, Define.ABindexing(index)), BaseAddress + index)
            Next
            OutR1(SPIR1 Or 512US)
        End If
    End Sub
#End Region

End Class
