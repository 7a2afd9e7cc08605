Imports System.Math

Imports CM_IIR_1
Imports CM_IIR_1.Define
Imports CM_SIGNAL_MATHS_1
Imports CM_SIGNAL_MATHS_1.Define
Imports QUAREZO.Define
Imports System.Globalization



''' <summary>
''' All state is held in Shared fields. Every instance works on the same form, parameters and plot
''' options, and constructing another instance replaces them.
''' </summary>
Public Class DSPSIM

    ''' <summary>
    ''' Sample rate used for the Fs/2.2 frequency limits.
    ''' </summary>
    Friend Shared MyFs As Double
    Public Shared RMCparameters As RMC_t
    Friend Shared PlotOptions As PlotOptions_t
    Friend Shared DSPform As FilterDesign_c
    Friend Shared MyVolume As Volume_c
    Friend Shared MyVolSliderEnable As Boolean = True
    Friend Shared EnableClass As Boolean = False
    ''' <summary>
    ''' Shared data folder. The constructor loads RMC_CONFIG.TXT from here.
    ''' </summary>
    Friend Shared path As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DRADETIA Professional\MSC1\"

    Sub New(ByVal DSP_Fs As Double, ByVal RMC_Fs As Double)

        ' Fixes the application's culture before any file is read. Culture-sensitive number
        ' parsing and formatting elsewhere then use a period as the decimal separator.
        Application.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        MyFs = DSP_Fs
        RMCparameters = New RMC_t
        ' The form must exist before Default_Plot_Options and LoadConfiguration run, because both
        ' reach through DSPform.
        DSPform = New FilterDesign_c(DSP_Fs, RMC_Fs)
        PlotOptions = New PlotOptions_t


        ' Balances start at zero before the configuration file is loaded.
        RMCparameters.Balance_Left = 0
        RMCparameters.Balance_Right = 0
        RMCparameters.Balance_Sub = 0
        MyVolume = New Volume_c
        Default_Plot_Options()
        ' Mode 2 initialises the primary path.
        DSPform.InitDSPDevice(2)
        ' sets up the primary path 

        'Sets default file name
        LoadConfiguration(path & "RMC_CONFIG.TXT")
        ' Set last, so the Display and Plot entry points keep returning False until construction,
        ' including the configuration load, has finished.
        EnableClass = True 'enables class funtionality

    End Sub

    Friend Shared Sub Default_Plot_Options()

        PlotOptions.StartFreq = 20 ' starting frequency for plote
        ' Same Fs/2.2 limit as the frequency arrays. Example: Fs = 48000 gives Floor(21818.18) =
        ' 21818 Hz.
        PlotOptions.StopFreq = Floor(MyFs / 2.2)   ' stopping freq for plote
        PlotOptions.SpanDB = -40 ' dB span for plote
        PlotOptions.Norm = False
        PlotOptions.Scaling = False
        PlotOptions.XaxisLog = True
        PlotOptions.YaxisDB = False
        PlotOptions.Scaling = False
        PlotOptions.AutoScale = True
        PlotOptions.Swap = False
        PlotOptions.Ymax = 0
        PlotOptions.Ymin = 0
        PlotOptions.AutoPlot = True
        DSPform.PlotOptionsPanel.IniOptions()
    End Sub

    Friend Shared Function CheckFilterNumber(ByVal FilterNumber As Integer) As Boolean
        ' Valid filter numbers are 1 through 22. Zero and negatives are rejected.
        If (FilterNumber > 0) And (FilterNumber <= 22) Then
            Return True
        Else
            Return False
        End If

    End Function

    Friend Shared Function CheckPathNumber(ByVal PathNumber As Integer) As Boolean
        ' Valid path numbers are 1 through 8.
        If (PathNumber > 0) And (PathNumber <= 8) Then
            Return True
        Else
            Return False
        End If

    End Function

    Friend Function CheckDelayValue(ByVal Delay As Double) As Double
        CheckDelayValue = Delay

        ' Delays are held to 0 .. 3.4. Values outside are clamped, not rejected.
        If CheckDelayValue < 0 Then CheckDelayValue = 0
        If CheckDelayValue > 3.4 Then CheckDelayValue = 3.4
    End Function

    Friend Function CheckGainValue(ByVal Volume As Double) As Double
        CheckGainValue = Volume
        ' Gains are held to just under +/-2. Every volume, LUT entry and cross-feed gain setter
        ' passes through here.
        If CheckGainValue < -1.999999 Then CheckGainValue = -1.999999
        If CheckGainValue > 1.999999 Then CheckGainValue = 1.999999
    End Function

    ''' <summary>
    ''' Works on the caller's variables through ByRef. An array with fewer than 3 rows is replaced
    ''' by an empty 3-row array with the same column count, which discards its contents. Reversed
    ''' limits are swapped, then clamped to 20 Hz .. Fs/2.2.
    ''' </summary>
    Private Sub CheckFarray(ByRef Array1(,) As Double, ByRef Start_Hz As Double, ByRef End_Hz As Double)
        Dim X As Double
        If Array1.GetLength(0) < 3 Then _
        Array1 = New Double(2, Array1.GetLength(1) - 1) {}
        If Start_Hz > End_Hz Then
            X = Start_Hz
            Start_Hz = End_Hz
            End_Hz = X
        End If
        If Start_Hz < 20 Then Start_Hz = 20
        ' Example: Fs = 48000 caps End_Hz at about 21818 Hz, safely below Nyquist.
        If End_Hz > MyFs / 2.2 Then End_Hz = MyFs / 2.2

    End Sub

    ''' <summary>
    ''' Reads the configuration file as a small state machine. Lines wait first for the command key
    ''' string, then for [CONFIGURATION], then take up to five positional "name=value" lines.
    ''' Anything after a ';' on a line is dropped before matching. Returns False for an empty name
    ''' or a missing file, and no state is changed in either case.
    ''' </summary>
    Friend Shared Function LoadConfiguration(ByVal FileName As String) As Boolean
        LoadConfiguration = False
        If (FileName.Length = 0) Then Exit Function
        If Not System.IO.File.Exists(FileName) Then Exit Function
        Dim s As String = "", FilterArray As String = "", RMC_param As String = ""
        Dim CMD_Line As Boolean = False, K As Integer, Start_File As Boolean = False

        Dim ConfigurationItems As Double() = New Double(4) {}

        Dim ConfigurationItemCount As Integer = 0

        Try
            Using sReader As New IO.StreamReader(FileName) 'Opens filename given

                Do

                    s = sReader.ReadLine 'reads the current line

                    K = InStr(1, s, ";", vbTextCompare)
                    If K > 0 Then s = Mid(s, 1, K - 1)

                    If Not CMD_Line Then
                        K = InStr(1, s, DSPform.KeyStrings(KEY.ID_KEY_2), vbTextCompare)
                        If K > 0 Then CMD_Line = True
                    ElseIf Not Start_File Then
                        ' search for [CONFIGURATION] the start of the config label.
                        K = InStr(1, s, "[CONFIGURATION]", vbTextCompare)
                        If K > 0 Then
                            Start_File = True
                        End If
                    Else
                        'this reads the values for the parameters to loaded
                        If (ConfigurationItemCount < ConfigurationItems.Length) Then
                            K = InStr(1, s, "=", vbTextCompare)
                            If K > 0 Then
                                Dim SA As String = Mid(s, K + 1)
                                ConfigurationItems(ConfigurationItemCount) = Val(SA)
                                Select Case ConfigurationItemCount
                                    Case 0
                                        Dim DSP_PortAddress As UShort = StringToHex(SA)
                                        ' A zero result, which also comes back from text that is
                                        ' not hex or does not fit in 16 bits, leaves the current
                                        ' port address in place.
                                        If (DSP_PortAddress > 0) Then
                                            ' The port address is applied at once while parsing.
                                            ' It stays in effect even if a later line throws and
                                            ' the function returns False.
                                            FilterDesign_c.PortAddress = DSP_PortAddress
                                        End If

                                    Case 1
                                        FilterArray = SA
                                    Case 2
                                        RMC_param = SA


                                End Select


                            End If


                            ' The counter advances on every line after [CONFIGURATION], whether or
                            ' not it holds an '='. Blank or comment-only lines therefore use up a
                            ' slot and shift which value lands in the port, filter-file or
                            ' parameter slot.
                            ConfigurationItemCount += 1


                        Else 'when read first line of data from file exit
                            ' Success is only reached when a sixth line follows [CONFIGURATION]. A
                            ' file that ends sooner leaves the result False, and the filter and
                            ' RMC settings below are then not applied.
                            LoadConfiguration = True


                            Exit Do 'exit do loop

                        End If

                    End If


                Loop Until s Is Nothing 'keep reading until file is empty

                sReader.Close()
            End Using

        Catch ex As Exception

            LoadConfiguration = False ' indicates an error in the config file 
        End Try



        ' The filter and RMC settings are applied only after the reader is closed, and only on
        ' full success. A value of one character or less counts as absent.
        If LoadConfiguration And Start_File Then
            If (FilterArray.Length > 1) Then DSPform.Read_DSP_Parameters(FilterArray)
            ' RMC_param only decides whether to load. The RMC loader then re-reads the whole
            ' configuration file by name.
            If (RMC_param.Length > 1) Then FilterDesign_c.MyRMC.LoadRMCparametersFromFile(FileName)
        End If


    End Function
    ''' <summary>
    ''' Parses hex text into a port address. Empty text returns 0.
    ''' </summary>
    Friend Shared Function StringToHex(ByVal HexString As String) As UShort
        StringToHex = 0
        If (HexString.Length > 0) Then

            Try
                ' Any parse failure, and any value outside 0..65535 when narrowed to UShort, is
                ' caught here, so the function returns 0.
                StringToHex = Convert.ToInt32(HexString, 16)

            Catch ex As Exception
            End Try

        End If
    End Function

    Public Sub SoundOutReference(ByVal RefToSoundOutFunction As TemplateSoundOut)
        FilterDesign_c.Wav.SoundOut = RefToSoundOutFunction
    End Sub


    Public Sub SoundOutReference(ByVal RefToSoundOutFunction As TemplateSoundOut, ByVal OutFunctionSelect As Boolean)
        FilterDesign_c.Wav.SoundOut = RefToSoundOutFunction
        ' Registers the delegate and also sets or clears the DeBug RMC flag, which sends the test
        ' sounds to it, according to OutFunctionSelect.
        FilterDesign_c.Set_RMC_Flag(RMCflags.DeBug, OutFunctionSelect)
    End Sub

    Public Function OutputSound(ByVal WaveFile As String, ByVal SoundMode As UInteger) As Boolean
        If (FilterDesign_c.Wav.SoundOut IsNot Nothing) Then
            ' Returns False when no output delegate has been registered.
            Return FilterDesign_c.Wav.SoundOut(WaveFile, SoundMode)
        End If
        Return False
    End Function


    Public Function LinearityTest() As Integer

        Return FilterDesign_c.Wav.TestLinearity
    End Function

    Public Function DisplayFilterDesignPanel(ByRef OnOff As Boolean) As Boolean
        'From the main program the user has the capability of toggling the 
        'filter design panel, this is done by clicking an Icon on the tool
        'bar of the main menu. The Icon title is DSP filters. This Icon executes
        'this command.

        If EnableClass = False Then Return False
        ' Returns False until the constructor has finished. Otherwise only toggles visibility.
        DisplayFilterDesignPanel = True
        If OnOff Then 'if On turn on 
            DSPform.Visible = True
        Else ' else turn off
            DSPform.Visible = False
        End If
    End Function

    Public Function DisplayRMCPanel() As Boolean
        'From the main program--There is an Icon that has a DSP label on it.
        'when the user presses this Icon the calibrate and the play sweep panel 
        'comes on -- 
        If EnableClass = False Then Return False
        ' Returns False until the constructor has finished.
        DisplayRMCPanel = True

        DSPform.ShowRMCPanel()
    End Function


    Public Function DisplayRMCparameters(ByVal OnOff As Boolean) As Boolean
        'From the RMC menu the user can select to show the view or not to see 
        'the parameters

        If EnableClass = False Then Return False
        ' Returns False until the constructor has finished.
        DisplayRMCparameters = True
        If OnOff Then
            DSPform.ShowRCMoptions()
        Else
            DSPform.HideRCMoptions()
        End If
    End Function

    Public Function ToScaledHex(ByVal Value As Double, ByVal Separator As String) As String
        ToScaledHex = DSPform.To6Hex(Value, Separator)
    End Function

    Public Function CombineFrequencyResponse(ByRef Farray(,) As Double, ByVal On_Off As Boolean) As Boolean
        'If On_off is True then the frequency response in Farray is included in the 
        'final frequency response of the final DSP system else it is excluded
        'It is basically a series connection to the output of the DSP loop back


        If On_Off And DSPform.CheckFreq(Farray) = True And Farray IsNot Nothing Then
            ' On failure or when turned off, the stored array is cleared so no extra response is
            ' combined.
            DSPform.SetClearFreqFlag(True)
            DSPform.P_array = Farray
            Return True
        Else
            DSPform.SetClearFreqFlag(False)
            DSPform.P_array = Nothing
            Return False
        End If
    End Function

    Public Function MakeSineWave(ByVal Frequency As Double, ByVal Fs As Double, ByVal Amplitude As Double, ByVal NumberOfCycles As Double, ByVal FileName As String) As Boolean
        'This functions creates a sinewave file with the given 
        'Parameters of frequency, Amplitude, Number of cycles, sampling 
        Return FilterDesign_c.Wav.ExportSineWave(Frequency, Fs, Amplitude, NumberOfCycles, FileName)

    End Function

    Public Function LoadConfigurationFile(ByVal FileName As String) As Boolean
        ' Reads and Loads the Start up file 
        'Function returns False if the file requested does not exists
        Return LoadConfiguration(FileName)

    End Function

    Public Function SetGetRMCFlags(ByVal Flag As UInteger, ByVal TrueFalse As Boolean) As Boolean
        Return FilterDesign_c.Set_RMC_Flag(Flag, TrueFalse)
    End Function


    Public Sub SetRootDirectory(ByVal Root_Dir As String)
        FilterDesign_c.Wav.SetUpFilingSystem(Root_Dir)
    End Sub

    Public Sub SetVolumes(ByVal LeftVolume As Double, ByVal RightVolume As Double, ByVal SubVolume As Double)
        ' Volumes(0..2) are left, right and sub, each clamped to just under +/-2.
        DSPform.D_S_P.Volumes(0) = CheckGainValue(LeftVolume)
        DSPform.D_S_P.Volumes(1) = CheckGainValue(RightVolume)
        DSPform.D_S_P.Volumes(2) = CheckGainValue(SubVolume)
    End Sub


    Public Sub SetMainLUT(ByVal LUT As Double())
        Dim N As Integer = LUT.Length

        ' At most the first 33 entries are copied, each clamped. A shorter array leaves the
        ' remaining table entries unchanged.
        If N > 33 Then N = 33
        For K As Integer = 0 To N - 1
            DSPform.D_S_P.MainLUT(K) = CheckGainValue(LUT(K))
        Next K
    End Sub


    Public Sub SetSubLUT(ByVal LUT As Double())
        Dim N As Integer = LUT.Length

        ' Same 33-entry limit and clamping as the main table.
        If N > 33 Then N = 33
        For K As Integer = 0 To N - 1
            DSPform.D_S_P.SubLUT(K) = CheckGainValue(LUT(K))
        Next K
    End Sub

    Public Sub SetLUT_Gains(ByVal MainGain As Double, ByVal SubGain As Double, ByVal Index As Integer)

        ' Index runs 0..32. Out-of-range calls change nothing.
        If Index >= 0 And Index < 33 Then
            DSPform.D_S_P.MainLUT(Index) = CheckGainValue(MainGain)
            DSPform.D_S_P.SubLUT(Index) = CheckGainValue(SubGain)
        End If
    End Sub


    Public Sub SetCompressorsGain(ByVal MainComp_db As Double, ByVal SubComp_db As Double)
        ' Sets the Gain of the compressors used in the High Power Amplifier
        ' transfer function of these compensators is => 
        ' 20 * Log10 level or 18 /20 = 0.9 | ant log (0.9) = 7.943 

        If MainComp_db > 6 Then MainComp_db = 6

        DSPform.LUTgain.MainLUT = Pow(10, MainComp_db / 20)

        If SubComp_db > 6 Then SubComp_db = 6

        DSPform.LUTgain.SubLUT = Pow(10, SubComp_db / 20)
    End Sub

    Public Sub SetGains(ByVal LeftInSub As Double, ByVal RightInSub As Double, ByVal SubToLeft As Double, ByVal SubToRight As Double)
        ' Input-to-sub gains live in Various(13) and (14), and sub-to-output gains in (11) and
        ' (12). The getters below read the same slots.
        DSPform.D_S_P.Various(14) = CheckGainValue(RightInSub)
        DSPform.D_S_P.Various(13) = CheckGainValue(LeftInSub)
        DSPform.D_S_P.Various(11) = CheckGainValue(SubToLeft)
        DSPform.D_S_P.Various(12) = CheckGainValue(SubToRight)
    End Sub


    Public Sub SetDelays(ByVal LeftDelay As Double, ByVal RightDelay As Double, ByVal SubDelay As Double)
        ' Delays occupy Various(6), (7) and (8) for left, right and sub.
        DSPform.D_S_P.Various(6) = CheckDelayValue(LeftDelay)
        DSPform.D_S_P.Various(7) = CheckDelayValue(RightDelay)
        DSPform.D_S_P.Various(8) = CheckDelayValue(SubDelay)
    End Sub


    Public Function SetOptionFlag(ByVal Flag As UInteger, ByVal FalseOrTrue As Boolean) As Boolean
        ' The return value is the state before the change: True if any bit of Flag was set.
        SetOptionFlag = ((DSPform.FDPflags And Flag) > 0)

        ' Clears the Flag bits, then ORs them back in when requested. CInt(True) is -1, all bits
        ' set, so it passes Flag through, and False gives 0. Example: FDPflags=&H5, Flag=&H4,
        ' False gives &H1 and returns True.
        DSPform.FDPflags = (DSPform.FDPflags And (Not Flag)) Or (Flag And CInt(FalseOrTrue))
    End Function

    Public Sub SetFreqForAudio()
        DSPform.IIRfreq.SetFreqForAudio(7)
    End Sub

    Public Function LoadLinearFreq(ByVal Start_Hz As Double, ByVal End_Hz As Double, ByRef Array1(,) As Double) As Integer
        CheckFarray(Array1, Start_Hz, End_Hz)
        Return DSPform.IIRfreq.LinearFreq(Start_Hz, End_Hz, MyFs, Array1)
    End Function

    Public Function LoadLog10Freq(ByVal Start_Hz As Double, ByVal End_Hz As Double, ByRef Array1(,) As Double) As Integer

        CheckFarray(Array1, Start_Hz, End_Hz)
        LoadLog10Freq = DSPform.IIRfreq.Log10Freq(Start_Hz, End_Hz, MyFs, Array1)

    End Function

    Public Sub RefreshParametersPanelAll()
        ' For the parameters section call subroutine to set all the text and flags in the panel
        ' use this subroutine if a paramter or option changed outside the parameter panel 
        FilterDesign_c.RMCoptions.OptionsInit()
    End Sub
    Public Sub RefreshParametersPanelFlags()
        ' this subroutine only refreshes the check boxes 
        FilterDesign_c.RMCoptions.RefreshCheckBoxes()
    End Sub

    Public Sub SetPlotOptions(ByVal Plot_Options As PlotOptions_t)
        'Sets the Plot options for the plots which are going to be 
        'used in this application
        PlotOptions = Plot_Options
        DSPform.PlotOptionsPanel.IniOptions()
    End Sub


    Public Function MoveFilterToFilter(ByVal SourceFilter As Integer, ByVal DestinationFilter As Integer) As Boolean
        'copies the coefficients and other parameters for SourceFilter to Destination filter
        If (CheckFilterNumber(SourceFilter)) And (CheckFilterNumber(DestinationFilter)) Then

            ' After the copy, the panel is refreshed for whichever filter is currently selected,
            ' not necessarily the destination.
            DSPform.CopyFilterToFilter(SourceFilter, DestinationFilter)
            DSPform.DisplayFilterSpec(DSPform.SelectedFilterNumber)
            Return True
        Else
            Return False
        End If

    End Function


    Public Function SwapFilters(ByVal Filter1 As Integer, ByVal Filter2 As Integer) As Boolean
        'This function swaps filter1 to filter2 and filter 2 to filter1
        Dim C(4) As Double, Fspec As Filter_Spec

        If (CheckFilterNumber(Filter1)) And (CheckFilterNumber(Filter2)) Then

            ' Filter1's coefficients and spec are saved first, because the move on the next lines
            ' overwrites Filter1.
            GetFilterCoefficients(Filter1, C)
            Fspec = GetFilterSpec(Filter1)
            MoveFilterToFilter(Filter2, Filter1)
            DSPform.Set_FilterCoefficients(Filter2, C)
            Call SetFilterSpec(Filter2, Fspec)
            DSPform.DisplayFilterSpec(DSPform.SelectedFilterNumber)
            Return True
        Else
            Return False
        End If

    End Function


    Public Function GetFilterSpecAndCoeff(ByVal FilterNumber As Integer) As Filter_t
        Dim Dummy(4) As Double
        GetFilterCoefficients(FilterNumber, Dummy)

        GetFilterSpecAndCoeff.Coeff = Dummy
        GetFilterSpecAndCoeff.Spec = GetFilterSpec(FilterNumber)
    End Function

    Public Function ScaleAllFilters() As Boolean
        Return DSPform.ScaleAllCoefficients
    End Function

    Public Sub FilterFlat(ByVal FilterNumber As Integer)
        DSPform.FlatFilter(FilterNumber) 'the coefficients of the filter FilterNumber is set to be all pass
    End Sub

    Public Function SetFilterCoefficients(ByVal FilterNumber As Integer, ByVal Coeff As Double()) As Boolean
        'Set the coefficients for the given FilterNumber and Sets the FilterSpec accordingly to the coefficients
        Return DSPform.Set_FilterCoefficients(FilterNumber, Coeff)
    End Function

    Public Function SetFilterSpec(ByVal FilterNumber As Integer, ByVal Fspec As Filter_Spec) As Boolean
        'Sets the FilterSpec for the FilterNumber given and recalculates the coefficients,
        'but does not save the coefficients
        Return DSPform.Set_FilterSpec(FilterNumber, Fspec)
    End Function

    Public Function CalculateFilter(ByVal Fspec As Filter_Spec, ByRef Coeff As Double()) As Boolean
        'Calculates Coeff for the Fspec given with default limits 
        Return DSPform.Calculate_Filter(Fspec, Coeff)
    End Function

    Public Function CalculateAndStoreFilter(ByVal FilterNumber As Integer, ByVal Fspec As Filter_Spec) As Boolean
        'calculates the coefficients for the Fspec given and then 
        'stores the Fspec and the Coeff for the FilterNumber

        Return DSPform.Calculate_StoreFilter(FilterNumber, Fspec)
    End Function

    Public Function GetFilterCoefficients(ByVal FilterNumber As Integer, ByRef Coeff As Double()) As Boolean
        'Returns the Coeff for the FilterNumber requested IIR structure
        Return DSPform.GetFilterCoeffs(FilterNumber, Coeff)

    End Function

    Public Function GetFilterCoefficients(ByVal FilterNumber As Integer, ByVal Separator As String) As String
        'Returns the Coeff for the FilterNumber requested IIR structure
        ' PArameters are separated by the Separator string
        Dim Coeff As Double(), Separator2 As String = ";"
        GetFilterCoefficients = ""
        Coeff = New Double(4) {}
        ' The separator between coefficients must differ from the one To6Hex uses inside each
        ' value. It is ';' unless the caller chose ';', in which case it is ','.
        If Separator2 = Separator Then Separator2 = ","

        ' Five coefficients are joined. A failed fetch returns an empty string.
        If (GetFilterCoefficients(FilterNumber, Coeff)) Then
            GetFilterCoefficients = DSPform.To6Hex(Coeff(0), Separator) & Separator2
            GetFilterCoefficients &= DSPform.To6Hex(Coeff(1), Separator) & Separator2
            GetFilterCoefficients &= DSPform.To6Hex(Coeff(2), Separator) & Separator2
            GetFilterCoefficients &= DSPform.To6Hex(Coeff(3), Separator) & Separator2
            GetFilterCoefficients &= DSPform.To6Hex(Coeff(4), Separator)
        End If
    End Function

    Public Function GetFilterResponse(ByVal FilterNumber As Integer, ByRef Farray As Double(,), ByVal YaxisDB As Boolean) As ValueIndex_t
        ' Count is set first. When it is positive, the whole result is replaced by the polar
        ' conversion. Otherwise only Count is meaningful.
        GetFilterResponse.Count = GetFilterResponse(FilterNumber, Farray)

        If (GetFilterResponse.Count > 0) Then
            'retrieves Freq response for a filter specified and if YaxisDB is true then it is in Db (dB)
            GetFilterResponse = FilterDesign_c.SIG.CartesianToPolarArray(Farray, CInt(YaxisDB) And 64)
        End If
    End Function

    Public Function GetFilterSpec(ByVal FilterNumber As Integer) As CM_IIR_1.Define.Filter_Spec
        'Gets the spec for the FilterNumber given
        Return DSPform.Get_Filter_Spec(FilterNumber)
    End Function

    Public Function ScaleFilter(ByVal FilterNumber As Integer) As Boolean
        'This subroutine scales the coefficients for the FilterNumber
        'specified.
        'returns true if scaling did occur, return false if don't
        Dim Scale As Double = DSPform.ScaleFilterCoefficients(FilterNumber)
        Return Scale > 0 And Scale <> 1
    End Function

    Public Function FilterGainAdjustCheck(ByVal FilterNumber As Integer, ByVal Gain_DB As Double) As Double
        'This subroutine check for filter gain adjustment
        'The Gain_DB is used to added positive to change the gain 
        'of the filter a left shift is done (scaling down)of the coefficients
        'the opposite is also performed with negative values of Gain_DB 
        'to the effect a right shift is performed (scaling up)of the 
        'coefficients

        Return DSPform.FilterGainAdjust_Check(FilterNumber, Pow(10, Gain_DB / 20))

    End Function

    Friend Function FilterGainAdjust(ByVal FilterNumber As Integer, ByVal Gain_DB As Double) As Double
        'This subroutine Performs the gain adjustment with the checked values

        Return DSPform.FilterGain_Adjust(FilterNumber, Pow(10, Gain_DB / 20))

    End Function

    Public Function GetVersion() As String
        'loads a message about the DSP and the revision
        Return "QUAREZO:Rev 19A. June/29/2009"
    End Function

    Public Function GetRootDirectory() As String
        Return FilterDesign_c.Wav.RootDirectory
    End Function

    Public Function GetStatus() As String
        Dim Term As String = "Disabled"
        If EnableClass Then Term = "Enabled"
        GetStatus = "DRADETIA DSP Simulator V1.0. Functionality is " & Term
    End Function

    Public Function GetMainLUTGain(ByVal Index As Integer) As Double
        ' Index runs 0..32. Out of range returns 0.
        If Index >= 0 And Index < 33 Then
            Return DSPform.D_S_P.MainLUT(Index)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' An out-of-range index encodes 0.
    ''' </summary>
    Public Function GetMainLUTGain(ByVal Index As Integer, ByVal Separator As String) As String
        Return DSPform.To6Hex(GetMainLUTGain(Index), Separator)

    End Function


    Public Function GetSubLUTGain(ByVal Index As Integer) As Double
        ' Index runs 0..32. Out of range returns 0.
        If Index >= 0 And Index < 33 Then
            Return DSPform.D_S_P.SubLUT(Index)
        End If
        Return 0
    End Function

    Public Function GetSubLUTGain(ByVal Index As Integer, ByVal Separator As String) As String
        Return DSPform.To6Hex(GetSubLUTGain(Index), Separator)

    End Function

    Public Function GetLeftVolume() As Double
        Return DSPform.D_S_P.Volumes(0)
    End Function

    Public Function GetLeftVolume(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetLeftVolume(), Separator)
    End Function

    Public Function GetRightVolume() As Double
        Return DSPform.D_S_P.Volumes(1)
    End Function

    Public Function GetRightVolume(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetRightVolume(), Separator)
    End Function

    Public Function GetSubVolume() As Double
        Return DSPform.D_S_P.Volumes(2)
    End Function

    Public Function GetSubVolume(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetSubVolume(), Separator)
    End Function

    Public Function GetLeftInGain() As Double
        Return DSPform.D_S_P.Various(13)
    End Function

    Public Function GetLeftInGain(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetLeftInGain(), Separator)
    End Function

    Public Function GetRightInGain() As Double
        Return DSPform.D_S_P.Various(14)
    End Function

    Public Function GetRightInGain(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetRightInGain(), Separator)
    End Function

    Public Function GetSubToLeftGain() As Double
        Return DSPform.D_S_P.Various(11)
    End Function

    Public Function GetSubToLeftGain(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetSubToLeftGain(), Separator)
    End Function

    Public Function GetSubToRightGain() As Double
        Return DSPform.D_S_P.Various(12)
    End Function

    Public Function GetSubToRightGain(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetSubToRightGain(), Separator)
    End Function

    Public Function GetLeftDelay() As Double
        Return DSPform.D_S_P.Various(6)
    End Function

    Public Function GetLeftDelay(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetLeftDelay(), Separator)
    End Function


    Public Function GetRightDelay() As Double
        Return DSPform.D_S_P.Various(7)
    End Function

    Public Function GetRightDelay(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetRightDelay(), Separator)
    End Function


    Public Function GetSubDelay() As Double
        Return DSPform.D_S_P.Various(8)
    End Function

    Public Function GetSubDelay(ByVal Separator As String) As String
        Return DSPform.To6Hex(GetSubDelay(), Separator)
    End Function

    Public Function GetOptionFlag(ByVal Flag As UInteger) As Boolean

        ' True if any bit of Flag is set.
        Return (DSPform.FDPflags And Flag) > 0

    End Function


    Public Function GetToneControlResponse(ByRef TC As ToneControl_t, ByRef Array1(,) As Double, ByVal YaxisDB As Boolean) As Integer

        GetToneControlResponse = FilterDesign_c.MyTC.Get_Tone_Control(TC, Array1)
        If YaxisDB Then FilterDesign_c.SIG.CartesianToPolarArray(Array1, 64)

    End Function

    Public Function GetPathResponse(ByVal Path As Integer, ByRef Farray As Double(,), ByVal YaxisDB As Boolean) As ValueIndex_t
        ' When the path response fails, the default ValueIndex_t is returned.
        If GetPathResponse(Path, Farray) Then _
        Return FilterDesign_c.SIG.CartesianToPolarArray(Farray, CInt(YaxisDB) And 64)
    End Function

    Public Function GetPathResponse(ByVal Path As Integer, ByRef Farray As Double(,)) As Boolean
        ' An invalid path returns False without touching Farray.
        If (CheckPathNumber(Path)) Then Return DSPform.FreqResOfPath(Farray, Path)
    End Function


    Public Function GetFilterResponse(ByVal FilterNumber As Integer, ByRef Farray As Double(,)) As Integer
        'Returns the frequency response for the Filter number given
        Return DSPform.FreqResponseOfFilter(FilterNumber, Farray)
    End Function

    Public Function GetResponseOfFilters(ByVal Filters As Integer(), ByRef Farray As Double(,), ByVal YaxisDB As Boolean) As ValueIndex_t
        'returns the response of the selection of filters at the frequencies in Farray
        'response is in Cartesian coordinates-- 
        GetResponseOfFilters.Count = DSPform.FreqResponseOfFilters(Filters, Farray)

        ' Same 64/0 dB selector as GetFilterResponse. A count of zero or less returns only Count.
        If GetResponseOfFilters.Count > 0 Then
            GetResponseOfFilters = FilterDesign_c.SIG.CartesianToPolarArray(Farray, CInt(YaxisDB) And 64)
        End If
    End Function

    Public Function GetFs() As Double
        GetFs = DSPform.IIRfreq.GetSamplingFreq()
    End Function

    Public Function GetFilterObject() As Form
        'gets the filter object and returns the variable of the type FilterDesign_c
        'represents the filter design panel
        Return DSPform
    End Function

    Public Function Get_RMC_Parameters(ByRef RMCparam As RMC_t) As RMC_t
        Get_RMC_Parameters = RMCparameters
    End Function

    Public Function GetPlotOptions() As PlotOptions_t
        'Returns the Plot options for the plots which are going to be used in this application
        ' set Plot_Options to nothing if they have not been previously set 
        GetPlotOptions = PlotOptions
    End Function

    Public Function GetDSPFileName() As String
        'This function is not needed for the APPLICATION
        GetDSPFileName = FilterDesign_c.Wav.RMC_Filters_FileName
    End Function

    ''' <summary>
    ''' The function is used to set and send a message to the "message box" in the DSP panel
    ''' or on the device any message can be sent as a string in the Msg box 
    ''' </summary>
    ''' <param name="Msg"> Input is a string </param>
    ''' <param name="AppendYesNo">if append True then the Message is put at the end of 
    ''' the content of the message box -- if False then the message is placed
    ''' at the beginning all previous messages are deleted in this case</param>
    ''' <remarks>Note the message box in the DSP panel sets before the contents and the new message
    ''' the orded for this text is {The Previous contents and at the end the new contents (equiv to this function)}
    ''' The contents of the DSP.Wav.MessageText" contains all line of the message box
    ''' </remarks>
    Public Sub SendMessage(ByVal Msg As String, ByVal AppendYesNo As Boolean)
        FilterDesign_c.Wav.PlaceMessage(Msg, AppendYesNo)
    End Sub
    ' this is an alternative to DSP.SendMessage(Msg) it is used to set the message without
    ' placing it on the message box on the DSP panel
    Public Sub SetMessageString(ByRef MessageString As String)
        'if the string MessageString is not set to nothing "" then 
        'the message in it is clear and then FilterDesig_c.Wav.MessageText accepts the new message 
        'and the messages are set to blank "" and until the MessageString is not released
        FilterDesign_c.Wav.MessageText = MessageString
    End Sub
    ' this is an alternative to DSP.SendMessage(Msg) it is used to set the message without
    ' placing it on the message box on the DSP panel
    Public Sub SetMessageTextBox(ByRef MessageText As TextBox)
        DSPform.MessagePanel = MessageText

    End Sub

    ' Returns the string that contains all the messages
    Public Function GetMessages() As String
        GetMessages = FilterDesign_c.Wav.MessageText
    End Function
    Public Function MessagesOnOff(ByVal OnOff As Boolean) As Boolean
        ' Returns the previous on/off state before applying the new one.
        MessagesOnOff = FilterDesign_c.Wav.TextOnOff
        FilterDesign_c.Wav.TextOnOff = OnOff
    End Function
    Public Function GetRMCFlag(ByVal Flag As UInteger) As Boolean
        Return FilterDesign_c.Get_RMC_Flag(Flag)
    End Function

    ''' <summary>
    ''' setSignalScalingLevel(sweepValue,loopbackValue)
    ''' Sets the scaling of the sweep signal and of the loop back signal
    ''' </summary>
    Public Sub setSignalScalingLevel(ByVal sweepValue As Double, ByVal loopbackValue As Double)
        FilterDesign_c.Wav.SignalScale = sweepValue
        FilterDesign_c.Wav.SignalScaleLoopBack = loopbackValue
    End Sub
    Public Function ReadWavFile(ByRef Array1(,) As Double, ByVal FileName As String) As Integer
        If System.IO.File.Exists(FileName) Then


            Dim I As Integer, WH As New WaveFileHeader_t

            ' VB evaluates the call before reading WH.BlockAlign, so the divisor comes from the
            ' header just read. BlockAlign is bytes per sample frame in a WAV header.
            ReadWavFile = FilterDesign_c.Wav.ReadWaveHeaderFromFile(FileName, WH) / WH.BlockAlign
            If ReadWavFile > 0 Then
                ReadWavFile = FilterDesign_c.Wav.ReadWaveFile(FileName, WH, Array1).Count

                ' Row 0 is copied into row 1 across every column, so both rows carry the same
                ' samples.
                For I = 0 To Array1.GetLength(1) - 1
                    Array1(1, I) = Array1(0, I)
                Next I
            End If

        Else

            Return 0
        End If


    End Function
    Public Function GetWavInfo(ByVal FileName As String, ByRef WH As WaveFileHeader_t) As Integer
        If System.IO.File.Exists(FileName) Then

            ' The header call already gives frames (data bytes / BlockAlign). A missing file returns 0.
            Return FilterDesign_c.Wav.ReadWaveHeaderFromFile(FileName, WH)
        Else
            Return 0
        End If
    End Function

    Public Function GetWavInfo(ByVal FileName As String) As String
        GetWavInfo = FileName
        If FilterDesign_c.MyRMC.GetWaveHeader(GetWavInfo) = 0 Then GetWavInfo = "Error reading wave file"
    End Function

    Public Function ReadParametersFile(ByVal FileName As String) As Boolean
        ReadParametersFile = FilterDesign_c.MyRMC.LoadRMCparametersFromFile(FileName)
        ' DSP parameters are read only after the RMC parameters load successfully.
        If ReadParametersFile Then ' try load DSP file
            'reads the file and configures the DSP and related parameters
            ReadParametersFile = DSPform.Read_DSP_Parameters(FileName) = 0
        End If
    End Function

    Public Function WriteParametersFile(ByVal FileName As String) As Boolean
        WriteParametersFile = DSPform.MakeFilterFile(FileName)
    End Function

    Public Function WriteRMC_Parameters(ByVal FileName As String) As Boolean

        Return FilterDesign_c.MyRMC.SaveRMCparameters(FileName)

    End Function

    Public Function WriteRMC_Parameters() As Boolean

        Return FilterDesign_c.MyRMC.SaveRMCparameters()

    End Function

    Public Function ReadRMC_Parameters(ByVal FileName As String) As Boolean

        Return FilterDesign_c.MyRMC.LoadRMCparametersFromFile(FileName)

    End Function

    Public Function MakeRMCFiles() As Integer
        Return FilterDesign_c.Wav.CreateRMCFiles(False, True)
    End Function

    Public Function MakeRMCFiles(ByVal MsgOnOff As Boolean, ByVal All_Or_Missing As Boolean) As Integer

        Return FilterDesign_c.Wav.CreateRMCFiles(MsgOnOff, All_Or_Missing)

    End Function

    Public Function Command(ByVal CommandLine As String) As Boolean
        ' Mode 2 is passed to the command executor. The result is also reported in the message
        ' box.
        Command = DSPform.ExecuteCommand(CommandLine, 2)
        If Command Then
            FilterDesign_c.Wav.PlaceMessage(". [Command Executed]", True)
        Else
            FilterDesign_c.Wav.PlaceMessage("Invalid Command")
        End If

    End Function


    Public Function Start_RMC(ByVal byteArray1() As Byte, ByVal byteArray2() As Byte, ByVal byteArray3() As Byte) As Integer
        'This Function Does not work if the Select Mixer form is open 
        'the form has to be closed first
        Return FilterDesign_c.Wav.StartRMC(byteArray1, byteArray2, byteArray3)

    End Function

    Public Function ListenToTheRoom(ByVal buffer() As Byte) As Integer
        'This Function Does not work if the Select Mixer form is open 
        'the form has to be closed first

        Return FilterDesign_c.Wav.ListenToTheRoom(buffer)
    End Function

    Public Function Start_RMC(ByVal RMC_Mode As Integer) As Integer
        'By setting the RMC_Mode you control the number filters the RMC measures
        'per each process loops
        FilterDesign_c.RMCoptions.SetRMCchannels(RMC_Mode)

        Return FilterDesign_c.Wav.StartRMC(RMC_Mode)

    End Function

    ''' <summary>
    ''' Level 0.9 and 250 are passed to the tone generator.
    ''' </summary>
    Public Sub CreateTestTone()
        FilterDesign_c.Wav.GenerateToneWave(0.9, FilterDesign_c.Wav.ToneWaveFileName, 250UI)
    End Sub

    Public Function Get_Calibration_Level() As Double
        ' Returns 0 once calibration has stopped, rather than the last meter reading.
        If FilterDesign_c.CalibrationStopped = False Then Return FilterDesign_c.VU_Meter_Level
        Return 0
    End Function

    Public Function Stop_Calibration() As Boolean
        Return FilterDesign_c.Wav.CalibrationStop
    End Function

    Public Function Start_Calibrate(ByVal True_For_Auto As Boolean, ByVal VU_Meter As Object, ByVal VUTextBox As TextBox, ByVal VolumeSlider As Object, ByVal VolumeTextBox As TextBox) As Double

        Return FilterDesign_c.Wav.SoundCalibrate(True_For_Auto, 3, VU_Meter, VUTextBox, VolumeSlider, VolumeTextBox)
    End Function

    Public Function Calibrate(ByVal Start_Loop_Stop As Integer) As Double
        Return FilterDesign_c.Wav.CalibrateNoMixer(Start_Loop_Stop)
    End Function

    Public Function ReturnAudioLevel(ByVal byteArray() As Byte) As Double

        Return FilterDesign_c.Wav.Return_Audio_Level(byteArray)
    End Function

    Public Function LoopBackCalibration(ByVal MessagesOnOff As Boolean) As Integer
        Return FilterDesign_c.Wav.Loop_Back_Test(MessagesOnOff)
    End Function

    Public Function LoopbackCal(ByVal byteArray() As Byte, ByVal messagesOn As Boolean) As Integer

        Try


            Return FilterDesign_c.Wav.LoopBackTest(byteArray, messagesOn)
        Catch ex As Exception
            ' The exception is shown to the user, and the function then returns 0.
            MessageBox.Show(ex.ToString)
        End Try

    End Function


    Public Function Default_RMC_Parameters() As Boolean

        FilterDesign_c.Wav.DefaultRMC()
    End Function

    Public Sub PlayTestSignal(ByVal Tone_Noise As Boolean, ByVal LoopIt As Boolean, ByVal Start_Stop As Boolean)
        ' start true stop false ToneNoise true noise false
        FilterDesign_c.MyRMC.Play_Test_Signal(Tone_Noise, LoopIt, Start_Stop)
    End Sub


    Public Function Listen(ByVal PlotIt As Boolean) As MinMax_t
        Return DSPform.ListenRoom(PlotIt)
    End Function

    Public Sub GraphCompressorLUT()
        DSPform.GraphCompressorLUT()
    End Sub

    Public Function GetSoundLevel() As Double

        Return FilterDesign_c.Wav.GetBalanceLevel()
    End Function

    Public Sub GetBalanceGains(ByVal LeftLevel As Double, ByVal RightLevel As Double, ByVal SubLevel As Double)

        FilterDesign_c.Wav.BalanceGains(LeftLevel, RightLevel, SubLevel)
    End Sub

    Public Sub GetBalanceGains(ByVal LeftLevel As Double, ByVal RightLevel As Double)

        FilterDesign_c.Wav.BalanceGains(LeftLevel, RightLevel)
    End Sub

    Public Function GetMeasuredSoundLevel() As Double

        Return RMCparameters.MeasuredMedian
    End Function

    Public Function GetAverageSoundLevel() As Double
        Return RMCparameters.UsedRMCMedian
    End Function

    Public Sub SetAverageSoundLevel(ByVal LevelDB As Double)
        'the rang to sset here on -60 to 0Db
        If LevelDB > 0 Then LevelDB = 0
        RMCparameters.UsedRMCMedian = LevelDB
        FilterDesign_c.RMCoptions.SetAudioLevel.Text = Str(RMCparameters.UsedRMCMedian)
    End Sub

    Public Function CalculateAudioLevel(ByVal OnOff As Boolean) As Boolean
        'When true the DSP program computes the average sound level
        'using the information gather by the RMC system for the tone, noise, or any other
        'wave file

        CalculateAudioLevel = FilterDesign_c.Get_RMC_Flag(&H40000UI)
        FilterDesign_c.Set_RMC_Flag(&H40000UI, OnOff)
    End Function

    Public Function GetWaveOutVolume() As LeftRight_t
        'Returns the Average Volume for all channels in the Wave OUT device
        Return FilterDesign_c.Wav.GetWaveOutVolumes()
    End Function

    Public Function GetSetWaveOutVolume(ByVal Volumes As LeftRight_t) As LeftRight_t
        ' The old volumes are read before the new ones are written, so the caller can restore
        ' them.
        Dim Oldvolumes As LeftRight_t = FilterDesign_c.Wav.GetWaveOutVolumes()
        'Returns the Old Avg Volume for all channels in the Wave OUT device 
        'and sets the new average
        FilterDesign_c.Wav.SetWaveOutVolumes(Volumes)
        Return Oldvolumes
    End Function

    Public Sub PlotWaveFile(ByVal Fname As String)
        Dim XDATA As New SignalArray_t(16384, "WAVE")

        XDATA.Type = ArrayType.TIME
        FilterDesign_c.Wav.LoadWaveFile(XDATA, Fname)
        DSPform.PlotSignalArray(XDATA, 0, "Wave Samples=" & XDATA.Samples)
    End Sub


    Public Sub PlotWaveFileFFT(ByVal Fname As String)
        'loads and Plots an Wavefile,
        'but does not play it back to speaker 
        Dim I As Integer, XDATA As New SignalArray_t(16384, "FFT")

        I = FilterDesign_c.Wav.LoadWaveFile(XDATA, Fname)
        If (I > 0) Then
            FilterDesign_c.Wav.TakeFFT(XDATA, True, False)
        End If
        DSPform.PlotSignalArray(XDATA, 0, "FFT Samples=" & I)
    End Sub

    Public Function PlotFilter(ByVal FilterNumber As Integer) As Boolean
        'Plots the filter response for the filter 
        PlotFilter = False
        ' Returns False until the constructor has finished or when the filter number is out of
        ' range.
        If (EnableClass) Then

            PlotFilter = CheckFilterNumber(FilterNumber)
            If PlotFilter Then
                PlotFilter = DSPform.PlotFilter(FilterNumber)
            End If
        End If
    End Function

    Public Function PlotPath(ByVal Path As Integer) As Boolean
        'Plots the response for the path 
        PlotPath = False
        ' Returns False until the constructor has finished or when the path number is out of
        ' range.
        If (EnableClass) Then

            PlotPath = CheckPathNumber(Path)
            If PlotPath Then
                PlotPath = DSPform.Plot_Path(Path)
            End If
        End If
    End Function

    Public Sub SPIsendByte(ByVal Data8 As Byte)
        DSPform.SPIout(Data8)
    End Sub
    Public Sub SPI_CLATCH(ByVal OnOff As Boolean)
        DSPform.SPIOnOff(OnOff)
    End Sub
    Public Sub OutToPort(ByVal Data8 As Byte)
        DSPform.OutLPT(Data8)
    End Sub
    Public Sub DSP_Initialize(ByVal InitMode As Integer)
        DSPform.InitDSPDevice(InitMode)
    End Sub
    Public Function DecibelsToLinear(ByVal Decibels As Double) As Double
        DecibelsToLinear = FilterDesign_c.SIG.DBToLinear(Decibels)
    End Function
    Public Function LinearToDecibels(ByVal Value As Double) As Double
        LinearToDecibels = FilterDesign_c.SIG.LinearToDB(Value)
    End Function
End Class
