' Builds frequency grids and evaluates complex filter responses on them. The sampling rate, grid
' range and Monitor flag live in shared fields, so every FreqResp instance and the IIR class see
' the same values. The constructor must run first: Initialize sets Monitor, and most routines
' return 0, False or Nothing while it is False. A caller fills the frequency row of a 3-row array
' with LinearFreq or Log10Freq, or lets FreqResponse and DelayResponse build one when CheckFreq
' finds no rising grid. FreqOnZ then writes the real and imaginary parts beside each frequency,
' and CartesianToPolar rewrites them in place as magnitude and phase.
Imports CM_SIGNAL_MATHS_1.Define
Public Class FreqResp
    '
    Friend Shared SamplingFrequency As Double
    ''' <summary>
    ''' These are shared, so a range set by one instance is the range every other instance and
    ''' IIR.SetSamplingFrequency read. Being Integer, they round fractions: 48000 / 2.1 = 22857.14
    ''' is stored as 22857.
    ''' </summary>
    Friend Shared StartingFreq As Integer = 10, EndingFreq As Integer = 24000
    ' FS_RATIO = 2.1 -> Max Freq = (SamplingFreq / 2.1)
    Dim InfinityValue As Double = Define.INFINITY
    Private ReadOnly FsValues() As Object =
        {48000, 44100, 24000, 12000, 8000, 6000, 3000, 0}
    ''' <summary>
    ''' Selects the grid that FreqResponse and DelayResponse build. LinearFreq sets it to False and
    ''' Log10Freq sets it to True.
    ''' </summary>
    Dim LogSpace As Boolean = True
    '
    Friend Shared Monitor As Boolean
    '
    Public Sub New(ByVal Fs As Double)
        '
        Monitor = Initialize(Define.LOG10_SPACE, StartingFreq,
          Fs / Define.FS_RATIO, Fs)
        '
    End Sub
    '
    Public Function Initialize(ByVal FreqSpace As Boolean,
     ByVal StartFreq As Integer, ByVal EndFreq As Integer, ByVal Fs As Double) As Boolean
        '
        StartingFreq = 0
        ' The shared values are cleared first, so a failed check leaves a zero rate and a zero
        ' range. The constructor has already passed the old StartingFreq by value, so a second
        ' instance starts from the previous start frequency.
        EndingFreq = 0
        SamplingFrequency = 0
        '
        Dim Monitor As Boolean = System.IO.File.Exists("QUAREZO.DLL")
        ' True only when QUAREZO.DLL exists in the current directory. The constructor stores
        ' the result in the shared Monitor.
        If Not Monitor Then
        Else
            '
            Fs = Math.Abs(Fs)
            If Fs = 0 Then Fs = Define.STANDARD_FS
            'Default value for a modern DSP
            '
            EndFreq = Math.Abs(EndFreq)
            StartFreq = Math.Abs(StartFreq)
            ' Both ends are clamped to Fs / 2.1 and then put in order. A reversed pair such as
            ' 5000 and 100 becomes 100 to 5000, and equal ends give a zero-width range.
            If EndFreq > (Fs / Define.FS_RATIO) Then
                EndFreq = Fs / Define.FS_RATIO
            End If
            '
            If StartFreq > (Fs / Define.FS_RATIO) Then
                StartFreq = Fs / Define.FS_RATIO
            End If
            '
            If StartFreq < EndFreq Then
                StartingFreq = StartFreq
                EndingFreq = EndFreq
            Else
                StartingFreq = EndFreq
                EndingFreq = StartFreq
            End If
            '
            SamplingFrequency = Fs
            LogSpace = FreqSpace
            InfinityValue = Define.INFINITY
        End If
        Return Monitor
    End Function
    '
    Public Function GetStatus() As Boolean
        Dim Ok = FreqResp.Monitor
        Return Ok
    End Function
    '
    Public Sub SetFreqForAudio(ByVal FsIndex As Integer)
        If Not Monitor Then Exit Sub
        ' Setting standard values for audio
        If FsIndex < Define.FS_._DEFAULT Then
            ' An index at or past _DEFAULT keeps the current rate. The range is then reset to 10
            ' Hz up to rate / 2.1; for example, index 1 gives 44100 and an end of 21000.
            SamplingFrequency = FsValues(FsIndex)
        End If
        StartingFreq = Define.MIN_FREQ
        EndingFreq = (SamplingFrequency / Define.FS_RATIO)
        LogSpace = Define.DECIBELS
        '
    End Sub
    '
    Public Function GetSamplingFreq() As Double
        Return SamplingFrequency
    End Function
    '
    Public Function GetStartFreq() As Double
        Return StartingFreq
    End Function
    '
    Public Function GetEndFreq() As Double
        Return EndingFreq
    End Function
    '
    Public Function GetFreqSpace() As Boolean
        Return LogSpace
    End Function
    '
    Public Function GetFsValue(ByVal Fs_Index As Integer) As Double
        If Not Monitor Then Return Nothing
        ' Indexes 0 to 7 map through FsValues, and _DEFAULT yields 0. Any other index returns
        ' Nothing, which the Double result turns into 0.
        If Fs_Index >= Define.FS_._48000 And
                 Fs_Index < FsValues.Length Then
            ' Setting standard values
            Return FsValues(Fs_Index)
        Else
            Return Nothing
        End If
    End Function
    '
    Public Function LinearFreq(ByVal StartFreq As Double, ByVal EndFreq As Double,
      ByVal Fs As Double, ByRef Array1(,) As Double) As Integer
        '
        If Not Monitor Then Return Nothing
        Dim Count As Integer = 0
        If EndFreq > (Fs / Define.FS_RATIO) Then
            EndFreq = Fs / Define.FS_RATIO
        End If
        Dim Len1 = Array1.GetLength(1)
        ' The span is split into Len1 - 1 gaps so the first and last columns land on StartFreq and
        ' the clamped EndFreq. For example, 10 to 1010 over 11 columns steps by 100: 10, 110, ...,
        ' 1010.
        Dim Step1 = (EndFreq - StartFreq) / (Len1 - 1)
        '
        If (EndFreq > StartFreq) And (StartFreq > 0) And (Fs > 0) And (Array1.GetLength(0) > 2) Then
            For Count = 0 To Len1 - 1
                Array1(COMPLEX.Freq, Count) = StartFreq
                StartFreq += Step1
            Next
            LogSpace = Define.LINEAR_SPACE
            Count = Len1
        End If
        Return Count
    End Function
    '
    Public Function Log10Freq(ByVal StartFreq As Double, ByVal EndFreq As Double,
        ByVal Fs As Double, ByRef Array1(,) As Double) As Integer
        '
        If Not Monitor Then Return Nothing
        Dim Count As Integer = 0
        If EndFreq > (Fs / Define.FS_RATIO) Then
            EndFreq = (Fs / Define.FS_RATIO)
        End If
        '
        If (EndFreq > StartFreq) And (StartFreq > 0) And (Fs > 0) And (Array1.GetLength(0) > 2) Then
            Dim Len1 = Array1.GetLength(1)
            ' Calculation of log10 (StartFreq) & log10 (MaxFreq)
            Dim Log10StartFreq As Double = Math.Log10(StartFreq)
            Dim Log10EndFreq As Double = Math.Log10(EndFreq)
            ' Equal steps in log10 give a geometric grid. For example, 10 to 10000 over 4 columns
            ' steps by 1 in log10: 10, 100, 1000, 10000.
            Dim Step1 As Double = (Log10EndFreq - Log10StartFreq) / (Len1 - 1)
            For Count = 0 To Len1 - 1
                Array1(COMPLEX.Freq, Count) =
                 Math.Pow(10, (Log10StartFreq + Count * Step1))
            Next
            LogSpace = Define.DECIBELS
            Count = Len1
        End If
        Return Count
    End Function
    '
    Private Function FreqOnZ(ByVal AB() As Double, ByVal Fs As Double,
      ByRef Array1(,) As Double, ByVal EndIndex As Integer) As Integer
        '
        If Not Monitor Then Return Nothing
        ' The returned Index counts the filled columns. It is EndIndex + 1 after a full pass, or
        ' the column of the first frequency above Fs / 2 when the loop stops early.
        If EndIndex > Array1.GetLength(1) - 1 Then
            EndIndex = Array1.GetLength(1) - 1
        End If
        Dim Delta = 2 * Math.PI / Fs
        Dim Index As Integer
        Dim W As Double
        Dim ZZ As Complex_t
        For Index = 0 To EndIndex
            W = Array1(COMPLEX.Freq, Index) * Delta
            ' To avoid frequencies higer than half the sampling rate
            If W > Math.PI Then
                Exit For
            ElseIf Fs > 0 Then
                ' A positive rate evaluates the biquad at e^(jW). A negative rate, which only
                ' DelayResponse passes, makes W negative, so the Nyquist test never stops the
                ' loop. The other branch then writes the cos and sin of W * AB(0) * Fs, which
                ' equals 2*pi*f*AB(0).
                ZZ = ValueOnZatW(AB, W)
                Array1(COMPLEX.Real, Index) = ZZ.real
                Array1(COMPLEX.Imag, Index) = ZZ.imag
            Else
                ' TEMPORAL
                Array1(COMPLEX.Real, Index) = Math.Cos(W * AB(0) * Fs)
                Array1(COMPLEX.Imag, Index) = Math.Sin(W * AB(0) * Fs)
            End If
        Next
        Return Index
    End Function
    '
    Function ValueOnZatW(ByVal AB() As Double, ByVal W As Double) As Complex_t
        ' Evaluates (B0 + B1 z^-1 + B2 z^-2) / (1 - A1 z^-1 - A2 z^-2) at z = e^(jW), after
        ' multiplying top and bottom by z^2, with AB in Define.COEF order. Because the feedback
        ' terms carry a minus sign, A1 and A2 are stored negated. A flat filter, with B0 = Gain
        ' and all else zero, returns Gain at every W.
        Dim WCos As Double
        Dim WSin As Double
        Dim W2Cos As Double
        Dim W2Sin As Double
        If Not Monitor Then Return Nothing
        WCos = Math.Cos(W)
        W2Cos = Math.Cos(2 * W)
        WSin = Math.Sin(W)
        W2Sin = Math.Sin(2 * W)
        Dim I1 As New Complex_t With {
            .real = AB(2) * W2Cos + AB(3) * WCos + AB(4),
            .imag = AB(2) * W2Sin + AB(3) * WSin
        }
        Dim I2 As New Complex_t With {
            .real = W2Cos - AB(0) * WCos - AB(1),
            .imag = W2Sin - AB(0) * WSin
        }
        Return Divide(I1, I2)
    End Function
    Private Function FreqOnZ(ByVal AB() As Double, ByVal Fs As Double,
      ByRef Array1(,) As Double) As Integer
        Return FreqOnZ(AB, Fs, Array1, Array1.GetLength(1) - 1)
    End Function
    '
    Private Function Divide(ByVal X As Complex_t, ByVal Y As Complex_t) As Complex_t
        '
        Dim Z As New Complex_t
        ' X / Y is computed as X times the conjugate of Y over |Y|^2. A zero |Y|^2, meaning a pole
        ' on the unit circle, scales X by 1E+22 instead of dividing.
        Dim Denominator As Double = (Y.real * Y.real + Y.imag * Y.imag)
        If Denominator = 0 Then
            Z.real = X.real * InfinityValue
            Z.imag = X.imag * InfinityValue
        Else
            Denominator = 1.0 / Denominator
            Z.real = (X.real * Y.real + X.imag * Y.imag) * Denominator
            Z.imag = (X.imag * Y.real - X.real * Y.imag) * Denominator
        End If
        Return Z
    End Function
    '
    Public Function DelayResponse(ByVal Delay As Double,
      ByRef Array1(,) As Double) As Integer
        '
        If Not Monitor Then Return Nothing
        Dim AB() As Double = New Double(5 - 1) {}
        Dim I As Integer
        AB(0) = Math.Abs(Delay)
        ' The grid is rebuilt only when CheckFreq finds no rising first pair. Unlike FreqResponse,
        ' the response is computed even when no grid could be built.
        If Not CheckFreq(Array1) Then
            If LogSpace Then
                I = Log10Freq(StartingFreq, EndingFreq, SamplingFrequency, Array1)
            Else
                I = LinearFreq(StartingFreq, EndingFreq, SamplingFrequency, Array1)
            End If
        End If
        I = FreqOnZ(AB, -SamplingFrequency, Array1)
        'Fs=-SamplingFrequency ; W = -2*PI*freq * (Delay/Fs) 
        '                        -> Frequency(X axis of the Grid)
        '   = 2*PI*Freq * (Delay/SamplingFrequency)
        Return I
    End Function
    '
    Public Function FreqResponse(ByVal Coefs() As Double,
      ByRef Array1(,) As Double) As Integer
        '
        If Not Monitor Then Return Nothing
        Dim J As Integer
        ' A rising grid is reused as it is, even if it was made for another range. When a grid is
        ' built and the builder returns 0, FreqOnZ is skipped and 0 is returned.
        If Not CheckFreq(Array1) Then
            If LogSpace Then
                J = Log10Freq(StartingFreq, EndingFreq, SamplingFrequency, Array1)
            Else
                J = LinearFreq(StartingFreq, EndingFreq, SamplingFrequency, Array1)
            End If
            If J > 0 Then
                J = FreqOnZ(Coefs, SamplingFrequency, Array1)
            End If
        Else
            J = FreqOnZ(Coefs, SamplingFrequency, Array1)
        End If
        Return J
    End Function
    '
    Private Function CheckFreq(ByRef Farray(,) As Double,
      ByVal EndIndex As Integer) As Boolean
        '
        Dim i As Integer, Changed As Boolean = False
        If EndIndex > Farray.GetLength(1) - 1 Then
            EndIndex = Farray.GetLength(1) - 1
        End If
        ' Only the first pair of frequencies decides: a later drop stops the scan but keeps True.
        ' A freshly allocated array therefore returns False and gets a new grid.
        If Farray.GetLength(0) > 2 Then
            For i = 1 To EndIndex
                If Farray(COMPLEX.Freq, i - 1) >= Farray(COMPLEX.Freq, i) Then
                    Exit For
                Else
                    Changed = True
                End If
            Next
        End If
        Return Changed
    End Function
    '
    Private Function CheckFreq(ByRef Farray(,) As Double) As Boolean
        '
        Return CheckFreq(Farray, Farray.GetLength(1) - 1)
    End Function
    '
    Public Function CartesianToPolar(ByRef Farray(,) As Double, ByVal Mode As Integer) As MinMax_t
        '
        If Not Monitor Then Return Nothing
        Dim Max As New CM_SIGNAL_MATHS_1.Define.MinMax_t
        Max.Max = 0.0
        Max.Min = 0.0
        Max.IndexMax = 0
        Max.IndexMin = 0
        Dim K As Integer
        Dim Arg2 As Double
        Dim Factor As Double
        Dim AngleScale As Double
        ' Mode is a bit set: 1 gives the phase in degrees, 4 scales the peak to 1, and 2 converts
        ' to dB. Scaling runs before the dB step, so Mode 6 puts the peak at 0 dB.
        If (Mode And 1) = 0 Then
            AngleScale = 1.0
        Else
            AngleScale = 180.0 / Math.PI
        End If
        ' The phase is taken from the original real and imaginary values before the real row is
        ' overwritten with the magnitude.
        For K = 0 To Farray.GetLength(1) - 1
            ' x = Real = Farray(0, K) : y = IMAG = Farray(1, K)
            Arg2 = Math.Sqrt(Farray(COMPLEX.Real, K) * Farray(COMPLEX.Real, K) +
                Farray(COMPLEX.Imag, K) * Farray(COMPLEX.Imag, K))
            ' Y = Atan2 (Y / X)  -> avoid the Ambiguities: it is Null=0/0
            Farray(COMPLEX.Imag, K) = System.Math.Atan2(Farray(COMPLEX.Imag, K), Farray(COMPLEX.Real, K)) * AngleScale
            ' x = Arg2 = R = SQRT(X * X + Y * Y ) = Sqrt (Arg2)
            Farray(COMPLEX.Real, K) = Arg2
            ' Max / Min
            If Arg2 > Max.Max Then
                Max.Max = Arg2
                Max.IndexMax = K

            End If
            ' Column 0 seeds the minimum, because Min starts at 0 and no magnitude falls below
            ' that.
            If Arg2 < Max.Min Or K = 0 Then
                Max.Min = Arg2
                Max.IndexMin = K
            End If
        Next
        ' Interval Formating: YOM scale (dB scale)
        If (Mode And 4) <> 0 Then
            Factor = 1.0 / Max.Max
            For K = 0 To Farray.GetLength(1) - 1
                Farray(COMPLEX.Real, K) *= Factor
            Next
            Max.Max *= Factor : Max.Min *= Factor
        End If
        If (Mode And 2) <> 0 Then
            ' Magnitudes are floored at 1E-5 of the peak, so nothing falls more than 100 dB below
            ' it. For example, with a peak of 1, a magnitude of 1E-7 gives -100 dB.
            Factor = Max.Max * 0.00001
            For K = 0 To Farray.GetLength(1) - 1
                ' Minimum check
                If Farray(COMPLEX.Real, K) < Factor Then
                    Farray(COMPLEX.Real, K) = Factor
                End If
                Farray(COMPLEX.Real, K) = 20 * Math.Log10(Farray(COMPLEX.Real, K))
            Next
            Max.Max = 20 * Math.Log10(Max.Max)
            If Max.Min < Factor Then
                Max.Min = Factor
            End If
            Max.Min = 20 * Math.Log10(Max.Min)
        End If
        Return Max
    End Function
    ' Find Frequency
    Public Function FreqToIndex(ByVal FreqValue As Double,
     ByRef Farray(,) As Double) As Integer
        '
        If Not Monitor Then Return Nothing
        Dim K As Integer
        If (Farray.GetLength(0) > 2) Then
            For K = 0 To Farray.GetLength(1) - 1
                ' Assumes a rising grid and returns the first column at or above FreqValue. It
                ' returns -1 past the last column, -2 when there is no frequency row, and 0 while
                ' Monitor is False.
                If Farray(COMPLEX.Freq, K) >= FreqValue Then Return K
            Next
            K = -1
        Else
            K = -2
        End If
        Return K
    End Function
End Class
