Public Class Define

  Public Const MAX_INDEX As Integer = 15
  Public Const MAX_SIZE As Integer = 32768

  ''' <summary>
  ''' 1.0E-05 as a magnitude is 20*log10(1.0E-05) = -100 dB, matching NOISE_FLOOR_DB.
  ''' </summary>
  Public Const NOISE_FLOOR As Double = 1.0E-05
  Public Const NOISE_FLOOR_DB As Double = -100.0

  Public Const TO_DEG As Double = 180.0 / Math.PI
  Public Const TO_RAD As Double = Math.PI / 180.0

  Public Const REAL As Integer = 0
  Public Const IMAG As Integer = 1

  ''' <summary>
  ''' FREQ and TIME share 2, so one slot serves whichever axis the data uses.
  ''' </summary>
  Public Const FREQ As Integer = 2
  Public Const TIME As Integer = 2

  Public Const MAG As Integer = 0
  Public Const PHA As Integer = 1

  Public Structure Complex_t
    Public real As Double
    Public imag As Double
    Public Type As Integer
  End Structure

  Public Structure ArrayHeader_t
    Public Name As String
    Public Samples As Integer
    Public Type As Integer
    Public Flags As Integer
    Public Fs As Double
    Public Fbin As Double
    Public Scale As Double
  End Structure

  Public Structure MinMax_t
    Public Max As Double
    Public IndexMax As Integer
    Public Min As Double
    Public IndexMin As Integer
    Public Count As Integer
  End Structure

  Public Structure ValueIndex_t
    Public Value As Double
    Public Index As Integer
    Public Count As Integer
  End Structure

  Public Structure Indexes_t
    Public First As Integer
    Public Last As Integer
  End Structure

  Public Structure Power_Of_2
    Public Power As Integer
    Public Raised As Integer
  End Structure

  ''' <summary>
  ''' Each flag is its own bit from 64 up, so flags combine with Or.
  ''' </summary>
  Public Enum ArrayFlags As Integer
    MAG_IS_DB = 2 ^ 6
    PHA_IS_DEG = 2 ^ 7
    X_AXIS_LOG10 = 2 ^ 8
    Y_AXIS_DB = 2 ^ 9
    FULL_RANGE_FFT = 2 ^ 10
    Y_NORM_PLOT = 2 ^ 11
    BOTH_COLOMNS = 2 ^ 12
    PLOT_SCALE = 2 ^ 13
    NORMALIZE = 2 ^ 14
    IGNORE_DB = 2 ^ 15
  End Enum

  ''' <summary>
  ''' Control bits of the polar conversions (callers pass YaxisDB And 64 for dB, 16384 to
  ''' normalise); a set RADIANS_OR_DEGREES bit keeps the phase in radians.
  ''' </summary>
  Public Const COMPLEX_BIT_LOG As Integer = ArrayFlags.MAG_IS_DB
  Public Const COMPLEX_BIT_NORMALISED As Integer = ArrayFlags.NORMALIZE
  Public Const RADIANS_OR_DEGREES As Integer = ArrayFlags.PHA_IS_DEG

  ''' <summary>
  ''' Row selection bits of CopyArrayRows: 1 real, 2 imaginary, 4 data.
  ''' </summary>
  Public Const COLOUMN_BIT_REAL As Integer = 1
  Public Const COLOUMN_BIT_IMAG As Integer = 2
  Public Const COLOUMN_BIT_DATA As Integer = 4

  Public Enum ArrayType As Integer
    ANY
    TIME
    FREQ
    MAG
    POLAR
    FFT
    MAG_FFT
    MAG_MAG
    FREQ_DATA
    TYPE_END
  End Enum

  ''' <summary>
  ''' The same array kinds under the names the RMC code uses; the numbers are ArrayType's.
  ''' </summary>
  Public Enum SignalType As Integer
    Unknown = ArrayType.ANY
    Time = ArrayType.TIME
    Frequency = ArrayType.FREQ
    Frequency_Polar = ArrayType.MAG
    FFT = ArrayType.FFT
    FFT_Polar = ArrayType.MAG_FFT
  End Enum


  ''' <summary>
  ''' Part numbers start at 1, unlike REAL and IMAG above which start at 0; names sharing a value
  ''' are aliases.
  ''' </summary>
  Public Enum Part As Integer
    REAL = 1
    MAG = 1
    IMAG = 2
    PHA = 2
    FREQ = 3
    TIME = 3
  End Enum

End Class

''' <summary>
''' Allocation flags of ArrayMaths.AllocateArray, above the ArrayFlags bits: arf_Clear zeroes the
''' samples, arf_AC removes their mean, arf_Semi marks a single sided spectrum.
''' </summary>
Public Enum ManifestConstants As Integer
  arf_AC = 2 ^ 16
  arf_Clear = 2 ^ 17
  arf_Semi = 2 ^ 18
End Enum

''' <summary>
''' Treal keeps only row 0 of an allocated array; Tcomplex keeps rows 0 and 1.
''' </summary>
Public Enum SamplesType_t As Integer
  Treal
  Tcomplex
End Enum

''' <summary>
''' Direction of ArrayMaths.FFT_T: time (minus exponent) to frequency.
''' </summary>
Public Enum AliasDirection_t As Integer
  MinusToPlus = 1
End Enum

Public Module ArrayLimits
  ''' <summary>
  ''' Largest number of samples FFT_T transforms.
  ''' </summary>
  Public Const DMAX As Integer = Define.MAX_SIZE
End Module
