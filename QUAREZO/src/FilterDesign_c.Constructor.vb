Partial Friend Class FilterDesign_c
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result codes of the RMC measurements; MyRMC.GetRMCerrorString gives their text. They sit
    ''' between the fixed codes Wave_c returns (-1, -2, -6, -9 to -11, -13, -19, -21 to -28).
    ''' </summary>
    Friend Enum MRS As Integer
        ''' <summary>
        ''' The members carry fixed codes rather than positions, so a new member needs a negative
        ''' value not already used here or by Wave_c.
        ''' </summary>
        No_Signal_Found = -3
        CLIPPING_OF_DATA = -4
        Noise_is_too_High = -5
        FFT_File_Not_Found = -7
        UNABLE_TO_SAVE_DATA_FILE = -8
        Cannot_erase_old_capture = -12
        READING_FILES = -14
        UNABLE_TO_WRITE_TO_HD = -15
        LINEARITY_IS_TOO_LOW = -16
    End Enum

    ''' <summary>
    ''' Name suffix of a single sided spectrum.
    ''' </summary>
    Private Const FSR1 As String = "_SEMI"

    ''' <summary>
    ''' Fills the lookup tables first, then builds the objects, then probes the port, and attaches
    ''' the event handlers last. KeyStrings must keep its 30 entries, because CheckEndOfField scans
    ''' indexes 0 to 29. DSP_Fs goes only to the IIR frequency response and RMC_Fs only to Wave_c,
    ''' so the two rates can differ.
    ''' </summary>
    Friend Sub New(ByVal DSP_Fs As Double, ByVal RMC_Fs As Double)
        InitializeComponent()

        ' Section keys of the parameter file, by enum KEY. Brackets keep each one out of the
        ' value lines, and they hold no spaces or underscores, which the reader strips.
        KeyStrings = New String() {"[COEFFICIENTS]",
            "[LEQ1]", "[LEQ2]", "[LEQ3]", "[LEQ4]", "[LEQ5]", "[LEQ6]", "[LEQ7]",
            "[REQ1]", "[REQ2]", "[REQ3]", "[REQ4]", "[REQ5]", "[REQ6]", "[REQ7]",
            "[LXO1]", "[LXO2]", "[RXO1]", "[RXO2]", "[SXO1]", "[SXO2]", "[SXO3]", "[RMS]",
            "[DSPPARAMETERS]", "[QUAREZO]", "[MAINLUT]", "[SUBLUT]", "[VARIOUS]", "[VOLUMES]", "[ENDPARAMETERS]"}
        ' Entries per key, as Save_DSP_Parameters writes them.
        DataSize = New UShort() {5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5, 5,
            0, 0, 33, 33, 19, 3, 0}
        ' These 19 names match in count the 19 entries DataSize gives the [VARIOUS] key.
        VariousNames = New String() {"Threshold", "PostGain", "CommonDelay", "CompThreshold", "PostGainMixer",
            "CompAttack", "LeftDelay", "RightDelay", "SubDelay", "RMSCutoff", "BBE", "SubToLeft", "SubToRight",
            "LeftInSub", "RightInSub", "CompMakeUp", "LimiterMakeUp", "SubHighPass", "SubMonoHighPass"}
        ' Same order as the five values each bank line gives, which Read_DSP_Parameters copies
        ' into Type, Fo, Q, Boost and Gain.
        FilterSpecNames = New String() {"Type", "Fo", "Q", "Boost", "Gain"}
        ' The 22 names follow KeyStrings 1 to 22, so bank J has FilterNames(J) and keyword 1 + J.
        ' For example, bank 21 is "RMS" and "[RMS]".
        FilterNames = New String() {"Left EQ 1", "Left EQ 2", "Left EQ 3", "Left EQ 4", "Left EQ 5", "Left Bass",
            "Left Treble", "Right EQ 1", "Right EQ 2", "Right EQ 3", "Right EQ 4", "Right EQ 5", "Right Bass",
            "Right Treble", "Left Xover 1", "Left Xover 2", "Right Xover 1", "Right Xover 2", "Sub Xover 1",
            "Sub Xover 2", "Sub Xover 3", "RMS"}
        PathNames = New String() {"Coefficients", "Left EQ", "Right EQ", "Left Xover", "Right Xover", "Sub Xover",
            "Left Path", "Right Path", "Sub Path", "Left RMC", "Right RMC"}
        ' In enum Com order. A line runs the first command found anywhere in it, so no word may
        ' appear in a later command's line: PLOT is an option of several commands, hence GRAPH.
        CommandStrings = New String() {"CLEAR", "PORT", "AUTOPLOT", "AUTOSTORE", "AUTOSEND", "AUTOSCALE",
            "INCREMENT", "FILEHEX", "FILETEXT", "AUTOFILE", "DAC", "DISPLAY", "MAINGAIN", "SUBGAIN", "VOLUME",
            "GAINS", "POLARITY", "RESET", "SETTINGS", "REFRESH", "GRAPH", "TONE", "LOAD", "SAVE", "RMC",
            "CALIBRATE", "FLAT", "LOWPASS", "HIGHPASS", "PEAKING", "RESONATOR", "ALLPASS", "SHELVING", "EXIT",
            "SHOW", "FILTER", "VERSION", "BALANCE", "LINEARITY", "SHIFT", "FLIP", "SWAPRI", "EXCHANGE",
            "NORMALIZE", "F=T", "T=F", "F=F*T", "T=T*F", "T*K", "F*K", "WAIT", "FFT", "CORRELATE", "BATCH",
            "DEBUG", "ZEROPAD"}
        ' One entry per CommandStrings entry, index for index, with 56 in each. A new command
        ' needs its help text inserted at the same position.
        CommandHelp = New String() {" [ARRAYS|TARRAY|FARRAY]: clears the arrays",
            "=hex | PORT DEFAULT: parallel port address",
            " YES|NO: plot after Calculate",
            " YES|NO: store after Calculate",
            " YES|NO: send to the DSP on Store",
            " YES|NO: store after Scale",
            " YES|NO: next filter after Store",
            " YES|NO [DELIMITER=c]: hex data in the parameter file",
            " YES|NO: parameters in the parameter file",
            "=n: capture copies Auto_Saved_n.wav, 0 off",
            " YES|NO: sub path through the DAC output filter",
            " HEX|DECIMAL: coefficient display",
            "=dB: main compressor gain",
            "=dB: sub compressor gain",
            " L=dB R=dB S=dB: volumes",
            " LinS=dB RinS=dB SinL=dB SinR=dB: path gains",
            " VL+|- VR+|- VS+|- LinS+|- RinS+|- SinL+|- SinR+|-: polarities",
            " [FILTERS]: DSP parameters or all filters to default",
            " FLAGS=hex | FOLDER=path: parameter flags, working folder",
            ": redraws the panel",
            " FILTER=n | path name | LUT | TARRAY | FARRAY | OPTIONS [OFF]: plots",
            " [OFF]: tone control panel",
            " path | TARRAY path | FARRAY path: loads a parameter file or an array",
            ": saves the parameter file",
            " PANEL | OPTIONS [OFF] | START: RMC panels, START flattens the filters",
            " [AUTO]: calibrates the sound level",
            " G=dB FILTER=n [PLOT]: flat filter",
            " F=Hz Q=q G=dB FILTER=n [PLOT]: low pass",
            " F=Hz Q=q G=dB FILTER=n [PLOT]: high pass",
            " F=Hz Q=q B=dB G=dB FILTER=n [PLOT]: peaking",
            " F=Hz Q=q G=dB FILTER=n [PLOT]: resonator",
            " F=Hz Q=q G=dB FILTER=n [PLOT]: all pass",
            " F=Hz Q=q B=dB G=dB FILTER=n [PLOT]: shelving",
            ": hides the panel",
            ": shows the panel",
            " PANEL [OFF]: shows or hides the panel",
            ": program revision",
            " [ALL]: measures the balance gains",
            "=dB: linearity test",
            "=n: shifts Tarray by n samples",
            ": reverses Tarray",
            ": swaps real and imaginary parts of Tarray",
            ": exchanges Tarray and Farray",
            ": scales Tarray to a peak of 0.9",
            " [PLOT]: copies Tarray to Farray",
            " [PLOT]: copies Farray to Tarray",
            " [PLOT]: Farray times Tarray",
            " [PLOT]: Tarray times Farray",
            "=k: Tarray times k",
            "=k: Farray times k",
            "=msec: waits",
            " [AVERAGES=n]: FFT of Tarray into Farray",
            " [REF] [PLOT]: correlates Tarray and Farray",
            " path: runs a command file",
            " ON|OFF: debug output",
            "=n: pads Tarray with zeros to n samples"}

        IIRfreq = New CM_IIR_1.FreqResp(DSP_Fs)
        IIRcalc = New CM_IIR_1.IIR
        D_S_P = New DSP_t(0)
        ' 22 banks, matching the loop over J = 0 to 21 in Read_DSP_Parameters and the 22
        ' FilterNames.
        Fbank = New FilterData_t(22)
        Fblock = New FilterBlock_t(True)
        Timer3 = New Timer
        ' Wave_c reads MyRMC's meter panel, so the RMC panel comes first.
        MyRMC = New RMC_c
        Wav = New Wave_c(RMC_Fs)
        RMCoptions = New RMCoptions_c
        MyTC = New ToneControl_c
        PlotOptionsPanel = New PlotOptions_c
        MyPlot = New Plot1_c
        GraphLUT = New PlotLUT_c
        Local_Initialize()
        ' The port read is only a probe. Its value is discarded, and any exception, whatever its
        ' cause, leaves InOutdllExist False instead of stopping construction.
        Try
            InpOut32_Declarations.Inp(CShort(PortAddress))
            InOutdllExist = True
        Catch ex As Exception
            InOutdllExist = False
        End Try
        ' Handlers are attached only after every member above exists, so Timer3Event,
        ' Filter_Design_Load and Filter_Design_FormClosing never find one of them unset.
        AddHandler Timer3.Tick, AddressOf Timer3Event
        AddHandler Me.Load, AddressOf Filter_Design_Load
        AddHandler Me.FormClosing, AddressOf Filter_Design_FormClosing
    End Sub

    ''' <summary>
    ''' Exports the double sided spectrum and, from its lower half, the single sided magnitude
    ''' that SafeFFT_Routine allocated, then plots both.
    ''' </summary>
    Private Sub ExportAndPlotFFT(ByRef _FFT As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef _SemiFFT As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Name As String)
        ' The copy length comes from _SemiFFT.Samples, so the caller's allocation decides how many
        ' bins are kept. With 512 samples, bins 0 to 511 of _FFT are copied.
        SIG.CopyArrayToArray(_FFT, 0, _SemiFFT.Samples - 1, _SemiFFT, 0, 0)
        ' Conversion runs on the copy only, so _FFT is exported and plotted still in Cartesian
        ' form.
        SIG.CartesianToPolarSignal(_SemiFFT, 0)
        _FFT.Type = Define.SignalType.FFT
        _SemiFFT.Type = Define.SignalType.FFT_Polar
        ' The half starts at bin 0 of the same transform, so it keeps the same bin spacing.
        _SemiFFT.Fbin = _FFT.Fbin
        ' WorkDirectory is joined with no separator, so it must already end in one. A Name of
        ' "Left" writes "Left.txt" here and "Left_SEMI.txt" on the next line.
        Wav.ExportArray(_FFT, Wav.WorkDirectory & Name & ".txt", False)
        Wav.ExportArray(_SemiFFT, Wav.WorkDirectory & Name & FSR1 & ".txt", False)
        PlotArray(_FFT, 0, Name)
        PlotArray(_SemiFFT, 1, Name & FSR1)
    End Sub
End Class
