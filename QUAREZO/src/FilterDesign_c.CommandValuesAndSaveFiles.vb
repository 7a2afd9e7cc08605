' Turns user command lines into filter and DSP settings, and writes the current DSP configuration
' to a text file. Get_Value and GetValues pull numbers out of KEY=value text. Yes/no commands set
' or clear bits in FDPflags. Filter commands fill the form's boxes, recalculate coefficients and
' call TransferFromBlockToBank for the chosen filter number. Saving starts at SaveCoefficients,
' which gets a name from SaveFileName and passes it to MakeFilterFile; WriteParametersFile then
' writes a header and, depending on FDPflags bits, an RMC section, the hex data from Make_HEX_Data
' and the readable listing from Save_DSP_Parameters, then closes the file. When Sender is 1, a
' handled command briefly flashes the message panel green.
Imports System.IO
Imports System.Math
Imports CM_IIR_1
Imports CM_SIGNAL_MATHS_1

Partial Class FilterDesign_c
    Inherits System.Windows.Forms.Form
    'This file contains methods to handle filters and DSP parameters
    Private Function SetPolarity(ByVal X As Double, ByVal UserCommand As String, ByVal Pol As String) As Double
        ' Looks for Pol followed by "+" or "-" anywhere in the command, ignoring case, and keeps
        ' only X's magnitude with that sign. "+" is tested first, so it wins if both appear. For
        ' example, Pol "P", command "SET P-" and X = 0.5 give -0.5. With no sign marker, X is
        ' returned unchanged.
        If InStr(UserCommand, Pol & "+", CompareMethod.Text) > 0 Then
            SetPolarity = Abs(X)
        ElseIf InStr(UserCommand, Pol & "-", CompareMethod.Text) > 0 Then
            SetPolarity = Abs(X) * -1.0
        Else
            SetPolarity = X
        End If
    End Function
    ''' <summary>
    ''' Posts a non-empty message and flashes the panel only when Sender is 1. Other senders do
    ''' nothing, and the result is True in every case.
    ''' </summary>
    Private Function CommandMessage(ByVal CmdMsg As String, ByVal Sender As Integer) As Boolean
        If Sender = 1 Then
            If CmdMsg.Length > 0 Then
                Wav.PlaceMessage(CmdMsg)
            End If
            Call AknowledgeCommand()
        End If
        CommandMessage = True
    End Function
    ''' <summary>
    ''' Loads the F=, Q=, B= and G= values into the form's boxes. A missing key gives 0, because
    ''' Get_Value returns 0 when nothing is found. The leading space in each key keeps " F=" from
    ''' matching inside " FILTER=".
    ''' </summary>
    Private Function GetFilterDataFromLine(ByRef CommandLine As String, ByVal Filter_Type As Integer, ByVal Sender As Integer) As Boolean
        Dim FilterNumber As Integer
        GetFilterDataFromLine = False
        Ftype.SelectedIndex = Filter_Type
        BoxFo.Text = CStr(Get_Value(CommandLine, " F="))
        BoxQ.Text = CStr(Get_Value(CommandLine, " Q="))
        BoostBox.Text = CStr(Get_Value(CommandLine, " B="))
        GainBox.Text = CStr(Get_Value(CommandLine, " G="))
        ' Runs the filter-type click handling before the coefficients are recalculated from the
        ' boxes just filled.
        Call Ftype_Click_Action()
        ' The filter is stored, and True is returned, only on the branch where
        ' CalculateCoefficients returns False.
        If CalculateCoefficients() = False Then 'sets Fbox
            FilterNumber = CInt(Get_Value(CommandLine, " FILTER="))
            ' A FILTER= number that CheckFilterNumber rejects leaves the selected filter and bank
            ' unchanged, but the function still returns True.
            If CheckFilterNumber(FilterNumber) Then
                Fnumber.Value = FilterNumber
                SelectedFilterNumber = FilterNumber
                Call TransferFromBlockToBank(FilterNumber)
            End If
            GetFilterDataFromLine = True
        End If
        If GetFilterDataFromLine And Sender = 1 Then
            Call AknowledgeCommand()
        End If
    End Function
    ''' <summary>
    ''' "YES" is tested before "NO", and both are case-insensitive substring matches. For example,
    ''' with FDPflags = 7 and Flag = 2, "NO" leaves 5 and "YES" leaves 7. If neither word is found,
    ''' the flags are untouched and the result is False.
    ''' </summary>
    Private Function Get_Yes_No(ByVal UserCommand As String, ByVal Flag As UInteger, ByVal Sender As Integer) As Boolean
        If InStr(UserCommand, "YES", CompareMethod.Text) > 0 Then
            FDPflags = FDPflags Or Flag
            Get_Yes_No = True
        ElseIf InStr(UserCommand, "NO", CompareMethod.Text) > 0 Then
            FDPflags = FDPflags And Not Flag
            Get_Yes_No = True
        Else
            Get_Yes_No = False
        End If
        If Get_Yes_No And Sender = 1 Then
            Call AknowledgeCommand()
        End If
    End Function
    ''' <summary>
    ''' Decimal form of Get_Value. The hex flag is False.
    ''' </summary>
    Private Function Get_Value(ByRef CommandLine As String, ByVal P As String) As Double
        'find a value in CommandLine
        'If CommandLine contains e.g. MYTEST=1.23 ,then 
        'Get_Value = Get_Value("MYTEST")...retrieves 1.23
        Get_Value = Get_Value(CommandLine, P, False)
    End Function
    ''' <summary>
    ''' Finds P (case-insensitive), then the first "=" at or after P's start, and parses the text
    ''' after it. An empty P means the first "=" in the line. A missing key or "=" gives 0.
    ''' </summary>
    Private Function Get_Value(ByRef CommandLine As String, ByVal P As String, ByVal DECorHEX As Boolean) As Double
        '-Extract Value following command and '='
        Dim Start As Integer
        Get_Value = 0
        If P.Length > 0 Then
            Start = InStr(CommandLine, P, CompareMethod.Text)
        Else
            Start = 1
        End If
        If Start > 0 Then
            Start = InStr(Start, CommandLine, "=", CompareMethod.Text)
            If Start > 0 Then
                If Not DECorHEX Then
                    ' Val ignores blanks and stops at the first character it cannot read as a
                    ' number. So " F=1000 Q=0.7" read with " F=" gives 1000.
                    Get_Value = Val(Mid(CommandLine, Start + 1)) 'reads NUMERIC
                Else
                    ' In hex mode the whole remainder of the line must be hex digits. For example,
                    ' "=1F" gives 31. Any trailing text makes Convert throw, and the result stays
                    ' 0.
                    Dim Temp As String = Mid(CommandLine, Start + 1)
                    If Temp.Length > 0 Then
                        Try
                            Get_Value = Convert.ToInt32(Temp, 16)
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Clears every slot first, so values missing from Vstring come back as 0. Text beyond
    ''' ReturnValues.Length values is ignored.
    ''' </summary>
    Friend Shared Sub GetValues(ByVal Vstring As String, ByRef ReturnValues() As Double)
        'finds at most (ByRef ReturnValues.length) values in VSTRING. The values have to be surrounded by ","
        'values placed into (ByRef ReturnValues)
        'VStrings: "10.23,22.12,0.786,1.666"  etc
        Dim I As Integer
        Dim v As Integer = 0
        For I = 0 To ReturnValues.Length - 1
            ReturnValues(I) = 0.0
        Next
        ' v holds the position of the last comma found. Each pass reads the number starting just
        ' after it, and the loop stops when no further comma exists. Trace for "10.23,22.12" into
        ' four slots: read 10.23, find the comma at 6, read 22.12 from position 7, find no comma,
        ' stop. The result is 10.23, 22.12, 0, 0.
        For I = 0 To ReturnValues.Length - 1
            ReturnValues(I) = Val(Mid(Vstring, v + 1))
            v = InStr(v + 1, Vstring, ",", CompareMethod.Binary)
            If v = 0 Then Exit For
        Next
    End Sub
    ''' <summary>
    ''' Sleep blocks the UI thread for Delay milliseconds. The explicit Update calls repaint the box
    ''' at once, because no paint messages are processed while sleeping. The original colour is
    ''' always restored.
    ''' </summary>
    Private Function Aknowledge(ByRef TextBox As TextBox, ByVal Delay As Integer, ByVal AknColor As Color) As Boolean
        Dim OldColor As Color
        OldColor = TextBox.BackColor
        TextBox.BackColor = AknColor
        TextBox.Update()
        System.Threading.Thread.Sleep(Delay)
        TextBox.BackColor = OldColor
        TextBox.Update()
        Aknowledge = True
    End Function
    Private Function Aknowledge(ByRef TextBox As TextBox) As Boolean
        Aknowledge = Aknowledge(TextBox, 100, Color.LightGreen)
    End Function
    ''' <summary>
    ''' Flashes DSPform.MessagePanel when it exists; otherwise the form's own MessageBoard.
    ''' </summary>
    Private Function AknowledgeCommand(ByVal Delay As Integer, ByVal AknColor As Color) As Boolean
        Dim MP As TextBox
        If DSPform.MessagePanel Is Nothing Then
            MP = MessageBoard
        Else
            MP = DSPform.MessagePanel
        End If
        AknowledgeCommand = Aknowledge(MP, Delay, AknColor)
    End Function
    Private Function AknowledgeCommand() As Boolean
        AknowledgeCommand = AknowledgeCommand(100, Color.LightGreen)
    End Function
#Region "Coefficients and Filter File"
    Private Function SaveCoefficients() As Boolean
        Dim FiltersFile As String = ""

        SaveCoefficients = False
        ' An empty name means the dialog was cancelled. LastFiltersFile is updated by reference
        ' inside SaveFileName.
        FiltersFile = SaveFileName("DSP File |*.TXT", LastFiltersFile)
        If FiltersFile.Length > 0 Then 'string non nullo
            If MakeFilterFile(FiltersFile) = True Then
                Wav.PlaceMessage("Coefficients Saved in: " & FiltersFile)
                SaveCoefficients = True
            Else
                Wav.PlaceMessage("Failed to save coefficients")
            End If
        Else
            Wav.PlaceMessage("Aborted by user")
        End If
    End Function
    ''' <summary>
    ''' LastFile is passed by reference and overwritten with the chosen name, or with "" on cancel.
    ''' The next dialog opens with that name pre-filled. The dialog is disposed after each use, then
    ''' WaitForTimer(100) runs before returning.
    ''' </summary>
    Friend Function SaveFileName(ByRef FileType As String, ByRef LastFile As String) As String
        SaveFileDialog1.Filter = FileType
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.FileName = LastFile
        SaveFileDialog1.InitialDirectory = Wav.WorkDirectory
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            SaveFileName = SaveFileDialog1.FileName
        Else
            SaveFileName = ""
        End If
        LastFile = SaveFileName
        SaveFileDialog1.Dispose()
        Wav.WaitForTimer(100)
    End Function
    ''' <summary>
    ''' FreeFile supplies an unused file number. WriteParametersFile closes the file itself, so
    ''' nothing is closed here. An exception from FileOpen returns False.
    ''' </summary>
    Friend Function MakeFilterFile(ByVal FileName As String) As Boolean
        Dim FileNumber As Integer
        If FileName.Length > 0 Then
            Try
                FileNumber = FreeFile()
                If FileNumber > 0 Then ' Open file.
                    FileOpen(FileNumber, FileName, OpenMode.Output)
                    If WriteParametersFile(FileNumber) = True Then
                        MakeFilterFile = True
                    Else
                        MakeFilterFile = False
                    End If
                End If
            Catch ex As Exception
                MakeFilterFile = False
            End Try
        Else
            MakeFilterFile = False
        End If
    End Function
    ''' <summary>
    ''' On Error sends any write failure to WriteError, which closes the file and returns False. A
    ''' FileNumber of 0 exits with the default result, False.
    ''' </summary>
    Private Function Save_DSP_Parameters(ByVal FileNumber As Integer) As Boolean
        Dim Buf As String = ""
        Dim I As Integer
        On Error GoTo WriteError
        If FileNumber = 0 Then Exit Function
        ' A single space is printed as a blank line, while "" is turned into a dashed separator by
        ' WriteData.
        Call WriteData(FileNumber, " ")
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, ";DSP Parameters")
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, KeyStrings(KEY.ID_KEY))
        Call WriteData(FileNumber, "[Mode_ZSERIES]")
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, KeyStrings(KEY.MAIN_COMPRESSOR))
        ' Writes 33 compressor table entries, indices 0 to 32, named LUT1 to LUT33.
        For I = 0 To 32
            Call WriteData(FileNumber, "LUT" & CStr(I + 1) & "=" & CStr(D_S_P.MainLUT(I)))
        Next
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, KeyStrings(KEY.SUB_COMPRESSOR))
        For I = 0 To 32
            Call WriteData(FileNumber, "LUT" & CStr(I + 1) & "=" & CStr(D_S_P.SubLUT(I)))
        Next
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, KeyStrings(KEY.VARIOUS))
        ' The 19 Various values, each labelled by the matching VariousNames entry.
        For I = 0 To 18
            Call WriteData(FileNumber, VariousNames(I) & "=" & CStr(D_S_P.Various(I)))
        Next
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, KeyStrings(KEY.VOLUMES))
        Call WriteData(FileNumber, "Left=" & CStr(D_S_P.Volumes(0)))
        Call WriteData(FileNumber, "Right=" & CStr(D_S_P.Volumes(1)))
        Call WriteData(FileNumber, "Sub=" & CStr(D_S_P.Volumes(2)))
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, "[Filter Definitions]")
        Call WriteData(FileNumber, "")
        ' Writes 22 filter blocks. Each gets header KeyStrings(1 + I), then the type, Fo, Q, Boost
        ' and Gain from Fbank.Spec(I).
        For I = 0 To 21
            Call WriteData(FileNumber, " ")
            Call WriteData(FileNumber, KeyStrings(1 + I))
            Call WriteData(FileNumber, FilterSpecNames(0) & "=" & CStr(Fbank.Spec(I).Type))
            Call WriteData(FileNumber, FilterSpecNames(1) & "=" & CStr(Fbank.Spec(I).Fo))
            Call WriteData(FileNumber, FilterSpecNames(2) & "=" & CStr(Fbank.Spec(I).Q))
            Call WriteData(FileNumber, FilterSpecNames(3) & "=" & CStr(Fbank.Spec(I).Boost))
            Call WriteData(FileNumber, FilterSpecNames(4) & "=" & CStr(Fbank.Spec(I).Gain))
        Next
        Call WriteData(FileNumber, "")
        Call WriteData(FileNumber, KeyStrings(KEY.PARAM_END))
        Save_DSP_Parameters = True
        Exit Function
