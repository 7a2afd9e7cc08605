' Runs the filter design window of a DSP simulator: the user picks a filter slot and type, edits
' the design values or the raw biquad coefficients, then calculates, stores, sends, plots and
' loads filters, sets two lookup-table gains, and runs single commands or whole batch files.
' Nearly every event handler first tests the shared EnableEvents flag, so code that fills controls
' can switch that flag off and keep their change events from running the handlers. Filter data
' moves between the bank Fbank and the working block Fblock through CopyFiltersFromTo and
' TransferFromBlockToBank, and the display routines show the block in the text boxes. Closing the
' window only hides it, so its state lasts for the whole run.
Option Explicit On
Imports System.io
Partial Friend Class FilterDesign_c
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each control is declared WithEvents so that the Handles clauses below can attach to its
    ''' events.
    ''' </summary>
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlotOptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RMCOptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RMCControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToneControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendAll As System.Windows.Forms.Button
    Friend WithEvents SendFilter As System.Windows.Forms.Button
    Friend WithEvents DSP_Group As System.Windows.Forms.GroupBox
    Friend WithEvents DSP_Reset As System.Windows.Forms.Button
    Friend WithEvents VolumeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Optimize As System.Windows.Forms.Button
    Friend WithEvents SendRMC As System.Windows.Forms.Button
    Friend WithEvents LoadConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ' ***********************************************************************************************************
    ' DSP Simulator.Filter_Design.
    ' ***********************************************************************************************************
    ' -----------------------------------------------
    ' DSP filter parameters and flags
    ' -----------------------------------------------
    Friend Shared SIG As New CM_SIGNAL_MATHS_1.ArrayMaths       ' Signal math functions
    ''' <summary>
    ''' These Shared fields belong to the class, not to one window, so every instance and any other
    ''' code reading them through the class name see the same values.
    ''' </summary>
    Friend Shared Debug_Flag As Boolean = False
    Friend Shared VU_Meter_Level As Double = 0.0
    Friend Shared CalibrationFlag As Boolean = False
    Friend Shared CalibrationStopped As Boolean = True
    Friend Shared AutoCalibLoop As Boolean = False
    Friend Shared LastSound As UInt32 = 0
    Friend Shared IncrementFileName As Integer = 0  ' Directs log file to a preset name when set to 0
    Friend Shared IncrementFileTag As String = ""
    Friend Shared PortAddress As UInt16 = 888
    Private WithEvents Timer3 As System.Windows.Forms.Timer

    Private Sub Filter_Design_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Visible = False  ' Don't close - just hide 
        e.Cancel = True     ' since this part of the program runs even when when the form is invisible
    End Sub

    ' ************************************************************
    ' Filter Design Form load and initialization procedures
    ' ************************************************************
    Private Sub Filter_Design_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableEvents = False
        ' The lines below read SelectedFilterType, SelectedFilterNumber and Selected_Fs, which
        ' Local_Initialize set in the constructor.
        CMD_OK.Visible = True
        ' The spinner covers 1 to 56, but HelpUpDown_ValueChanged maps 1 to 55 and 56 to 2, so the
        ' pages shown are 2 to 55 and the arrows wrap at both ends.
        HelpUpDown.Visible = False
        HelpUpDown.Minimum = 1
        HelpUpDown.Maximum = 56

        ' Initialize Filter selector
        Ftype.SelectedIndex = SelectedFilterType
        ' The rate is shown in kHz, so a Selected_Fs of 48000 gives a title ending "Fs=48KHz".
        Me.Text = "(CM)Engineering GUI. Fs=" & CStr((Selected_Fs / 1000.0)) & "KHz"
        Fnumber.Value = SelectedFilterNumber
        ' FilterNames is zero-based while filter numbers start at 1, so filter 1 reads entry 0.
        FilterName.Text = FilterNames(SelectedFilterNumber - 1)
        Wav.PlaceMessage("Hello")

        DisplayFilterSpec(SelectedFilterNumber, Fbank, Fblock)

        SetCoefBoxes(SelectedFilterType)
        DisplayFilterType(SelectedFilterType)

        ' Events are still off here, so SelectPlot_SelectedItemChanged does not copy this index
        ' into Selected_Plot.
        SelectPlot.SelectedIndex = 0

        ' Zero dB matches the linear gain of 1 that Local_Initialize stored, because 10^(0/20) =
        ' 1.
        MainGain.Text = 0
        SubGain.Text = 0

        EnableEvents = True

    End Sub
    ''' <summary>
    ''' Sets the shared starting selection, flags and message targets that the Load handler then
    ''' reads. The FDPflags bits are tested elsewhere through FilterDesignFlags, for example
    ''' AutoStore, AutoSend, IncrementEnabled1, DisplayPlot and FORMAT_F_Z.
    ''' </summary>
    Private Sub Local_Initialize()
        ' Part of the general Form Initialize...
        FDPflags = &HFB
        RMCparameters.OptionsFlags = &H63FDD4
        LUTgain.MainLUT = 1
        LUTgain.SubLUT = 1

        SelectedFilterNumber = 1
        SelectedFilterType = 0
        SelectedFsIndex = 7
        Selected_Fs = MyFs
        Delimiter = ","
        ' Messages go to this form's MessageBoard through both panel references.
        MessagePanel = MessageBoard
        LastMessagePanel = MessageBoard
    End Sub
    ''' <summary>
    ''' One handler serves clicks and validation on all four design boxes. It does not check
    ''' EnableEvents and only acknowledges the control; it does not read the values.
    ''' </summary>
    Private Sub BoxFo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoxFo.Validated, BoostBox.Validated, BoxQ.Validated, BoxFo.Click, GainBox.Validated, GainBox.Click, BoostBox.Click, BoxQ.Click
        Aknowledge(sender)
    End Sub
    ''' <summary>
    ''' Moving the index loads that entry of the DSP main and sub tables into LUTgain and shows both
    ''' values in dB.
    ''' </summary>
    Private Sub LUTindex_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LUTindex.ValueChanged
        If Not EnableEvents Then Exit Sub
        DisplayLUTValues()
    End Sub
    ''' <summary>
    ''' Val reads only a leading number, so "3dB" gives 3 and text with no number gives 0 (a linear
    ''' gain of 1). Values are capped at +6 dB, with no lower limit: 6 dB gives about 1.995, and -20
    ''' dB gives 0.1.
    ''' </summary>
    Private Sub MainGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainGain.Validated, MainGain.Click
        Dim GainDB As Double

        If Not EnableEvents Then Exit Sub
        GainDB = Val(MainGain.Text)
        If GainDB > 6 Then GainDB = 6
        LUTgain.MainLUT = 10 ^ (GainDB / 20)
        Aknowledge(sender)
    End Sub

    ''' <summary>
    ''' Works the same way as MainGain_Click but sets the sub gain.
    ''' </summary>
    Private Sub SubGain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubGain.Validated, SubGain.Click
        Dim GainDB As Double

        If Not EnableEvents Then Exit Sub
        GainDB = Val(SubGain.Text)
        If GainDB > 6 Then GainDB = 6
        LUTgain.SubLUT = 10 ^ (GainDB / 20)
        Aknowledge(sender)
    End Sub

    ''' <summary>
    ''' Coefficients typed by hand are used only when the filter type is Biquad. Aknowledge runs
    ''' only if GetCoefficientsFromBoxes reports success in filling Fblock.
    ''' </summary>
    Private Sub CoefB0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoefB0.Click, CoefB0.Validated
        If Not EnableEvents Or Not SelectedFilterType = FilterType.Biquad Then Exit Sub
        If GetCoefficientsFromBoxes(Fblock) Then Aknowledge(sender)
    End Sub
    Private Sub CoefB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoefB1.Validated, CoefB1.Click
        If Not EnableEvents Or Not SelectedFilterType = FilterType.Biquad Then Exit Sub
        If GetCoefficientsFromBoxes(Fblock) Then Aknowledge(sender)
    End Sub
    Private Sub CoefB2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoefB2.Click, CoefB2.Validated
        If Not EnableEvents Or Not SelectedFilterType = FilterType.Biquad Then Exit Sub
        If GetCoefficientsFromBoxes(Fblock) Then Aknowledge(sender)
    End Sub
    Private Sub CoefA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoefA1.Click, CoefA1.Validated
        If Not EnableEvents Or Not SelectedFilterType = FilterType.Biquad Then Exit Sub
        If GetCoefficientsFromBoxes(Fblock) Then Aknowledge(sender)
    End Sub
    Private Sub CoefA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoefA2.Click, CoefA2.Validated
        If Not EnableEvents Or Not SelectedFilterType = FilterType.Biquad Then Exit Sub
        If GetCoefficientsFromBoxes(Fblock) Then Aknowledge(sender)
    End Sub

    Private Sub MenuSave1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSave1.Click
        If Not EnableEvents Then Exit Sub
        SaveCoefficients()
    End Sub
    ''' <summary>
    ''' Loads with the flag True and, unlike MenuLoad_Click, does not recalculate the tone control
    ''' filters afterwards.
    ''' </summary>
    Private Sub LoadConfigurationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadConfigurationToolStripMenuItem.Click
        If Not EnableEvents Then Exit Sub
        DSP_LoadFromFile(True)
    End Sub

    Private Sub MenuLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuLoad.Click
        If Not EnableEvents Then Exit Sub

        ' The tone control filters and EQ displays are refreshed only when the load returns 0.
        If DSP_LoadFromFile(False) = 0 Then
            MyTC.Calculate_TC_Filters(TC1)
            MyTC.UpDate_EQ_Displays(TC1, SUB1, HiPass1)
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected bank entry again through Fbank and Fblock, so unstored edits in the boxes
    ''' are replaced.
    ''' </summary>
    Private Sub DisplaySpec_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisplaySpec.Click
        If Not EnableEvents Then Exit Sub
        MessageBoardClear()
        DisplayFilterSpec(SelectedFilterNumber)
    End Sub

    Private Sub Store_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Store.Click
        If Not EnableEvents Then Exit Sub
        MessageBoardClear()
        Store_Filter()
    End Sub
    ''' <summary>
    ''' The filter number is saved before the selector moves, because changing Fnumber runs
    ''' Fnumber_ValueChanged, which changes SelectedFilterNumber. The filter is still sent from the
    ''' slot that was stored. Example: storing 22 moves the selector to 1 but sends filter 22.
    ''' </summary>
    Private Sub Store_Filter()

        Dim StoredFilter As Integer = SelectedFilterNumber
        TransferFromBlockToBank(StoredFilter)

        ' Increment filter number
        If CBool(FDPflags And FilterDesignFlags.IncrementEnabled1) Then
            ' Slots run from 1 to 22 and wrap back to 1 after the last one.
            If Fnumber.Value < 22 Then
                Fnumber.Value += 1
            Else
                Fnumber.Value = 1
            End If
        End If

        ' Transfer calculated filter coefficients to DSP
        If CBool(FDPflags And FilterDesignFlags.AutoSend) Then
            Send_Filter(StoredFilter)
        End If
    End Sub
    ''' <summary>
    ''' Steps run in this order: calculate, then store if AutoStore is set, then plot if DisplayPlot
    ''' is set. This plot always uses path 0, not the one chosen in SelectPlot.
    ''' </summary>
    Private Sub CalcButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalcButton.Click
        If Not EnableEvents Then Exit Sub

        MessageBoardClear()
        CalculateCoefficients()
        If CBool(FDPflags And FilterDesignFlags.AutoStore) Then Store_Filter()
        If CBool(FDPflags And FilterDesignFlags.DisplayPlot) Then Plot_Path(0)

    End Sub

    Private Sub Ftype_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ftype.SelectedItemChanged
        If Not EnableEvents Then Exit Sub
        Ftype_Click_Action()
    End Sub
    ''' <summary>
    ''' Reads the new type, enables the design boxes that type uses and sets up the coefficient
    ''' boxes for it.
    ''' </summary>
    Private Sub Ftype_Click_Action()
        SelectedFilterType = Ftype.SelectedIndex
        DisplayFilterType(SelectedFilterType)
        SetCoefBoxes(SelectedFilterType)
    End Sub

    Private Sub CMD_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_OK.Click
        ' While help is shown, MessageBoard holds help text, so OK is blocked and that text is not
        ' run as a command.
        If Not EnableEvents OrElse HelpIsOn Then Exit Sub
        Dim Color As System.Drawing.Color = Drawing.Color.LightGreen
        Dim Title As String = "OK"
        DSPform.WorkButton(sender, Color, Title)
        ' Runs the MessageBoard text in mode 1, while ExecuteBatch uses mode 2. The command is
        ' placed between two identical WorkButton calls on the OK button.
        ExecuteCommand(MessageBoard.Text, 1)
        DSPform.WorkButton(sender, Color, Title)
    End Sub

    Private Sub MessageBoard_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageBoard.DoubleClick
        MessageBoard.Clear()
    End Sub
    Private Sub Fnumber_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fnumber.ValueChanged
        If Not EnableEvents Then Exit Sub
        SelectedFilterNumber = Fnumber.Value
        FilterName.Text = FilterNames(SelectedFilterNumber - 1)
    End Sub

    ''' <summary>
    ''' The spinner keeps its last value, so no help page appears until an arrow is pressed.
    ''' </summary>
    Private Sub OnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnToolStripMenuItem.Click
        HelpIsOn = True
        CMD_OK.Visible = False
        HelpUpDown.Visible = True
        MessageBoard.Text() = "Use the arrows to scroll Help"
    End Sub

    Private Sub OffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem.Click
        HelpIsOn = False
        CMD_OK.Visible = True
        HelpUpDown.Visible = False
    End Sub
    ''' <summary>
    ''' Example: at page 55, pressing up gives 56, which is set to 2. Setting Value starts this
    ''' handler again with 2, which is in range, so page 2 shows. CommandStrings and CommandHelp are
    ''' read only at indices 2 to 55.
    ''' </summary>
    Private Sub HelpUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpUpDown.ValueChanged
        Dim HelpIndx As Integer
        If Not EnableEvents Then Exit Sub
        HelpIndx = HelpUpDown.Value
        If HelpIndx = 1 Then HelpIndx = 55
        If HelpIndx = 56 Then HelpIndx = 2
        HelpUpDown.Value = HelpIndx
        MessageBoard.Text() = CommandStrings(HelpIndx) & CommandHelp(HelpIndx)
    End Sub
    ' --------------------------------------------------------------------------------------
    ' Plot selected filters
    ' --------------------------------------------------------------------------------------
    Private Sub PlotButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlotButton.Click
        If Not EnableEvents Then Exit Sub
        MessageBoardClear()
        Plot_Path(Selected_Plot)
    End Sub
    Private Sub SelectPlot_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectPlot.SelectedItemChanged
        If Not EnableEvents Then Exit Sub
        Selected_Plot = SelectPlot.SelectedIndex
    End Sub

    ' --------------------------------------------------------------------------------------
    ' Display Filter Coefficients
    ' If the FORMAT_F_Z flag is set, the numbers are displayed in DSP hexadecimal format (Hex).
    ' Else they are displayed in decimal format.
    ' --------------------------------------------------------------------------------------
    Private Sub DisplayFilterCoefficients(ByVal Coeff() As Double, ByVal ScaleFactor As Double)
        ' Coeff holds A1, A2, B0, B1 and B2 at indices 0 to 4. The Text boxes show them in decimal
        ' E format, or in six-digit hex when FORMAT_F_Z is set.
        If Not EnableEvents Then Exit Sub
        Dim ScaleValue As Integer
        Dim SaveFDPflags As UInteger

        If Not CBool(FDPflags And FilterDesignFlags.FORMAT_F_Z) Then
            CoefA1.Text = MyFormat(Coeff(0), "E")
            CoefA2.Text = MyFormat(Coeff(1), "E")
            CoefB0.Text = MyFormat(Coeff(2), "E")
            CoefB1.Text = MyFormat(Coeff(3), "E")
            CoefB2.Text = MyFormat(Coeff(4), "E")
        Else
            CoefA1.Text = To6Hex(Coeff(0), "") & " Hex"
            CoefA2.Text = To6Hex(Coeff(1), "") & " Hex"
            CoefB0.Text = To6Hex(Coeff(2), "") & " Hex"
            CoefB1.Text = To6Hex(Coeff(3), "") & " Hex"
            CoefB2.Text = To6Hex(Coeff(4), "") & " Hex"
        End If
        ' The scale is rounded to three decimals: 1.23456 becomes 1234.56, then 1235, then 1.235.
        ' CType rounds halves to the even number. A product above Integer.MaxValue raises an
        ' overflow.
        ScaleValue = CType((ScaleFactor * 1000), Integer)
        ScaleBox.Text = MyFormat(ScaleValue / 1000.0)

        ' Check Coefficients to see if they are within normal bounds
        ' limited by calculation formats: <3.0 and  >-3.0
        SaveFDPflags = FDPflags
        FDPflags = FDPflags Or FilterDesignFlags.FORMAT_Z_STUFF
        If CheckCoeffs(Coeff) = False Then
            ' Pink marks a set that failed CheckCoeffs; white clears the mark.
            SetCoefsToColor(Color.Pink)
        Else
            SetCoefsToColor(Color.White)
        End If
        FDPflags = SaveFDPflags
    End Sub
    Private Sub DisplayAllFilterCoefficients()
        ' This is the same as the parameterless DisplayFilterCoefficients below; both show the
        ' working block Fblock.
        DisplayFilterCoefficients(Fblock.Coeff, Fblock.Scale)
    End Sub

    Private Sub DisplayFilterCoefficients()
        DisplayFilterCoefficients(Fblock.Coeff, Fblock.Scale)
    End Sub

    ' ------------------------------------------------------------------------------------
    ' Display Filter type options
    ' ------------------------------------------------------------------------------------
    Private Sub DisplayFilterType(ByVal Filter_Type As Integer)

        ' All four design boxes are first disabled and their labels blanked, then only those the
        ' type uses are enabled. Any type not listed, such as Biquad, leaves all four disabled.
        BoxFo.Enabled = False
        BoxQ.Enabled = False
        BoostBox.Enabled = False
        GainBox.Enabled = False

        Label_Fo.Text = "[    ]"
        Label_Q.Text = "[    ]"
        Label_Boost.Text = "[    ]"
        Label_G.Text = "[    ]"

        Select Case Filter_Type

            Case FilterType.PreAmpGain
                GainBox.Enabled = True
                Label_G.Text = "Gain db"

            Case FilterType.ShelfHi, FilterType.ShelfLo
                BoxFo.Enabled = True
                BoxQ.Enabled = True
                BoostBox.Enabled = True
                GainBox.Enabled = True

                Label_Fo.Text = "Fo Hz"
                Label_Q.Text = "Q"
                Label_Boost.Text = "Boost db"
                Label_G.Text = "Gain db"

            Case FilterType.LowPass, FilterType.HighPass, FilterType.LowPassLx, FilterType.HighPassLx
                BoxFo.Enabled = True
                BoxQ.Enabled = True
                GainBox.Enabled = True

                Label_Fo.Text = "Fo Hz"
                Label_Q.Text = "Q"
                Label_G.Text = "Gain db"
        End Select
    End Sub

    ' ---------------------------------------------------------------------------------
    ' Display a specific filter
    ' ---------------------------------------------------------------------------------
    Private Sub DisplayFilter(ByVal FilterNumber As Integer, ByRef FilterBank As FilterData_t, ByRef FilterBlock As FilterBlock_t)
        ' Like DisplayFilterSpec, but it updates only the coefficient boxes, not the design boxes.
        If Not EnableEvents Then Exit Sub
        CopyFiltersFromTo(FilterNumber, FilterBank, FilterBlock)
        DisplayFilterCoefficients(FilterBlock.Coeff, FilterBlock.Scale)
    End Sub
    ''' <summary>
    ''' FilterBank and FilterBlock are passed ByRef, so what CopyFiltersFromTo writes into the block
    ''' reaches the caller's variable, which is usually Fblock.
    ''' </summary>
    Friend Sub DisplayFilterSpec(ByVal FilterNumber As Integer, ByRef FilterBank As FilterData_t, ByRef FilterBlock As FilterBlock_t)
        If Not EnableEvents Then Exit Sub
        CopyFiltersFromTo(FilterNumber, FilterBank, FilterBlock)
        DisplayFilterBlock(FilterBlock)
        DisplayFilterCoefficients(FilterBlock.Coeff, FilterBlock.Scale)
    End Sub
    Friend Sub DisplayFilterSpec(ByVal FilterNumber As Integer)
        DisplayFilterSpec(FilterNumber, Fbank, Fblock)
    End Sub
    Private Sub DisplayFilterBlock(ByRef FilterBlock As FilterBlock_t)
        ' With events on, this assignment runs Ftype_SelectedItemChanged, which reads the new
        ' index and sets up the boxes again before the lines below run.
        Ftype.SelectedIndex = FilterBlock.Spec.Type
        SelectedFilterType = FilterBlock.Spec.Type
        ' Numbers are put into Text by implicit conversion, so they appear in the current
        ' culture's default format.
        BoxFo.Text = FilterBlock.Spec.Fo
        BoxQ.Text = FilterBlock.Spec.Q
        BoostBox.Text = FilterBlock.Spec.Boost
        GainBox.Text = FilterBlock.Spec.Gain
        SelectedFsIndex = FilterBlock.Spec.FsIndex
        DisplayFilterType(FilterBlock.Spec.Type)
    End Sub
    Private Sub DisplayFilterBlock()
        DisplayFilterBlock(Fblock)
    End Sub
    ''' <summary>
    ''' Shows the selected bank entry again, then reloads the two LUT gains at the current LUTindex.
    ''' </summary>
    Friend Sub RefreshGUI()
        DisplayFilterSpec(SelectedFilterNumber)
        DisplayLUTValues()
    End Sub
    Private Sub DisplayLUTValues()

        ' Values loaded from the tables are not held to the +6 dB cap that MainGain_Click applies.
        ' Setting Text does not raise Click or Validated, so the gain is not converted a second
        ' time.
        LUTgain.MainLUT = D_S_P.MainLUT(LUTindex.Value)
        MainGain.Text = SIG.LinearToDB(LUTgain.MainLUT)
        LUTgain.SubLUT = D_S_P.SubLUT(LUTindex.Value)
        SubGain.Text = SIG.LinearToDB(LUTgain.SubLUT)

    End Sub

    Friend Function LoadBatchFile() As Integer
        Dim Dialog1 As New OpenFileDialog
        Dim BatchFile As String = ""
        ' With no earlier file, the dialog starts in the work directory. Otherwise it starts in
        ' the folder of the last file, up to and including the last backslash: "C:\data\run.txt"
        ' gives "C:\data\".
        If LastParametersFile = "" Then
            Dialog1.InitialDirectory = Wav.WorkDirectory
        Else
            Dialog1.InitialDirectory = Mid(LastParametersFile, 1, InStrRev(LastParametersFile, "\"))
        End If

        Dialog1.Filter = "Command files (*.txt)|*.txt"          ' Filter to displayed supported formats
        Dialog1.FileName = LastParametersFile
        Dialog1.FilterIndex = 1
        Dialog1.RestoreDirectory = True
        Dialog1.Title = "Load Command File"

        If Dialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            BatchFile = Dialog1.FileName
        Else
            ' Cancel leaves an empty name, which ExecuteBatch turns into a result of 0 without
            ' opening anything.
            BatchFile = ""
        End If

        Dialog1.Dispose()
        Dim Result1 As Integer = LoadFile(BatchFile)
        ' The caller receives the batch status, not the LoadFile result.
        Dim Result2 As Integer = ExecuteBatch(BatchFile)
        Return Result2

    End Function

    ''' <summary>
    ''' Returns 1 when an [END] line is reached, -1 if any exception escapes the reading, and 0 for
    ''' a name one character long or shorter. When a file ends without [END], the last pass reads
    ''' Nothing, both InStr calls give 0, and the result is 0.
    ''' </summary>
    Friend Function ExecuteBatch(ByVal FileName As String) As Integer
        Dim Line As String = ""
        Dim OK As Boolean
        Dim CommandOK As Boolean
        Dim Status As Integer
        Dim TraceFile As Integer
        Dim Trace As Boolean
        Dim RecordNo As Integer
        OK = False
        Trace = False
        CommandOK = False

        If FileName.Length > 1 Then
            Try
                Using SR As New StreamReader(FileName)
                    Do
                        Line = SR.ReadLine()

                        ' Find end of file
                        If InStr(1, Line, "[END]", CompareMethod.Text) > 0 Then
                            Status = 1
                            Exit Do
                        End If
                        ' Remove anything past ";"
                        Status = InStr(1, Line, ";", CompareMethod.Text)
                        If Status > 0 Then
                            Line = Mid(Line, 1, Status - 1)
                        End If

                        ' Lines before the [BATCH] header are skipped, and the header line itself
                        ' is never run. [TRACE] is noticed only on that same line and before any
                        ' ";".
                        If Not OK Then
                            If InStr(1, Line, "[BATCH]", CompareMethod.Text) > 0 Then
                                OK = True                           ' Set the flag OK to parse commands
                                If InStr(1, Line, "[TRACE]", CompareMethod.Text) > 0 Then
                                    Try
                                        TraceFile = FreeFile()      ' See if Freefile is available
                                        If TraceFile > 0 Then       ' and open trace file
                                            ' The file name is joined straight onto WorkDirectory
                                            ' with no separator added between them.
                                            FileOpen(TraceFile, Wav.WorkDirectory & "BATCH_TRACE.TXT", OpenMode.Output)
                                            PrintLine(TraceFile, "Batch file:     " & FileName)
                                            PrintLine(TraceFile, "Date: " & DateString & ". Time: " & TimeString)
                                            PrintLine(TraceFile, " ")
                                            Trace = True
                                            RecordNo = 1
                                        End If
                                    Catch ex1 As Exception
                                        Trace = False
                                    End Try
                                End If
                            End If
                        Else        ' Parse commands from BATCH file
                            ' Empty lines, one-character lines and the Nothing read at end of file
                            ' are skipped.
                            If Line IsNot Nothing AndAlso Line.Length > 1 Then
                                CommandOK = ExecuteCommand(Line, 2)        ' Mute error reports from batch run
                                If Trace Then
                                    Try
                                        ' RecordNo counts commands that were run, not lines of the
                                        ' file, so comments and blank lines do not move it
                                        ' forward.
                                        PrintLine(TraceFile, "Line " & RecordNo & ":" & Line & " ; " & CommandOK)
                                        RecordNo += 1
                                    Catch ex0 As Exception           ' Write error: disable execution trace
                                        Trace = False
                                        FileClose(TraceFile)
                                    End Try
                                End If
                            End If
                        End If

                    Loop Until Line Is Nothing
                    ' Reached both when the file runs out and when [END] exits the loop, so the
                    ' trace file is closed in either case.
                    If Trace Then
                        PrintLine(TraceFile, "**** End of Batch Processing ****")
                        FileClose(TraceFile)
                    End If
                    SR.Close()
                End Using
            Catch ex As Exception
                Status = -1
            End Try
        Else
            Status = 0
        End If
        Return Status
    End Function

End Class
