Imports System.IO
Imports CM_RM_CONTROL
Imports CM_IIR_1

Partial Friend Class FilterDesign_c
    Inherits Form

    'Holds valid keywords for the configuration file. 
    'See the Constants_c file for the corresponding indexes to each keyword. 
    'You may add as many keywords as you want but you have to make up the corresponding Index. 

    'Holds the storage size needed for each parameter, typically 1 except for matrixes etc. 
    'This is referenced to constants given by the corresponding index

    ' Signal processing box, holds the UI code


    ' Default last parameters file name

    'Holds the current project filter bank

    'Various flags that indicate which type of data is loaded to the DSP

    'Parameter file handler


#Region "Load FDP files"
    'User click on SET button. Loads parameters from a file BUT allows them to be edited
    Private Function DSP_LoadFromFile(ByVal FileType As Boolean) As Integer

        Dim OnLoadFile As OpenFileDialog = New OpenFileDialog
        Dim LoadFileName As String = ""

        If LastParametersFile = "" Then
            OnLoadFile.InitialDirectory = Wav.WorkDirectory
        Else
            ' This keeps the path up to and including the last "\". For example, "C:\a\p.txt"
            ' gives "C:\a\".
            OnLoadFile.InitialDirectory = Mid$(LastParametersFile, 1, InStrRev(LastParametersFile, "\"))
        End If

        OnLoadFile.Filter = "Parameter files (*.txt)|*.txt"
        OnLoadFile.FileName = LastParametersFile
        OnLoadFile.FilterIndex = 1
        OnLoadFile.RestoreDirectory = True
        OnLoadFile.Title = "Load Parameters File"

        If OnLoadFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LoadFileName = OnLoadFile.FileName
        Else
            LoadFileName = "" 'User Cancel
        End If

        OnLoadFile.Dispose()

        ' False selects a parameter file and True selects a configuration file.
        If FileType = False Then
            DSP_LoadFromFile = LoadFile(LoadFileName)
        Else
            DSP_LoadFromFile = LoadConfigFile(LoadFileName)
        End If

    End Function


    ' Load Paramters from file
    '
    ' Inputs: FileName = The file to open (should have an extension .txt)
    '
    ' Outputs: NONE
    '
    ' Returns: 0 If no error , -1 If FILENAME is EMPTY or FILE NOT EXISTS, 
    '           >0 if error while reading the file. The returned value is the 
    '           keyword index from the Constants_c file (minus 1)
    'Note:    it calls MyRMC.LoadRMCparametersFromFile() (from RMC_c class) 
    Friend Function LoadFile(ByVal FileName As String) As Integer

        Dim ret As Integer

        ' An empty name comes from a cancelled dialog. No read is done and -1 is returned.
        If FileName.Length > 1 Then
            ' The name is remembered before reading, so the next dialog opens in this folder even
            ' if the load fails.
            LastParametersFile = FileName
            ret = Read_DSP_Parameters(FileName)

            ' Bit 128 also loads RMC parameters from the same file. This is independent of whether
            ' the DSP read succeeded.
            If FDPflags And 128UL Then
                If MyRMC.LoadRMCparametersFromFile(FileName) = False Then
                    Wav.PlaceMessage(". Default RMC parameters loaded")
                End If
            End If

            If (ret = 0) Then
                Wav.PlaceMessage(". Loaded OK")
            ElseIf (ret > 0) Then
                ' ret is a keyword index here, such as 23, 25 to 28, or 1 to 22 for filter banks.
                Wav.PlaceMessage("Error Loading. " & KeyStrings(ret))
            Else
                Wav.PlaceMessage("Error Loading. Code=" & ret)
            End If

        Else
            ret = -1
            Wav.PlaceMessage("File not loaded, User Cancelled")
        End If

        Return (ret)

    End Function

    ' Load DSP properties from configuration file
    '
    ' Inputs: FileName = The file to open (should have an extension .txt)
    '
    ' Outputs: NONE
    '
    ' Returns: 0 If no error , -1 If FILENAME is EMPTY or the file could not be loaded
    Friend Function LoadConfigFile(ByVal FileName As String) As Integer

        Dim ret As Integer

        If FileName.Length > 1 Then
            If DSPSIM.LoadConfiguration(FileName) Then
                ret = 0
                Wav.PlaceMessage(". File loaded")
            Else
                ret = -1
                Wav.PlaceMessage(". Error loading file")
            End If

        Else
            ret = -1
            Wav.PlaceMessage("File not loaded, User Cancelled")
        End If

        Return (ret)
    End Function


    Private Function ReadFileValues(ByVal FileName As String, ByRef FileNumber As Integer, ByVal KeyStringCode As Integer, ByRef Values() As Double) As Boolean
        Dim ret As Boolean

        ' A FileNumber of 0 means no file is open. The number opened here is written back through
        ' ByRef so the caller can keep reading and close it later.
        If FileNumber = 0 Then
            FileNumber = RewindFile(FileName, 0)
            If FileNumber = 0 Then
                Exit Function
            End If
        End If
        ' LocateField reads forward from the current position and never rewinds, so fields must
        ' appear in the file in the order they are requested.
        ret = LocateField(FileNumber, KeyStrings(KeyStringCode))
        If ret = True Then
            ret = ReadParamFromFile(FileNumber, Values, KeyStringCode)
        End If

        Return ret

    End Function


    ' *************************************************
    ' *             GET ALL PARAMETERS                *
    ' *************************************************
    'This function scans the open file FileNumber and reads the values of one parameter (KeyStringCode)
    'The parameter values are returned in ARRAY in the NORMAL order (from low freq. to high freq.)
    '
    ' Parameters:  KeyStringCode: The parameter to scan for  (first value is zero)
    ' Returns:     ARRAY()				  : The parameter values
    '
    ' Function returns: TRUE if all values were read (the file stays open), FALSE on error (the file is closed)
    Private Function ReadParamFromFile(ByVal FileNumber As Integer, ByRef Array() As Double, ByVal KeyStringCode As Integer) As Boolean
        Dim i As Integer
        Dim Buf As String
        Dim Values(1) As Double    'Arg to be called
        Buf = ""

        Try
            While Not EOF(FileNumber) And FileNumber > 0
                ' Each entry of a multi-entry parameter sits on its own "=" line. Array must hold
                ' at least DataSize(KeyStringCode) elements.
                For i = 0 To DataSize(KeyStringCode) - 1 'The data can be comma delimited, so check each comma delimited element
                    ' LocateEqual returns nonzero when a keyword line (the next field) or the end
                    ' of the file comes before an equal sign, so a field with fewer entries than
                    ' DataSize fails here and the file is closed.
                    If LocateEqual(FileNumber, Buf) Then Exit While 'The equal sign must exist
                    ReadParamFromFile = Get_N_Values(Buf, Values, 1)   'Extract the needed amount of values from the buffer
                    If Not ReadParamFromFile Then Exit While    'On error exit
                    Array(i) = Values(0)  'Place the value into the Array
                Next
                ' On success the file stays open so the caller can go on to the next field.
                ReadParamFromFile = True   'Found, exit
                Exit Function
            End While   'Loop until EOF or file Number=0

            ReadParamFromFile = False  'Not found or error
            FileClose(FileNumber)
        Catch e As Exception 'File does not exist 
            ReadParamFromFile = False  'Not found or error
            FileClose(FileNumber)
        End Try
    End Function


    ' CONVERT one string in a series of values.
    '
    ' Input:     S				: The string to convert
    '            NumberOfValues	: Number of values to extract from S				    
    ' Outputs:   VALUES()		: The new values
    '
    ' Function returns: TRUE The values are available in Values(i). 
    '                   FALSE A value was not found ,EOF or the parameter name is not proper		    
    Private Function Get_N_Values(ByVal S As String, ByRef Values() As Double, ByVal NumberOfValues As Integer) As Boolean
        Dim N, Index As Integer

        If NumberOfValues = 0 Then 'Nothing to extract, return false
            Exit Function
        End If

        ' Values is cleared first, so any value that is not found reads as 0.
        For Index = 0 To Values.Length - 1
            Values(Index) = 0
        Next Index

        ' After this, NumberOfValues is the count of extra comma-separated values. For "X=1.5,2,3"
        ' with 3 requested, the result is 1.5, 2 and 3.
        NumberOfValues -= 1
        Get_N_Values = False

        N = InStr(S, "=")

        If N Then   'Get the values
            If NumberOfValues = 0 Then    'Single value, exit
                ' Val stops at the first character that is not numeric and returns 0 for
                ' non-numeric text. Such text is therefore read as 0 and not rejected.
                Values(0) = Val(Mid$(S, N + 1))
                Get_N_Values = True
                Exit Function
            Else   'Values are comma delimited
                Get_N_Values = False  'Assume that an error will occur
                Values(0) = Val(Mid$(S, N + 1))  'Convert the first number to a value

                For Index = 1 To NumberOfValues
                    S = Mid$(S, N + 1)
                    N = InStr(S, ",")
                    ' If there are fewer commas than values requested, the result is False, but
                    ' values already converted stay in Values.
                    If N = 0 Then GoTo Exit_Function_Get_N_Values   'No more values  
                    Values(Index) = Val(Mid$(S, N + 1)) 'Convert value y to a number
                Next Index
                Get_N_Values = True
            End If
        End If

Exit_Function_Get_N_Values:
    End Function


    ' Locates the next equal sign in the file
    ' If a COMMENT marker (;) is found before an Equal Sign then the rest of the current line is skipped and get next line
    ' Returns: 0 if an equal sign is found, >0 if an END_OF_FIELD marker is met, -1 if the file end is reached
    Private Function LocateEqual(ByVal FileNumber As Integer, ByRef Buffer As String) As Integer
        Dim Ln, C As Integer

        Ln = 0

        While Not EOF(FileNumber) And FileNumber > 0
            Do While Ln = 0
                Buffer = LineInput(FileNumber)  'Read the next line in BUFFER

                C = InStr(Buffer, ";")   'Check if comment marker exists
                If C = 0 Then    'Dont touch the equal sign if it is a comment
                    ' CheckEndOfField removes spaces and underscores from Buffer through ByRef, so
                    ' the value text parsed later has no spaces. For example, "Fo = 1 000" becomes
                    ' "Fo=1000".
                    LocateEqual = CheckEndOfField(Buffer)
                    If LocateEqual Then Exit Function  'END_OF_FIELD marker is met, stop here
                    Ln = InStr(Buffer, "=")  'Find the equal sign
                ElseIf C > 2 Then   'Make sure that an empty comment is not met
                    Buffer = Mid$(Buffer, 1, C - 1)   'Cut the buffer and get the part before the comment
                    LocateEqual = CheckEndOfField(Buffer)
                    If LocateEqual Then Exit Function  'END_OF_FIELD marker is met, stop here
                    Ln = InStr(Buffer, "=")  'Found the equal sign
                End If
            Loop   'Until the equal sign is found

            LocateEqual = 0   'OK, Found an equal sign
            Exit Function
        End While

        LocateEqual = -1   'File end is reached OR error
    End Function

    ' Check if string BUFFER includes one of the possible KeyString values
    ' Returns: The keyword index plus 1 If anyone found
    '          0 IF nothing found
    Private Function CheckEndOfField(ByRef Buffer As String) As Integer

        Dim ret As Integer = 0
        Dim i As Integer

        ' Only keyword indexes 0 to 29 are checked, so KeyStrings needs at least 30 entries. The
        ' match is a case-insensitive substring anywhere in the line.
        For i = 0 To 29
            RemoveSpaces(Buffer)
            If InStr(Buffer, KeyStrings(i), CompareMethod.Text) > 0 Then
                ret = i + 1
                Exit For
            End If
        Next

        Return ret
    End Function


    'This routine removes all spaces and underscores from the string
    Private Sub RemoveSpaces(ByRef Buffer As String)

        Buffer = Replace(Buffer, " ", "", , , CompareMethod.Binary)
        Buffer = Replace(Buffer, "_", "", , , CompareMethod.Binary)

    End Sub


    ' Locates the next field in a file (see LocateEqual()), A field my be anywhere in the line. 
    ' On a read error the file is closed, otherwise it remains open
    ' Inputs:  FieldString	: The field to find
    '          FileNumber	: The handler to the file
    ' Returns: TRUE  Field found, FALSE Error or field not found
    Private Function LocateField(ByVal FileNumber As Integer, ByVal FieldString As String) As Boolean
        Dim Buffer As String
        Dim Index As Integer
        LocateField = False

        Try
            While Not EOF(FileNumber) And FileNumber > 0
                Buffer = LineInput(FileNumber)
                ' Text after ";" is cut first, so a keyword inside a comment is not matched.
                Index = InStr(1, Buffer, ";", CompareMethod.Text)
                If Index > 0 Then Buffer = Mid$(Buffer, 1, Index - 1)

                RemoveSpaces(Buffer)
                ' Spaces and underscores are ignored on both sides, so "MAIN LUT" matches
                ' "MAIN_LUT". The match is case-insensitive.
                RemoveSpaces(FieldString)

                If InStr(Buffer, FieldString, CompareMethod.Text) > 0 Then
                    LocateField = True
                    Exit While
                End If
            End While
        Catch ex As Exception
            FileClose(FileNumber)
        End Try
    End Function


    'This routine rewinds the file FileName. Fnumber is the opened file number. If FileNumber=0 the
    'file FileName will be opened after a FreeFile() operation. The fileNumber will be returned and the
    'File must be closed by calling FileClose(#FileNumber) 
    'Inputs:  Fname:   The filename to rewind
    '         Fnumber: : The opened filenumber. If NON Zero the file will be closed
    'Retuens: The new opened fileNumber
    Private Function RewindFile(ByVal Fname As String, ByVal Fnumber As Integer) As Integer

        RewindFile = 0
        Dim ErrText As Exception

        ' Any file already open on this number is closed first, so opening it again starts at the
        ' beginning.
        If Fnumber > 0 Then
            FileClose(Fnumber)
        End If

        Try
            RewindFile = FreeFile()
        Catch ErrText
            RewindFile = 0
            Exit Function
        End Try

        Try
            FileOpen(RewindFile, Fname, OpenMode.Input)
        Catch ErrText
            RewindFile = 0
        End Try

    End Function


    ' Read the DSP parameters (D_S_P) from the FILENAME
    ' Inputs: FILENAME : The file to read
    ' Returns: 0 self explanatory
    '          -1 BAD FILE NAME
    '          >0  The parameter index (in keystroke array) below which probably has an error
    '         Then D_S_P data accordingly
    Friend Function Read_DSP_Parameters(ByVal FileName As String) As Integer

        Dim SpecBuf As Define.Filter_Spec
        Dim FileNumber As Integer = 0
        Dim ret As Integer
        Dim I, J As Integer

        If FileName.Length < 1 Then
            Return -1
        End If

        If My.Computer.FileSystem.FileExists(FileName) = False Then
            Return -1
        End If

        FileNumber = RewindFile(FileName, 0)
        If FileNumber = 0 Then
            Return -1
        End If

        'Read the FILTERS
        If LocateField(FileNumber, KeyStrings(KEY.ID_KEY)) = False Then
            ret = KEY.ID_KEY
            GoTo CloseFile
        End If

        ' Sections are read in this order: LUT (bit 8), Various (bit 32), Volumes (bit 16), then
        ' filters (bit 64). Because the file is only read forward, the file must list them the
        ' same way.
        If (FDPflags And 8UI) Then  'Read the LUT
            ' The section is initialised before the read and again after a failed read. A partial
            ' read therefore never leaves mixed data.
            InitLUT(D_S_P.MainLUT)
            If ReadFileValues(FileName, FileNumber, KEY.MAIN_COMPRESSOR, D_S_P.MainLUT) = False Then
                InitLUT(D_S_P.MainLUT)
                ret = KEY.MAIN_COMPRESSOR    'LUT1 Read error
                GoTo CloseFile
            End If

            InitLUT(D_S_P.SubLUT)
            If ReadFileValues(FileName, FileNumber, KEY.SUB_COMPRESSOR, D_S_P.SubLUT) = False Then
                InitLUT(D_S_P.SubLUT)
                ret = KEY.SUB_COMPRESSOR             'LUT2 read error
                GoTo CloseFile
            End If
        End If

        If (FDPflags And 32UI) Then  'Read the VARIOUS
            InitVarious(D_S_P.Various)
            If ReadFileValues(FileName, FileNumber, KEY.VARIOUS, D_S_P.Various) = False Then
                InitVarious(D_S_P.Various)
                ret = KEY.VARIOUS    'Various read error
                GoTo CloseFile
            End If
        End If

        If (FDPflags And 16UI) Then  'Read the VOLUMES
            InitVolumes(D_S_P.Volumes)
            If ReadFileValues(FileName, FileNumber, KEY.VOLUMES, D_S_P.Volumes) = False Then
                InitVolumes(D_S_P.Volumes)
                ret = KEY.VOLUMES    'Volumes read error
                GoTo CloseFile
            End If
        End If

        'Read FILTERS if enabled
        If (FDPflags And 64UI) Then
            Dim Coeffs(4) As Double
            Dim Result(4) As Double

            For J = 0 To 21   'Read the banks

                ' Banks 0 to 21 use keywords 1 to 22. Each bank gives five values: Type, Fo, Q,
                ' Boost and Gain.
                If ReadFileValues(FileName, FileNumber, 1 + J, Result) = False Then GoTo FilterError

                SpecBuf.Type = Result(0)
                SpecBuf.Fo = Result(1)
                SpecBuf.Q = Result(2)
                SpecBuf.Boost = Result(3)
                SpecBuf.Gain = Result(4)
                ' Coefficients are computed and checked before anything is stored, so a bad bank
                ' never changes Fbank. Banks already loaded are kept.
                CalcFilters(SpecBuf, Coeffs)
                If CheckCoeffs(Coeffs) = False Then GoTo FilterError
                Fbank.Spec(J).Type = SpecBuf.Type
                Fbank.Spec(J).Fo = SpecBuf.Fo
                Fbank.Spec(J).Q = SpecBuf.Q
                Fbank.Spec(J).Boost = SpecBuf.Boost
                Fbank.Spec(J).Gain = SpecBuf.Gain

                For I = 0 To 4
                    Fbank.Coeff(J, I) = Coeffs(I)
                Next

                GoTo FilterOK

FilterError:
                FlatFilter(J + 1)
                ' The error code is the keyword index of the failing bank, so LoadFile can show
                ' that keyword's name.
                ret = 1 + J 'Error reading filter
                GoTo CloseFile
' This label sits at Next, so a good bank continues the loop.
FilterOK:
            Next J
        End If

        ' Normal end here. Read without an error OR no read requested
        ret = 0

' Both the success path and every error path close the file and refresh the GUI.
CloseFile:
        FileClose(FileNumber)
        RefreshGUI()
        Return ret
    End Function

#End Region

#Region "Init filters"
    'Sets the coefficients of a flat filter
    Private Sub SetFlat(ByRef Coeff() As Double)

        Dim N As Integer

        ' The result is always 0, 0, 1, 0, 0. Index 2 is set to 1 on every pass and is not cleared
        ' afterwards.
        For N = 0 To 4
            Coeff(N) = 0
            Coeff(2) = 1
        Next N

    End Sub

#End Region

End Class
