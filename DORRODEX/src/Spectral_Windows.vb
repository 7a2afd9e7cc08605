'' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
'' Filename : Spectral_Windows.vb                                               
'' Purpose : Spectral Windows Class                                      
'' Type : Visual Basic Class (.vb file)                                                                             
'' Rev : 1.1d                                                                 
'' Rev Date : 10/31/05    5/08/06                                                                         
'' Component Description : VB class with functions native to ThinkJet/300/500
''                         and extras needed to use spectral analysis later.
''                         Class loaded into the BASC 3.0 Main at run time by:
''                         1)YourClassName = New Spectral_Windows (after BASC3Main.Dim YourClassName)
''                         2)ChainTo.YourClassName.GetSpectralWinDLLCode.Substring (after "Sub"-"End Sub" to
''                           keep the YourClassName function namespace and reduce clutter in BASC 3.0 Main).
'' PUBLIC METHODS: 1)F_F_T, 2)FFT, 3)ZeroComplexFFT, 4)SpectralWin_Version
''----------------------------------------------------------------------------
''                          I M P O R T S / N A M E S P A C E
'' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
Public Class Spectral_Windows
    ''----------------------------------------------------------------------------
    ''                           P R I V A T E  M E M B E R S

    ''----------------------------------------------------------------------------
    ''                          P U B L I C  V A R I A B L E S
    ''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''  Real and Imaginary Parts used in spectral copying
    ''
    ''                                  
    Public Const REAL As Integer = 0
    ''' <summary>
    ''' The first array index selects the row: 0 holds real parts and 1 holds imaginary parts.
    ''' MAG/PHA and SIG/SIG_TIM reuse the same rows 0 and 1.
    ''' </summary>
    Public Const IMAG As Integer = 1
    Public Const MAG As Integer = 0
    Public Const PHA As Integer = 1
    Public Const SIG As Integer = 0
    Public Const SIG_TIM As Integer = 1


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''   
    Public Enum Win As Short
        ''' <summary>
        ''' These values pick the case in Window and index WindowNames, so all three must stay in
        ''' the same order.
        ''' </summary>
        RECT = 0
        HANN = 1
        HAMM = 2
        GAUSS = 3
    End Enum

    ''' <summary>
    ''' The names are in Win order, so WindowNames(Win.HANN) is "Hanning".
    ''' </summary>
    Public ReadOnly WindowNames() As String = {"None", "Hanning", "Hamming", "Gauss"}


    ''=======================================================================================
    ''
    ''                                 S T R U C T U R E S
    Structure Complex_t
        ''' <summary>
        ''' This is scratch space for the rotation factor and the butterfly product. The data itself
        ''' is kept in 2-D arrays, not arrays of this type.
        ''' </summary>
        Dim real, imag As Double
    End Structure

    '--------------------------------------------------------------------------
    '              S U B / F U N C T I O N   D E C L A R A T I O N S

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Function SpectralWin_Version() As String
        Return "Version: 1.1, Date: Oct/31/2005, by Alex Rivera"
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: Hann()                                                        
    ' Purpose : Hann Windows the length of the input array or a portion of 
    '           the array.
    ' Inputs  : Harray = array of doubles to window
    '           Beta   = 0 to 1.0 max for flattening of window
    '           N      = number of points to window, when specified, otherwise
    '                    the whole array is windowed.
    ' Returns : Gain = Sum of windowed array (not divided by number of points).
    ' Method  : The input array is filled element by element with the 
    '           window (.5*(1-cos(t)), where t = 0 to 2*pi) to produce a 
    '           "Hann window".
    ' NOTES   : none                                               
    Function Hann(ByRef Harray() As Double, ByVal Beta As Double) As Double
        Return Hann(Harray, Beta, Harray.Length)
    End Function

    Function Hann(ByRef Harray() As Double, ByVal Beta As Double, ByVal N As Integer) As Double
        Dim i As Integer
        Dim fY As Double
        Dim den As Double
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        N = Shortest(Harray.Length, N)
        ' Dividing by N - 1 makes both end points 0, so the window is symmetric. For N = 5 the
        ' values are 0, 0.5, 1, 0.5, 0 and the returned sum is 2.
        den = 2 * Math.PI / (N - 1)
        Hann = 0
        For i = 0 To N - 1
            fY = 0.5 * (1 - Math.Cos(den * i))
            Harray(i) = fY
            Hann += fY
        Next
    End Function


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: Hamm()                                                        
    ' Purpose : Hamms Windows the length of the input array or a portion of 
    '           the array.
    ' Inputs  : Harray = array of doubles to window
    '           Beta   = 0 to 1.0 max for flattening of window
    '           N      = number of points to window, when specified, otherwise
    '                    the whole array is windowed.
    ' Returns : Gain = Sum of windowed array (not divided by number of points).
    ' Method  : The input array is filled element by element with the 
    '           window (.53836-.46164*cos(t) , where t = 0 to 2*pi) to 
    '           produce a "Hamm window".
    ' NOTES   : none                                                 
    Function Hamm(ByRef Harray() As Double, ByVal Beta As Double) As Double
        Return Hamm(Harray, Beta, Harray.Length)
    End Function

    Function Hamm(ByRef Harray() As Double, ByVal Beta As Double, ByVal N As Integer) As Double
        Dim i As Integer
        Dim fY As Double
        Dim den As Double
        N = Shortest(Harray.Length, N)
        ' End points are 0.07672 and the centre is 1.0. For N = 3 the returned sum is 1.15344.
        den = 2 * Math.PI / (N - 1)
        Hamm = 0
        For i = 0 To N - 1
            fY = .53836 - .46164 * Math.Cos(den * i)
            Harray(i) = fY
            Hamm += fY
        Next
    End Function

    Function Gauss(ByRef Harray() As Double, ByVal Beta As Double) As Double
        Return Gauss(Harray, Beta, Harray.Length)
    End Function

    Function Gauss(ByRef Harray() As Double, _
                   ByVal Beta As Double, ByVal N As Integer) As Double
        Dim i As Integer
        Dim fX As Double
        Dim num As Double
        Dim MidPoint As Double

        N = Shortest(Harray.Length, N)
        ' num is the standard deviation in samples, so a larger Beta gives a narrower window. For
        ' N = 64 and Beta = 2, sigma is 16 and the end points are about 0.144.
        MidPoint = (N - 1) / 2
        Gauss = 0
        ' With Beta <= 0 or N <= 1 the array is left untouched and the result is 0.
        If MidPoint > 0 And Beta > 0 Then
            num = N / (2 * Beta)
            For i = 0 To N - 1
                fX = Math.Exp(-0.5 * Math.Pow((i - MidPoint) / num, 2))
                Harray(i) = fX
                Gauss += fX
            Next
        End If
    End Function

    Function Rect(ByRef Rarray() As Double, ByVal Beta As Double) As Double
        Return Rect(Rarray, Beta, Rarray.Length)
    End Function
    Function Rect(ByRef Rarray() As Double, ByVal Beta As Double, ByVal N As Integer) As Double
        Dim i As Integer

        N = Shortest(Rarray.Length, N)
        Rect = 0
        For i = 0 To N - 1
            ' Every point is set to Beta, so the result is Beta * N.
            Rarray(i) = Beta
            Rect += Rarray(i)
        Next
    End Function
    ''=======================================================================================
    ''
    ''   BEGIN: W I N D O W S
    ''
    Function Window(ByVal WinType As Short, ByRef Rarray() As Double, _
               ByVal Beta As Double) As Double
        Return Window(WinType, Rarray, Beta, Rarray.Length)
    End Function

    Function Window(ByVal WinType As Short, ByRef Rarray() As Double, _
                    ByVal Beta As Double, ByVal N As Integer) As Double
        ''=======================================================================================
        ''   BEGIN: S E L E C T   W I N D O W   T Y P E
        ''
        Select Case WinType
            Case Win.RECT
                Return Rect(Rarray, Beta, N)
            Case Win.HANN
                Return Hann(Rarray, Beta, N)
            Case Win.HAMM
                Return Hamm(Rarray, Beta, N)
            Case Win.GAUSS
                Return Gauss(Rarray, Beta, N)
            ' Unknown types fall back to a rectangle of ones.
            Case Else
                Return Rect(Rarray, 1.0, N)
        End Select
        ''
        ''  End:   S E L E C T   W I N D O W   T Y P E
        ''=======================================================================================
    End Function
    ''
    ''   End  : W I N D O W S
    ''=======================================================================================

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: FFT()                                           
    ' Purpose : Performs a normal or inverse FFT on an array of doubles
    '           formatted as in Numerical Recipes. (use F_F_T for 
    '           Structured Program Design)                                            
    ' Inputs  : Farray = two-dimmensioned array of doubles where index 0
    '           selects the real part (0) and the imaginary part (1) of a
    '           Complex number. The rest of the index selects the Complex 
    '           number.
    '           Log2n = order of data to transform, specifies how long of
    '           a FFT to perform. The number of data points = 2^Log2n. The
    '           sign specifies:
    '           + => direct FFT, 
    '           - => inverse FFT (also divides output by "nbins").
    ' Returns : Number of ponts analysed or the number of bins = 2^Log2n.
    ' Method  : It swaps indexes or bits of the address to put data in
    '           bit-reversed order. This way, we can avoid scrambling the
    '           data directly. On the original platform (ThinkJet), we used
    '           a Cornell Algorithm.
    '
    ' NOTES   : The data to be transformed is visualized like this:
    '             Farray(REAL,1), Farray(REAL,2), ... , Farray(REAL,nbins)
    '             Farray(IMAG,1), Farray(IMAG,2), ... , Farray(IMAG,nbins)
    Function FFT(ByRef Farray(,) As Double, ByVal Log2n As Integer) As Integer
        Dim i As Integer
        Dim nbins As Integer
        Dim norm As Double
        nbins = F_F_T(Farray, Log2n)
        ' A negative Log2n divides by nbins so that a forward then inverse pair returns the input.
        ' For nbins = 8, every value is multiplied by 0.125.
        If Math.Sign(Log2n) < 0 Then
            norm = 1 / nbins
        Else
            norm = 1.0
        End If
        For i = 0 To nbins - 1
            Farray(REAL, i) *= norm
            Farray(IMAG, i) *= norm
        Next
        Return nbins
    End Function


    Function WFFT(ByRef Farray(,) As Double, ByVal Log2n As Integer, ByVal Scale As Double) As Integer
        Dim i As Integer
        Dim nbins As Integer
        nbins = F_F_T(Farray, Log2n)
        ' Scale is applied in both directions, and the inverse is also divided by nbins.
        If Math.Sign(Log2n) < 0 Then
            Scale /= nbins
        End If
        For i = 0 To nbins - 1
            Farray(REAL, i) *= Scale
            Farray(IMAG, i) *= Scale
        Next
        Return nbins
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Sub     : F_F_T()                                           
    ' Purpose : Performs a normal or inverse FFT on an array of doubles
    '           formatted as in Numerical Recipes.                                                
    ' Inputs  : Farray = two-dimmensioned array of doubles where index 0
    '           selects the real part (0) and the imaginary part (1) of a
    '           Complex number. The rest of the index selects the Complex 
    '           number.
    '           Log2n = order of data to transform, specifies how long of
    '           a FFT to perform. The number of data points = 2^Log2n. The
    '           sign specifies:
    '           + => direct FFT, 
    '           - => inverse FFT.
    ' Returns : Number of ponts analysed or the number of bins = 2^Log2n.
    ' Method  : It swaps indexes or bits of the address to put data in
    '           bit-reversed order. This way, we can avoid scrambling the
    '           data directly. On the original platform (ThinkJet), we used
    '           a Cornell Algorithm.
    '
    ' NOTES   : The data to be transformed is visualized like this:
    '             Farray(REAL,1), Farray(REAL,2), ... , Farray(REAL,nbins)
    '             Farray(IMAG,1), Farray(IMAG,2), ... , Farray(IMAG,nbins)
    Function F_F_T(ByRef Farray(,) As Double, ByVal Log2n As Integer) As Integer
        ' On an exception the whole array is zeroed but the return value stays nbins, because
        ' F_F_T is set to nbins before the transform starts. Log2n = 0 returns 0 and leaves the
        ' array untouched.
        Dim i, j, k, m, p, q, nbins As Integer
        Dim angle, stageAngle, _cos, _sin, sgn As Double
        Dim t As Complex_t
        Dim prod As Complex_t
        Dim E As System.Exception

        F_F_T = 0
        If Log2n <> 0 Then
            sgn = System.Math.Sign(Log2n)
            Log2n = Math.Abs(Log2n)
            nbins = 1 << Log2n     '''' Shift 1 to left by Log2n
            ' The transform is cut to the largest power of two in the row length, so it covers the
            ' whole row only when that length is a power of two.
            If nbins > Farray.GetLength(1) Then
                Log2n = Int(Math.Log(Farray.GetLength(1)) / Math.Log(2))
                nbins = 1 << Log2n
            End If
            ' Entries from nbins up to the end of the row are cleared, so caller data there is
            ' lost after the call.
            If nbins < Farray.GetLength(1) Then
                For k = nbins To Farray.GetLength(1) - 1
                    Farray(REAL, k) = 0
                    Farray(IMAG, k) = 0
                Next
            End If

            '' Bit-reverse the Addressing
            F_F_T = nbins
            '   This is a clever method that achieves bit-reversed addressing.
            '   Instead of the usual method of bit swapping in place, which
            '   costs a lot of time.
            For m = 0 To nbins - 1
                ' For Log2n = 3, m = 1 (001) gives q = 4 (100).
                q = 0               ''' bit-reversed index of m
                p = m               ''' remaining bits of m
                For j = Log2n - 1 To 0 Step -1
                    q = q + ((p And &H1) << j)         ''' a left shift of the 0'th bit of p to the j'th 
                    p = p >> 1                         ''' a right shift of p to get the next bit
                Next

                '   Now we have the arrangement above, but want the indexes reversed,
                '   note that if m=q then they are the same, no swapping needed.
                If q > m Then
                    SwapIndexes(Farray, m, q)
                End If
            Next

            '   Scaling Angle for inverse FFT.
            angle = sgn * 2 * Math.PI

            ' Perform FFT as in Numerical Recipies by successive dividing
            ' of the base angle.

            Try
                ' Stage m joins pairs p = 2^m apart. With stageAngle = angle / 2^(m+1), the first
                ' stage (p = 1) uses only t = 1.
                For m = 0 To Log2n - 1
                    p = 1 << m
                    q = 2 * p
                    ' Angle step for this stage = base angle / 2^(m+1).
                    stageAngle = angle / q

                    ' Start the rotation factor t at 1 + 0i.
                    t.real = 1
                    t.imag = 0
                    _cos = Math.Cos(stageAngle)
                    _sin = Math.Sin(stageAngle)
                    For k = 0 To p - 1
                        ' i steps by the butterfly span q and j = i + p is its partner. Because k
                        ' < p, j never reaches nbins.
                        For i = k To nbins - 1 Step q
                            j = i + p
                            ' The product is conj(t) times the odd element. Since t turns by
                            ' +stageAngle, a positive Log2n uses the exp(-i) kernel for the
                            ' forward transform and a negative one uses exp(+i). The inverse is
                            ' not divided by nbins here; FFT does that.
                            prod.real = t.real * Farray(REAL, j) + t.imag * Farray(IMAG, j)
                            prod.imag = t.real * Farray(IMAG, j) - t.imag * Farray(REAL, j)
                            Farray(REAL, j) = Farray(REAL, i) - prod.real
                            Farray(IMAG, j) = Farray(IMAG, i) - prod.imag
                            Farray(REAL, i) += prod.real
                            Farray(IMAG, i) += prod.imag
                        Next
                        ' Rotate t by the stage angle.
                        prod.real = t.real * _cos - t.imag * _sin
                        prod.imag = t.real * _sin + t.imag * _cos
                        t.real = prod.real
                        t.imag = prod.imag
                    Next
                Next
            Catch E
                For k = 0 To Farray.GetLength(1) - 1
                    Farray(REAL, k) = 0
                    Farray(IMAG, k) = 0
                Next
            End Try
        End If  '' End of Main IF statement
    End Function

    Private Sub SwapIndexes(ByRef Farray(,) As Double, ByVal Index1 As Integer, ByVal Index2 As Integer)
        Dim r As Double
        r = Farray(REAL, Index1)
        Farray(REAL, Index1) = Farray(REAL, Index2)
        Farray(REAL, Index2) = r
        r = Farray(IMAG, Index1)
        Farray(IMAG, Index1) = Farray(IMAG, Index2)
        Farray(IMAG, Index2) = r
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: ZeroComplexFFT(Freq as Double)                                                        
    ' Purpose : Set to Zero the high frequency components of an array
    '           of doubles formatted as in Numerical Recipes.                                                
    ' Inputs  : Array = two-dimmensioned array of doubles where index 0
    '           selects the real part (0) and the imaginary part (1) of a
    '           Complex number. The rest of the index selects the Complex 
    '           number.
    '           FFTlength = length of the data to be zeroed.
    '           NumberOfBins = bins to zero on each side of the halfpoint
    '               FFTlength/2, going up and going down in frequency.
    '               If there are too many bins, the whole array is zeroed.
    ' Returns : 0.
    ' Method  : Array is an array of complex data. This data could be the resuts
    '           of a FFT done on an array of alternating Real and Imaginary points.
    '           The FFT is a filter that can be used on any array of Complex
    '           numbers as long as the points alternate in indexes switching
    '           between the Real and the Imaginary parts. If the Real part representing
    '           a certain point in spatial, time or frequency domain is zero, then
    '           the Imaginary part of that point is also zero. The spectrum is two
    '           sided and symmetric from this point.
    ' NOTES   : In this case of filtering, we are changing the values of
    '           the FFT-ed array of complex points by putting a 0 where the points
    '           are out of the pass band. If filtering an array of alternating
    '           real and imaginary points (such as data coming out of a sampler),
    '           then both the real and the complex part must be zero at this point.
    Function ZeroComplexFFT(ByRef Array1(,) As Double, ByVal NumberOfBins As Integer, ByVal FFTlength As Integer)
        Dim i As Integer
        ZeroComplexFFT = 0
        ' FFTlength is capped at the row length.
        If FFTlength > Array1.GetLength(1) Then
            FFTlength = Array1.GetLength(1)
        End If
        ' Asking for more than FFTlength/2 - 1 bins clears every element of both rows.
        If NumberOfBins > (FFTlength / 2 - 1) Then
            ' Because we need to keep a real part & its complex conjugate
            Array.Clear(Array1, 0, Array1.Length)
            Return 0
        Else
            ' Zeroing goes up from the centre bin and down from it, sharing the centre. With
            ' FFTlength = 16 and NumberOfBins = 3, bins 6 to 10 are cleared. NumberOfBins = 0
            ' leaves the array unchanged, since both loops run zero times.
            For i = CInt(FFTlength / 2) To CInt(FFTlength / 2 + NumberOfBins - 1)
                ' For 1/2 FFTlength, real coeff is 0 and imag. coeff. is 0.
                Array1(REAL, i) = 0
                Array1(IMAG, i) = 0
            Next
            ' In the other frequency half, complex coeffs. are conjugate, but the
            ' same symmetry applies that for both 0-Real and Imaginary.
            For i = CInt((FFTlength / 2)) To CInt(FFTlength / 2 - NumberOfBins + 1) Step -1
                Array1(REAL, i) = 0
                Array1(IMAG, i) = 0
            Next
            Return 0
        End If
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Function: CorrelateArrays()                                                        
    ' Purpose : Correletes 2 Arrays of reals into a complex array.  Could be
    '           extended to complex arrays.                                             
    ' Inputs  : Array1 = Array of reals, time alternating
    '           Array2 = Array of reals, time alternating                                                  
    ' Returns : Index of the correlation peak; Result holds the normalized correlation.
    Function CorrelateArrays(ByRef Array1(,) As Double, ByRef Array2(,) As Double, ByRef Result(,) As Double, ByVal Points As Integer) As Integer
        Dim i As Integer
        Dim ArrayTemp(,) As Double
        Dim Scale, MaxValue, bins, sign As Double

        ' Points = 0 returns 0 with Result unchanged.
        If Points = 0 Then
            Return 0
        End If
        sign = Math.Sign(Points)
        Points = Shortest(Array1.GetLength(1), Array2.GetLength(1), Result.GetLength(1), Math.Abs(Points))
        ' Both transforms take the largest power of two in Points, e.g. 100 gives 64.
        Points = 1 << CInt(Int(Math.Log(Points) / Math.Log(2)))

        ReDim ArrayTemp(0 To 1, 0 To Points - 1)

        ' The sign chooses which input is time-reversed. Correlation is then done as FFT
        ' convolution with the reversed signal, so the result is circular. For identical inputs
        ' the zero-lag peak lands at index Points - 1, not 0.
        CopyReal(Array1, Result, CInt(sign * Points))
        CopyReal(Array2, ArrayTemp, CInt(-sign * Points))

        ' The transform length is 2^bins, e.g. 64 gives 6.
        bins = CInt(Math.Log(Points) / Math.Log(2))
        Points = F_F_T(Result, bins)
        ' The return variable is reused as a holder for the second transform length before it gets
        ' the peak index.
        CorrelateArrays = F_F_T(ArrayTemp, bins)

        If Points > CorrelateArrays Then
            Points = CorrelateArrays
        End If

        MultComplexArrays(Result, ArrayTemp, Points)
        ' The inverse transform is not divided by the length. This does not matter because the
        ' result is scaled to a peak of 1 below.
        Points = F_F_T(Result, -bins)

        '   Now Take absolute value of correlation and normalize to a maximum of 1

        MaxValue = 0
        CorrelateArrays = 0
        For i = 0 To Points - 1
            Result(REAL, i) = Math.Sqrt((Result(REAL, i) * Result(REAL, i)) + (Result(IMAG, i) * Result(IMAG, i)))
            Result(IMAG, i) = 0
            ' The strict > keeps the earliest index when peaks tie.
            If Result(REAL, i) > MaxValue Then
                MaxValue = Result(REAL, i)
                CorrelateArrays = i
            End If
        Next

        Scale = 1 / MaxValue
        For i = 0 To Points - 1
            Result(REAL, i) *= Scale
        Next
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Sub      : MultComplexArrays(ByRef X(,) As Double, ByRef Y(,) As Double, _
    '                  ByVal Z(,) As Double, ByVal Points As Integer)                                                        
    ' Purpose : Multiplies the elements of 2 Arrays of complex numbers.                                                
    ' Inputs  : X, Y = complex column vector arrays
    '           Points = number of complex numbers                                                  
    ' Returns : Z = complex column vector array (results)                                                 
    ' Method  : Simply multiplies the complex equivalent of two vectors
    '           or "complex vector array."
    ' NOTES   : A 2-Dim complex vector array of N numbers is formatted like this:
    '           Array(REAL, 0), Array(REAL, 1), ... , Array(REAL, N-1) for real comps
    '           Array(IMAG, 0), Array(IMAG, 1), ... , Array(IMAG, N-1) for imag comps
    Private Sub MultComplexArrays(ByRef X(,) As Double, ByRef Y(,) As Double, _
                          ByVal Z(,) As Double, ByVal Points As Integer)
        Dim i As Integer
        Dim TempReal As Double
        For i = 0 To Points - 1
            ' The real part is saved first because the three-argument form is called with Z = X,
            ' and Z(REAL, i) would otherwise overwrite X(REAL, i) before the imaginary part uses
            ' it.
            TempReal = X(REAL, i)
            Z(REAL, i) = TempReal * Y(REAL, i) - X(IMAG, i) * Y(IMAG, i)
            Z(IMAG, i) = TempReal * Y(IMAG, i) + Y(REAL, i) * X(IMAG, i)
        Next
    End Sub
    Private Sub MultComplexArrays(ByRef X(,) As Double, ByRef Y(,) As Double, _
                          ByVal Points As Integer)
        MultComplexArrays(X, Y, X, Points)
    End Sub

    Private Function Shortest(ByVal N1 As Integer, ByVal N2 As Integer, _
                              ByVal N3 As Integer, ByVal N4 As Integer) As Integer
        ' Gives the smallest of the counts, so no loop indexes past the shortest array.
        Shortest = N1
        If Shortest > N2 Then Shortest = N2
        If Shortest > N3 Then Shortest = N3
        If Shortest > N4 Then Shortest = N4
    End Function

    Private Function Shortest(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        Shortest = N1
        If Shortest > N2 Then Shortest = N2
    End Function

    Private Sub CopyReal(ByRef SourceArray(,) As Double, ByRef DestinationArray(,) As Double, ByVal Points As Integer)
        Dim i As Integer
        Dim AbsPoints As Integer
        ' Only row 0 is copied, and a negative count reverses the copied span. The destination's
        ' imaginary row is not touched.
        AbsPoints = Math.Abs(Points)
        If AbsPoints > 0 Then
            For i = 0 To AbsPoints - 1
                DestinationArray(0, i) = SourceArray(0, i)
            Next
            If Points < 0 Then
                FlipArray(DestinationArray, AbsPoints)
            End If
        End If
    End Sub

    Private Sub FlipArray(ByRef Array1(,) As Double, ByVal Points As Integer)
        Dim i As Integer
        Dim temp, LowerLimit As Double
        ' CInt rounds half to even. For 5 points the limit is 2, swapping 0 with 4, 1 with 3, and
        ' 2 with itself. For 4 points it swaps 0 with 3 and 1 with 2.
        LowerLimit = CInt(Points / 2 - 1)
        Points -= 1
        For i = 0 To LowerLimit
            temp = Array1(0, i)
            Array1(0, i) = Array1(0, Points - i)
            Array1(0, Points - i) = temp
        Next
    End Sub


End Class
''
''  End  : C L A S S
'''' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''        
