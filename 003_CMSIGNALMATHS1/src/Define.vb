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
  ''' Part numbers start at 1, unlike REAL and IMAG above which start at 0; names sharing a value
  ''' are aliases.
  ''' </summary>
  Public Enum Part As Integer
    REAL = 1
    MAG = 1
    IMAG = 2
    PHA = 2
    FREQ = 3 + 1
    TIME = 3 + 1
  End Enum

End Class
