' Provides complex-number helpers and element-wise operations on sample arrays held as Double(,),
' where row 0 is real, row 1 is imaginary and an optional row 2 holds data, and the second index
' is the sample. Most operations come in layers. A raw-array routine clamps its end index with
' Shortest against every array involved and returns the count it processed. Thinner overloads
' supply default ranges or reuse an input as the result. SignalArray_t wrappers limit the work to
' Samples, update Samples, Flags and related header fields, and many then call CleanSignalArray to
' zero every column past the new count. Peaks and extremes come back as ValueIndex_t and MinMax_t
' records of value, index and count, and the shared AllocateArray prepares the array that FFT_T
' fills and transforms.
Option Explicit On

''' <summary>
''' Instance methods read no field except the read-only table of type names, so their results depend
''' only on their arguments; AllocateArray is Shared and creates its own instance when it has to
''' remove DC. Most routines take arrays ByRef, change them in place and return a sample count or a
''' record rather than a new array.
''' </summary>
Public Class ArrayMaths
    '==============================================================================
    'Vector Maths For creating and manipulating coloumn Vectors
    'A vector is array(2?,n) where n is the number of samples in the vector
    'NOTE: Row,Coloumn index into arrays, where as Commands use Array name and index respectively
    '==============================================================================
    ' Enumeration Complex 0 real, 1 imaginary, 2 data
    Private ReadOnly ArrayTypeName() As String = {"ANY", "TIME", "FREQ", "MAG", "POLAR", "FFT", "MAG_FFT", "MAG_MAG"}

    '==============================================================================
    ' Multiply 2 Complex Numbers
    '==============================================================================
    Public Function MultComplex(X As Complex_t, Y As Complex_t) As Complex_t
        ' Complex product from (a+jb)(c+jd) = (ac-bd) + j(ad+bc): for X=(1,2) and Y=(3,4) the real
        ' part is 3-8 = -5 and the imaginary part is 4+6 = 10.
        MultComplex.real = X.real * Y.real - X.imag * Y.imag
        MultComplex.imag = X.real * Y.imag + X.imag * Y.real
    End Function


    '==============================================================================
    ' Complex operations
    '==============================================================================
    Public Function AddComplex(X As Complex_t, Y As Complex_t) As Complex_t
        AddComplex.real = X.real + Y.real
        AddComplex.imag = X.imag + Y.imag
    End Function

    Public Function SubComplex(X As Complex_t, Y As Complex_t) As Complex_t
        ' Part-by-part difference X - Y; unlike AddComplex, swapping the operands changes the
        ' result.
        SubComplex.real = X.real - Y.real
        SubComplex.imag = X.imag - Y.imag
    End Function


    Public Function MagComplex(X As Complex_t) As Double
        ' Modulus as the square root of real² + imag², with no scaling against overflow; (3,4)
        ' gives 5.
        MagComplex = Math.Sqrt(X.real * X.real + X.imag * X.imag)
    End Function

    Public Function PhaseComplex(X As Complex_t) As Double
        ' Math.Atan2 takes the imaginary part first and returns the angle in the correct quadrant
        ' within -π..π radians; (-1,0) gives π and (0,-1) gives -π/2.
        PhaseComplex = Math.Atan2(X.imag, X.real)
    End Function

    Public Function PolarToComplex(Magnitude As Double, AngleRad As Double) As Complex_t
        ' Rebuilds the Cartesian form from a magnitude and an angle, the inverse of MagComplex
        ' with PhaseComplex. Magnitude 2 at π/2 gives a real part of about 1.2e-16, from the
        ' floating-point cosine, and an imaginary part of 2.
        PolarToComplex.real = Magnitude * Math.Cos(AngleRad)
        PolarToComplex.imag = Magnitude * Math.Sin(AngleRad)
    End Function

    Public Function MakeComplex(Real As Double, Imag As Double) As Complex_t
        MakeComplex.real = Real
        MakeComplex.imag = Imag
    End Function

    ''' <summary>
    ''' The one-argument form makes a purely real value with a zero imaginary part.
    ''' </summary>
    Public Function MakeComplex(Real As Double) As Complex_t
        MakeComplex.real = Real
        MakeComplex.imag = 0
    End Function

    Public Function SwapRealImag(X As Complex_t) As Complex_t
        ' Exchanges the two parts with no change of sign, which mirrors the value about the line
        ' real = imag rather than rotating it: (1,2) becomes (2,1), whereas Rotate90 gives (-2,1).
        SwapRealImag.real = X.imag
        SwapRealImag.imag = X.real
    End Function

    ''' <summary>
    ''' The difference of two Atan2 angles is not wrapped, so it can span -2π..2π; X at 170° and Y
    ''' at -170° gives about 5.93 rad (340°) rather than the equivalent -20°.
    ''' </summary>
    Public Function PhaseDifXY(X As Complex_t, Y As Complex_t) As Double
        ' Amount of lead or lag in radians
        ' between signals at frequency
        ' Positive means X leads Y,
        ' Negaitve means X lags Y
        PhaseDifXY = PhaseComplex(X) - PhaseComplex(Y)
    End Function

    ''' <summary>
    ''' Gain as |X| / |Y|: X=(3,4) and Y=(0,2) give 2.5. With a zero Y magnitude, Double division
    ''' yields infinity, or NaN when X is also zero, rather than raising an exception.
    ''' </summary>
    Public Function MagRatioXY(X As Complex_t, Y As Complex_t) As Double
        'Gain
        MagRatioXY = MagComplex(X) / MagComplex(Y)
    End Function

    Public Function Rotate90(X As Complex_t) As Complex_t
        ' Multiplies by j, so (re, im) becomes (-im, re): (1,0) turns into (0,1) and (0,1) into
        ' (-1,0), a +90° turn.
        Rotate90.real = -X.imag
        Rotate90.imag = X.real
    End Function


    Public Function RotateByTheta(X As Complex_t, ThetaRads As Double) As Complex_t
        ' Rotates by passing through polar form: the magnitude is kept, ThetaRads is added to the
        ' phase, and the value is converted back. The summed angle needs no wrapping because Cos
        ' and Sin accept any angle.
        RotateByTheta = PolarToComplex(MagComplex(X), PhaseComplex(X) + ThetaRads)
    End Function

    Public Function LinearToDB(LinearValue As Double) As Double
        ' Treats the input as an amplitude, so 20·log10 is used and the sign is dropped first: 0.1
        ' and -0.1 both give -20 dB, and 10 gives 20 dB.
        LinearValue = Math.Abs(LinearValue)
        If LinearValue > 0 Then
            LinearToDB = 20 * Math.Log10(LinearValue)
        Else
            ' Zero has no logarithm, so it maps to a fixed floor of -100 dB instead of negative
            ' infinity.
            LinearToDB = -100
        End If
    End Function

    Public Function DBToLinear(DBValue As Double) As Double
        ' Inverse of the amplitude dB rule: -20 dB gives 0.1, 0 dB gives 1, and the -100 dB floor
        ' gives 1e-5.
        DBToLinear = 10 ^ (DBValue / 20)
    End Function

    Public Function GetArrayTypeName(Array_Type As Integer) As String
        ' The bounds check stops the lookup from throwing; any number outside the table's range
        ' returns an empty string instead.
        If Array_Type >= 0 And Array_Type < ArrayTypeName.Length Then
            GetArrayTypeName = ArrayTypeName(Array_Type)
        Else
            GetArrayTypeName = ""
        End If
    End Function

    ''' <summary>
    ''' Converts row 0 in place from linear amplitude to dB over columns 0..EndIndex. It returns the
    ''' largest linear value, its column and the column count; rows 1 and 2 are left as they are.
    ''' </summary>
    Public Function ArrayLinearToDB(ByRef Array1 As Double(,), EndIndex As Integer, Norm As Boolean) As ValueIndex_t
        Dim Ind_t As Integer
        Dim Level As Double

        ' Shortest also floors the result at 0, so a negative EndIndex still converts column 0;
        ' the count then becomes EndIndex + 1 after this clamp.
        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        ' The peak search starts from 0, so when every value is zero or negative the returned
        ' Value stays 0 and Index stays 0.
        ArrayLinearToDB.Value = 0.0#
        ArrayLinearToDB.Index = 0
        ArrayLinearToDB.Count = EndIndex + 1

        For Ind_t = 0 To EndIndex
            If Array1(0, Ind_t) > ArrayLinearToDB.Value Then
                ArrayLinearToDB.Value = Array1(0, Ind_t)
                ArrayLinearToDB.Index = Ind_t
            End If
        Next

        ' The floor is one hundred-thousandth of the peak, i.e. 100 dB below it. With a peak of 2,
        ' Level is 2e-5, and every smaller value, zeros and negatives included, is written as
        ' 20·log10(2e-5) ≈ -93.98 dB. When the peak is 0, Level is 0 and Math.Log10 returns
        ' negative infinity for those columns.
        Level = ArrayLinearToDB.Value * 0.00001
        For Ind_t = 0 To EndIndex
            If Array1(0, Ind_t) < Level Then
                Array1(0, Ind_t) = 20 * Math.Log10(Level)
            Else
                Array1(0, Ind_t) = 20 * Math.Log10(Array1(0, Ind_t))
            End If
        Next

        ' Normalising subtracts the peak's own dB value, so the peak reads 0 dB and floored
        ' entries read -100 dB; for a peak of 2, 6.02 dB is taken off every converted column.
        If Norm Then
            Level = 20 * Math.Log10(ArrayLinearToDB.Value)
            For Ind_t = 0 To EndIndex
                Array1(0, Ind_t) -= Level
            Next
        End If
    End Function

    ''' <summary>
    ''' Whole-capacity form: converts every column of the array, not just a count of valid samples.
    ''' </summary>
    Public Function ArrayLinearToDB(ByRef Array1 As Double(,), Norm As Boolean) As ValueIndex_t
        ArrayLinearToDB = ArrayLinearToDB(Array1, Array1.GetLength(1) - 1, Norm)
    End Function

    ''' <summary>
    ''' Limits the range to the valid samples, converts them, then sets Samples to the converted
    ''' count. An EndIndex below Samples - 1 therefore shortens the signal, and CleanSignalArray
    ''' zeroes the dropped tail.
    ''' </summary>
    Public Function SignalLinearToDB(ByRef Array1 As SignalArray_t, EndIndex As Integer, Norm As Boolean) As ValueIndex_t
        Dim SetFlags As UInteger
        If Array1.Samples > 0 Then
            EndIndex = Shortest(Array1.Samples - 1, EndIndex)
            SignalLinearToDB = ArrayLinearToDB(Array1.Signal, EndIndex, Norm)
            Array1.Samples = SignalLinearToDB.Count
            ' CInt(True) is -1, with all bits set, so the And keeps COMPLEX_BIT_NORMALISED only
            ' when Norm is True; CInt(False) is 0 and removes it. COMPLEX_BIT_LOG is always in
            ' SetFlags.
            SetFlags = CUInt(COMPLEX_BIT_LOG Or (COMPLEX_BIT_NORMALISED And CInt(Norm)))
            ' Clearing the chosen bits and then setting them amounts to Flags Or SetFlags; with
            ' Norm False, an existing NORMALISED bit is neither set nor cleared.
            Array1.Flags = CInt((Array1.Flags And (Not SetFlags)) Or SetFlags)
        Else
            ' With no samples the result is all zero and Samples is left as it is;
            ' CleanSignalArray still runs and, for Samples 0, zeroes every column.
            ZeroValueIndex(SignalLinearToDB)
        End If
        CleanSignalArray(Array1)
    End Function

    Public Function SignalLinearToDB(ByRef Array1 As SignalArray_t, Norm As Boolean) As ValueIndex_t
        SignalLinearToDB = SignalLinearToDB(Array1, Array1.Samples - 1, Norm)
    End Function

    ''' <summary>
    ''' Larger of two counts. Unlike Shortest, no floor at zero is applied, so negative inputs come
    ''' back negative.
    ''' </summary>
    Public Function Longest(N1 As Integer, N2 As Integer) As Integer
        If N1 > N2 Then
            Longest = N1
        Else
            Longest = N2
        End If
    End Function

    Public Function Longest(N1 As Integer, N2 As Integer, N3 As Integer) As Integer
        If N1 > N2 Then
            Longest = N1
        Else
            Longest = N2
        End If
        If N3 > Longest Then
            Longest = N3
        End If
    End Function

    ''' <summary>
    ''' Smaller of the inputs, floored at 0. The floor matters to every caller that passes Samples -
    ''' 1: for an empty signal Shortest(-1, 10) returns 0, so the loop that follows still runs once,
    ''' over column 0.
    ''' </summary>
    Public Function Shortest(N1 As Integer, N2 As Integer) As Integer
        Shortest = N1
        If N2 < Shortest Then
            Shortest = N2
        End If
        If Shortest < 0 Then
            Shortest = 0
        End If
    End Function

    ''' <summary>
    ''' Three-way minimum with the same zero floor, used to clamp an end index against a source
    ''' length and a destination length at once.
    ''' </summary>
    Public Function Shortest(N1 As Integer, N2 As Integer, N3 As Integer) As Integer
        Shortest = N1
        If N2 < Shortest Then
            Shortest = N2
        End If
        If N3 < Shortest Then
            Shortest = N3
        End If
        If Shortest < 0 Then
            Shortest = 0
        End If
    End Function

    ''' <summary>
    ''' Four-way minimum, floored at 0 like the others; used where two inputs and a result array all
    ''' bound the range.
    ''' </summary>
    Public Function Shortest(N1 As Integer, N2 As Integer, N3 As Integer, N4 As Integer) As Integer
        Shortest = N1
        If N2 < Shortest Then
            Shortest = N2
        End If
        If N3 < Shortest Then
            Shortest = N3
        End If
        If N4 < Shortest Then
            Shortest = N4
        End If
        If Shortest < 0 Then
            Shortest = 0
        End If
    End Function

    ''' <summary>
    ''' Writes the same complex value into rows 0 and 1 of columns StartIndex..EndIndex and leaves
    ''' any row 2 untouched. The return is EndIndex - StartIndex + 1 even when nothing is written,
    ''' so Start 5 and End 3 return -1.
    ''' </summary>
    Public Function FillArray(ByRef Array1 As Double(,), StartIndex As Integer, EndIndex As Integer, Value As Complex_t) As Integer
        Dim Ind_t As Integer
        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        If EndIndex >= StartIndex Then
            For Ind_t = StartIndex To EndIndex
                Array1(0, Ind_t) = Value.real
                Array1(1, Ind_t) = Value.imag
            Next
        End If
        FillArray = EndIndex - StartIndex + 1
    End Function

    Public Function FillArray(ByRef Array1 As Double(,), EndIndex As Integer, Value As Complex_t) As Integer
        FillArray = FillArray(Array1, 0, EndIndex, Value)
    End Function

    ''' <summary>
    ''' Fills every column of the array, from 0 to its last.
    ''' </summary>
    Public Function FillArray(ByRef Array1 As Double(,), Value As Complex_t) As Integer
        FillArray = FillArray(Array1, 0, Array1.GetLength(1) - 1, Value)
    End Function

    ''' <summary>
    ''' Adding StartIndex turns the filled count into the index one past the last filled column:
    ''' filling 2..5 gives 4 + 2 = 6. Samples grows to that value when it is smaller but never
    ''' shrinks, and the return is the resulting Samples.
    ''' </summary>
    Public Function FillSignalArray(ByRef Array1 As SignalArray_t, StartIndex As Integer, EndIndex As Integer, Value As Complex_t) As Integer
        FillSignalArray = FillArray(Array1.Signal, StartIndex, EndIndex, Value) + StartIndex
        If Array1.Samples < FillSignalArray Then
            Array1.Samples = FillSignalArray
        End If
        FillSignalArray = Array1.Samples
    End Function

    Public Function FillSignalArray(ByRef Array1 As SignalArray_t, EndIndex As Integer, Value As Complex_t) As Integer
        FillSignalArray = FillSignalArray(Array1, 0, EndIndex, Value)
    End Function

    ''' <summary>
    ''' Zeroes columns StartIndex to the end in rows 0 and 1, and in row 2 only when the array has a
    ''' third row. A StartIndex equal to the column count changes nothing.
    ''' </summary>
    Public Sub CleanArray(ByRef Array1 As Double(,), StartIndex As Integer)
        Dim Ind_t As Integer
        For Ind_t = StartIndex To Array1.GetLength(1) - 1
            Array1(0, Ind_t) = 0.0#
            Array1(1, Ind_t) = 0.0#
        Next
        If Array1.GetLength(0) > 2 Then
            For Ind_t = StartIndex To Array1.GetLength(1) - 1
                Array1(2, Ind_t) = 0.0#
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps the columns past the valid count at zero. The signal wrappers rely on this after they
    ''' shrink Samples; when Samples equals the capacity there is no tail and nothing happens.
    ''' </summary>
    Public Sub CleanSignalArray(ByRef Array1 As SignalArray_t)
        If Array1.Samples < Array1.Signal.GetLength(1) Then
            CleanArray(Array1.Signal, Array1.Samples)
        End If
    End Sub

    Public Sub ClearSignalArray(ByRef Array1 As SignalArray_t)
        ' Array.Clear zeroes every element of every row; Name and Type are not reset here.
        Array.Clear(Array1.Signal, 0, Array1.Signal.Length)
        Array1.Samples = 0
        Array1.Fs = 1.0#
        ' Fbin follows the rule Fs / columns with Fs 1, so a 1024-column array gets 1/1024 ≈
        ' 0.000977.
        Array1.Fbin = 1 / Array1.Signal.GetLength(1)
        Array1.Flags = 0
        Array1.Scale = 1.0#
    End Sub

    ''' <summary>
    ''' Copies the header fields used by the arithmetic wrappers, Samples included, but not Name or
    ''' the sample data, so a result keeps its own name.
    ''' </summary>
    Public Sub CopySignalAttributes(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t)
        Destination.Fs = Source.Fs
        Destination.Type = Source.Type
        Destination.Flags = Source.Flags
        Destination.Samples = Source.Samples
        Destination.Scale = Source.Scale
        Destination.Fbin = Source.Fbin
    End Sub

    ''' <summary>
    ''' Packs the header, Name included, into an ArrayHeader_t so that SetSignalAttributes can
    ''' restore it later.
    ''' </summary>
    Public Function GetSignalAttributes(ByRef Source As SignalArray_t) As ArrayHeader_t
        GetSignalAttributes.Fs = Source.Fs
        GetSignalAttributes.Fbin = Source.Fbin
        GetSignalAttributes.Name = Source.Name
        GetSignalAttributes.Type = Source.Type
        GetSignalAttributes.Samples = Source.Samples
        GetSignalAttributes.Scale = Source.Scale
        GetSignalAttributes.Flags = Source.Flags
    End Function

    ''' <summary>
    ''' Writes the header back without touching Signal, so Samples is set as given, with no resizing
    ''' or clearing of columns.
    ''' </summary>
    Public Sub SetSignalAttributes(ByRef Array1 As SignalArray_t, ArrayHeader As ArrayHeader_t)
        Array1.Fs = ArrayHeader.Fs
        Array1.Fbin = ArrayHeader.Fbin
        Array1.Name = ArrayHeader.Name
        Array1.Type = ArrayHeader.Type
        Array1.Samples = ArrayHeader.Samples
        Array1.Scale = ArrayHeader.Scale
        Array1.Flags = ArrayHeader.Flags
    End Sub

    Public Sub CloneSignalArray(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t)
        Destination = Source
        CopySignalAttributes(Source, Destination)
    End Sub

    ''' <summary>
    ''' Changes capacity only when it differs from NewSize. Shrinking below Samples cuts Samples to
    ''' NewSize; otherwise the tail past Samples is zeroed. The return is Samples afterwards, so
    ''' Samples 600 with NewSize 512 returns 512.
    ''' </summary>
    Public Function ResizeSignalArray(ByRef Array1 As SignalArray_t, NewSize As Integer) As Integer
        If Array1.Signal.GetLength(1) <> NewSize Then
            ResizeArray(Array1.Signal, NewSize)
            If Array1.Samples > NewSize Then
                Array1.Samples = NewSize
            Else
                CleanSignalArray(Array1)
            End If
        End If
        ResizeSignalArray = Array1.Samples
    End Function

    Public Sub ResizeArray(ByRef Array1 As Double(,), NewSize As Integer)
        Dim Rows As Integer = Array1.GetLength(0)
        ' ReDim Preserve may change only the last dimension, which here is the sample index, so
        ' the row count stays and columns are cut or added, with added columns holding 0. A 3×8
        ' array resized to 16 keeps its 3 rows and gains 8 zero columns.
        ReDim Preserve Array1(Rows - 1, NewSize - 1)
    End Sub

    ''' <summary>
    ''' Sets the valid count and zeroes every column from the lower of the old and new counts to the
    ''' end. It writes row 2, so the signal needs at least three rows.
    ''' </summary>
    Public Sub ResizeArraySamples(ByRef Array1 As SignalArray_t, NewSamples As Integer)
        Dim Ind_t As Integer
        Dim Start_t As Integer
        If NewSamples <> Array1.Samples Then
            ' Clamped to the capacity and floored at 0, so a request past the array length stops
            ' at its column count.
            NewSamples = Shortest(NewSamples, Array1.Signal.GetLength(1))
            If NewSamples > Array1.Samples Then
                ' When growing, zeroing starts at the old count, so the samples held stay.
                Start_t = Array1.Samples
                Array1.Samples = NewSamples
            Else
                ' Shrinking discards the data from the new count onward.
                Start_t = NewSamples
            End If
            For Ind_t = Start_t To Array1.Signal.GetLength(1) - 1
                Array1.Signal(0, Ind_t) = 0.0#
                Array1.Signal(1, Ind_t) = 0.0#
                Array1.Signal(2, Ind_t) = 0.0#
            Next
            Array1.Samples = NewSamples
        End If
    End Sub

    ''' <summary>
    ''' Copies columns 0..EndIndex, clamped to both arrays, in rows 0 and 1, and in row 2 only when
    ''' both arrays have one. Destination is ByVal, but an array is a reference type, so the writes
    ''' reach the caller's array. Returns the count copied.
    ''' </summary>
    Public Function CopyArray(ByRef Source As Double(,), Destination As Double(,), EndIndex As Integer) As Integer
        Dim Ind_t As Integer
        EndIndex = Shortest(Source.GetLength(1) - 1, Destination.GetLength(1) - 1, EndIndex)
        For Ind_t = 0 To EndIndex
            Destination(0, Ind_t) = Source(0, Ind_t)
            Destination(1, Ind_t) = Source(1, Ind_t)
        Next
        If Source.GetLength(0) > 2 And Destination.GetLength(0) > 2 Then
            For Ind_t = 0 To EndIndex
                Destination(2, Ind_t) = Source(2, Ind_t)
            Next
        End If
        CopyArray = EndIndex + 1
    End Function

    Public Function CopyArray(ByRef Source As Double(,), Destination As Double(,)) As Integer
        CopyArray = CopyArray(Source, Destination, Source.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Copies one first-index row, here called a column, from SourceCol to DestinationCol over
    ''' columns 0..EndIndex. If either row index is past its array's row count, nothing is copied
    ''' and 0 is returned.
    ''' </summary>
    Public Function CopyArrayColoumns(ByRef Source As Double(,), Destination As Double(,), EndIndex As Integer,
                                      SourceCol As Integer, DestinationCol As Integer) As Integer
        Dim Ind_t As Integer
        EndIndex = Shortest(Source.GetLength(1) - 1, Destination.GetLength(1) - 1, EndIndex)
        If DestinationCol < Destination.GetLength(0) And SourceCol < Source.GetLength(0) Then
            For Ind_t = 0 To EndIndex
                Destination(DestinationCol, Ind_t) = Source(SourceCol, Ind_t)
            Next
            CopyArrayColoumns = EndIndex + 1
        Else
            CopyArrayColoumns = 0
        End If
    End Function

    Public Function CopyArrayColoumns(ByRef Source As Double(,), Destination As Double(,), SourceCol As Integer, DestinationCol As Integer) As Integer
        CopyArrayColoumns = CopyArrayColoumns(Source, Destination, Source.GetLength(1) - 1, SourceCol, DestinationCol)
    End Function

    ''' <summary>
    ''' Copies the valid samples up to EndIndex, sets Destination.Samples to the count, and copies
    ''' Fs and Fbin; Destination keeps its own Flags, Type, Scale and Name. An empty Source copies
    ''' nothing and leaves Destination.Samples as it was, but CleanSignalArray still zeroes past
    ''' that count.
    ''' </summary>
    Public Function CopySignalArray(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t, EndIndex As Integer) As Integer
        If Source.Samples > 0 Then
            EndIndex = Shortest(Source.Samples - 1, EndIndex)
            CopySignalArray = CopyArray(Source.Signal, Destination.Signal, EndIndex)
            Destination.Samples = CopySignalArray
            Destination.Fbin = Source.Fbin
            Destination.Fs = Source.Fs
        Else
            CopySignalArray = 0
        End If
        CleanSignalArray(Destination)
    End Function

    Public Function CopySignalArray(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t) As Integer
        CopySignalArray = CopySignalArray(Source, Destination, Source.Samples - 1)
    End Function

    ''' <summary>
    ''' Adds Flags, Type and Scale to what CopySignalArray copies, so Destination matches Source in
    ''' every header field except Name.
    ''' </summary>
    Public Function CopySignalArrayWithAttributes(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t) As Integer
        CopySignalArrayWithAttributes = CopySignalArray(Source, Destination, Source.Samples - 1)
        Destination.Flags = Source.Flags
        Destination.Type = Source.Type
        Destination.Fs = Source.Fs
        Destination.Scale = Source.Scale
    End Function

    ''' <summary>
    ''' Clears the whole target first. If the target has fewer columns than Samples, it is replaced
    ''' by a new array with the same row count and exactly Samples columns; because Array1 is ByRef,
    ''' the caller receives the new array. Row 2 is copied only when the target has a third row.
    ''' </summary>
    Public Function CopySignalToArray(ByRef Sarray As SignalArray_t, ByRef Array1 As Double(,)) As Integer
        Dim Ind_t As Integer
        Array.Clear(Array1, 0, Array1.Length)
        If Sarray.Samples > 0 Then
            If Array1.GetLength(1) < Sarray.Samples Then
                ReDim Array1(Array1.GetLength(0) - 1, Sarray.Samples - 1)
            End If
            For Ind_t = 0 To Sarray.Samples - 1
                Array1(0, Ind_t) = Sarray.Signal(0, Ind_t)
                Array1(1, Ind_t) = Sarray.Signal(1, Ind_t)
            Next
            CopySignalToArray = Sarray.Samples
            If Array1.GetLength(0) > 2 Then
                For Ind_t = 0 To Sarray.Samples - 1
                    Array1(2, Ind_t) = Sarray.Signal(2, Ind_t)
                Next
            End If
        Else
            CopySignalToArray = 0
        End If
    End Function

    ''' <summary>
    ''' Copies into the signal only up to its current Samples count, not the array's length: a
    ''' 100-column array copied into a signal with Samples 64 copies 64, and a signal with Samples 0
    ''' receives nothing. The whole signal is zeroed first, so columns past the copy end up zero.
    ''' </summary>
    Public Function CopyArrayToSignal(ByRef Array1 As Double(,), ByRef Sarray As SignalArray_t) As Integer
        Dim Ind_t As Integer
        Dim Count_t As Integer
        Array.Clear(Sarray.Signal, 0, Sarray.Signal.Length)
        If Array1.GetLength(1) > 0 Then
            Count_t = Shortest(Array1.GetLength(1), Sarray.Samples)
            For Ind_t = 0 To Count_t - 1
                Sarray.Signal(0, Ind_t) = Array1(0, Ind_t)
                Sarray.Signal(1, Ind_t) = Array1(1, Ind_t)
            Next
            If Array1.GetLength(0) > 2 Then
                For Ind_t = 0 To Count_t - 1
                    Sarray.Signal(2, Ind_t) = Array1(2, Ind_t)
                Next
            End If
            CopyArrayToSignal = Count_t
            Sarray.Samples = Count_t
        Else
            CopyArrayToSignal = 0
        End If
    End Function

    ''' <summary>
    ''' Rounds log2(X) to the nearest whole power, so Raised can be above or below X: 1000 gives
    ''' power 10 and 1024, 700 gives power 9 and 512, and 1 gives 0 and 1.
    ''' </summary>
    Public Function PWRof2(X As Integer) As Power_Of_2
        PWRof2.Power = CInt(Math.Round(Math.Log(X) / Math.Log(2)))
        PWRof2.Raised = 1 << PWRof2.Power
    End Function

