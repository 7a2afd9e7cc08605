Imports CM_SIGNAL_MATHS_1.Define
''' <summary>
''' Fields shared by the IIR and FreqResp classes. LOG10_SPACE and DECIBELS are both True and are
''' used interchangeably for the log-grid flag.
''' </summary>
Public Class Define
    Inherits CM_SIGNAL_MATHS_1.Define
    '
    Friend Const CONFIG_FILE = "RMC_CONFIGURATION.TXT"
    Friend Const CONFIG_LINES = 4
    ' SPACE
    Public Const LOG10_SPACE = True
    Public Const LINEAR_SPACE = False
    ' FREQ_SPACE
    Public Const LINEAR = False
    Public Const DECIBELS = True
    '
    '== Freq Resp ====================
    '
    Public Enum FS_
        ''' <summary>
        ''' The order must match FreqResp.FsValues. _DEFAULT (index 7) keeps the current rate.
        ''' </summary>
        _48000
        _44100
        _24000
        _12000
        _8000
        _6000
        _3000
        _DEFAULT
    End Enum

    Public Const STANDARD_FS = 48000.0
    '
    Friend Const FS_RATIO = 2.1 ' Constant
    Friend Const MIN_FREQ = 10.0
    Friend Const MAX_FREQ = (STANDARD_FS / FS_RATIO)

    ''' <summary>
    ''' Same order as the five-slot AB array used everywhere: AB(0)=A1 through AB(4)=B2.
    ''' </summary>
    Enum COEF As Short
        A1
        A2
        B0
        B1
        B2
        COEFS
    End Enum

    '
    Public Const INFINITY = 1.0E+22
    '
    ''' <summary>
    ''' Row indexes of the 3-row frequency arrays: 0 real, 1 imaginary, 2 frequency.
    ''' </summary>
    Public Enum COMPLEX
        Real
        Imag
        Freq
    End Enum
    '
    '*** IIR FILTER ***
    '
    Enum SPEC
        TYPE
        Fo
        Q
        Boost
        Gain
    End Enum

    Enum FilterType As Short
        FLAT
        LOWPASS
        HIGHPASS
        PEAKING
        RESONATOR
        ALLPASS
        SHELVING
        COEFFICIENT
        END_FILTER_TYPE
        ''' <summary>
        ''' The filter-design panel's names for the same types: the boxes it enables for each name
        ''' are the parameters CalculateIIR reads for that type. Unknown marks a filter with no spec.
        ''' </summary>
        PreAmpGain = FLAT
        ShelfHi = PEAKING
        LowPassLx = RESONATOR
        HighPassLx = ALLPASS
        ShelfLo = SHELVING
        Biquad = COEFFICIENT
        Unknown = -1
    End Enum

    Enum SetFilterType As Short
        PEAK = FilterType.PEAKING
    End Enum

    Structure Filter_Spec
        Dim Type As Integer
        Dim Fo As Double
        Dim Q As Double
        Dim Boost As Double
        Dim Gain As Double
        Dim FsIndex As Integer
    End Structure
End Class
