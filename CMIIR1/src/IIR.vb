' Computes biquad coefficients from a filter spec, using the sampling rate and Monitor flag that
' FreqResp keeps in shared fields, so a FreqResp must be constructed first. CalculateIIR clears AB
' and prewarps the corner through tan(pi*f/Fs). It then fills AB in Define.COEF order (A1, A2, B0,
' B1, B2), the form that FreqResp.ValueOnZatW evaluates. SetSamplingFrequency changes the shared
' rate and pulls the shared plot range inside it.
Imports CM_IIR_1.FreqResp
Public Class IIR
    '
    Public Sub New()
        '
    End Sub
    '
    Public Function IIR_Version() As String
        Return "Version: 1.4, " _
           & "Date: August-01-2005, Author: Jordan Avery"
    End Function

    Public Sub CalculateIIR(ByVal Type As Integer,
      ByVal Fo As Double, ByVal Q As Double,
        ByVal Boost As Double, ByVal Gain As Double,
        ByRef AB() As Double)
        '
        If Not Monitor Then Exit Sub
        Dim FilterParameters As New Define.Filter_Spec
        FilterParameters.Type = Type
        FilterParameters.Fo = Fo
        FilterParameters.Q = Q
        FilterParameters.Boost = Boost
        FilterParameters.Gain = Gain
        '
        CalculateIIR(FilterParameters, AB)
        '
    End Sub
    '  
    Public Sub CalculateIIR(ByVal FilterParameters As Define.Filter_Spec,
      ByRef AB() As Double)
        '
        If Not Monitor Then Exit Sub
        Dim Omega As Double, Discriminant As Double, Denominator As Double,
            Q As Double, Gain As Double, A As Double,
            OmegaTan As Double, Discriminant_t As Double,
            Dis_OmegaTan As Double, Dis_OmegaTanBoost As Double, Beta As Double

        ' Initialization
        Array.Clear(AB, 0, AB.Length)
        ' Each of these cases leaves AB all zero: a rate of 0, Fo at or above Fs / 2, or fewer
        ' than five slots.
        If (SamplingFrequency <= 0) Or
            (FilterParameters.Fo >= (SamplingFrequency / 2)) Or (AB.Length < 5) Then
            Exit Sub
        End If
        If (FilterParameters.Type <> Define.FilterType.SHELVING) And
          (FilterParameters.Type <> Define.FilterType.PEAKING) Then
            ' Boost shapes only PEAKING and SHELVING, so every other type gets A = 1.
            FilterParameters.Boost = 0.0
        End If
        Omega = 2 * Math.PI * FilterParameters.Fo
        Q = FilterParameters.Q
        Gain = 10 ^ (FilterParameters.Gain / 20)
        A = 10 ^ (FilterParameters.Boost / 20)
        ' For SHELVING, A becomes the square root of the linear boost, and Omega is divided by the
        ' root of that. For example, 12 dB gives A = 1.995 and Omega / 1.412.
        If (FilterParameters.Type = Define.FilterType.SHELVING) Then
            A = Math.Sqrt(A)
            Omega = Omega / Math.Sqrt(A)
        End If
        ' Omega * OmegaTan equals K = tan(pi * f / Fs) for f = Omega / 2pi. Dis_OmegaTan is K^2.
        OmegaTan = Math.Tan(Math.PI * (Omega / (2 * Math.PI)) / SamplingFrequency) / Omega
        Dis_OmegaTan = (Omega * OmegaTan) ^ 2
        Dis_OmegaTanBoost = (Omega * A * OmegaTan) ^ 2
        ' With Q > 0 these terms are a0 = 1 + K^2 + K/Q, a2 = 1 + K^2 - K/Q and a1 = 2(K^2 - 1).
        ' For example, Fo = Fs/4 and Q = 0.7071 give K = 1, a0 = 3.414 and a2 = 0.586.
        If Q > 0.0 Then
            Beta = Omega * OmegaTan / Q
            Discriminant = 1 + Dis_OmegaTan + Beta
            Denominator = 1 + Dis_OmegaTan - Beta
            Discriminant_t = 2 * (Dis_OmegaTan - 1)
        Else
            Beta = Omega * OmegaTan
            Discriminant = Beta + 1
            Denominator = Beta - 1
        End If
        ' CALCULATION OF THE ARRAY of values: AB
        If FilterParameters.Type = Define.FilterType.FLAT Then
            FlatFilter(Gain, AB)
        ElseIf FilterParameters.Type = Define.FilterType.LOWPASS Then
            If (Q > 0.0) Then
                ' With those values and Gain 1, AB is 0, -0.1716, 0.2929, 0.5858, 0.2929. The
                ' numerator sum 1.1716 over 1.1716 gives unity at DC.
                AB(0) = -Discriminant_t / Discriminant
                AB(1) = -Denominator / Discriminant
                AB(2) = (Gain * Dis_OmegaTan) / Discriminant
                AB(3) = 2 * AB(2)
                AB(4) = AB(2)
            Else
                AB(0) = -Denominator / Discriminant
                AB(1) = 0
                AB(2) = (Gain * Beta) / Discriminant
                AB(3) = AB(2)
                AB(4) = 0
            End If
        ElseIf FilterParameters.Type = Define.FilterType.HIGHPASS Then
            If (Q > 0.0) Then
                AB(0) = -Discriminant_t / Discriminant
                AB(1) = -Denominator / Discriminant
                AB(2) = (Gain) / Discriminant
                AB(3) = -2 * AB(2)
                AB(4) = AB(2)
            Else
                AB(0) = -Denominator / Discriminant
                AB(1) = 0.0
                AB(2) = (Gain) / Discriminant
                AB(3) = -AB(2)
                AB(4) = 0.0
            End If
        ElseIf FilterParameters.Type = Define.FilterType.PEAKING Then
            If (Q > 0) Then
                If (A = 0) Then ' BOOST or CUT
                    FlatFilter(1.0, AB)
                Else
                    ' Optimized way for A: OmegaTan * (A) in Denominator and Discriminant
                    Dim OmegaTanA As Double
                    ' A boost widens the numerator term K/Q, while a cut divides the denominator
                    ' term by A instead. The center gain is Gain * A: with K = 1, Q = 1 and 6 dB,
                    ' z = j gives 1.995. A Boost of 0 leaves a flat Gain.
                    If (A > 1) Then
                        OmegaTanA = Beta * A
                    Else
                        OmegaTanA = Beta
                        Beta = Beta / A
                    End If
                    Denominator = 1 + Dis_OmegaTan - OmegaTanA
                    Discriminant = 1 + Dis_OmegaTan + OmegaTanA
                    Dim DenTA As Double = 1 + Dis_OmegaTan - Beta
                    Dim DisT As Double = 1 + Dis_OmegaTan + Beta
                    AB(0) = -Discriminant_t / DisT
                    AB(1) = -DenTA / DisT
                    AB(2) = Gain * Discriminant / DisT
                    AB(3) = Gain * Discriminant_t / DisT
                    AB(4) = Gain * Denominator / DisT
                End If
            Else ' Q = 0
                FlatFilter(Gain, AB)
            End If
        ElseIf FilterParameters.Type = Define.FilterType.RESONATOR Then
            If (Q > 0) Then 'Q = Bandwidth
                ' Analog Bandwidth has to be used here
                If (A = 0) Then
                    FlatFilter(1.0, AB)
                Else
                    ' Folding Omega / Q into Gain gives B0 = Gain * (K/Q) / a0 and B2 = -B0, which
                    ' places zeros at DC and at Fs/2.
                    Gain = Gain * Omega / Q
                    AB(0) = -Discriminant_t / Discriminant
                    AB(1) = -Denominator / Discriminant
                    AB(2) = OmegaTan * Gain / Discriminant
                    AB(3) = 0
                    AB(4) = -OmegaTan * Gain / Discriminant
                End If
            Else ' Q = 0
                FlatFilter(Gain, AB)
            End If
        ElseIf FilterParameters.Type = Define.FilterType.ALLPASS Then
            If (Q > 0) Then
                ' The numerator is the denominator reversed, giving unit magnitude; Gain is not
                ' applied here.
                AB(0) = -Discriminant_t / Discriminant
                AB(1) = -Denominator / Discriminant
                AB(2) = Denominator / Discriminant
                AB(3) = Discriminant_t / Discriminant
                AB(4) = 1
            Else
                ' A first-order all-pass with c = (1 - K)/(1 + K) gives -Gain at DC and +Gain at
                ' Fs/2.
                AB(0) = (1 - Omega * OmegaTan) / (1 + Omega * OmegaTan)
                AB(1) = 0
                AB(2) = Gain * (1 - Omega * OmegaTan) / (1 + Omega * OmegaTan)
                AB(3) = -Gain
                AB(4) = 0
            End If
        ElseIf FilterParameters.Type = Define.FilterType.SHELVING Then
            If (A = 0) Then ' BOOST or CUT
                FlatFilter(1.0, AB)
            ElseIf (Q > 0) Then
                ' Tracing z = 1 gives Gain * A^2, the full linear Boost, and z = -1 gives Gain.
                ' For example, 12 dB gives 3.98 * Gain at DC.
                AB(0) = -Discriminant_t / Discriminant
                AB(1) = -Denominator / Discriminant
                AB(2) = (Gain * (1 + Dis_OmegaTanBoost + Beta * A)) / Discriminant
                AB(3) = (Gain * 2 * (Dis_OmegaTanBoost - 1)) / Discriminant
                AB(4) = (Gain * (1 + Dis_OmegaTanBoost - Beta * A)) / Discriminant
            Else
                ' In the first-order form the DC gain is Gain * A, which is half the Boost in dB;
                ' Fs/2 still gives Gain.
                AB(0) = -Denominator / Discriminant
                AB(1) = 0
                AB(2) = (Gain * (Beta * A + 1)) / Discriminant
                AB(3) = (Gain * (Beta * A - 1)) / Discriminant
                AB(4) = 0
            End If
        Else
            FlatFilter(1.0, AB)
        End If
    End Sub
    '
    Private Sub FlatFilter(ByVal Gain As Double, ByRef AB() As Double)
        AB(0) = 0.0
        AB(1) = 0.0
        AB(2) = Gain
        AB(3) = 0.0
        AB(4) = 0.0
    End Sub
    '
    Public Function SetSamplingFrequency(ByVal Fs As Double) As Boolean
        ' With Monitor False this returns False and changes nothing. For example, a rate of 8000
        ' rounds the end to 3810, and a start above that end becomes half of it.
        If Not Monitor Then Return Nothing
        Fs = Math.Abs(Fs)
        SamplingFrequency = Fs
        If (EndingFreq > (Fs / Define.FS_RATIO)) Then
            EndingFreq = Fs / Define.FS_RATIO
        End If
        If (StartingFreq > EndingFreq) Then
            StartingFreq = EndingFreq / 2
        End If
        Return True
    End Function
End Class