#Region "Sum Average Array Methods"
    '==============================================================================
    'Sampled Signal count maximum samples in array.
    'Assumes Array_t Count_ind always contains current number of samples
    'Ind_t sample index 0 to Count_ind 1
    '==============================================================================

    '==============================================================================
    ' MultArrayByC multiply complex numbers in Array1
    '==============================================================================
    Public Function MultArrayByC(ByRef Array1 As Double(,), ByRef Result As Double(,), EndIndex As Integer, C As Complex_t) As Integer
        ' Scales each row by its own factor, row 0 by C.real and row 1 by C.imag, which differs
        ' from the complex product MultComplex forms: (1,1) with C = (2,3) gives (2,3) here. The
        ' range is clamped to both arrays, and row 2 is not touched.
        Dim Ind_t As Integer
        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1, Result.GetLength(1) - 1)
        For Ind_t = 0 To EndIndex
            Result(0, Ind_t) = Array1(0, Ind_t) * C.real
            Result(1, Ind_t) = Array1(1, Ind_t) * C.imag
        Next
        MultArrayByC = EndIndex + 1
    End Function

    Public Function MultArrayByC(ByRef Array1 As Double(,), EndIndex As Integer, C As Complex_t) As Integer
        MultArrayByC = MultArrayByC(Array1, Array1, EndIndex, C)
    End Function

    Public Function MultArrayByC(ByRef Array1 As Double(,), C As Complex_t) As Integer
        MultArrayByC = MultArrayByC(Array1, Array1, Array1.GetLength(1) - 1, C)
    End Function

    ''' <summary>
    ''' With both parts of KC equal to K, the per-row scaling becomes an ordinary real scaling of
    ''' the whole complex value: (1,2) times 3 gives (3,6).
    ''' </summary>
    Public Function MultArrayByK(ByRef Array1 As Double(,), K As Double) As Integer
        Dim KC As Complex_t
        KC.real = K
        KC.imag = K
        MultArrayByK = MultArrayByC(Array1, Array1, Array1.GetLength(1) - 1, KC)
    End Function

    ''' <summary>
    ''' Scales the valid samples up to EndIndex into Result, sets Result.Samples to that count and
    ''' zeroes Result's tail; Result's other header fields are not changed. An empty input scales
    ''' nothing and returns 0, but Result is still cleaned past its own Samples.
    ''' </summary>
    Public Function MultSignalArrayByC(ByRef Array1 As SignalArray_t, ByRef Result As SignalArray_t, EndIndex As Integer, C As Complex_t) As Integer
        If Array1.Samples > 0 Then
            EndIndex = Shortest(EndIndex, Array1.Samples - 1)
            MultSignalArrayByC = MultArrayByC(Array1.Signal, Result.Signal, EndIndex, C)
            Result.Samples = MultSignalArrayByC
        Else
            MultSignalArrayByC = 0
        End If
        CleanSignalArray(Result)
    End Function

    Public Function MultSignalArrayByC(ByRef Array1 As SignalArray_t, EndIndex As Integer, C As Complex_t) As Integer
        MultSignalArrayByC = MultSignalArrayByC(Array1, Array1, EndIndex, C)
    End Function

    Public Function MultSignalArrayByC(ByRef Array1 As SignalArray_t, C As Complex_t) As Integer
        MultSignalArrayByC = MultSignalArrayByC(Array1, Array1, Array1.Samples - 1, C)
    End Function

    Public Function MultSignalArrayByK(ByRef Array1 As SignalArray_t, K As Double) As Integer
        Dim KC As Complex_t
        KC.real = K
        KC.imag = K
        MultSignalArrayByK = MultSignalArrayByC(Array1, Array1, Array1.Samples - 1, KC)
    End Function

    '==============================================================================
    'X*Y complex multiplication returns Complex Number
    'x*r-j*x*i
    'X{real,imag} Y(real,imag}
    'xr*Yr-xi*Yi+j*(xr*Yi+xi*Yr)
    '==============================================================================

    '==============================================================================
    ' MultVector multiply complex numbers in arrays
    ' A*B returned in Array Result
    '==============================================================================
    Public Function MultArrays(ByRef A As Double(,), ByRef B As Double(,), Result As Double(,), EndIndex As Integer) As Integer
        ' Each pair is read into locals before either result row is written, so Result may be A or
        ' B itself, as the shorter overloads use it. Only rows 0 and 1 are produced.
        Dim Ind_t As Integer
        Dim Ar, Ai, Br, Bi As Double
        EndIndex = Shortest(A.GetLength(1) - 1, B.GetLength(1) - 1, Result.GetLength(1) - 1, EndIndex)
        For Ind_t = 0 To EndIndex
            Ar = A(0, Ind_t)
            Ai = A(1, Ind_t)
            Br = B(0, Ind_t)
            Bi = B(1, Ind_t)
            ' Complex product per column: A = (0,1) and B = (0,1), that is j·j, give (-1, 0).
            Result(0, Ind_t) = Ar * Br - Ai * Bi
            Result(1, Ind_t) = Ar * Bi + Br * Ai
        Next
        MultArrays = EndIndex + 1
    End Function

    Public Function MultArrays(ByRef A As Double(,), ByRef B As Double(,), Result As Double(,)) As Integer
        MultArrays = MultArrays(A, B, Result, A.GetLength(1) - 1)
    End Function

    Public Function MultArrays(ByRef A As Double(,), ByRef B As Double(,), EndIndex As Integer) As Integer
        MultArrays = MultArrays(A, B, A, EndIndex)
    End Function

    Public Function MultArrays(ByRef A As Double(,), ByRef B As Double(,)) As Integer
        MultArrays = MultArrays(A, B, A, A.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Shared body for multiply (MultDiv False) and divide (True) over the shorter of the two valid
    ''' lengths; with 100 samples in A and 64 in B, 64 are processed. If either input is empty the
    ''' count stays 0, Result.Samples becomes 0, and CleanSignalArray zeroes all of Result.
    ''' </summary>
    Public Function MultOrDivideSignalArrays(MultDiv As Boolean, ByRef A As SignalArray_t, ByRef B As SignalArray_t,
                                             ByRef Result As SignalArray_t) As Integer
        Dim EndIndex As Integer
        MultOrDivideSignalArrays = 0
        If A.Samples > 0 And B.Samples > 0 Then
            EndIndex = Shortest(A.Samples - 1, B.Samples - 1)
            If Not MultDiv Then
                MultOrDivideSignalArrays = MultArrays(A.Signal, B.Signal, Result.Signal, EndIndex)
            Else
                MultOrDivideSignalArrays = DivArrays(A.Signal, B.Signal, Result.Signal, EndIndex)
            End If
        End If
        Result.Samples = MultOrDivideSignalArrays
        CleanSignalArray(Result)
    End Function

    Public Function MultSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, ByRef Result As SignalArray_t) As Integer
        MultSignalArrays = MultOrDivideSignalArrays(False, A, B, Result)
    End Function

    Public Function MultSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t) As Integer
        MultSignalArrays = MultOrDivideSignalArrays(False, A, B, A)
    End Function

    ''' <summary>
    ''' Complex division A/B per column, computed as A·conj(B) / |B|². The denominator is held at or
    ''' above 1e-10 of the largest |B|² in the range, which is 100 dB below the strongest divisor in
    ''' amplitude.
    ''' </summary>
    Public Function DivArrays(ByRef A As Double(,), ByRef B As Double(,), ByRef Result As Double(,), EndIndex As Integer) As Integer
        Dim Ind_t As Integer
        Dim Limit As Double
        Dim D, Im, Re As Double

        EndIndex = Shortest(A.GetLength(1) - 1, B.GetLength(1) - 1, Result.GetLength(1) - 1, EndIndex)
        Limit = 0.0#
        For Ind_t = 0 To EndIndex
            ' The first pass finds the largest squared magnitude of B, which sets the floor used
            ' in the second pass.
            D = B(0, Ind_t) * B(0, Ind_t) + B(1, Ind_t) * B(1, Ind_t)
            If D > Limit Then
                Limit = D
            End If
        Next

        If Limit > 0 Then
            ' For example, if the largest |B| is 2, Limit is 4·1e-10 = 4e-10, and a zero B then
            ' gives A / 4e-10 instead of infinities.
            Limit = Limit * 0.00001 * 0.00001
            For Ind_t = 0 To EndIndex
                ' Numerator of A·conj(B): real part ArBr + AiBi, imaginary part BrAi - ArBi. For A
                ' = (1,0) and B = (0,1) this is (0,-1) over D = 1, the -j that 1/j equals. Every
                ' term is read before the result is written, so Result may be A.
                Re = A(0, Ind_t) * B(0, Ind_t) + A(1, Ind_t) * B(1, Ind_t)
                Im = B(0, Ind_t) * A(1, Ind_t) - A(0, Ind_t) * B(1, Ind_t)
                D = B(0, Ind_t) * B(0, Ind_t) + B(1, Ind_t) * B(1, Ind_t)
                If D < Limit Then
                    D = Limit
                End If
                Result(0, Ind_t) = Re / D
                Result(1, Ind_t) = Im / D
            Next
        Else
            ' When every B in range is zero there is no scale to take a floor from, so A is
            ' divided by the fixed 1e-10, which multiplies it by 1e10.
            D = 0.00001 * 0.00001
            For Ind_t = 0 To EndIndex
                Result(0, Ind_t) = A(0, Ind_t) / D
                Result(1, Ind_t) = A(1, Ind_t) / D
            Next
        End If
        DivArrays = EndIndex + 1
    End Function

    Public Function DivArrays(ByRef A As Double(,), ByRef B As Double(,), ByRef Result As Double(,)) As Integer
        DivArrays = DivArrays(A, B, Result, A.GetLength(1) - 1)
    End Function

    Public Function DivArrays(ByRef A As Double(,), ByRef B As Double(,)) As Integer
        DivArrays = DivArrays(A, B, A, A.GetLength(1) - 1)
    End Function

    Public Function DivArrays(ByRef A As Double(,), ByRef B As Double(,), EndIndex As Integer) As Integer
        DivArrays = DivArrays(A, B, A, EndIndex)
    End Function

    Public Function DivSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, ByRef Result As SignalArray_t) As Integer
        DivSignalArrays = MultOrDivideSignalArrays(True, A, B, Result)
    End Function

    Public Function DivSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t) As Integer
        DivSignalArrays = MultOrDivideSignalArrays(True, A, B, A)
    End Function

    ''' <summary>
    ''' Shared body for add (AddSub False) and subtract (True); the end index is clamped by A's
    ''' column count only. The result takes the header, Samples included, of whichever input has
    ''' more samples, A on a tie, and its tail past that count is then zeroed.
    ''' </summary>
    Public Function AddOrSubSignalArrays(AddSub As Boolean, ByRef A As SignalArray_t, ByRef B As SignalArray_t,
                                         ByRef Result As SignalArray_t, EndIndex As Integer) As Integer
        EndIndex = Shortest(A.Signal.GetLength(1) - 1, A.Signal.GetLength(1), EndIndex)
        If Not AddSub Then
            AddOrSubSignalArrays = AddArrays(A.Signal, B.Signal, Result.Signal, EndIndex)
        Else
            AddOrSubSignalArrays = SubArrays(A.Signal, B.Signal, Result.Signal, EndIndex)
        End If
        If A.Samples > B.Samples Then
            CopySignalAttributes(A, Result)
        ElseIf B.Samples > A.Samples Then
            CopySignalAttributes(B, Result)
        Else
            CopySignalAttributes(A, Result)
        End If
        CleanSignalArray(Result)
    End Function

    '==============================================================================
    'A+B
    'A{real,imag} B(real,imag}
    'Ar+Br + j(Ai+Bi)
    'Ar Array1(0,ind_t) Ai Array1(1,ind_t)Br Array_2(0,ind_t) Bi Array_2(1,ind_t)
    'Result(0,ind_t=Ar+Br) Result(1,ind_t) =Ai+Bi return total number of samples
    '==============================================================================
    Public Function AddArrays(ByRef A As Double(,), ByRef B As Double(,), Result As Double(,), EndIndex As Integer) As Integer
        ' Column-wise complex sum of rows 0 and 1. The range is clamped against A and B but not
        ' Result, so Result needs at least that many columns.
        Dim Ind_t As Integer
        EndIndex = Shortest(A.GetLength(1) - 1, B.GetLength(1) - 1, EndIndex)
        For Ind_t = 0 To EndIndex
            Result(0, Ind_t) = A(0, Ind_t) + B(0, Ind_t)
            Result(1, Ind_t) = A(1, Ind_t) + B(1, Ind_t)
        Next
        AddArrays = EndIndex + 1
    End Function

    Public Function AddArrays(ByRef A As Double(,), ByRef B As Double(,), Result As Double(,)) As Integer
        AddArrays = AddArrays(A, B, Result, A.GetLength(1) - 1)
    End Function

    Public Function AddArrays(ByRef A As Double(,), ByRef B As Double(,), EndIndex As Integer) As Integer
        AddArrays = AddArrays(A, B, A, EndIndex)
    End Function

    Public Function AddArrays(ByRef A As Double(,), ByRef B As Double(,)) As Integer
        AddArrays = AddArrays(A, B, A, A.GetLength(1) - 1)
    End Function

    '==============================================================================
    'AddArrayC add complexC to Array1 Real and imag
    '==============================================================================
    Public Function AddArrayC(ByRef Array1 As Double(,), C As Complex_t, EndIndex As Integer) As Integer
        ' Adds C.real to row 0 and C.imag to row 1 of each column up to EndIndex; row 2 is left
        ' alone.
        Dim Ind_t As Integer
        EndIndex = Shortest(Array1.GetLength(1) - 1, EndIndex)
        For Ind_t = 0 To EndIndex
            Array1(0, Ind_t) = Array1(0, Ind_t) + C.real
            Array1(1, Ind_t) = Array1(1, Ind_t) + C.imag
        Next
        AddArrayC = EndIndex + 1
    End Function

    Public Function AddArrayC(ByRef Array1 As Double(,), C As Complex_t) As Integer
        AddArrayC = AddArrayC(Array1, C, Array1.GetLength(1) - 1)
    End Function

    '==============================================================================
    'AddArrayK add K to Array1 Real and imag
    '==============================================================================
    Public Function AddArrayK(ByRef Array1 As Double(,), K As Double, EndIndex As Integer) As Integer
        ' Both parts of KC are K, so the imaginary row is shifted as well as the real one: (1,2)
        ' plus 5 gives (6,7).
        Dim KC As Complex_t
        KC.real = K
        KC.imag = K
        AddArrayK = AddArrayC(Array1, KC, EndIndex)
    End Function

    Public Function AddArrayK(ByRef Array1 As Double(,), K As Double) As Integer
        AddArrayK = AddArrayK(Array1, K, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Uses Samples - 1 with no empty check; for Samples 0, Shortest raises -1 to 0, so column 0
    ''' still receives C.
    ''' </summary>
    Public Function AddSignalArrayC(ByRef Array1 As SignalArray_t, C As Complex_t) As Integer
        AddSignalArrayC = AddArrayC(Array1.Signal, C, Array1.Samples - 1)
    End Function

    Public Function AddSignalArrayK(ByRef Array1 As SignalArray_t, K As Double) As Integer
        AddSignalArrayK = AddArrayK(Array1.Signal, K, Array1.Samples - 1)
    End Function

    ''' <summary>
    ''' Column-wise A - B in rows 0 and 1, clamped against A and B only, as in AddArrays.
    ''' </summary>
    Public Function SubArrays(ByRef A As Double(,), ByRef B As Double(,), Result As Double(,), EndIndex As Integer) As Integer
        Dim Ind_t As Integer
        EndIndex = Shortest(A.GetLength(1) - 1, B.GetLength(1) - 1, EndIndex)
        For Ind_t = 0 To EndIndex
            Result(0, Ind_t) = A(0, Ind_t) - B(0, Ind_t)
            Result(1, Ind_t) = A(1, Ind_t) - B(1, Ind_t)
        Next
        SubArrays = EndIndex + 1
    End Function

    Public Function SubArrays(ByRef A As Double(,), ByRef B As Double(,), Result As Double(,)) As Integer
        SubArrays = SubArrays(A, B, Result, A.GetLength(1) - 1)
    End Function

    Public Function SubArrays(ByRef A As Double(,), ByRef B As Double(,), EndIndex As Integer) As Integer
        SubArrays = SubArrays(A, B, A, EndIndex)
    End Function

    Public Function SubArrays(ByRef A As Double(,), ByRef B As Double(,)) As Integer
        SubArrays = SubArrays(A, B, A, A.GetLength(1) - 1)
    End Function

    Public Function SubSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, ByRef Result As SignalArray_t, EndIndex As Integer) As Integer
        SubSignalArrays = AddOrSubSignalArrays(True, A, B, Result, EndIndex)
    End Function

    Public Function SubSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, ByRef Result As SignalArray_t) As Integer
        SubSignalArrays = SubSignalArrays(A, B, Result, A.Samples - 1)
    End Function

    Public Function SubSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t) As Integer
        SubSignalArrays = SubSignalArrays(A, B, A, A.Samples - 1)
    End Function

    Public Function SubSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, EndIndex As Integer) As Integer
        SubSignalArrays = SubSignalArrays(A, B, A, EndIndex)
    End Function

    Public Function AddSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, ByRef Result As SignalArray_t, EndIndex As Integer) As Integer
        AddSignalArrays = AddOrSubSignalArrays(False, A, B, Result, EndIndex)
    End Function

    Public Function AddSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, ByRef Result As SignalArray_t) As Integer
        AddSignalArrays = AddSignalArrays(A, B, Result, A.Samples - 1)
    End Function

    ''' <summary>
    ''' Covers the longer of the two sample counts and writes into A. With A at 64 samples and B at
    ''' 100, columns 0..99 are added and A takes B's header, so A.Samples becomes 100. Columns past
    ''' the shorter signal's Samples add whatever that signal holds there, which is zero when its
    ''' tail was cleaned.
    ''' </summary>
    Public Function AddSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t) As Integer
        Dim MaxSamples As Integer
        MaxSamples = A.Samples
        If B.Samples > MaxSamples Then
            MaxSamples = B.Samples
        End If
        AddSignalArrays = AddSignalArrays(A, B, A, MaxSamples - 1)
    End Function

    Public Function AddSignalArrays(ByRef A As SignalArray_t, ByRef B As SignalArray_t, EndIndex As Integer) As Integer
        AddSignalArrays = AddSignalArrays(A, B, A, EndIndex)
    End Function

    ''' <summary>
    ''' Sums rows 0 and 1 over StartIndex..EndIndex, with negative bounds raised to 0 and EndIndex
    ''' limited to the array. The number of columns summed is stored in the Type field of the
    ''' result, which AverageOfArray reads back as its divisor. Start 3 with End 1 gives zero sums
    ''' and a count of -1.
    ''' </summary>
    Public Function SumArray(ByRef Array1 As Double(,), StartIndex As Integer, EndIndex As Integer) As Complex_t
        Dim Ind_t As Integer

        SumArray.real = 0.0#
        SumArray.imag = 0.0#

        If EndIndex < 0 Then
            EndIndex = 0
        End If

        If StartIndex < 0 Then
            StartIndex = 0
        End If

        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)

        For Ind_t = StartIndex To EndIndex
            SumArray.real += Array1(0, Ind_t)
            SumArray.imag += Array1(1, Ind_t)
        Next

        SumArray.Type = EndIndex - StartIndex + 1
    End Function

    Public Function SumArray(ByRef Array1 As Double(,), EndIndex As Integer) As Complex_t
        SumArray = SumArray(Array1, 0, EndIndex)
    End Function

    Public Function SumArray(ByRef Array1 As Double(,)) As Complex_t
        SumArray = SumArray(Array1, 0, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Plain sum of a one-dimensional array; unlike SumArray, a negative StartIndex is not raised
    ''' and no count is returned.
    ''' </summary>
    Public Function SumSingleArray(ByRef Array1 As Double(), StartIndex As Integer, EndIndex As Integer) As Double
        Dim Ind_t As Integer
        Dim SUM As Double
        SUM = 0.0#

        EndIndex = Shortest(EndIndex, Array1.Length - 1)

        For Ind_t = StartIndex To EndIndex
            SUM += Array1(Ind_t)
        Next
        SumSingleArray = SUM
    End Function

    Public Function SumSingleArray(ByRef Array1 As Double(), EndIndex As Integer) As Double
        SumSingleArray = SumSingleArray(Array1, 0, EndIndex)
    End Function

    Public Function SumSingleArray(ByRef Array1 As Double()) As Double
        SumSingleArray = SumSingleArray(Array1, 0, Array1.Length - 1)
    End Function

    Public Function SumSignalArray(ByRef Array1 As SignalArray_t, EndIndex As Integer) As Complex_t
        SumSignalArray = SumArray(Array1.Signal, 0, EndIndex)
    End Function

    Public Function SumSignalArray(ByRef Array1 As SignalArray_t, StartIndex As Integer, EndIndex As Integer) As Complex_t
        SumSignalArray = SumArray(Array1.Signal, StartIndex, EndIndex)
    End Function

    ''' <summary>
    ''' Sums the valid samples only; for Samples 0 the end index -1 is raised to 0 and column 0 is
    ''' summed.
    ''' </summary>
    Public Function SumSignalArray(ByRef Array1 As SignalArray_t) As Complex_t
        SumSignalArray = SumArray(Array1.Signal, 0, Array1.Samples - 1)
    End Function

    ''' <summary>
    ''' Mean of absolute values, so {1, -3} averages to 2; an empty array returns 0 instead of
    ''' dividing by zero.
    ''' </summary>
    Public Function AbsAverageOfSingleArray(ByRef Array1 As Double()) As Double
        Dim SUM As Double
        Dim Ind_t As Integer
        SUM = 0.0#
        If Array1.Length > 0 Then
            For Ind_t = 0 To Array1.Length - 1
                SUM += Math.Abs(Array1(Ind_t))
            Next
            SUM /= Array1.Length
        End If
        Return SUM
    End Function

    ''' <summary>
    ''' Averages the absolute real and imaginary parts separately over StartIndex..EndIndex: row 0
    ''' {1, -3} with row 1 {0, 2} gives (2, 1). When the count is 0 or less, the return value is
    ''' never assigned and keeps its default of all zero.
    ''' </summary>
    Public Function AbsAverageOfArray(ByRef Array1 As Double(,), StartIndex As Integer, EndIndex As Integer) As Complex_t
        Dim Ind_t As Integer
        Dim count_t As Integer
        Dim SUM As Complex_t

        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)

        SUM.real = 0.0#
        SUM.imag = 0.0#

        For Ind_t = StartIndex To EndIndex
            SUM.real += Math.Abs(Array1(0, Ind_t))
            SUM.imag += Math.Abs(Array1(1, Ind_t))
        Next

        count_t = EndIndex - StartIndex + 1

        If count_t > 0 Then
            AbsAverageOfArray.real = SUM.real / count_t
            AbsAverageOfArray.imag = SUM.imag / count_t
        End If
    End Function

    Public Function AbsAverageOfArray(ByRef Array1 As Double(,)) As Complex_t
        AbsAverageOfArray = AbsAverageOfArray(Array1, 0, Array1.GetLength(1) - 1)
    End Function

    Public Function AbsAverageOfSignalArray(ByRef Array1 As SignalArray_t, StartIndex As Integer, EndIndex As Integer) As Complex_t
        AbsAverageOfSignalArray = AbsAverageOfArray(Array1.Signal, StartIndex, EndIndex)
    End Function

    Public Function AbsAverageOfSignalArray(ByRef Array1 As SignalArray_t) As Complex_t
        AbsAverageOfSignalArray = AbsAverageOfArray(Array1.Signal, 0, Array1.Samples - 1)
    End Function

    ''' <summary>
    ''' Mean of each part. SumArray carries the column count in Type, and the division happens only
    ''' when that count is positive; otherwise the zero sums come back as they are. The Type field
    ''' of the result still holds the count.
    ''' </summary>
    Public Function AverageOfArray(ByRef Array1 As Double(,), StartIndex As Integer, EndIndex As Integer) As Complex_t
        'Average
        Dim DIVISOR As Double
        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        AverageOfArray = SumArray(Array1, StartIndex, EndIndex)
        DIVISOR = AverageOfArray.Type
        If DIVISOR > 0 Then
            AverageOfArray.real /= DIVISOR
            AverageOfArray.imag /= DIVISOR
        End If
    End Function

    Public Function AverageOfArray(ByRef Array1 As Double(,), EndIndex As Integer) As Complex_t
        AverageOfArray = AverageOfArray(Array1, 0, EndIndex)
    End Function

    Public Function AverageOfArray(ByRef Array1 As Double(,)) As Complex_t
        AverageOfArray = AverageOfArray(Array1, 0, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Averages the valid samples only; an empty signal returns zero without touching the array.
    ''' </summary>
    Public Function AverageOfSignalArray(ByRef Array1 As SignalArray_t, StartIndex As Integer, EndIndex As Integer) As Complex_t
        If Array1.Samples > 0 Then
            EndIndex = Shortest(Array1.Samples - 1, EndIndex)
            AverageOfSignalArray = AverageOfArray(Array1.Signal, StartIndex, EndIndex)
        Else
            AverageOfSignalArray = ComplexNumber(0.0, 0.0)
        End If
    End Function

    ''' <summary>
    ''' Mean of the moduli |z|, not the modulus of the mean: (1,0) and (-1,0) give 1 here but 0
    ''' through AverageOfArray. The divisor EndIndex - StartIndex + 1 is used as it is, so a count
    ''' of 0 gives NaN from 0/0.
    ''' </summary>
    Public Function AverageMagOfArray(ByRef Array1 As Double(,), StartIndex As Integer, EndIndex As Integer) As Double
        Dim Ind_t As Integer
        Dim SUM As Double
        SUM = 0.0#
        EndIndex = Shortest(Array1.GetLength(1) - 1, EndIndex)
        For Ind_t = StartIndex To EndIndex
            SUM += Math.Sqrt(Array1(0, Ind_t) * Array1(0, Ind_t) + Array1(1, Ind_t) * Array1(1, Ind_t))
        Next
        AverageMagOfArray = SUM / (EndIndex - StartIndex + 1)
    End Function

    ''' <summary>
    ''' The empty check means the array version is never called with no samples; an empty signal
    ''' returns 0 instead.
    ''' </summary>
    Public Function AverageMagOfSignalArray(ByRef Array1 As SignalArray_t) As Double
        If Array1.Samples > 0 Then
            AverageMagOfSignalArray = AverageMagOfArray(Array1.Signal, 0, Array1.Samples - 1)
        Else
            AverageMagOfSignalArray = 0.0#
        End If
    End Function

    Public Function AverageOfSignalArray(ByRef Array1 As SignalArray_t, EndIndex As Integer) As Complex_t
        AverageOfSignalArray = AverageOfSignalArray(Array1, 0, EndIndex)
    End Function

    Public Function AverageOfSignalArray(ByRef Array1 As SignalArray_t) As Complex_t
        AverageOfSignalArray = AverageOfSignalArray(Array1, 0, Array1.Samples - 1)
    End Function

    ''' <summary>
    ''' Subtracts the mean of columns 0..EndIndex from rows 0 and 1 of those columns and returns the
    ''' mean removed: real values {1, 3} have mean 2 and become {-1, 1}.
    ''' </summary>
    Public Function ArrayRemoveDC(ByRef Array1 As Double(,), EndIndex As Integer) As Complex_t
        Dim Ind_t As Integer

        ArrayRemoveDC = AverageOfArray(Array1, EndIndex)

        For Ind_t = 0 To EndIndex
            Array1(0, Ind_t) -= ArrayRemoveDC.real
            Array1(1, Ind_t) -= ArrayRemoveDC.imag
        Next
    End Function

    Public Function ArrayRemoveDC(ByRef Array1 As Double(,)) As Complex_t
        ArrayRemoveDC = ArrayRemoveDC(Array1, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Works like ArrayRemoveDC, but the mean covers only the valid samples up to EndIndex;
    ''' AllocateArray calls this when the arf_AC flag is set.
    ''' </summary>
    Public Function SignalRemoveDC(ByRef Array1 As SignalArray_t, EndIndex As Integer) As Complex_t
        Dim Ind_t As Integer
        SignalRemoveDC = AverageOfSignalArray(Array1, EndIndex)
        For Ind_t = 0 To EndIndex
            Array1.Signal(0, Ind_t) -= SignalRemoveDC.real
            Array1.Signal(1, Ind_t) -= SignalRemoveDC.imag
        Next
    End Function

    Public Function SignalRemoveDC(ByRef Array1 As SignalArray_t) As Complex_t
        SignalRemoveDC = SignalRemoveDC(Array1, Array1.Samples - 1)
    End Function

    ''' <summary>
    ''' Repackages the maximum half of a MinMax_t as a ValueIndex_t, keeping the count.
    ''' </summary>
    Public Function MaxToValueIndex(MinMax As MinMax_t) As ValueIndex_t
        MaxToValueIndex.Value = MinMax.Max
        MaxToValueIndex.Index = MinMax.IndexMax
        MaxToValueIndex.Count = MinMax.Count
    End Function

    Public Function MinToValueIndex(MinMax As MinMax_t) As ValueIndex_t
        MinToValueIndex.Value = MinMax.Min
        MinToValueIndex.Index = MinMax.IndexMin
        MinToValueIndex.Count = MinMax.Count
    End Function

    Public Sub ZeroMinMax(ByRef MinMax As MinMax_t)
        MinMax.Max = 0.0#
        MinMax.IndexMax = 0
        MinMax.Min = 0.0#
        MinMax.IndexMin = 0
        MinMax.Count = 0
    End Sub

    Public Sub ZeroValueIndex(ByRef ValueIndex As ValueIndex_t)
        ValueIndex.Value = 0.0#
        ValueIndex.Index = 0
        ValueIndex.Count = 0
    End Sub

    ''' <summary>
    ''' Returns whichever extreme lies farther from zero, as a positive value with its index: Max 3
    ''' at index 7 and Min -5 at index 2 give 5 at index 2. When the magnitudes are equal, the
    ''' minimum wins.
    ''' </summary>
    Public Function AbsMinMax(MinMax As MinMax_t) As ValueIndex_t
        AbsMinMax.Count = MinMax.Count
        If Math.Abs(MinMax.Max) > Math.Abs(MinMax.Min) Then
            AbsMinMax.Value = Math.Abs(MinMax.Max)
            AbsMinMax.Index = MinMax.IndexMax
        Else
            AbsMinMax.Value = Math.Abs(MinMax.Min)
            AbsMinMax.Index = MinMax.IndexMin
        End If
    End Function

    ''' <summary>
    ''' Both extremes start from the element at StartIndex, so the result always holds an actual
    ''' array value. StartIndex must be a valid index, because it is read before the count is
    ''' checked; an empty range returns that seed with a count of 0 or less.
    ''' </summary>
    Public Function SingleArrayMinMax(ByRef Array1 As Double(), StartIndex As Integer, EndIndex As Integer) As MinMax_t
        Dim Ind_t As Integer

        EndIndex = Shortest(EndIndex, Array1.Length - 1)
        SingleArrayMinMax.IndexMax = StartIndex
        SingleArrayMinMax.Max = Array1(StartIndex)
        SingleArrayMinMax.IndexMin = StartIndex
        SingleArrayMinMax.Min = Array1(StartIndex)
        SingleArrayMinMax.Count = EndIndex - StartIndex + 1

        If SingleArrayMinMax.Count > 0 Then
            For Ind_t = StartIndex To EndIndex
                If Array1(Ind_t) > SingleArrayMinMax.Max Then
                    SingleArrayMinMax.Max = Array1(Ind_t)
                    SingleArrayMinMax.IndexMax = Ind_t
                End If
                If Array1(Ind_t) < SingleArrayMinMax.Min Then
                    SingleArrayMinMax.Min = Array1(Ind_t)
                    SingleArrayMinMax.IndexMin = Ind_t
                End If
            Next
        End If

    End Function

    Public Function SingleArrayMinMax(ByRef Array1 As Double(), EndIndex As Integer) As MinMax_t
        SingleArrayMinMax = SingleArrayMinMax(Array1, 0, EndIndex)
    End Function

    Public Function SingleArrayMinMax(ByRef Array1 As Double()) As MinMax_t
        SingleArrayMinMax = SingleArrayMinMax(Array1, 0, Array1.Length - 1)
    End Function

    ''' <summary>
    ''' The same scan over one row of a two-dimensional array. REAL_OR_IMAG is the first index, 0
    ''' for real and 1 for imaginary, and the value at StartIndex seeds both extremes.
    ''' </summary>
    Public Function ArrayMinMax(ByRef Array1 As Double(,), REAL_OR_IMAG As Integer, StartIndex As Integer, EndIndex As Integer) As MinMax_t

        Dim Ind_t As Integer
        Dim VALUE As Double

        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)

        ArrayMinMax.IndexMax = StartIndex
        ArrayMinMax.Max = Array1(REAL_OR_IMAG, StartIndex)
        ArrayMinMax.IndexMin = StartIndex
        ArrayMinMax.Min = Array1(REAL_OR_IMAG, StartIndex)
        ArrayMinMax.Count = EndIndex - StartIndex + 1

        For Ind_t = StartIndex To EndIndex
            VALUE = Array1(REAL_OR_IMAG, Ind_t)
            If VALUE > ArrayMinMax.Max Then
                ArrayMinMax.Max = VALUE
                ArrayMinMax.IndexMax = Ind_t
            End If
            If VALUE < ArrayMinMax.Min Then
                ArrayMinMax.Min = VALUE
                ArrayMinMax.IndexMin = Ind_t
            End If

        Next

    End Function

    Public Function ArrayMinMax(ByRef Array1 As Double(,), REAL_OR_IMAG As Integer) As MinMax_t
        ArrayMinMax = ArrayMinMax(Array1, REAL_OR_IMAG, 0, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Limits EndIndex to the valid samples; an empty signal returns all zeros.
    ''' </summary>
    Public Function SignalArrayMinMax(ByRef Array1 As SignalArray_t, REAL_OR_IMAG As Integer, StartIndex As Integer,
                                      EndIndex As Integer) As MinMax_t
        If Array1.Samples > 0 Then
            EndIndex = Shortest(Array1.Samples - 1, EndIndex)
            SignalArrayMinMax = ArrayMinMax(Array1.Signal, REAL_OR_IMAG, StartIndex, EndIndex)
        Else
            ZeroMinMax(SignalArrayMinMax)
        End If
    End Function

    Public Function SignalArrayMinMax(ByRef Array1 As SignalArray_t, REAL_OR_IMAG As Integer) As MinMax_t
        SignalArrayMinMax = SignalArrayMinMax(Array1, REAL_OR_IMAG, 0, Array1.Samples - 1)
    End Function

    ''' <summary>
    ''' Compares squared magnitudes and takes the square root only of the two winners at the end.
    ''' Because the root preserves order, the result is the same with one root per extreme instead
    ''' of one per column. Count is EndIndex + 1, counted from column 0 whatever StartIndex is, and
    ''' MagNormArray scales that many columns.
    ''' </summary>
    Public Function MagArrayMinMax(ByRef Array1 As Double(,), StartIndex As Integer, EndIndex As Integer) As MinMax_t
        Dim Ind_t As Integer
        Dim VALUE As Double

        ' Needs both a real and an imaginary row; with fewer rows the result is all zero.
        If Array1.GetLength(0) >= 2 Then
            VALUE = Array1(0, StartIndex) * Array1(0, StartIndex) + Array1(1, StartIndex) * Array1(1, StartIndex)
            EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)

            MagArrayMinMax.IndexMax = StartIndex
            MagArrayMinMax.Max = VALUE
            MagArrayMinMax.IndexMin = StartIndex
            MagArrayMinMax.Min = VALUE
            MagArrayMinMax.Count = EndIndex + 1

            For Ind_t = StartIndex To EndIndex
                VALUE = Array1(0, Ind_t) * Array1(0, Ind_t) + Array1(1, Ind_t) * Array1(1, Ind_t)
                If VALUE > MagArrayMinMax.Max Then
                    MagArrayMinMax.Max = VALUE
                    MagArrayMinMax.IndexMax = Ind_t
                End If
                If VALUE < MagArrayMinMax.Min Then
                    MagArrayMinMax.Min = VALUE
                    MagArrayMinMax.IndexMin = Ind_t
                End If
            Next
            MagArrayMinMax.Max = Math.Sqrt(MagArrayMinMax.Max)
            MagArrayMinMax.Min = Math.Sqrt(MagArrayMinMax.Min)
        Else
            ZeroMinMax(MagArrayMinMax)
        End If
    End Function

    Public Function MagArrayMinMax(ByRef Array1 As Double(,), EndIndex As Integer) As MinMax_t
        MagArrayMinMax = MagArrayMinMax(Array1, 0, EndIndex)
    End Function

    Public Function MagArrayMinMax(ByRef Array1 As Double(,)) As MinMax_t
        MagArrayMinMax = MagArrayMinMax(Array1, 0, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Only lowers EndIndex to Samples - 1; StartIndex is passed through unchecked.
    ''' </summary>
    Public Function MagSignalMinMax(ByRef Array1 As SignalArray_t, StartIndex As Integer, EndIndex As Integer) As MinMax_t
        If Array1.Samples > 0 Then
            If EndIndex > Array1.Samples - 1 Then
                EndIndex = Array1.Samples - 1
            End If

            MagSignalMinMax = MagArrayMinMax(Array1.Signal, StartIndex, EndIndex)
        Else
            ZeroMinMax(MagSignalMinMax)
        End If
    End Function

    Public Function MagSignalMinMax(ByRef Array1 As SignalArray_t, EndIndex As Integer) As MinMax_t
        MagSignalMinMax = MagSignalMinMax(Array1, 0, EndIndex)
    End Function

    Public Function MagSignalMinMax(ByRef Array1 As SignalArray_t) As MinMax_t
        MagSignalMinMax = MagSignalMinMax(Array1, 0, Array1.Samples - 1)
    End Function

    ''' <summary>
    ''' Finds the largest absolute value in 0..EndIndex and scales those entries so that it becomes
    ''' 1, keeping signs: {2, -4} becomes {0.5, -1} and returns Value 4 at Index 1. An all-zero
    ''' range is left unchanged.
    ''' </summary>
    Public Function NormSingleArray(ByRef Array1 As Double(), EndIndex As Integer) As ValueIndex_t
        Dim Ind_t As Integer
        Dim MAG As Double
        Dim NormFactor As Double

        EndIndex = Shortest(EndIndex, Array1.Length - 1)

        NormSingleArray.Index = 0
        NormSingleArray.Value = Math.Abs(Array1(0))
        NormSingleArray.Count = EndIndex + 1

        For Ind_t = 0 To EndIndex
            MAG = Math.Abs(Array1(Ind_t))
            If MAG > NormSingleArray.Value Then
                NormSingleArray.Value = MAG
                NormSingleArray.Index = Ind_t
            End If
        Next

        ' Scale To Abs Value of 1
        If NormSingleArray.Value <> 0 Then
            NormFactor = 1 / NormSingleArray.Value
            For Ind_t = 0 To EndIndex
                Array1(Ind_t) *= NormFactor
            Next
        End If
    End Function

    Public Function NormSingleArray(ByRef Array1 As Double()) As ValueIndex_t
        NormSingleArray = NormSingleArray(Array1, Array1.Length - 1)
    End Function

    ''' <summary>
    ''' Finds the peak modulus in StartIndex..EndIndex, then divides both rows of columns
    ''' 0..EndIndex by it, so phase is kept and the peak lands at modulus 1: (3,4) with peak 5
    ''' becomes (0.6, 0.8). A zero peak leaves the array unchanged.
    ''' </summary>
    Public Function MagNormArray(ByRef Array1 As Double(,), StartIndex As Integer, EndIndex As Integer) As ValueIndex_t
        Dim Ind_t As Integer
        Dim NormFactor As Double

        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        MagNormArray = MaxToValueIndex(MagArrayMinMax(Array1, StartIndex, EndIndex))
        If MagNormArray.Count > 0 And MagNormArray.Value > 0 Then
            NormFactor = 1 / MagNormArray.Value
            For Ind_t = 0 To MagNormArray.Count - 1
                Array1(0, Ind_t) *= NormFactor
                Array1(1, Ind_t) *= NormFactor
            Next
        End If
    End Function

    Public Function MagNormArray(ByRef Array1 As Double(,), EndIndex As Integer) As ValueIndex_t
        MagNormArray = MagNormArray(Array1, 0, EndIndex)
    End Function

    Public Function MagNormArray(ByRef Array1 As Double(,)) As ValueIndex_t
        MagNormArray = MagNormArray(Array1, 0, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Scales one row by its largest absolute value, taken from AbsMinMax, so that entry becomes
    ''' ±1: row {-5, 2} becomes {-1, 0.4} and returns 5 at index 0. A zero peak or an empty count
    ''' zeroes the returned record and leaves the row unchanged.
    ''' </summary>
    Public Function NormArray(ByRef Array1 As Double(,), REAL_OR_IMAG As Integer, StartIndex As Integer, EndIndex As Integer) As ValueIndex_t
        Dim Ind_t As Integer
        Dim NormFactor As Double

        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        NormArray = AbsMinMax(ArrayMinMax(Array1, REAL_OR_IMAG, StartIndex, EndIndex))
        If NormArray.Count > 0 And NormArray.Value <> 0 Then
            NormFactor = 1 / NormArray.Value
            For Ind_t = 0 To NormArray.Count - 1
                Array1(REAL_OR_IMAG, Ind_t) *= NormFactor
            Next
        Else
            ZeroValueIndex(NormArray)
        End If
    End Function

    Public Function NormArray(ByRef Array1 As Double(,), REAL_OR_IMAG As Integer, EndIndex As Integer) As ValueIndex_t
        Return NormArray(Array1, REAL_OR_IMAG, 0, EndIndex)
    End Function

    Public Function NormArray(ByRef Array1 As Double(,), REAL_OR_IMAG As Integer) As ValueIndex_t
        Return NormArray(Array1, REAL_OR_IMAG, 0, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' Normalises the valid samples, sets Samples to the count processed and zeroes the tail; an
    ''' empty signal gets Samples 0.
    ''' </summary>
    Public Function MagNormSignal(ByRef Array1 As SignalArray_t, EndIndex As Integer) As ValueIndex_t
        If Array1.Samples > 0 Then
            EndIndex = Shortest(EndIndex, Array1.Samples - 1)
            MagNormSignal = MagNormArray(Array1.Signal, 0, EndIndex)
        Else
            ZeroValueIndex(MagNormSignal)
        End If

        Array1.Samples = MagNormSignal.Count

        ' Clearing and then setting the same bit leaves COMPLEX_BIT_NORMALISED set on every path,
        ' including an empty signal or a zero peak.
        Array1.Flags = (Array1.Flags And (Not COMPLEX_BIT_NORMALISED)) Or COMPLEX_BIT_NORMALISED

        CleanSignalArray(Array1)
    End Function

    Public Function MagNormSignal(ByRef Array1 As SignalArray_t) As ValueIndex_t
        MagNormSignal = MagNormSignal(Array1, Array1.Samples - 1)
    End Function

#End Region

#Region "Signal Functions"
    '==============================================================================
    'P_CARTESIANTOPOLARCOMPLEXARRAY
    'input complex real and imaginary
    'Converts to Complex polar mag.0 Complex mag.1 angle (rad)
    '==============================================================================

    Public Function CartesianToPolarArray(ByRef Array1 As Double(,), ByRef Result As Double(,),
                                          EndIndex As Integer, Flags As Integer) As ValueIndex_t
        'Assume Array_t 0 in cartesian form
        ' Array_t 1 will hold polar form
        Return CartesianToMagnitudeArray(Array1, Result, EndIndex, Flags)

    End Function

    ''' <summary>
    ''' In-place form: Source and Destination are the same array, which CartesianToMagnitudeArray
    ''' supports because each column is read before it is overwritten.
    ''' </summary>
    Public Function CartesianToPolarArray(ByRef Array1 As Double(,), EndIndex As Integer, Flags As Integer) As ValueIndex_t

        Return CartesianToPolarArray(Array1, Array1, EndIndex, Flags)

    End Function

    Public Function CartesianToPolarArray(ByRef Array1 As Double(,), Flags As Integer) As ValueIndex_t

        Return CartesianToPolarArray(Array1, Array1, Array1.GetLength(1) - 1, Flags)

    End Function

    ''' <summary>
    ''' EndIndex is ByRef here but is passed on ByVal, so the caller's variable keeps its value.
    ''' </summary>
    Public Function CartesianToPolarSignal(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t,
                                           ByRef EndIndex As Integer, Flags As Integer) As ValueIndex_t

        Return CartesianToMagnitudeSignal(Source, Destination, EndIndex, Flags)

    End Function

    Public Function CartesianToPolarSignal(ByRef Source As SignalArray_t, Flags As Integer) As ValueIndex_t

        Return CartesianToPolarSignal(Source, Source, Source.Samples - 1, Flags)

    End Function

    Public Function CartesianToPolarSignal(ByRef Source As SignalArray_t, EndIndex As Integer, Flags As Integer) As ValueIndex_t

        Return CartesianToPolarSignal(Source, Source, EndIndex, Flags)

    End Function

    Public Function CartesianToPolarSignal(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t, Flags As Integer) As ValueIndex_t

        Return CartesianToPolarSignal(Source, Destination, Source.Samples - 1, Flags)

    End Function


    ''' <summary>
    ''' For each column, writes the modulus to row 0 and the angle to row 1 and tracks the peak
    ''' modulus, then normalises and converts to dB as Flags selects. The returned record holds the
    ''' linear peak, its column and the count, all taken before any normalising or dB step.
    ''' </summary>
    Private Function CartesianToMagnitudeArray(ByRef Source As Double(,), ByRef Destination As Double(,),
                                               EndIndex As Integer, Flags As Integer) As ValueIndex_t
        'Assume Array_t 0 in cartesian form
        ' Array_t 1 will hold polar form
        Const RAD_TO_DEG As Double = 180 / Math.PI
        Const RAD_TO_RAD As Double = 1
        Dim K As Double
        Dim Ind_t As Integer
        Dim MAG As Double
        Dim PEAK As Double

        PEAK = 0
        ' A set RADIANS_OR_DEGREES bit keeps radians; a clear bit converts to degrees. (0,1) gives
        ' 90 by default and about 1.5708 with the bit set.
        If (Flags And RADIANS_OR_DEGREES) <> 0 Then
            K = RAD_TO_RAD
        Else
            K = RAD_TO_DEG
        End If

        ZeroValueIndex(CartesianToMagnitudeArray)
        EndIndex = Shortest(EndIndex, Source.GetLength(1) - 1, Destination.GetLength(1) - 1)
        CartesianToMagnitudeArray.Count = EndIndex + 1

        For Ind_t = 0 To EndIndex
            ' The modulus is computed and the angle written from the source before row 0 is
            ' overwritten, which keeps the in-place call correct when Source and Destination are
            ' the same array.
            MAG = Math.Sqrt(Source(0, Ind_t) * Source(0, Ind_t) + Source(1, Ind_t) * Source(1, Ind_t))
            Destination(1, Ind_t) = Math.Atan2(Source(1, Ind_t), Source(0, Ind_t)) * K
            Destination(0, Ind_t) = MAG
            If MAG > PEAK Then
                PEAK = MAG
                CartesianToMagnitudeArray.Index = Ind_t
            End If
        Next
        CartesianToMagnitudeArray.Value = PEAK
        ' Divides the moduli by the peak so it becomes 1; the angles in row 1 are not changed.
        If PEAK > 0 And (Flags And COMPLEX_BIT_NORMALISED) <> 0 Then
            PEAK = 1 / PEAK
            For Ind_t = 0 To EndIndex
                Destination(0, Ind_t) *= PEAK
            Next
        End If

        ' The dB step runs over every column of Destination, not only 0..EndIndex, with Norm
        ' False. A normalised peak of 1 reads 0 dB, and values more than 100 dB below the peak are
        ' floored.
        If (Flags And COMPLEX_BIT_LOG) <> 0 Then
            ArrayLinearToDB(Destination, False)
        End If
    End Function

    Private Function CartesianToMagnitudeArray(ByRef Array1 As Double(,), EndIndex As Integer, Flags As Integer) As ValueIndex_t
        CartesianToMagnitudeArray = CartesianToMagnitudeArray(Array1, Array1, EndIndex, Flags)
    End Function

    Private Function CartesianToMagnitudeArray(ByRef Array1 As Double(,), Flags As Integer) As ValueIndex_t
        CartesianToMagnitudeArray = CartesianToMagnitudeArray(Array1, Array1, Array1.GetLength(1) - 1, Flags)
    End Function

    ''' <summary>
    ''' Signal form: converts the valid samples, copies Fs and Fbin, merges the control bits of
    ''' Flags into the destination flags, and sets Samples to the converted count before cleaning
    ''' the tail.
    ''' </summary>
    Private Function CartesianToMagnitudeSignal(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t,
                                                EndIndex As Integer, Flags As Integer) As ValueIndex_t
        If Source.Samples > 0 Then
            EndIndex = Shortest(EndIndex, Source.Samples - 1)
            CartesianToMagnitudeSignal = CartesianToMagnitudeArray(Source.Signal, Destination.Signal, EndIndex, Flags)
        Else
            ZeroValueIndex(CartesianToMagnitudeSignal)
        End If
        Destination.Fs = Source.Fs
        Destination.Fbin = Source.Fbin

        Const CLR_CTRL_FLAGS As Integer = COMPLEX_BIT_NORMALISED Or COMPLEX_BIT_LOG Or RADIANS_OR_DEGREES
        ' Keep only the control bits, then copy them over the source flags
        Flags = Flags And CLR_CTRL_FLAGS
        ' Source.Flags with the chosen bits cleared and then ORed back equals Source.Flags Or
        ' Flags, so a control bit already set in Source stays set. For example, a Source with LOG
        ' and Flags with NORMALISED give a destination with both.
        Destination.Flags = (Source.Flags And (Not Flags)) Or Flags

        Destination.Samples = CartesianToMagnitudeSignal.Count
        CleanSignalArray(Destination)

    End Function

    Private Function CartesianToMagnitudeSignal(ByRef Source As SignalArray_t, EndIndex As Integer, Flags As Integer) As ValueIndex_t
        CartesianToMagnitudeSignal = CartesianToMagnitudeSignal(Source, Source, EndIndex, Flags)
    End Function

    Private Function CartesianToMagnitudeSignal(ByRef Source As SignalArray_t, Flags As Integer) As ValueIndex_t
        CartesianToMagnitudeSignal = CartesianToMagnitudeSignal(Source, Source, Source.Samples - 1, Flags)
    End Function

    Private Function CartesianToMagnitudeSignal(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t, Flags As Integer) As ValueIndex_t
        CartesianToMagnitudeSignal = CartesianToMagnitudeSignal(Source, Destination, Source.Samples - 1, Flags)
    End Function

    ''' <summary>
    ''' Swaps rows 0 and 1 column by column through a temporary, so Source and Destination may be
    ''' the same array. If either array has fewer than two rows, nothing happens and 0 is returned.
    ''' </summary>
    Public Function SwapRealImagArray(ByRef Source As Double(,), ByRef Destination As Double(,), EndIndex As Integer) As Integer
        Dim temp_Comp As Complex_t
        Dim Ind_t As Integer
        SwapRealImagArray = 0
        If Source.GetLength(0) > 1 And Destination.GetLength(0) > 1 Then
            EndIndex = Shortest(EndIndex, Source.GetLength(1) - 1, Destination.GetLength(1) - 1)
            For Ind_t = 0 To EndIndex
                temp_Comp.real = Source(0, Ind_t)
                temp_Comp.imag = Source(1, Ind_t)
                Destination(0, Ind_t) = temp_Comp.imag
                Destination(1, Ind_t) = temp_Comp.real
            Next
            SwapRealImagArray = EndIndex + 1
        End If
    End Function

    Public Function SwapRealImagArray(ByRef Array1 As Double(,)) As Integer
        SwapRealImagArray = SwapRealImagArray(Array1, Array1, Array1.GetLength(1) - 1)
    End Function

#Region "Signal Handling Functions"

    ''' <summary>
    ''' Exchanges the data and header of two signals through a temporary sized to the longer count.
    ''' Rows 0, 1 and 2 are copied, so both signals need three rows, and each must hold the other's
    ''' Samples columns: with 10 and 4 samples, Array2 needs at least 10 columns. Names are not
    ''' exchanged.
    ''' </summary>
    Public Function SwapSignalArrays(ByRef Array1 As SignalArray_t, ByRef Array2 As SignalArray_t) As Integer
        Dim Ind_t As Integer
        Dim count As Integer

        If (Array1.Samples = 0) And (Array2.Samples = 0) Then
            SwapSignalArrays = 0
        Else
            count = Longest(Array1.Samples, Array2.Samples)
            Dim TempArray As New SignalArray_t(count, "Temp")
            For Ind_t = 0 To Array1.Samples - 1
                TempArray.Signal(0, Ind_t) = Array1.Signal(0, Ind_t)
                TempArray.Signal(1, Ind_t) = Array1.Signal(1, Ind_t)
                TempArray.Signal(2, Ind_t) = Array1.Signal(2, Ind_t)
            Next
            ' This attribute copy also sets TempArray.Samples to Array1's count, which bounds the
            ' loop that later writes Array2, so it must run before that loop. It also saves
            ' Array1's header before the next copy replaces it.
            CopySignalAttributes(Array1, TempArray)
            For Ind_t = 0 To Array2.Samples - 1
                Array1.Signal(0, Ind_t) = Array2.Signal(0, Ind_t)
                Array1.Signal(1, Ind_t) = Array2.Signal(1, Ind_t)
                Array1.Signal(2, Ind_t) = Array2.Signal(2, Ind_t)
            Next
            CopySignalAttributes(Array2, Array1)
            For Ind_t = 0 To TempArray.Samples - 1
                Array2.Signal(0, Ind_t) = TempArray.Signal(0, Ind_t)
                Array2.Signal(1, Ind_t) = TempArray.Signal(1, Ind_t)
                Array2.Signal(2, Ind_t) = TempArray.Signal(2, Ind_t)
            Next
            CopySignalAttributes(TempArray, Array2)
            ' Columns past each signal's new Samples still hold its own old samples until these
            ' calls zero them.
            CleanSignalArray(Array1)
            CleanSignalArray(Array2)
        End If
    End Function

    ''' <summary>
    ''' Swaps the parts of the valid samples into Destination and sets its Samples. An empty Source
    ''' sets Destination.Samples to 0, so CleanSignalArray zeroes all of it.
    ''' </summary>
    Public Function SwapRealImagSignal(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t) As Integer
        If Source.Samples > 0 Then
            SwapRealImagSignal = SwapRealImagArray(Source.Signal, Destination.Signal, Source.Samples - 1)
        Else
            SwapRealImagSignal = 0
        End If
        Destination.Samples = SwapRealImagSignal
        CleanSignalArray(Destination)
    End Function

    Public Function SwapRealImagSignal(ByRef Source As SignalArray_t) As Integer
        SwapRealImagSignal = SwapRealImagSignal(Source, Source)
    End Function

#End Region

#End Region

#Region "Shift Array Circuilar Buffers Methods"
    '==============================================================================
    'To set delay of sample buffer
    'Store new data in Array1(ind_t=0) and increment index of samples already stored
    'until last sample reached, then insert new data
    '==============================================================================

    Public Function FlipSingleArray(ByRef Array1 As Double()) As Integer
        Dim Ind_t As Integer
        Dim Rev_t As Integer
        Dim Temp_s As Double

        ' Reverses the whole one-dimensional array in place and returns its length.
        FlipSingleArray = Array1.Length
        ' CInt rounds halves to even, so the last pair index varies with length. Length 4 gives 1,
        ' swapping (0,3) and (1,2). Length 5 gives 1.5→2, adding a self-swap of the middle (2,2)
        ' that changes nothing. Length 7 gives 2.5→2 and leaves the middle alone.
        For Ind_t = 0 To CInt(Array1.Length / 2 - 1)
            Rev_t = Array1.Length - Ind_t - 1
            ' Point to the subsequent pair of Complex
            ' Data
            Temp_s = Array1(Ind_t)
            Array1(Ind_t) = Array1(Rev_t)
            Array1(Rev_t) = Temp_s
        Next
    End Function

    ''' <summary>
    ''' Reverses columns 0..EndIndex in rows 0 and 1 only, so row 2 keeps its order; the loop bound
    ''' rounds halves to even as in FlipSingleArray.
    ''' </summary>
    Public Function FlipArray(ByRef Array1 As Double(,), EndIndex As Integer) As Integer
        Dim Ind_t As Integer
        Dim Rev_t As Integer
        Dim Temp_s As Double

        EndIndex = Shortest(Array1.GetLength(1) - 1, EndIndex)
        FlipArray = EndIndex + 1
        For Ind_t = 0 To CInt(FlipArray / 2 - 1)
            Rev_t = EndIndex - Ind_t
            ' Point to the subsequent pair of Complex
            ' Data
            Temp_s = Array1(0, Ind_t)
            Array1(0, Ind_t) = Array1(0, Rev_t)
            Array1(0, Rev_t) = Temp_s
            Temp_s = Array1(1, Ind_t)
            Array1(1, Ind_t) = Array1(1, Rev_t)
            Array1(1, Rev_t) = Temp_s
        Next
    End Function

    Public Function FlipArray(ByRef Array1 As Double(,)) As Integer
        FlipArray = FlipArray(Array1, Array1.GetLength(1) - 1)
    End Function

    ''' <summary>
    ''' An empty signal is left alone, and the return keeps its default of 0.
    ''' </summary>
    Public Function FlipSignal(ByRef Array1 As SignalArray_t) As Integer

        If Array1.Samples > 0 Then
            FlipSignal = FlipArray(Array1.Signal, Array1.Samples - 1)
        End If
    End Function

    'Shift Left 1 is oldest

    Public Function ShiftLeftArray(ByRef Array1 As Double(,), EndIndex As Integer, ShiftValue As Integer) As Integer
        ' Moves columns ShiftValue..EndIndex to the front and zeroes the last ShiftValue columns,
        ' in rows 0 and 1 only. A negative shift counts as its magnitude, and a shift of EndIndex
        ' or more does nothing and returns 0. With EndIndex 4 and shift 2, columns 2..4 move to
        ' 0..2 and columns 3..4 become 0.
        Dim Ind_t As Integer

        ShiftValue = Math.Abs(ShiftValue)
        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        If ShiftValue < EndIndex Then
            For Ind_t = 0 To EndIndex - ShiftValue
                Array1(0, Ind_t) = Array1(0, Ind_t + ShiftValue)
                Array1(1, Ind_t) = Array1(1, Ind_t + ShiftValue)
            Next
            ' Relies on the For variable ending one past its final value: after the loop above,
            ' Ind_t is EndIndex - ShiftValue + 1, the first column to zero.
            For Ind_t = Ind_t To EndIndex
                Array1(0, Ind_t) = 0.0#
                Array1(1, Ind_t) = 0.0#
            Next
            ShiftLeftArray = ShiftValue
        Else
            ShiftLeftArray = 0
        End If
    End Function

    Public Function ShiftLeftArray(ByRef Array1 As Double(,), ShiftValue As Integer) As Integer
        ShiftLeftArray = ShiftLeftArray(Array1, Array1.GetLength(1) - 1, ShiftValue)
    End Function

    ''' <summary>
    ''' Returns the shift applied, or 0 for an empty signal, which is left untouched.
    ''' </summary>
    Public Function ShiftLeftSignalArray(ByRef Array1 As SignalArray_t, ShiftValue As Integer) As Integer
        'return is total number of samples
        ShiftLeftSignalArray = Array1.Samples
        If ShiftLeftSignalArray > 0 Then
            ShiftLeftSignalArray = ShiftLeftArray(Array1.Signal, Array1.Samples - 1, ShiftValue)

        End If
    End Function

    ''' <summary>
    ''' No empty check: for Samples 0 the end index is raised to 0, no shift happens, and 0 is
    ''' returned.
    ''' </summary>
    Public Function ShiftRightSignalArray(ByRef Array1 As SignalArray_t, ShiftValue As Integer) As Integer
        ShiftRightSignalArray = ShiftRightArray(Array1.Signal, Array1.Samples - 1, ShiftValue)
    End Function

    ''' <summary>
    ''' Moves columns 0..EndIndex - ShiftValue up by ShiftValue and zeroes the first ShiftValue
    ''' columns. Copying runs from the highest index down, so no value is overwritten before it
    ''' moves: EndIndex 4 with shift 2 copies 2→4, 1→3 and 0→2, then zeroes columns 0 and 1.
    ''' </summary>
    Public Function ShiftRightArray(ByRef Array1 As Double(,), EndIndex As Integer, ShiftValue As Integer) As Integer
        Dim Oldest_t As Integer
        Dim Ind_t As Integer
        Dim SAMPLE_COUNT As Integer

        ShiftValue = Math.Abs(ShiftValue)
        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        If ShiftValue < EndIndex Then
            Oldest_t = EndIndex - ShiftValue
            For Ind_t = Oldest_t To 0 Step -1
                SAMPLE_COUNT = Ind_t + ShiftValue
                Array1(0, SAMPLE_COUNT) = Array1(0, Ind_t)
                Array1(1, SAMPLE_COUNT) = Array1(1, Ind_t)
            Next
            For Ind_t = 0 To ShiftValue - 1
                Array1(0, Ind_t) = 0.0#
                Array1(1, Ind_t) = 0.0#
            Next
            ShiftRightArray = ShiftValue
        Else
            ShiftRightArray = 0
        End If
    End Function

    Public Function ShiftRightArray(ByRef Array1 As Double(,), ShiftValue As Integer) As Integer
        ShiftRightArray = ShiftRightArray(Array1, Array1.GetLength(1) - 1, ShiftValue)
    End Function

    ''' <summary>
    ''' Rotates columns 0..EndIndex left by RotateValue in rows 0 and 1. The first RotateValue
    ''' columns are saved, the rest are shifted left, and the saved ones are placed at the end, so
    ''' {a,b,c,d,e} rotated by 2 becomes {c,d,e,a,b}. A RotateValue of 0 or less, or of EndIndex or
    ''' more, returns 0 and changes nothing.
    ''' </summary>
    Public Function RotateArray(ByRef Array1 As Double(,), EndIndex As Integer, RotateValue As Integer) As Integer
        Dim tmp_B(,) As Double
        Dim Ind_t As Integer
        Dim Ind_u As Integer
        EndIndex = Shortest(EndIndex, Array1.GetLength(1) - 1)
        If RotateValue < EndIndex And RotateValue > 0 Then
            ReDim tmp_B(1, RotateValue - 1)
            For Ind_t = 0 To RotateValue - 1
                tmp_B(0, Ind_t) = Array1(0, Ind_t)
                tmp_B(1, Ind_t) = Array1(1, Ind_t)
            Next
            Ind_u = ShiftLeftArray(Array1, EndIndex, RotateValue)
            If Ind_u > 0 Then
                ' First column freed by the shift, EndIndex - RotateValue + 1; that is 3 for
                ' EndIndex 4 and RotateValue 2.
                Ind_t = EndIndex - RotateValue + 1
                For Ind_u = 0 To RotateValue - 1
                    Array1(0, Ind_t + Ind_u) = tmp_B(0, Ind_u)
                    Array1(1, Ind_t + Ind_u) = tmp_B(1, Ind_u)
                Next
            End If
            ' After the placement loop, Ind_u is one past its final value, so the return equals
            ' RotateValue.
            RotateArray = Ind_u
        Else
            RotateArray = 0
        End If
    End Function

    Public Function RotateArray(ByRef Array1 As Double(,), RotateValue As Integer) As Integer
        RotateArray = RotateArray(Array1, Array1.GetLength(1) - 1, RotateValue)
    End Function

    Public Function RotateSignalArray(ByRef Array1 As SignalArray_t, RotateValue As Integer) As Integer
        RotateSignalArray = RotateArray(Array1.Signal, Array1.Samples - 1, RotateValue)
    End Function


    ''' <summary>
    ''' Finds where a signal's activity starts and ends by sliding a window of SumSamples |real|
    ''' values in from each side until the window sum exceeds the threshold. It then returns the
    ''' absolute mean of the real row between those points. Index holds the start column, and Count
    ''' holds the end column rather than a count.
    ''' </summary>
    Public Function AbsAverageInMargins(ByRef Array1 As SignalArray_t, Margin As Integer,
                                        Threshold As Double, SumSamples As Integer) As ValueIndex_t
        Dim end_ind As Integer
        Dim start_ind As Integer
        Dim start_end As Integer
        Dim ind1 As Integer
        If Array1.Samples > 0 Then
            ' Margin is capped at a quarter of the samples; CInt rounds halves to even, so 10
            ' samples give 2.5 → 2.
            If Margin > Array1.Samples / 4 Then
                Margin = CInt(Array1.Samples / 4)
            End If
            start_ind = Margin
            end_ind = Array1.Samples - Margin
            ' A threshold of 0 or below is taken as dB and converted to a linear amplitude, while
            ' a positive one is treated as linear already: -40 dB becomes 0.01.
            If Threshold <= 0 Then
                Threshold = DBToLinear(Threshold)
            End If
            ' Scaled by the window width because it is compared with a sum rather than a mean:
            ' 0.01 with SumSamples 8 becomes 0.08.
            Threshold *= SumSamples

            ' Forward scan: the window covers ind1..ind1 + SumSamples - 1, and the first start
            ' whose sum exceeds the threshold ends the loop.
            For ind1 = start_ind To end_ind - SumSamples - 1
                AbsAverageInMargins.Value = 0
                For start_end = 0 To SumSamples - 1
                    AbsAverageInMargins.Value = AbsAverageInMargins.Value + Math.Abs(
                        Array1.Signal(0, ind1 + start_end))
                Next
                If AbsAverageInMargins.Value > Threshold Then
                    Exit For
                End If
            Next

            ' After Exit For, ind1 is the window start that crossed the threshold; if none did, it
            ' is one past the loop's last value, end_ind - SumSamples.
            start_ind = ind1

            ' Backward scan from end_ind, with the window covering ind1 - SumSamples + 1..ind1; if
            ' no window crosses, ind1 ends at start_ind + SumSamples.
            For ind1 = end_ind To start_ind + SumSamples + 1 Step -1
                AbsAverageInMargins.Value = 0
                For start_end = 0 To SumSamples - 1
                    AbsAverageInMargins.Value = AbsAverageInMargins.Value + Math.Abs(
                        Array1.Signal(0, ind1 - start_end))
                Next
                If AbsAverageInMargins.Value > Threshold Then
                    Exit For
                End If
            Next
            end_ind = ind1
            ' The average covers the trimmed range only, and it replaces the window sum left in
            ' Value by the scans.
            AbsAverageInMargins.Value = AbsAverageOfSignalArray(Array1, start_ind, end_ind).real
            AbsAverageInMargins.Index = start_ind
            AbsAverageInMargins.Count = end_ind
        Else
            AbsAverageInMargins.Value = 0
            AbsAverageInMargins.Index = 0
            AbsAverageInMargins.Count = 0
        End If
    End Function

    ''' <summary>
    ''' Copies the first-index rows chosen by bits in Coloumns: COLOUMN_BIT_REAL for row 0,
    ''' COLOUMN_BIT_IMAG for row 1, and COLOUMN_BIT_DATA for row 2, the last only when both arrays
    ''' have a third row. The count is returned even when no bit is set and nothing is copied.
    ''' </summary>
    Public Function CopyArrayRows(ByRef Source As Double(,), ByRef Destination As Double(,),
                                  EndIndex As Integer, Coloumns As Integer) As Integer
        Dim Ind_t As Integer
        EndIndex = Shortest(Source.GetLength(1) - 1, Destination.GetLength(1) - 1, EndIndex)

        If (Coloumns And COLOUMN_BIT_REAL) <> 0 Then
            For Ind_t = 0 To EndIndex
                Destination(0, Ind_t) = Source(0, Ind_t)
            Next
        End If
        If (Coloumns And COLOUMN_BIT_IMAG) <> 0 Then
            For Ind_t = 0 To EndIndex
                Destination(1, Ind_t) = Source(1, Ind_t)
            Next
        End If
        If Source.GetLength(0) > 2 And Destination.GetLength(0) > 2 Then
            If (Coloumns And COLOUMN_BIT_DATA) <> 0 Then
                For Ind_t = 0 To EndIndex
                    Destination(2, Ind_t) = Source(2, Ind_t)
                Next
            End If
        End If
        CopyArrayRows = EndIndex + 1
    End Function

    Public Function CopyArrayRows(ByRef Source As Double(,), ByRef Destination As Double(,), Rows As Integer) As Integer
        CopyArrayRows = CopyArrayRows(Source, Destination, Source.GetLength(1) - 1, Rows)
    End Function

    ''' <summary>
    ''' Copies the chosen rows of the valid samples and sets Destination.Samples; the destination's
    ''' other rows keep their data up to that count. An empty source sets Samples to 0, so the whole
    ''' destination is zeroed and 0 is returned.
    ''' </summary>
    Public Function CopySignalRows(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t,
                                   EndIndex As Integer, Rows As Integer) As Integer
        If Source.Samples > 0 Then
            EndIndex = Shortest(Source.Samples - 1, EndIndex)
            CopySignalRows = CopyArrayRows(Source.Signal, Destination.Signal, EndIndex, Rows)
            Destination.Samples = CopySignalRows
        Else
            Destination.Samples = 0
        End If
        CleanSignalArray(Destination)
    End Function

    Public Function CopySignalRows(ByRef Source As SignalArray_t, ByRef Destination As SignalArray_t, Rows As Integer) As Integer
        CopySignalRows = CopySignalRows(Source, Destination, Source.Samples - 1, Rows)
    End Function

    ''' <summary>
    ''' ClearSignalArray runs first, so every row is zeroed and the header reset (Fs 1, Flags 0,
    ''' Scale 1) before B is written into the given row. Values past the signal's capacity are
    ''' dropped, and Samples becomes the number written.
    ''' </summary>
    Public Sub CopyArrayToSignalRow(ByRef B() As Double, ByRef Array1 As SignalArray_t, Row As Integer)
        Dim Ind_t As Integer
        Dim end_ind As Integer
        ClearSignalArray(Array1)

        end_ind = Shortest(B.Length - 1, Array1.Signal.GetLength(1) - 1)

        For Ind_t = 0 To end_ind
            Array1.Signal(Row, Ind_t) = B(Ind_t)
        Next
        Array1.Samples = end_ind + 1

    End Sub


#End Region

    ''' <summary>
    ''' Gives the same result as the two-argument MakeComplex.
    ''' </summary>
    Public Function ComplexNumber(Real As Double, Imag As Double) As Complex_t
        ComplexNumber.real = Real
        ComplexNumber.imag = Imag
    End Function

    ''' <summary>
    ''' Gives Array1 room for columns 0..EndIndex (rows StartRow..EndRow are kept, EndRow -1 for the
    ''' last row) and sets its header. Samples already held stay unless Flags has arf_Clear.
    ''' </summary>
    Public Shared Sub AllocateArray(ByRef Array1 As SignalArray_t, StartIndex As Integer, EndIndex As Integer,
                                    StartRow As Integer, EndRow As Integer, Fs As Double, Samples As Integer,
                                    Name As String, Flags As Integer, Scale As Double, SamplesType As SamplesType_t)
        Dim Ind_t, Row As Integer
        ' A missing signal is created with EndIndex + 1 columns under the given Name.
        If Array1 Is Nothing Then Array1 = New SignalArray_t(EndIndex + 1, Name)
        ' Capacity only grows here: ReDim Preserve extends the sample dimension to EndIndex + 1
        ' columns, keeping the rows and existing samples, and a larger array is never shrunk.
        If Array1.Signal.GetLength(1) < EndIndex + 1 Then
            Dim Signal As Double(,) = CType(Array1.Signal, Double(,))
            ReDim Preserve Signal(Signal.GetLength(0) - 1, EndIndex)
            Array1.Signal = Signal
        End If
        ' An EndRow below 0 means through the last row.
        If EndRow < 0 Then EndRow = Array1.Signal.GetLength(0) - 1
        For Row = 0 To Array1.Signal.GetLength(0) - 1
            For Ind_t = 0 To Array1.Signal.GetLength(1) - 1
                ' A cell is zeroed when arf_Clear is set, when it lies outside rows
                ' StartRow..EndRow or columns StartIndex..EndIndex, or when it is row 1 of a Treal
                ' signal, so real-only data carries no imaginary part. In a 1024-column array with
                ' EndIndex 511, columns 512..1023 are zeroed.
                If (Flags And ManifestConstants.arf_Clear) <> 0 Or Row < StartRow Or Row > EndRow Or
                   Ind_t < StartIndex Or Ind_t > EndIndex Or (Row = 1 And SamplesType = SamplesType_t.Treal) Then
                    Array1.Signal(Row, Ind_t) = 0.0#
                End If
            Next
        Next
        Array1.Name = Name
        Array1.Fs = Fs
        ' Samples cannot exceed the allocated range. Fbin = Fs / Samples, so Fs 48000 with 1024
        ' samples gives 46.875, and with 0 samples Fbin keeps its old value.
        Array1.Samples = Math.Min(Samples, EndIndex + 1)
        If Array1.Samples > 0 Then Array1.Fbin = Fs / Array1.Samples
        Array1.Flags = Flags
        Array1.Scale = Scale
        ' arf_AC removes the mean of the valid samples; because AllocateArray is Shared, it needs
        ' an instance to call SignalRemoveDC.
        If (Flags And ManifestConstants.arf_AC) <> 0 And Array1.Samples > 0 Then
            Dim Maths As New ArrayMaths
            Maths.SignalRemoveDC(Array1)
        End If
    End Sub

    ''' <summary>
    ''' Copies samples SourceOffset+StartIndex .. SourceOffset+EndIndex of Source to Destination
    ''' from DestinationIndex on; Source and Destination may be the same array. Returns the count.
    ''' </summary>
    Public Function CopyArrayToArray(ByRef Source As SignalArray_t, StartIndex As Integer, EndIndex As Integer,
                                     ByRef Destination As SignalArray_t, DestinationIndex As Integer, SourceOffset As Integer) As Integer
        Dim Ind_t, Row As Integer
        ' Count is the least of the requested range, the source columns left after SourceOffset +
        ' StartIndex, and the destination room after DestinationIndex. A range of 0..99, a
        ' 128-column source with offset 50, and a 64-column destination from index 10 give
        ' min(100, 78, 54) = 54.
        Dim Count As Integer = Shortest(EndIndex - StartIndex + 1, Source.Signal.GetLength(1) - SourceOffset - StartIndex,
                                        Destination.Signal.GetLength(1) - DestinationIndex)
        If Count <= 0 Then Return 0
        ' Each row is read fully into Temp before any of it is written, so overlapping ranges
        ' within one array are copied as they stood before the call.
        Dim Temp(Source.Signal.GetLength(0) - 1, Count - 1) As Double
        ' Only the rows both arrays share are copied.
        For Row = 0 To Shortest(Source.Signal.GetLength(0), Destination.Signal.GetLength(0)) - 1
            For Ind_t = 0 To Count - 1
                Temp(Row, Ind_t) = Source.Signal(Row, SourceOffset + StartIndex + Ind_t)
            Next
            For Ind_t = 0 To Count - 1
                Destination.Signal(Row, DestinationIndex + Ind_t) = Temp(Row, Ind_t)
            Next
        Next
        Return Count
    End Function

    ''' <summary>
    ''' FFT of the time signal Time into FFTarray over the largest power of two samples that Time
    ''' holds (at most MaxSamples). FFTarray gets Fbin = Fs / N and the FFT type.
    ''' </summary>
    Public Function FFT_T(ByRef Time As SignalArray_t, MaxSamples As Integer, ByRef FFTarray As SignalArray_t,
                          Direction As AliasDirection_t) As Integer
        ' Log2n grows while 2^(Log2n+1) still fits, leaving the largest power of two not above
        ' Samples: 1000 samples give Log2n 9 and N 512, and 1024 samples give 10 and 1024.
        Dim Log2n As Integer = 0
        Dim Samples As Integer = Shortest(Time.Samples, MaxSamples)
        While (2 << Log2n) <= Samples
            Log2n += 1
        End While
        ' Fewer than two samples return 0 before FFTarray is touched.
        If Samples < 2 Then Return 0
        ' Sizes FFTarray to N columns with all rows kept, Fs taken from Time and Fbin = Fs / N,
        ' while its own Name, Flags and Scale are passed back in unchanged; Tcomplex keeps the
        ' imaginary row from being zeroed.
        AllocateArray(FFTarray, 0, (1 << Log2n) - 1, 0, -1, Time.Fs, 1 << Log2n, FFTarray.Name, FFTarray.Flags, FFTarray.Scale, SamplesType_t.Tcomplex)
        ' Copies the first N time samples into columns 0..N-1, in every row the two arrays share.
        CopyArrayToArray(Time, 0, FFTarray.Samples - 1, FFTarray, 0, 0)
        Dim Fourier As New DORRODEX.Spectral_Windows
        ' The transform receives Log2n multiplied by Direction as a single argument, and its
        ' return value becomes FFT_T's result.
        FFT_T = Fourier.FFT(FFTarray.Signal, Log2n * Direction)
        ' Type is set only after the transform has run.
        FFTarray.Type = ArrayType.FFT
    End Function

End Class
