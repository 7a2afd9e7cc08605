Imports CM_SIGNAL_MATHS_1
Imports CM_SIGNAL_MATHS_1.Define

''' <summary>
''' The signal-maths, IIR and spectral-window libraries through their public classes.
''' </summary>
Public Class LibraryTests
    ''' <summary>
    ''' One ArrayMaths instance serves every test here; the arrays passed to it are changed in
    ''' place.
    ''' </summary>
    Private ReadOnly SIG As New ArrayMaths

    ''' <summary>
    ''' Builds the three-row layout these arrays use: row 0 real, row 1 imaginary (zero when Imag is
    ''' omitted) and row 2 left at zero.
    ''' </summary>
    Private Function Row(ByVal Values() As Double, Optional ByVal Imag() As Double = Nothing) As Double(,)
        Dim A(2, Values.Length - 1) As Double
        For I As Integer = 0 To Values.Length - 1
            A(0, I) = Values(I)
            If Imag IsNot Nothing Then A(1, I) = Imag(I)
        Next
        Return A
    End Function

    ''' <summary>
    ''' Returns row 0 alone, for comparing real parts.
    ''' </summary>
    Private Function RealRow(ByVal A(,) As Double) As Double()
        Return Enumerable.Range(0, A.GetLength(1)).Select(Function(I) A(0, I)).ToArray()
    End Function

    <Fact>
    Public Sub ComplexAndArrayArithmetic()
        ' (1 + 2i)(3 + 4i) = 3 + 4i + 6i - 8 = -5 + 10i. Rotating 1 + 2i by 90 degrees gives -2 +
        ' i.
        Dim P As Complex_t = SIG.MultComplex(SIG.MakeComplex(1, 2), SIG.MakeComplex(3, 4))
        Assert.Equal({-5.0, 10.0}, {P.real, P.imag})
        Assert.Equal(-2.0, SIG.Rotate90(SIG.MakeComplex(1, 2)).real)
        Dim A(,) As Double = Row({1, 2, 3}, {2, 0, -1})
        Dim B(,) As Double = Row({3, 1, 1}, {4, 0, 1})
        ' MultArrays multiplies A by B point by point in place and returns the count. DivArrays
        ' then divides by B again, bringing A back to 1 + 2i, 2 and 3 - i.
        Assert.Equal(3, SIG.MultArrays(A, B))
        Assert.Equal({-5.0, 10.0}, {A(0, 0), A(1, 0)})
        Assert.Equal(3, SIG.DivArrays(A, B))
        Assert.Equal(1.0, A(0, 0), 12)
        Assert.Equal(2.0, A(1, 0), 12)
        Assert.Equal({1.0, 2.0, 3.0}, RealRow(A).Select(Function(X) Math.Round(X, 12)).ToArray())
        ' A divisor below 1e-5 of the largest (100 dB down) is held there: 1/1e-7 gives 250.
        Dim C(,) As Double = Row({1, 1}), D(,) As Double = Row({2, 0.0000001})
        SIG.DivArrays(C, D)
        Assert.Equal(250.0, C(0, 1), 6)
        ' After the division C holds 0.5 and 250. Adding D makes C(0,0) 0.5 + 2 = 2.5, and
        ' subtracting D, with the result written into C, returns it to 0.5.
        SIG.AddArrays(C, D)
        Assert.Equal(2.5, C(0, 0))
        SIG.SubArrays(C, D, C, 0)
        Assert.Equal(0.5, C(0, 0))
    End Sub

    <Fact>
    Public Sub SumsAveragesAndDC()
        Dim A(,) As Double = Row({1, 2, 3, 6})
        ' SumArray covers indexes 1 to 2: 2 + 3 = 5.
        Dim Sum As Complex_t = SIG.SumArray(A, 1, 2)
        Assert.Equal(5.0, Sum.real)
        Assert.Equal(2, Sum.Type)
        ' The mean of 1, 2, 3 and 6 is 3. ArrayRemoveDC subtracts it in place and returns it. The
        ' mean size of -2, -1, 0 and 3 is then 6 / 4 = 1.5.
        Assert.Equal(3.0, SIG.AverageOfArray(A).real)
        Assert.Equal(3.0, SIG.ArrayRemoveDC(A).real)
        Assert.Equal({-2.0, -1.0, 0.0, 3.0}, RealRow(A))
        Assert.Equal(1.5, SIG.AbsAverageOfArray(A).real)
        Dim S As New SignalArray_t(8, "S")
        ' A new array with no samples averages to 0.
        Assert.Equal(0.0, SIG.AverageOfSignalArray(S).real)
        ' A burst at 40..59: the first 4-sample window from the front above 2 starts at 39, the
        ' first from the back ends at 60.
        Dim Burst As New SignalArray_t(100, "B") With {.Samples = 100}
        For I As Integer = 40 To 59
            Burst.Signal(0, I) = 1
        Next
        ' Index holds the start found from the front, and Count holds the end found from the back.
        Dim Found As ValueIndex_t = SIG.AbsAverageInMargins(Burst, 10, 0.5, 4)
        Assert.Equal({39, 60}, {Found.Index, Found.Count})
    End Sub

    <Fact>
    Public Sub ShiftsRotatesFlipsAndCopies()
        Dim A(,) As Double = Row({1, 2, 3, 4, 5, 6})
        ' RotateArray moves elements left by 2 with wrap-around. ShiftRightArray by 2 fills zeros
        ' at the front. ShiftLeftArray takes the size of -3 and fills zeros at the end.
        Assert.Equal(2, SIG.RotateArray(A, 2))
        Assert.Equal({3.0, 4.0, 5.0, 6.0, 1.0, 2.0}, RealRow(A))
        Assert.Equal(2, SIG.ShiftRightArray(A, 2))
        Assert.Equal({0.0, 0.0, 3.0, 4.0, 5.0, 6.0}, RealRow(A))
        Assert.Equal(3, SIG.ShiftLeftArray(A, -3))
        Assert.Equal({4.0, 5.0, 6.0, 0.0, 0.0, 0.0}, RealRow(A))
        ' A shift of 9, past the six elements, returns 0.
        Assert.Equal(0, SIG.ShiftLeftArray(A, 9))
        Dim Odd(,) As Double = Row({1, 2, 3, 4, 5})
        ' Flipping an odd count leaves the middle element in place.
        SIG.FlipArray(Odd)
        Assert.Equal({5.0, 4.0, 3.0, 2.0, 1.0}, RealRow(Odd))
        Dim Short1(,) As Double = Row({9, 9})
        ' CopyArray copies only as many values as the two-column destination holds.
        Assert.Equal(2, SIG.CopyArray(Odd, Short1))
        Assert.Equal({5.0, 4.0}, RealRow(Short1))
        Dim Swap(,) As Double = Row({1}, {2})
        SIG.SwapRealImagArray(Swap)
        Assert.Equal({2.0, 1.0}, {Swap(0, 0), Swap(1, 0)})
    End Sub

    <Fact>
    Public Sub FindsExtremesAndNormalises()
        Dim A(,) As Double = Row({2, -4, 1})
        ' ArrayMinMax on row 0 gives both the values and their indexes. AbsMinMax then picks the
        ' larger size, 4 from -4.
        Dim M As MinMax_t = SIG.ArrayMinMax(A, 0)
        Assert.Equal({2.0, -4.0}, {M.Max, M.Min})
        Assert.Equal({0, 1}, {M.IndexMax, M.IndexMin})
        Assert.Equal(4.0, SIG.AbsMinMax(M).Value)
        ' NormArray divides by the largest size and returns it, so 2, -4 and 1 become 0.5, -1 and
        ' 0.25.
        Assert.Equal(4.0, SIG.NormArray(A, 0).Value)
        Assert.Equal({0.5, -1.0, 0.25}, RealRow(A))
        Dim B(,) As Double = Row({3, 0}, {4, 1})
        ' MagNormArray divides by the largest complex magnitude, |3 + 4i| = 5, so 3 + 4i becomes
        ' 0.6 + 0.8i.
        Assert.Equal(5.0, SIG.MagNormArray(B).Value)
        Assert.Equal(0.6, B(0, 0), 12)
        Assert.Equal(0.8, B(1, 0), 12)
    End Sub

    <Fact>
    Public Sub ConvertsToPolarAndDecibels()
        Dim A(,) As Double = Row({0, 3}, {2, 0})
        ' With flags 0, row 0 becomes magnitude and row 1 becomes phase in degrees, so 2i gives 2
        ' at 90. The largest magnitude, 3, is returned.
        Assert.Equal(3.0, SIG.CartesianToPolarArray(A, 0).Value)
        Assert.Equal({2.0, 3.0}, RealRow(A))
        Assert.Equal(90.0, A(1, 0), 9)
        A = Row({0}, {2})
        SIG.CartesianToPolarArray(A, RADIANS_OR_DEGREES)
        Assert.Equal(Math.PI / 2, A(1, 0), 9)
        A = Row({0, 4}, {2, 0})
        SIG.CartesianToPolarArray(A, COMPLEX_BIT_NORMALISED)
        ' Normalised, the magnitudes 2 and 4 become 0.5 and 1.
        Assert.Equal({0.5, 1.0}, RealRow(A))
        ' The dB flag is the 64 that the plots pass for a dB axis.
        A = Row({0, 4}, {2, 0})
        ' CInt(True) is -1 in VB, with all bits set, so And 64 leaves 64. The magnitude 2 becomes
        ' 20·log10 2 ≈ 6.02 dB.
        SIG.CartesianToPolarArray(A, CInt(True) And 64)
        Assert.Equal(20 * Math.Log10(2), A(0, 0), 9)
        A = Row({0, 4}, {2, 0})
        SIG.CartesianToPolarArray(A, COMPLEX_BIT_LOG Or COMPLEX_BIT_NORMALISED)
        ' Log and normalised together give 2 / 4 → -6.02 dB, and the peak reads 0 dB.
        Assert.Equal(-6.0206, A(0, 0), 4)
        Assert.Equal(0.0, A(0, 1), 9)
        ' LinearToDB takes the size of its value and maps 0 to the -100 floor. -6 dB is about
        ' 0.50119.
        Assert.Equal(6.0206, SIG.LinearToDB(-2), 4)
        Assert.Equal(-100.0, SIG.LinearToDB(0))
        Assert.Equal(0.50119, SIG.DBToLinear(-6), 5)
    End Sub

    <Fact>
    Public Sub AllocatesAndCopiesSignalArrays()
        Dim A As New SignalArray_t(4, "A")
        For I As Integer = 0 To 3
            A.Signal(0, I) = I + 1
            A.Signal(1, I) = -(I + 1)
        Next
        ' Reallocating to 8 columns keeps row 0 (4.0 at index 3), while row 1 reads 0. Fbin is
        ' 8000 / 8 = 1000, and the name and scale come from the call.
        ArrayMaths.AllocateArray(A, 0, 7, 0, -1, 8000, 8, "B", 0, 2, SamplesType_t.Treal)
        Assert.Equal(8, A.Signal.GetLength(1))
        Assert.Equal({"B", "8", "1000", "2"}, {A.Name, CStr(A.Samples), CStr(A.Fbin), CStr(A.Scale)})
        Assert.Equal(4.0, A.Signal(0, 3))
        Assert.Equal(0.0, A.Signal(1, 3))
        ' Three values, those at indexes 1 to 3, are copied into indexes 5 to 7 of the same array.
        Assert.Equal(3, SIG.CopyArrayToArray(A, 0, 2, A, 5, 1))
        Assert.Equal({2.0, 3.0, 4.0}, {A.Signal(0, 5), A.Signal(0, 6), A.Signal(0, 7)})
        ' arf_Clear zeros the values held.
        ArrayMaths.AllocateArray(A, 0, 7, 0, -1, 8000, 8, "C", ManifestConstants.arf_Clear, 1, SamplesType_t.Tcomplex)
        Assert.Equal(0.0, A.Signal(0, 5))
        ' Growing the sample count keeps the samples held.
        A.Signal(0, 1) = 5 : A.Samples = 4
        SIG.ResizeArraySamples(A, 6)
        Assert.Equal({5.0, 6.0}, {A.Signal(0, 1), CDbl(A.Samples)})
    End Sub

    <Fact>
    Public Sub FFTofASinePeaksInItsBin()
        ' The input is 500 Hz at 8000 Hz. The FFT returns 512 and a bin width of 8000 / 512 =
        ' 15.625 Hz, so the peak falls in bin 500 / 15.625 = 32.
        Dim Time As New SignalArray_t(1000, "T") With {.Fs = 8000, .Samples = 1000}
        For I As Integer = 0 To 999
            Time.Signal(0, I) = Math.Sin(2 * Math.PI * 500 * I / 8000)
        Next
        Dim Spectrum As New SignalArray_t(1, "F")
        Assert.Equal(512, SIG.FFT_T(Time, DMAX, Spectrum, AliasDirection_t.MinusToPlus))
        Assert.Equal(CInt(ArrayType.FFT), Spectrum.Type)
        Assert.Equal(15.625, Spectrum.Fbin)
        Assert.Equal(32, SIG.MagArrayMinMax(Spectrum.Signal, 0, 255).IndexMax)
    End Sub

    <Fact>
    Public Sub DesignsEachFilterType()
        ' Gain gives |H| at ω = 2π·f / 48000, from the five coefficients in AB.
        Dim Response As New CM_IIR_1.FreqResp(48000)
        Dim Calc As New CM_IIR_1.IIR
        Dim AB(4) As Double
        Dim Gain As Func(Of Double, Double) = Function(Hz) SIG.MagComplex(Response.ValueOnZatW(AB, 2 * Math.PI * Hz / 48000))
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.PEAKING, 1000, 2, 6, 0, AB)
        Assert.Equal(10 ^ (6 / 20), Gain(1000), 6)
        Assert.Equal(1.0, Gain(20), 2)
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.PEAKING, 1000, 2, -6, 0, AB)
        Assert.Equal(10 ^ (-6 / 20), Gain(1000), 6)
        ' For LOWPASS the last argument sets the pass gain, giving 6 dB near 0 Hz.
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.LOWPASS, 1000, 0.707, 0, 6, AB)
        Assert.Equal(10 ^ (6 / 20), Gain(0.001), 6)
        Assert.True(Gain(20000) < 0.01)
        ' A Q of 0 still gives a design: unity at 24000 Hz, the Nyquist limit, and under 0.02 at
        ' 10 Hz.
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.HIGHPASS, 1000, 0, 0, 0, AB)
        Assert.Equal(1.0, Gain(24000), 6)
        Assert.True(Gain(10) < 0.02)
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.ALLPASS, 1000, 1, 0, 0, AB)
        Assert.Equal(1.0, Gain(300), 9)
        Assert.Equal(1.0, Gain(3000), 9)
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.RESONATOR, 1000, 2, 0, 0, AB)
        Assert.Equal(1.0, Gain(1000), 2)
        ' Boost 12 with gain -6 reads +6 dB near 0 Hz and -6 dB at 24000 Hz, a 12 dB step.
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.SHELVING, 200, 0.707, 12, -6, AB)
        Assert.Equal(10 ^ (6 / 20), Gain(0.001), 6)
        Assert.Equal(10 ^ (-6 / 20), Gain(24000), 6)
        ' FLAT holds only the gain, 10^(-6/20), at index 2.
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.FLAT, 0, 0, 0, -6, AB)
        Assert.Equal({0, 0, 10 ^ (-6 / 20), 0, 0}, AB)
        ' Fo at Fs/2 or above is refused with all-zero coefficients.
        Calc.CalculateIIR(CM_IIR_1.Define.FilterType.PEAKING, 24000, 2, 6, 0, AB)
        Assert.Equal(New Double(4) {}, AB)
    End Sub

    <Fact>
    Public Sub GivesFrequencyResponses()
        Dim Response As New CM_IIR_1.FreqResp(48000)
        Dim F(2, 9) As Double
        ' Ten points run from 100 to 1000 Hz, so point 2 is 300. An array of only two rows is
        ' refused with 0.
        Assert.Equal(10, Response.LinearFreq(100, 1000, 48000, F))
        Assert.Equal(300.0, F(2, 2), 9)
        Assert.Equal(0, Response.LinearFreq(100, 1000, 48000, New Double(1, 9) {}))
        Dim L(2, 3) As Double
        ' Four log points run from 10 to 10000 Hz, so point 2 is 1000.
        Assert.Equal(4, Response.Log10Freq(10, 10000, 48000, L))
        Assert.Equal(1000.0, L(2, 2), 6)
        ' A flat 0.5 filter gives 0.5 real and 0 imaginary, checked at the last point.
        Assert.Equal(4, Response.FreqResponse({0, 0, 0.5, 0, 0}, L))
        Assert.Equal({0.5, 0.0}, {L(0, 3), L(1, 3)})
        Dim Grid(2, 1) As Double
        Grid(2, 0) = 250 : Grid(2, 1) = 500
        ' A 1 ms delay is a quarter turn at 250 Hz, reading (0, 1), and half a turn at 500 Hz,
        ' reading (-1, 0).
        Response.DelayResponse(0.001, Grid)
        Assert.Equal(0.0, Grid(0, 0), 9)
        Assert.Equal(1.0, Grid(1, 0), 9)
        Assert.Equal(-1.0, Grid(0, 1), 9)
        ' 300 Hz maps to index 1, the 500 Hz column.
        Assert.Equal(1, Response.FreqToIndex(300, Grid))
        Dim P(,) As Double = {{0, 2}, {1, 0}, {1, 2}}
        ' The magnitudes of 0 + i and 2 + 0i are 1 and 2.
        Dim M As MinMax_t = Response.CartesianToPolar(P, 0)
        Assert.Equal({2.0, 1.0}, {M.Max, M.Min})
        ' Normalised, the peak and the least magnitude are those of the data given back.
        P = New Double(,) {{0, 2}, {1, 0}, {1, 2}}
        ' With flags 1, 2 and 4, magnitudes come back in dB against the peak, so 1 / 2 gives -6.02
        ' dB. Phase stays in degrees, 90 for i.
        M = Response.CartesianToPolar(P, 1 Or 2 Or 4)
        Assert.Equal(0.0, M.Max, 9)
        Assert.Equal(20 * Math.Log10(0.5), M.Min, 9)
        Assert.Equal(90.0, P(1, 0), 9)
        Assert.Equal({20 * Math.Log10(0.5), 0.0}, {P(0, 0), P(0, 1)})
    End Sub

    <Fact>
    Public Sub MakesTheFourWindows()
        Dim Windows As New DORRODEX.Spectral_Windows
        Dim W(4) As Double
        ' Window returns the sum of the points it writes. The 5-point Hann is 0, 0.5, 1, 0.5 and
        ' 0, which sums to 2.
        Assert.Equal(2.0, Windows.Window(DORRODEX.Spectral_Windows.Win.HANN, W, 0), 9)
        Assert.Equal({0.0, 0.5, 1.0, 0.5, 0.0}, W.Select(Function(X) Math.Round(X, 9)).ToArray())
        Dim H(2) As Double
        Assert.Equal(1.15344, Windows.Window(DORRODEX.Spectral_Windows.Win.HAMM, H, 0), 9)
        ' For RECT the last argument is the height, so three points of 0.5 sum to 1.5.
        Assert.Equal(1.5, Windows.Window(DORRODEX.Spectral_Windows.Win.RECT, H, 0.5), 9)
        Dim G(63) As Double
        Windows.Window(DORRODEX.Spectral_Windows.Win.GAUSS, G, 2)
        ' For the 64-point Gaussian with 2, the first point lies 31.5 from the centre and matches
        ' a width of 16. Points 10 and 53 mirror each other about the centre.
        Assert.Equal(Math.Exp(-0.5 * (31.5 / 16) ^ 2), G(0), 9)
        Assert.Equal(G(10), G(53), 12)
        ' An unknown type is a rectangle of ones.
        Assert.Equal(3.0, Windows.Window(9, H, 0.5), 9)
    End Sub

    <Fact>
    Public Sub FFTAndCorrelation()
        Dim Windows As New DORRODEX.Spectral_Windows
        Dim F(1, 63) As Double
        For I As Integer = 0 To 63
            F(0, I) = Math.Cos(2 * Math.PI * 5 * I / 64)
        Next
        Dim Original(,) As Double = CType(F.Clone(), Double(,))
        ' FFT(F, 6) is a 2^6 = 64-point transform done in place and unscaled. A unit cosine at bin
        ' 5 gives 64 / 2 = 32 at bins 5 and 64 - 5 = 59, and 0 elsewhere. FFT(F, -6) inverts it.
        Assert.Equal(64, Windows.FFT(F, 6))
        Assert.Equal(32.0, F(0, 5), 9)
        Assert.Equal(32.0, F(0, 59), 9)
        Assert.Equal(0.0, F(0, 6), 9)
        Windows.FFT(F, -6)
        Assert.Equal(Original(0, 7), F(0, 7), 9)
        ' The correlation of a signal with a copy shifted by 5 peaks 5 away from the zero-lag
        ' index, Points - 1.
        Dim Random As New Random(3)
        Dim A(1, 63) As Double, B(1, 63) As Double, R(1, 63) As Double
        For I As Integer = 0 To 63
            A(0, I) = Random.NextDouble() - 0.5
        Next
        For I As Integer = 0 To 63
            B(0, (I + 5) Mod 64) = A(0, I)
        Next
        ' The return is the peak index: 63 for a signal with itself, and 63 - 5 = 58 for the copy
        ' shifted by 5. The value at that peak reads 1.
        Assert.Equal(63, Windows.CorrelateArrays(A, A, R, 64))
        Assert.Equal(58, Windows.CorrelateArrays(A, B, R, 64))
        Assert.Equal(1.0, R(0, 58), 12)
        ' Rows of 100 points: the FFT and the correlation take the first 64.
        Dim A100(1, 99) As Double, R100(1, 99) As Double
        For I As Integer = 0 To 99
            A100(0, I) = Random.NextDouble() - 0.5
        Next
        Assert.Equal(63, Windows.CorrelateArrays(A100, A100, R100, 100))
        Assert.Equal(64, Windows.FFT(A100, 7))
        ' Three bins about the centre of a 16-point spectrum are bins 6 to 10.
        Dim Z(1, 15) As Double
        For I As Integer = 0 To 15
            Z(0, I) = 1
        Next
        Windows.ZeroComplexFFT(Z, 3, 16)
        Assert.Equal({1.0, 0.0, 0.0, 1.0}, {Z(0, 5), Z(0, 6), Z(0, 10), Z(0, 11)})
    End Sub
End Class
