''' <summary>
''' Types shared by the panels, DSPSIM and Wave_c. It inherits the library definitions, so
''' Define.MinMax_t, Define.FilterType and the rest resolve here as well.
''' </summary>
Public Class Define
    Inherits CM_IIR_1.Define

    ''' <summary>
    ''' Order in which a filter's coefficients go to the DSP addresses: B0, B1, B2, A1, A2.
    ''' </summary>
    Friend Shared ReadOnly ABindexing() As Integer = {2, 3, 4, 0, 1}
    ''' <summary>
    ''' The left RMC correction filters, 1 to 5.
    ''' </summary>
    Friend Shared ReadOnly LeftRMC_EQ() As Integer = {1, 2, 3, 4, 5}

    Public Structure RMC_t
        Dim OptionsFlags As UInt32
        Dim PolarityFlags As UInt32
        Dim UseFilters As UInt32
        Dim Fs As Double
        Dim Samples As Integer
        Dim SweepLowHz As Double
        Dim SweepHighHz As Double
        Dim MedianStartHz As Double
        Dim MedianEndHz As Double
        Dim RMClowHz As Double
        Dim RMChighHz As Double
        Dim IgnoreFreqL As Double
        Dim IgnoreFreqH As Double
        Dim SubFrequency As Double
        Dim MaxResonances As Integer
        Dim MaxQ As Double
        Dim Qskew As Double
        Dim Threshold As Double
        Dim DeltaSlope As Double
        Dim DiffAlpha As Double
        Dim AmbientNoise As Double
        Dim NoiseData As Double
        Dim HighSignalLevel As Double
        Dim LowSignalLevel As Double
        Dim CalibrationLow As Double
        Dim CalibrationHigh As Double
        Dim LoopBackLow As Double
        Dim LoopBackHigh As Double
        Dim SpectralWindow As Integer
        Dim SpectralBeta As Double
        Dim Window_Bins As Integer
        Dim WinType As Integer
        Dim Beta_F1 As Double
        Dim Beta_F2 As Double
        Dim Beta_1 As Double
        Dim Beta_2 As Double
        Dim FFTscale As Double
        Dim DCscale As Double
        Dim FFT_Averages As Integer
        Dim ToneFrequency As Double
        Dim ToneAmplitude As Double
        Dim MaxFlyTime As Double
        Dim CorrelationQuality As Double
        Dim PropGain As Double
        Dim IntegralGain As Double
        Dim DerivGain As Double
        Dim PIDloops As Double
        Dim LinearityDeviation As Double
        Dim SystemDelay As Double
        Dim FlyTime As Double
        Dim MeasuredDelay As Double
        Dim MeasuredDelayIndex As Integer
        Dim MeasuredLinearity As Double
        Dim MeasuredCorrelationQ As Double
        Dim MeasuredAverage As Double
        Dim MeasuredPeak As Double
        Dim MeasuredAmbient As Double
        Dim MeasuredMedian As Double
        Dim UsedRMCMedian As Double
        Dim Balance_Left As Double
        Dim Balance_Right As Double
        Dim Balance_Sub As Double
    End Structure

    Public Structure PlotOptions_t
        Dim StartFreq As Double
        Dim StopFreq As Double
        Dim SpanDB As Double
        Dim Ymax As Double
        Dim Ymin As Double
        Dim Norm As Boolean
        Dim Scaling As Boolean
        Dim XaxisLog As Boolean
        Dim YaxisDB As Boolean
        Dim AutoScale As Boolean
        Dim AutoPlot As Boolean
        Dim Swap As Boolean
    End Structure

    ''' <summary>
    ''' The fields of the 44-byte RIFF/WAVE header, in file order.
    ''' </summary>
    Public Structure WaveFileHeader_t
        Dim RIFFString As String
        Dim ChunkSize As Integer
        Dim WaveString As String
        Dim FmtString As String
        Dim SubChunk1Size As Integer
        Dim AudioFormat As UShort
        Dim NumberOfChannels As UShort
        Dim SamplingFreq As Integer
        Dim ByteRate As Integer
        Dim BlockAlign As UShort
        Dim BitsPerSample As UShort
        Dim DataString As String
        Dim SubChunk2Size As Integer
    End Structure

    Public Structure WaveParameters_t
        Dim RecSampleRate As UInt32
        Dim RecBits As Short
        Dim RecChannels As Short
        Dim RecBlockAlign As Short
        Dim RecBytesPerSec As UInt32
    End Structure

    Public Structure GenWave_t
        Dim Fs As Double
        Dim Samples As Integer
        Dim StartFreq As Double
        Dim EndFreq As Double
        Dim Amplitude As Double
        Dim SweepMode As UInt32
    End Structure

    Public Structure LeftRight_t
        Dim Left As Double
        Dim Right As Double
    End Structure

    Public Structure Triplet_t
        Dim CH1 As Double
        Dim CH2 As Double
        Dim CH3 As Double
    End Structure

    Public Structure Filter_t
        Dim Coeff() As Double
        Dim Spec As Filter_Spec
    End Structure

    ''' <summary>
    ''' Bass and treble shelves of both EQ paths (filters 6, 13 and 7, 14); gains in dB.
    ''' </summary>
    Public Structure ToneControl_t
        Dim BassGain As Double
        Dim BassFreq As Double
        Dim TrebleGain As Double
        Dim TrebleFreq As Double
    End Structure

    Public Structure XoverFilter_t
        Dim Fo As Double
        Dim Q As Double
    End Structure
