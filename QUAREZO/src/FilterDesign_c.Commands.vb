' Turns one text command into an action on the filter-design form, its measurement panel, the DSP
' settings or the two working signal arrays, Tarray and Farray. ExecuteCommand finds the first
' command string that occurs anywhere in the input, then dispatches on its index, reading options
' such as " PLOT" or "GAIN=" from the same text. Most branches report back through CommandMessage
' with the caller's Sender; when Sender is 1, some branches also give on-screen feedback. The
' smaller routines below it handle volumes, path gains, polarity, plotting, dB-to-linear gain
' conversion and number formatting. State shared across calls includes FDPflags, the D_S_P gain
' arrays, Wav's arrays and the Timer3Ellapsed flag.
Option Compare Text
Imports System.Math
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports CM_SIGNAL_MATHS_1.ArrayMaths.ErrorCodes_t
Imports System.ComponentModel

Imports QUAREZO.RMC_c
Imports CM_SIGNAL_MATHS_1
Imports QUAREZO.DECLARE_RMC
Imports DORRODEX

Partial Friend Class FilterDesign_c
    Inherits System.Windows.Forms.Form
    ''=========================================

    '*******************************************************
    Friend Function ExecuteCommand(ByVal UserCommand As String, ByVal Sender As Integer) As Boolean
        '*******************************************************
        Dim temp As Double
        ' i is reused for the command index, parsed values and string positions. SampleNumber
        ' holds the FFT average count and Start holds text positions or peak indices.
        Dim i, SampleNumber, Start As Integer
        ' Holds the peak found by the reference correlation. A Count of 0 or less is treated as a
        ' failed correlation.
        Dim SignaturePeak As Define.ValueIndex_t
        Dim Correlation As SignalArray_t

        For i = 0 To Com.END_OF_COMMANDS - 1
            ' With Option Compare Text, InStr ignores case. It matches substrings, so the first
            ' entry in CommandStrings that appears anywhere in the input wins, and the order of
            ' that table decides which command is chosen.
            If InStr(UserCommand, CommandStrings(i)) > 0 Then Exit For
        Next

        ' The loop leaves i at END_OF_COMMANDS only when no command string matched.
        If i = Com.END_OF_COMMANDS Then
            ' Sender 1 is the only value that gets the help hint in the message panel; other
            ' senders just get False.
            If Sender = 1 Then
                DSPSIM.DSPform.MessagePanel.Text = "Press [Help On] to get help on Commands"
            End If
            Return False
        End If

        ' Branches that end without a Return give back whatever ExecuteCommand last held, which is
        ' False unless that branch assigned it.
        Select Case i

            Case Com.TERMINATE
                ' Hides the form instead of closing it, so SHOW or FILTER PANEL can make it
                ' visible again.
                ExecuteCommand = CommandMessage("", Sender)
                Me.Visible = False
                Exit Function

            Case Com.CLEAR
                ' " ARRAYS" resets every array, the RMC messages and the graph. Otherwise TARRAY
                ' and FARRAY are tested separately, so one command can clear both, and the message
                ' is sent even when neither matched.
                If InStr(UserCommand, " ARRAYS") > 0 Then
                    MyRMC.ClearAllArrays()
                    MyRMC.RMCmessages.Clear()
                    MyRMC.ClearRMCGraph(-1)
                    Return CommandMessage("All arrays Cleared", Sender)
                Else
                    If InStr(UserCommand, " TARRAY") > 0 Then MyRMC.Clear_Array(Wav.Tarray)
                    If InStr(UserCommand, " FARRAY") > 0 Then MyRMC.Clear_Array(Wav.Farray)

                    Return CommandMessage("Array cleared", Sender)
                End If
            Case Com.LPT_PORT
                If InStr(UserCommand, " DEFAULT") > 0 Then
                    PortAddress = &H378
                Else
                    ' A parsed value of zero or less leaves the current PortAddress unchanged. The
                    ' result is shown in hex.
                    i = Get_Value(UserCommand, "PORT", True)
                    If i > 0 Then PortAddress = i
                End If

                Return CommandMessage("LPT Port = " & Hex(PortAddress), Sender)

            Case Com.CALC_AND_PLOT
                Return Get_Yes_No(UserCommand, FilterDesignFlags.DisplayPlot, Sender)
            Case Com.STORE_AND_SEND
                ExecuteCommand = Get_Yes_No(UserCommand, FilterDesignFlags.AutoSend, Sender)
                ' FDPflags is read after Get_Yes_No, so the button caption follows the flag's
                ' value after the call.
                If (FDPflags And FilterDesignFlags.AutoSend) Then
                    Store.Text = "Store/DSP"
                Else
                    Store.Text = "Store"
                End If

            Case Com.CALC_AND_STORE
                ExecuteCommand = Get_Yes_No(UserCommand, FilterDesignFlags.AutoStore, Sender)
                SetCalcAndStoreButton()
            Case Com.AUTOFILE
                i = 1
                ' Zero turns automatic saving off. Any other value is the starting number placed
                ' in the reported file name.
                IncrementFileName = CInt(Get_Value(UserCommand, "AUTOFILE"))
                If IncrementFileName = 0 Then
                    Return CommandMessage("Auto save is Off", Sender)
                Else
                    Return CommandMessage("Auto save starts with file: FileName_" & IncrementFileName & ".wav", Sender)
                End If
            Case Com.SCALE_AND_STORE
                ' Uses the raw bit &H400 rather than a named flag. Its state after the call picks
                ' the ScaleFilter caption, and "&&" shows a literal ampersand on the button.
                ExecuteCommand = Get_Yes_No(UserCommand, &H400UI, Sender)
                If FDPflags And &H400UI Then
                    ScaleFilter.Text = "Scale && Store"
                Else
                    ScaleFilter.Text = "Scale"
                End If

            Case Com.AUTO_INCREAMENT
                Return Get_Yes_No(UserCommand, FilterDesignFlags.IncrementEnabled1, Sender)

            Case Com.FILE_TEXT
                Return Get_Yes_No(UserCommand, &H1UI, Sender)

            Case Com.FILE_HEX
                ExecuteCommand = Get_Yes_No(UserCommand, &H2UI, Sender)
                If FDPflags And &H2UI Then
                    ' The delimiter is read only while the &H2 flag is set. It is the single
                    ' character right after " DELIMITER=", which is 11 characters long, so in "...
                    ' DELIMITER=;" it is ";". When the option is missing, the delimiter becomes an
                    ' empty string.
                    i = InStr(UserCommand, " DELIMITER=")
                    If i > 0 Then
                        Delimiter = Mid(UserCommand, i + 11, 1)
                    Else
                        Delimiter = ""
                    End If
                End If
            Case Com.SAVE

                ' When SaveCoefficients fails, the branch falls through and the command returns
                ' False.
                If SaveCoefficients() Then Return CommandMessage("", Sender)
            Case Com.RMC
                ' Sub-options are tested in this order: OPTIONS (with OFF to hide), then PANEL,
                ' then START. A RMC command with none of them returns False.
                If InStr(UserCommand, " OPTIONS") > 0 Then
                    If InStr(UserCommand, " OFF") > 0 Then
                        HideRCMoptions()
                    Else
                        ShowRCMoptions()
                    End If
                    Return CommandMessage("", Sender)
                Else
                    If InStr(UserCommand, " PANEL") > 0 Then
                        ShowRMCPanel()
                        Return CommandMessage("", Sender)
                    Else
                        If InStr(UserCommand, " START") > 0 Then
                            ' START sets every filter flat and then redraws the spec of the filter
                            ' currently selected.
                            FlatAllFilters()
                            DisplayFilterSpec(SelectedFilterNumber)
                            Return CommandMessage("", Sender)
                        Else
                            Return False
                        End If
                    End If
                End If

            Case Com.CALIBRATE
                ' The panel is widened by the calibration group's width plus 2 while the procedure
                ' runs. The saved width in i is then restored.
                i = MyRMC.Width
                MyRMC.Width += MyRMC.CalibGroup.Width + 2

                If InStr(UserCommand, " AUTO") > 0 Then
                    MyRMC.Calibrate_Procedure(True)
                Else
                    MyRMC.Calibrate_Procedure(False)
                End If
                MyRMC.Width = i

                Return CommandMessage("", Sender)

            Case Com.RESET
                ' Set first so RESET reports success whichever sub-branch runs.
                ExecuteCommand = True
                If InStr(UserCommand, " FILTERS") > 0 Then
                    ' Flattens the current bank, sends every filter to the device, and then
                    ' refreshes the display for the same bank and block.
                    FlatAllFilters(Fbank)
                    Send_All_Filters()
                    DisplayFilterSpec(SelectedFilterNumber, Fbank, Fblock)
                    If Sender = 1 Then
                        Wav.PlaceMessage("All Filters set to [Flat]")

                        AknowledgeCommand(PlotPoints, Color.LightPink)
                    End If
                Else
                    ' The DSP is reset and then initialised again with argument 1.
                    ResetDSP()
                    InitDSPDevice(1)
                    If Sender = 1 Then
                        Wav.PlaceMessage("All DSP parameters are reset to default values")
                        AknowledgeCommand(PlotPoints, Color.LightPink)
                    End If
                End If

            Case Com.SETTINGS 'Filing System
                ' " FLAGS=" is 7 characters long. The rest of the text is read as hex by Val with
                ' an "&H" prefix, so "FLAGS=1F" gives 31. Only the low byte is kept, and it
                ' replaces the low 8 bits of FDPflags while the higher bits stay as they were.
                If InStr(UserCommand, " FLAGS=") > 0 Then
                    i = InStr(UserCommand, " FLAGS=")
                    UserCommand = Mid(UserCommand, i + 7)
                    i = Val("&H" & UserCommand)
                    i = i And &HFF
                    FDPflags = FDPflags And (Not CUInt(&HFF))
                    FDPflags = FDPflags Or i

                    Return CommandMessage("", Sender)
                End If
                i = InStr(UserCommand, " FOLDER=")

                If i > 0 Then
                    ' " FOLDER=" is 8 characters long, and everything after it is passed as the
                    ' folder. A SETTINGS command with neither option returns False.
                    If Wav.SetUpFilingSystem(Mid(UserCommand, i + 8)) Then Return CommandMessage("", Sender)
                    Exit Function
                End If

            Case Com.REFRESH

                RefreshGUI()
                If (Sender = 1) Then
                    Wav.PlaceMessage("All GUI displays are refreshed")
                    AknowledgeCommand(PlotPoints, Color.LightPink)
                End If
                Return CommandMessage("", Sender)

            Case Com.DAC
                Return Get_Yes_No(UserCommand, &H4UI, Sender)
            Case Com.MAIN_COMP_GAIN 'MAIN GAIN
                temp = Get_Value(UserCommand, "GAIN")
                ' The LUT stores the linear factor, but the text box shows the dB value as typed,
                ' before clamping. For example, GAIN=10 shows 10 but stores about 1.995, the value
                ' for +6 dB.
                LUTgain.MainLUT = CheckGainDB(temp)
                MainGain.Text = temp
                Return CommandMessage("", Sender)

            Case Com.SUB_COMP_GAIN 'SUB GAIN
                temp = Get_Value(UserCommand, "GAIN")
                LUTgain.SubLUT = CheckGainDB(temp)
                SubGain.Text = temp
                Return CommandMessage("", Sender)

            Case Com.VOLUMES 'DSP Volume (-120dB..+6dB)
                Return CommandVolumes(UserCommand, Sender)

            Case Com.PATH_GAINS 'DSP Internal Gains (-120dB..+6dB)
                Return CommandPathGains(UserCommand, Sender)

            Case Com.POLARITY
                Return CommandPolarity(UserCommand, Sender)

            Case Com.PLOT
                If InStr(UserCommand, " OPTIONS") > 0 Then
                    If InStr(UserCommand, " OFF") > 0 Then
                        HidePlotOptionsPanel()
                    Else

                        DisplayPlotOptionsPanel()
                    End If
                    Return CommandMessage("", Sender)
                Else

                    Return CommandPlot(UserCommand, Sender)
                End If

            Case Com.DISPLAY
                ' HEX sets the FORMAT_F_Z bit and DECIMAL clears it; both redraw every
                ' coefficient. With neither word the command returns False.
                If InStr(UserCommand, "HEX") > 0 Then
                    FDPflags = FDPflags Or FilterDesignFlags.FORMAT_F_Z
                    DisplayAllFilterCoefficients()
                    Return CommandMessage("", Sender)
                ElseIf InStr(UserCommand, "DECIMAL") > 0 Then
                    FDPflags = FDPflags And (Not FilterDesignFlags.FORMAT_F_Z)
                    DisplayAllFilterCoefficients()
                    Return CommandMessage("", Sender)
                End If

            Case Com.TONE

                If InStr(UserCommand, " OFF") > 0 Then
                    HideToneControl()
                    Return CommandMessage("", Sender)
                Else
                    DisplayToneControl()
                    Return CommandMessage("", Sender)
                End If

            Case Com.LOAD ' LOAD pathname or/and filename
                ' " TARRAY " and " FARRAY " are each 8 characters long, and "LOAD " is 5. The file
                ' name is everything after the matched token. The array forms report success only
                ' when LoadArrayFromText returns a positive value.
                i = InStr(UserCommand, " TARRAY ")
                If i > 0 Then
                    If Wav.LoadArrayFromText(Wav.Tarray, Mid(UserCommand, i + 8), True) > 0 Then Return CommandMessage("Tarray loaded", Sender)
                    Exit Function
                ElseIf i = 0 Then
                    i = InStr(UserCommand, " FARRAY ")
                    If i > 0 Then
                        If Wav.LoadArrayFromText(Wav.Farray, Mid(UserCommand, i + 8), True) > 0 Then Return CommandMessage("Farray loaded", Sender)
                        Exit Function
                    End If
                    i = InStr(UserCommand, "LOAD ")
                    If i > 0 Then
                        ' Read_DSP_Parameters returns 0 on success. Any other result sends an
                        ' error message and returns False.
                        If Read_DSP_Parameters(Mid(UserCommand, i + 5)) = 0 Then
                            Return CommandMessage("File Read OK", Sender)
                        Else
                            CommandMessage("Error reading file", Sender)
                        End If
                        Exit Function
                    End If
                    ' Reached only when the text holds no "LOAD " followed by a space, for example
                    ' a bare "LOAD". The message is sent but the result stays False.
                    CommandMessage("File not found", Sender)
                End If

            Case Com.FLAT To Com.SHELVING
                ' Commands FLAT to SHELVING map to filter kinds 0 to 6, in the order of their
                ' command strings.
                ExecuteCommand = GetFilterDataFromLine(UserCommand, i - Com.FLAT, Sender)
                ' When parsing fails, control falls out of the Select and the command returns
                ' False. On success, " PLOT" in the text also draws path 0.
                If ExecuteCommand Then
                    If InStr(UserCommand, "PLOT") > 0 Then

                        Plot_Path(0)
                    End If

                    Exit Function
                End If

            Case Com.SHOW

                ExecuteCommand = CommandMessage("", Sender)
                If Me.Visible = False Then
                    Me.Visible = True
                End If

            Case Com.FILTER
                ' Without " PANEL" the FILTER command does nothing and returns False.
                If InStr(UserCommand, " PANEL") > 0 Then
                    If InStr(UserCommand, " OFF") > 0 Then
                        ExecuteCommand = CommandMessage("", Sender)
                        Me.Visible = False
                    Else

                        ExecuteCommand = CommandMessage("", Sender)
                        If Me.Visible = False Then
                            Me.Visible = True
                        End If
                    End If
                End If

            Case Com.VERSION
                ' Uses sender 1 here, not the caller's Sender.
                Return CommandMessage("Rev 19A. June/29/2009", 1)


            Case Com.BALANCE ' GetBalance
                Wav.PlaceMessage(". In progress ", True)
                If InStr(UserCommand, " ALL") > 0 Then
                    Wav.GetBalance(True)
                Else
                    Wav.GetBalance(False)
                End If

                ' The three balance values come from DSPSIM.RMCparameters after GetBalance has
                ' run, and each is formatted with MyFormat.
                Wav.PlaceMessage(" Left= " & MyFormat(DSPSIM.RMCparameters.Balance_Left) & "db. Right= " & MyFormat(DSPSIM.RMCparameters.Balance_Right) & "db. Sub =" & MyFormat(DSPSIM.RMCparameters.Balance_Sub) & "db")


                Return CommandMessage("", Sender)
            Case Com.LINEARITY 'LINEARITY, defaults to 3 if not given
                temp = Get_Value(UserCommand, "LINEARITY")
                If temp = 0 Then temp = 3
                ' A negative Count is an error code that is turned into text by GetRMCerrorString.
                ' Otherwise the linearity is read from RMCparameters.
                i = Wav.Linearity_Test(temp).Count
                If i < 0 Then
                    Wav.PlaceMessage(". Error: " & MyRMC.GetRMCerrorString(i), True)
                Else
                    Wav.PlaceMessage(". Linearity=" & MyFormat(DSPSIM.RMCparameters.MeasuredLinearity) & "db", True)
                End If
                Return CommandMessage("", Sender)

            Case Com.SHIFT
                ' The shift amount comes from the text after "SHIFT" and is applied to Tarray
                ' before it is replotted.
                i = (Get_Value(UserCommand, "SHIFT"))
                Wav.ShiftSignalArray(Wav.Tarray, i)
                MyRMC.Tarray_Plot()
                Return CommandMessage("", Sender)

            Case Com.FLIP
                SIG.FlipSignal(Wav.Tarray)
                MyRMC.Tarray_Plot()
                Return CommandMessage("", Sender)

            Case Com.SWAP_RI
                SIG.SwapRealImagSignal(Wav.Tarray)
                MyRMC.Tarray_Plot()
                Return CommandMessage("", Sender)

            Case Com.EXCHANGE_TF
                SIG.SwapSignalArrays(Wav.Tarray, Wav.Farray)
                MyRMC.Tarray_Plot()
                Return CommandMessage("", Sender)

            Case Com.NORMALIZE
                If Wav.Tarray.Samples > 0 Then
                    ' Scales Tarray so that the Max reported by SignalArrayMinMax becomes 0.9. For
                    ' example, a Max of 0.45 gives a factor of 2.
                    SIG.MultSignalArrayByK(Wav.Tarray, 0.9 / SIG.SignalArrayMinMax(Wav.Tarray, 0).Max)
                    MyRMC.Tarray_Plot()
                Else
                    Wav.PlaceMessage("Tarray is empty")
                End If
                Return CommandMessage("", Sender)

            Case Com.COPY_T_IN_F 'F=T
                If Wav.Tarray.Samples > 0 Then
                    ' Both arrays are copied together with their attributes. A failed copy only
                    ' sends a message and returns False.
                    SIG.CopySignalArrayWithAttributes(Wav.Tarray, Wav.Farray)
                    If InStr(UserCommand, " PLOT") > 0 Then
                        MyRMC.Farray_Plot()
                    End If
                    Return CommandMessage("F=T", Sender)
                Else
                    CommandMessage("Tarray is empty", Sender)

                    Return False
                End If

            Case Com.COPY_F_IN_T 'T=F
                If Wav.Farray.Samples > 0 Then
                    SIG.CopySignalArrayWithAttributes(Wav.Farray, Wav.Tarray)
                    If InStr(UserCommand, " PLOT") > 0 Then
                        MyRMC.Tarray_Plot()
                    End If
                    Return CommandMessage("T=F", Sender)
                Else
                    CommandMessage("Farray is empty", Sender)

                    Return False
                End If

            Case Com.MULT_FXT 'F=F*T
                ' Both arrays must hold samples. The product is written into the first argument,
                ' so Farray changes here and Tarray is left as it was.
                If Wav.Tarray.Samples > 0 And Wav.Farray.Samples > 0 Then
                    SIG.MultSignalArrays(Wav.Farray, Wav.Tarray)
                    ' The product no longer carries the earlier array scale, so PLOT_SCALE is
                    ' cleared and Scale is set to 1.
                    Set_Array_Flag(Wav.Farray, ArrayFlags.PLOT_SCALE, False)
                    Wav.Farray.Scale = 1
                    If InStr(UserCommand, " PLOT") > 0 Then
                        MyRMC.Farray_Plot()
                    End If
                    Return CommandMessage("F=F*T", Sender)
                Else
                    CommandMessage("Array is empty", Sender)

                    Return False
                End If


            Case Com.MULT_TXF 'T=T*F
                If Wav.Tarray.Samples > 0 And Wav.Farray.Samples > 0 Then
                    ' The same as F=F*T with the roles swapped: Tarray takes the product and loses
                    ' its plot scale.
                    SIG.MultSignalArrays(Wav.Tarray, Wav.Farray)
                    Set_Array_Flag(Wav.Tarray, ArrayFlags.PLOT_SCALE, False)
                    Wav.Tarray.Scale = 1
                    If InStr(UserCommand, " PLOT") > 0 Then
                        MyRMC.Tarray_Plot()
                    End If
                    Return CommandMessage("T=F*T", Sender)
                Else
                    CommandMessage("Array is empty", Sender)
                    Return False
                End If


            Case Com.MULT_TXK 'MULT Scalar on Tarray
                If Wav.Tarray.Samples > 0 Then
                    ' The scalar is read from the command with an empty key. After scaling, the
                    ' PLOT_SCALE flag is cleared.
                    SIG.MultSignalArrayByK(Wav.Tarray, Get_Value(UserCommand, ""))
                    Set_Array_Flag(Wav.Tarray, ArrayFlags.PLOT_SCALE, False)
                    MyRMC.Tarray_Plot()
                Else
                    Wav.PlaceMessage("Array is empty")
                End If
                Return CommandMessage("", Sender)

            Case Com.MULT_FXK 'MULT Scalar on Farray
                If Wav.Farray.Samples > 0 Then
                    SIG.MultSignalArrayByK(Wav.Farray, Get_Value(UserCommand, ""))
                    Set_Array_Flag(Wav.Farray, ArrayFlags.PLOT_SCALE, False)
                    MyRMC.Farray_Plot()
                Else
                    Wav.PlaceMessage("Array is empty")
                End If
                Return CommandMessage("", Sender)

            Case Com.WAIT_MSEC
                i = CInt(Get_Value(UserCommand, "WAIT"))
                ' Blocks through WaitForTimer3, which keeps pumping UI messages, for the given
                ' number of milliseconds. Zero or less skips the wait.
                If i > 0 Then WaitForTimer3(i)
                Return CommandMessage("", Sender)

            Case Com.FFT
                ' An AVERAGES= value only sets the average count, capped at 32, so "FFT
                ' AVERAGES=50" stores 32. It then returns without running an FFT.
                SampleNumber = CInt(Get_Value(UserCommand, "AVERAGES="))
                If SampleNumber > 0 Then
                    If SampleNumber > 32 Then SampleNumber = 32
                    DSPSIM.RMCparameters.FFT_Averages = SampleNumber
                    Return CommandMessage("FFT Averages = " & SampleNumber, Sender)
                End If

                If Wav.Tarray.Samples > 0 Then
                    ' Tarray is copied into Farray and the FFT runs on Farray, so Tarray keeps its
                    ' time data.
                    SIG.CopySignalArray(Wav.Tarray, Wav.Farray)
                    Wav.TakeFFT(Wav.Farray, False, True)

                    ' The flags are replaced outright with FULL_RANGE_FFT, not OR-ed, so any earlier
                    ' Farray flags are lost.
                    Wav.Farray.Flags = ArrayFlags.FULL_RANGE_FFT
                    Wav.Farray.Scale = 1
                    If Sender = 1 Then MyRMC.GraphSignalArray(Wav.Farray, 0, "")
                    Return CommandMessage("", Sender)
                Else
                    Return CommandMessage("Tarray is empty", Sender)
                End If

            Case Com.CORRELATE
                ' The result array is 2^14 = 16384 samples long, whichever branch fills it.
                Correlation = New SignalArray_t(2 ^ 14, "Corr")

                If InStr(UserCommand, " REF") > 0 Then 'Take farray as reference signal
                    ' REF transforms Tarray into Farray and then correlates Farray against the
                    ' reference. The peak time is Index*1000/Fs msec, so index 480 at 48000 Hz
                    ' reports 10 msec.
                    Wav.TakeFFT(Wav.Tarray, Wav.Farray, Get_RMC_Flag(RMCflags.UseRemoveDC), False)
                    SignaturePeak = Wav.Correlate(Wav.Farray, Correlation)

                    If SignaturePeak.Count > 0 Then
                        ExecuteCommand = CommandMessage("Peak at:" & SignaturePeak.Index * 1000 / Correlation.Fs & "msec. Q = " & SignaturePeak.Value, Sender)
                    Else
                        ExecuteCommand = Not CommandMessage("Correlation Error", Sender)
                    End If

                    Start = InStr(UserCommand, " PLOT")
                    If Start > 0 And Sender = 1 Then MyRMC.GraphSignalArray(Correlation, 0, "")
                    Exit Function
                End If
                ' Take C=IFFT(F) do not disturb Farray

                If Wav.Tarray.Samples > 0 And Wav.Farray.Samples > 0 Then
                    ' The correlation covers only the shorter of the two arrays. CorrelateArrays
                    ' returns the peak index, which is reported in msec using Tarray's sample
                    ' rate.
                    Correlation.Samples = SIG.Shortest(Wav.Tarray.Samples, Wav.Farray.Samples)
                    Correlation.Type = ArrayType.TIME
                    Correlation.Scale = 1
                    Correlation.Flags = 0
                    Start = Wav.Fourier.CorrelateArrays(Wav.Tarray.Signal, Wav.Farray.Signal, Correlation.Signal, Correlation.Samples)
                    SIG.ShiftRightSignalArray(Correlation, 1)
                    i = InStr(UserCommand, " PLOT")
                    If i > 0 And Sender = 1 Then MyRMC.GraphSignalArray(Correlation, 0, "")
                    Return CommandMessage("Correlation Peak at:" & Start * 1000 / Wav.Tarray.Fs & "msec", Sender)
                Else
                    CommandMessage("Tarray or Farray is empty", Sender)
                    Return False
                End If


            Case Com.BATCH ' BATCH pathname or/and filename
                i = InStr(UserCommand, "BATCH ")
                If i > 0 Then
                    ' ExecuteBatch must return 0 or more for success. If "BATCH " is missing or
                    ' the batch fails, the command returns False.
                    If ExecuteBatch(Mid(UserCommand, i + 6)) >= 0 Then Return CommandMessage("", Sender)
                End If

            Case Com.DEBUG
                ' With neither ON nor OFF the flag keeps its value, and only its current state is
                ' reported.
                If InStr(UserCommand, " ON") > 0 Then
                    Debug_Flag = True
                ElseIf InStr(UserCommand, " OFF") > 0 Then
                    Debug_Flag = False
                End If
                Return CommandMessage("Debug mode is = " & Debug_Flag, Sender)
            Case Com.ZEROPAD
                i = CInt(Get_Value(UserCommand, "ZEROPAD"))
                ' The sample count only grows, so a ZEROPAD value below the current length keeps
                ' the current length.
                If i > Wav.Tarray.Samples Then
                    Wav.Tarray.Samples = i
                End If
                SIG.CleanSignalArray(Wav.Tarray)
                MyRMC.Tarray_Plot()
                Return CommandMessage("Tarray padded with zeros", Sender)

            Case Else
                ' Commands that match a string but have no branch of their own are simply
                ' acknowledged.
                Return CommandMessage("", Sender)
        End Select
    End Function
    '*******************************************************
    Friend Sub WaitForTimer3(ByVal TimeValue As Integer)
        '*******************************************************

        If TimeValue <= 0 Then Exit Sub

        ' The flag is cleared before the timer starts, so only this wait's tick can end the loop.
        Timer3Ellapsed = False
        Timer3.Interval = TimeValue

        Timer3.Enabled = True
        Timer3.Start()

        ' Loops until Timer3Event sets the flag. DoEvents keeps the UI responsive, so other
        ' events, including further commands, can run during the wait.
        While Not Timer3Ellapsed
            Application.DoEvents()
        End While

    End Sub

    '*******************************************************
    Friend Sub Timer3Event(ByVal myObject As Object,
                  ByVal myEventArgs As EventArgs)
        '*******************************************************
        Timer3.Stop()
        ' The timer is stopped first so it fires only once per wait.
        Timer3Ellapsed = True

    End Sub


    ''' <summary>
    ''' Zero is handled on its own because "##.##" has no required digits. Any blank or empty result
    ''' also falls back to "0.0", while 3.14159 gives "3.14".
    ''' </summary>
    Friend Shared Function MyFormat(ByVal Value As Double) As String
        If Value = 0 Then
            MyFormat = "0.0"
        Else
            MyFormat = Format(Value, "##.##")
            If MyFormat = "" Or MyFormat = " " Then MyFormat = "0.0"
        End If
    End Function
    '*******************************************************
    Friend Function MyFormat(ByVal Value As Double, ByVal UseFormat As String) As String
        '*******************************************************

        If Value = 0 Then
            MyFormat = "0.0"
        Else
            ' Uses the same zero and blank fallbacks as the shared overload, but with a format
            ' string chosen by the caller.
            MyFormat = Format(Value, UseFormat)
            If MyFormat = "" Or MyFormat = " " Then MyFormat = "0.0"
        End If

    End Function
    '*******************************************************
    Private Sub SetCalcAndStoreButton()
        '*******************************************************
        Dim CalcAndStore As Boolean
        ' When AutoStore is set, the Calculate button widens to 140 and takes over storing, so the
        ' separate Store button is hidden.
        CalcAndStore = CBool(FDPflags And FilterDesignFlags.AutoStore)

        If CalcAndStore Then
            CalcButton.Width = 140
            CalcButton.Text = "Calculate && Store"
            Store.Visible = False
        Else
            CalcButton.Width = 69
            CalcButton.Text = "Calculate"
            Store.Visible = True
        End If

    End Sub

    Private Function CommandVolumes(ByVal Command As String, ByVal Sender As Integer) As Boolean
        Dim temp As Double
        temp = Get_Value(Command, "L=")
        ' The new magnitude comes from the dB value, but the sign of the old value is kept,
        ' because the sign holds polarity. For example, L=-6 on a negative slot gives about
        ' -0.501.
        D_S_P.Volumes(0) = CheckGainDB(temp) * If(D_S_P.Volumes(0) < 0, -1, 1)

        temp = Get_Value(Command, "R=")
        D_S_P.Volumes(1) = CheckGainDB(temp) * If(D_S_P.Volumes(1) < 0, -1, 1)

        temp = Get_Value(Command, "S=")
        D_S_P.Volumes(2) = CheckGainDB(temp) * If(D_S_P.Volumes(2) < 0, -1, 1)

        Return CommandMessage("", Sender)
    End Function
    Private Function CommandPathGains(ByVal Command As String, ByVal Sender As Integer) As Boolean
        Dim temp As Double

        ' The keys LinS, RinS, SinL and SinR map to Various slots 13, 14, 11 and 12.
        ' CommandPolarity uses the same mapping, so the gain and the polarity of each path share
        ' one value.
        temp = Get_Value(Command, "LinS=")
        D_S_P.Various(13) = CheckGainDB(temp) * If(D_S_P.Various(13) < 0, -1, 1)

        temp = Get_Value(Command, "RinS=")
        D_S_P.Various(14) = CheckGainDB(temp) * If(D_S_P.Various(14) < 0, -1, 1)

        temp = Get_Value(Command, "SinL=")
        D_S_P.Various(11) = CheckGainDB(temp) * If(D_S_P.Various(11) < 0, -1, 1)

        temp = Get_Value(Command, "SinR=")
        D_S_P.Various(12) = CheckGainDB(temp) * If(D_S_P.Various(12) < 0, -1, 1)

        Return CommandMessage("", Sender)

    End Function
    Private Function CommandPolarity(ByVal Command As String, ByVal Sender As Integer) As Boolean

        ' Each slot is passed through SetPolarity with the tag used in the command text. The seven
        ' slots are the same ones that CommandVolumes and CommandPathGains set.
        D_S_P.Volumes(0) = SetPolarity(D_S_P.Volumes(0), Command, "VL")
        D_S_P.Volumes(1) = SetPolarity(D_S_P.Volumes(1), Command, "VR")
        D_S_P.Volumes(2) = SetPolarity(D_S_P.Volumes(2), Command, "VS")

        D_S_P.Various(13) = SetPolarity(D_S_P.Various(13), Command, "LinS")
        D_S_P.Various(14) = SetPolarity(D_S_P.Various(14), Command, "RinS")
        D_S_P.Various(11) = SetPolarity(D_S_P.Various(11), Command, "SinL")
        D_S_P.Various(12) = SetPolarity(D_S_P.Various(12), Command, "SinR")

        Return CommandMessage("", Sender)

    End Function
    Friend Sub DisplayPlotOptionsPanel()
        ' A new panel is created when none exists yet, for example after HidePlotOptionsPanel has
        ' disposed it.
        If PlotOptionsPanel.Created = False Then
            PlotOptionsPanel = New PlotOptions_c
        End If

        PlotOptionsPanel.Show()
    End Sub
    Friend Sub HidePlotOptionsPanel()
        If Not PlotOptionsPanel.Created Then Exit Sub
        ' The panel is disposed after closing, so the next display builds a new instance.
        PlotOptionsPanel.Close()
        PlotOptionsPanel.Dispose()
    End Sub
    Private Function CommandPlot(ByVal Command As String, ByVal Sender As Integer) As Boolean
        Dim POSITION, i As Integer

        ' Options are tested in this order: TARRAY, FARRAY, LUT, FILTER=, path names 1 to 8, and
        ' finally path 0.
        If InStr(Command, " TARRAY") > 0 Then
            MyRMC.ClearTextAndGraph()
            MyRMC.Tarray_Plot()
            MyRMC.DisplayArrayInfo(Wav.Tarray)
            Return CommandMessage("", Sender)
        Else
            If InStr(Command, " FARRAY") > 0 Then
                MyRMC.ClearTextAndGraph()
                MyRMC.Farray_Plot()
                MyRMC.DisplayArrayInfo(Wav.Farray)
                Return CommandMessage("", Sender)
            Else
                If InStr(Command, " LUT") > 0 Then
                    GraphCompressorLUT()
                    Return CommandMessage("", Sender)
                Else
                    POSITION = Get_Value(Command, " FILTER=")
                    If PlotFilter(POSITION) Then
                        Return CommandMessage("", Sender)
                    Else
                        'Try to plot path
                        For i = 1 To 8
                            If InStr(Command, PathNames(i)) > 0 Then
                                ' If a named path fails to plot, Exit For leaves i below 9, so the
                                ' path 0 fallback is skipped and the command returns False.
                                If Plot_Path(i) = False Then Exit For
                                Return CommandMessage("", Sender)
                            End If
                        Next
                        ' i is 9 only when no path name matched. In that case path 0 is plotted.
                        If i = 9 Then
                            If Plot_Path(0) Then Return CommandMessage("", Sender)
                        End If
                    End If
                    Exit Function
                End If
            End If
        End If

    End Function
    ' ==============================================
    Private Function CheckGainDB(ByVal Gaindb As Double) As Double
        'Can control the gain to -120db to +6db
        If Gaindb > 6 Then Gaindb = 6
        ' Values above 6 dB are first clamped to 6, and anything at or below -120 dB becomes 0.
        ' Otherwise the result is 10^(dB/20), so -20 gives 0.1 and 6 gives about 1.995.
        If Gaindb > -120 Then CheckGainDB = 10 ^ (Gaindb / 20) Else CheckGainDB = 0
    End Function

End Class