WriteError:
        FileClose(FileNumber)
        Save_DSP_Parameters = False
    End Function
    ''' <summary>
    ''' Buffer is ByRef, so a variable holding "" is itself changed to the separator text. Literal
    ''' arguments are unaffected.
    ''' </summary>
    Private Sub WriteData(ByVal FileNumber As Integer, ByRef Buffer As String)
        'FileNumber must be open  
        If Buffer = "" Then Buffer = ";-----------------------------------------------------"
        PrintLine(FileNumber, Buffer)
    End Sub
    ''' <summary>
    ''' The sections go out in a fixed order: the RMC block (bit 128), hex data (bit 2), then the
    ''' readable parameters (bit 1). True is returned only if every enabled section succeeds.
    ''' Exceptions are swallowed, and the file is closed on every path once FileNumber is positive.
    ''' </summary>
    Friend Function WriteParametersFile(ByVal FileNumber As Integer) As Boolean
        Dim C() As Double = New Double(4) {}
        Dim Success As Boolean
        WriteParametersFile = False
        If FileNumber <= 0 Then Exit Function

        Try
            ' Write to output file.
            PrintLine(FileNumber, "Date: " & DateString & ". Time: " & TimeString)
            PrintLine(FileNumber, "DSP_Fs = " & CStr(Selected_Fs))

            PrintLine(FileNumber)
            PrintLine(FileNumber, KeyStrings(KEY.ID_KEY_2))
            ' The masked result is converted to Boolean, so any nonzero bit counts as set.
            If (FDPflags And 128UI) Then
                Success = MyRMC.WriteRMCParametersFile(FileNumber, False)
                ' A failed section skips the remaining sections and jumps to the close, leaving
                ' the result False.
                If Not Success Then GoTo CloseFile
            End If
            If (FDPflags And 2UI) Then
                Success = Make_HEX_Data(CStr(FileNumber))
                If Not Success Then GoTo CloseFile
            End If
            If (FDPflags And 1UI) Then
                Success = Save_DSP_Parameters(FileNumber)
                If Not Success Then GoTo CloseFile
            End If
            WriteParametersFile = True
        Catch e As Exception
        End Try
CloseFile:
        FileClose(FileNumber) 'chiude tutte le volte
    End Function
    ''' <summary>
    ''' FileNumber arrives as text (the caller passes CStr) and is converted back to a number
    ''' wherever it is used. Sections depend on bits 8 (LUTs), 16 (volumes), 32 (various) and 64
    ''' (coefficients). On success the block always ends with [END_OF_HEX_DATA].
    ''' </summary>
    Friend Function Make_HEX_Data(ByVal FileNumber As String) As Boolean
        Dim I As Integer
        Dim C As Double
        Dim L As Double
        If FileNumber = 0 Then Make_HEX_Data = False : Exit Function
        Try
            PrintLine(FileNumber)
            If (FDPflags And 8UI) Then
                PrintLine(FileNumber)
                PrintLine(FileNumber, "[HEX_MAIN_COMPRESSOR]")
                For I = 0 To 32
                    PrintLine(FileNumber, To6Hex(D_S_P.MainLUT(I), Delimiter))
                Next
                PrintLine(FileNumber)
                PrintLine(FileNumber, "[HEX_SUB_COMPRESSOR]")
                For I = 0 To 32
                    PrintLine(FileNumber, To6Hex(D_S_P.SubLUT(I), Delimiter))
                Next
            End If
            If (FDPflags And 16UI) Then
                PrintLine(FileNumber)
                PrintLine(FileNumber, "[HEX_VOLUMES]")
                For I = 0 To 2
                    PrintLine(FileNumber, To6Hex(D_S_P.Volumes(I), Delimiter))
                Next
            End If
            If (FDPflags And 32UI) Then
                PrintLine(FileNumber)
                PrintLine(FileNumber, "[HEX_VARIOUS]")
                'Samplepersecond=2500; exp(-2*pi *100/44100); 0.01413 --> 4a5c2f
                'Compression Ratio in dB: Compression Ratio = 1/(1-RATIOK*G)
                C = D_S_P.Various(0) 'Release
                ' Writes 1 - 10^(-C/(10·Fs)). C = 0 gives 0, and larger C moves the value toward
                ' 1.
                PrintLine(FileNumber, To6Hex((1 - (10 ^ (-C / (10.0 * Selected_Fs)))), Delimiter))
                C = D_S_P.Various(1) 'ATK
                ' Clamped to ±1.999999 before conversion. Entries 4, 9, 11, 12, 13 and 14 get the
                ' same clamp.
                If C > 1.999999 Then
                    C = 1.999999
                ElseIf C < -1.999999 Then
                    C = -1.999999
                End If
                PrintLine(FileNumber, To6Hex(C, Delimiter))
                C = D_S_P.Various(2) 'ATR
                ' Converts milliseconds to samples and caps the result at 100. L, not C, is
                ' written. For example, at Fs = 48000, C = 1 gives 48, and C = 3 gives 144, which
                ' is capped to 100.
                L = C * Selected_Fs / 1000 'milliseconds
                If L > 100 Then L = 100
                C = L * 1000 / Selected_Fs
                PrintLine(FileNumber, To6Hex(L, Delimiter))
                C = D_S_P.Various(3) 'ATXC_DB_TO_ABCD
                ' Abs makes the sign of this entry irrelevant; otherwise it uses the same formula
                ' as entry 0.
                PrintLine(FileNumber, To6Hex((1 - (10 ^ (-Abs(C) / (10.0 * Selected_Fs)))), Delimiter))
                C = D_S_P.Various(4) 'ATXL
                If C > 1.999999 Then
                    C = 1.999999
                ElseIf C < -1.999999 Then
                    C = -1.999999
                End If
                PrintLine(FileNumber, To6Hex(C, Delimiter))
                C = D_S_P.Various(5) 'TAUDB   
                ' Capped at 5, then written as 1 - exp(-2πC/Fs).
                If C > 5.0 Then C = 5.0
                'TAUDB=1.0;1-exp(-2*pi*TAUDB*harm(1)/Samplepersecond); 8.4677e-04
                PrintLine(FileNumber, To6Hex(1 - Exp(-2.0 * PI * C / Selected_Fs), Delimiter))
                C = D_S_P.Various(6) 'RMS_U rms up
                ' Same milliseconds-to-samples step, capped at 165 samples. For example, 4 ms at
                ' 48000 gives 192, which is capped to 165. Entry 7 below is handled the same way.
                L = C * Selected_Fs / 1000 'milliseconds
                If L > 165 Then L = 165
                C = L * 1000 / Selected_Fs
                PrintLine(FileNumber, To6Hex(L, Delimiter))
                C = D_S_P.Various(7) 'RMS_D  RMS_DN=RMS_D*harm(1)/1000
                L = C * Selected_Fs / 1000 'milliseconds
                If L > 165 Then L = 165
                C = L * 1000 / Selected_Fs
                PrintLine(FileNumber, To6Hex(L, Delimiter))
                C = D_S_P.Various(8) 'ATCM
                ' The cap of 3.4 applies to the millisecond value. The written sample count,
                ' C·Fs/1000, is not capped again.
                If C > 3.4 Then C = 3.4
                PrintLine(FileNumber, To6Hex(C * Selected_Fs / 1000, Delimiter))
                C = D_S_P.Various(9) 'ATXL  ARMS_D
                If C > 1.999999 Then
                    C = 1.999999
                ElseIf C < -1.999999 Then
                    C = -1.999999
                End If
                PrintLine(FileNumber, To6Hex(C, Delimiter))
                C = D_S_P.Various(10) 'ITH, ai threshold
                If C > 5000 Then C = 5000
                ' Capped at 5000, then written as 1 - exp(πC/Fs). The exponent is positive here,
                ' so any positive C gives a value below 0.
                PrintLine(FileNumber, To6Hex(1 - Exp(PI * C / Selected_Fs), Delimiter))
                C = D_S_P.Various(11) 'HTH hysteresis threshold
                If C > 1.999999 Then
                    C = 1.999999
                ElseIf C < -1.999999 Then
                    C = -1.999999
                End If
                PrintLine(FileNumber, To6Hex(C, Delimiter))
                C = D_S_P.Various(12) 'RATIO
                If C > 1.999999 Then
                    C = 1.999999
                ElseIf C < -1.999999 Then
                    C = -1.999999
                End If
                PrintLine(FileNumber, To6Hex(C, Delimiter))
                C = D_S_P.Various(13) 'MAKEUP
                If C > 1.999999 Then
                    C = 1.999999
                ElseIf C < -1.999999 Then
                    C = -1.999999
                End If
                PrintLine(FileNumber, To6Hex(C, Delimiter))
                C = D_S_P.Various(14) 'MAIN_LEVEL
                If C > 1.999999 Then
                    C = 1.999999
                ElseIf C < -1.999999 Then
                    C = -1.999999
                End If
                PrintLine(FileNumber, To6Hex(C, Delimiter))
                C = D_S_P.Various(15)
                ' Entries 15 and 16 are capped at 85 and then scaled to samples by Fs/1000.
                If C > 85 Then C = 85
                PrintLine(FileNumber, To6Hex(C * Selected_Fs / 1000, Delimiter))
                C = D_S_P.Various(16)
                If C > 85 Then C = 85
                PrintLine(FileNumber, To6Hex(C * Selected_Fs / 1000, Delimiter))
                C = D_S_P.Various(17) 'CMB          TWODNOM=CMB*256/1000000*harm(1)/1000
                If C > 4590000 Then C = 4590000
                ' Entry 17 is capped at 4590000 and divided by 1.096, then written with
                ' To6HexNoScaling.
                PrintLine(FileNumber, To6HexNoScaling(C / 1.096, Delimiter))
                C = D_S_P.Various(18) 'SPECMB       SPECMB*harm(1)*harm(1)/50000*50
                If C > 4590000 Then C = 4590000
                ' Entry 18 uses the same cap and division but is written as plain Hex, which
                ' rounds to a whole number and adds no delimiter. For example, 1096 becomes 1000,
                ' written as "3E8".
                PrintLine(FileNumber, Hex(C / 1.096))
            End If
            If (FDPflags And 64UI) Then
                PrintLine(FileNumber)
                PrintLine(FileNumber, "[HEX_COEFFICIENTS]")
                PrintLine(FileNumber)
                ' Each filter's five coefficients are written in index order 2, 3, 4, 0, 1.
                ' Changing that order changes the file layout.
                For I = 0 To 21
                    PrintLine(FileNumber, "[" & CStr(I + 1) & "] " & KeyStrings(I + 1))
                    PrintLine(FileNumber, To6Hex(Fbank.Coeff(I, 2), Delimiter))
                    PrintLine(FileNumber, To6Hex(Fbank.Coeff(I, 3), Delimiter))
                    PrintLine(FileNumber, To6Hex(Fbank.Coeff(I, 4), Delimiter))
                    PrintLine(FileNumber, To6Hex(Fbank.Coeff(I, 0), Delimiter))
                    PrintLine(FileNumber, To6Hex(Fbank.Coeff(I, 1), Delimiter))
                    PrintLine(FileNumber)  'blank line
                Next
            End If
            PrintLine(FileNumber)
            PrintLine(FileNumber, "[END_OF_HEX_DATA]")
            Make_HEX_Data = True
        Catch ex As Exception
            FileClose(FileNumber)
            Make_HEX_Data = False
        End Try
    End Function
#End Region
End Class