End Class

Public Delegate Function TemplateSoundOut(ByVal WaveFile As String, ByVal SoundMode As UInteger) As Boolean

''' <summary>
''' Bits of RMCparameters.OptionsFlags (Set_RMC_Flag, SetGetRMCFlags). The default &amp;H63FDD4
''' sets Use_Capture, UseRemoveDC, CreateFiles, Use_Sweep_Calibration, Plot_Filters and
''' Optimize_Filters.
''' </summary>
Public Enum RMCflags As UInt32
    Ignore_No_Data = &H1
    Ignore_Noisy_Data = &H2
    Use_Capture = &H4
    Ignore_Overflow = &H8
    UseRemoveDC = &H10
    Use_Paused = &H20
    CreateFiles = &H40
    Use_Sweep_Calibration = &H80
    Use_PreCalibrate = &H200
    Plot_Filters = &H400
    Optimize_Filters = &H800
    Use_Anther_Measured_Median = &H80000
    BetaFixVariable = &H100000
    DeBug = &H4000000
End Enum

''' <summary>
''' Faults that AnalyseTimeSignal finds in a capture.
''' </summary>
Public Enum RMCharacteristics As Integer
    Low_Signal = 1
    High_Signal = 2
    Large_Noisy_Signal = 4
    IIFT_Ref_Not_found = 8
    No_Signal_at_fs4 = 16
End Enum

''' <summary>
''' Bits of RMCparameters.PolarityFlags, read when the test waves are written.
''' </summary>
Public Enum RoomParameters As UInt32
    InvertPolarity = 1
    InvertMono = 2
    SwapChannels = 4
    InvertSub = 8
    SwapSub = 16
End Enum

''' <summary>
''' The PlaySound flags of the Windows API.
''' </summary>
Public Enum PlaySoundFlags As UInt32
    SND_ASYNC = &H1
    SND_LOOP = &H8
    SND_FILENAME = &H20000
End Enum

Public Enum GenerationMode_e As UInt32
    Decreasing = 1
End Enum

''' <summary>
''' Bits of FilterDesign_c.FDPflags that the panel and ExecuteCommand set and test.
''' </summary>
Public Enum FilterDesignFlags As UInt32
    AutoStore = &H200
    DisplayPlot = &H800
    IncrementEnabled1 = &H1000
    FORMAT_F_Z = &H2000
    FORMAT_Z_STUFF = &H4000
    AutoSend = &H8000
End Enum

''' <summary>
''' Slots of D_S_P.Various: the gains after the main and the sub compressor tables.
''' </summary>
Public Enum eVA As Integer
    PostGain = 1
    PostGainMixer = 4
End Enum
