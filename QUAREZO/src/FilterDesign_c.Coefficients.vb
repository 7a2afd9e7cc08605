' Turns filter specifications typed into the form into five coefficients stored as A1, A2, B0, B1,
' B2. It checks their ranges and rounds them to multiples of 2^-20. Filters move between the
' single filter being edited (Fblock) and the bank of 22 filters (Fbank), which are numbered from
' 1 here and stored from index 0. Bank filters can be scaled so their B coefficients stay within
' ±1.999999, reset to flat, formatted as bytes or hex, and plotted alone or in groups.
' SelectedFilterType 7 means the coefficients are typed in by hand rather than calculated.
' FDPflags bits choose between alternative checks and plots.
Option Explicit On 

Imports System.Math
Imports System.Drawing
Imports CM_IIR_1
Imports CM_SIGNAL_MATHS_1

Partial Friend Class FilterDesign_c
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears Flag's bits in Parameter, then sets them again when TrueFalse is True, because a
    ''' Boolean True converts to all bits set and False to zero. Returns whether any of Flag's bits
    ''' were set before the change. Example: Parameter &amp;B0101, Flag &amp;B0100, False gives
    ''' &amp;B0001 and returns True.
    ''' </summary>
    Friend Shared Function SetGetFlag(ByRef Parameter As UInt32, ByVal Flag As UInt32, ByVal TrueFalse As Boolean) As Boolean
        Dim Tmp As UInt32
        Dim OldState As Boolean

        Tmp = Parameter
        OldState = (Tmp And Flag) <> 0
        Tmp = Tmp And Not Flag
        Tmp = Tmp Or (TrueFalse And Flag)
        Parameter = Tmp
        Return OldState
    End Function
    ''' <summary>
    ''' Parameter is passed ByRef but only read; any set bit of Flag makes the result True.
    ''' </summary>
    Friend Shared Function GetFlag(ByRef Parameter As UInt32, ByVal Flag As UInt32) As Boolean 'Apply on Flags in Generic.vb
        Return (Parameter And Flag) <> 0
    End Function
    ''' <summary>
    ''' Reads the shared RMCparameters.OptionsFlags; True when any bit of Flag is set there.
    ''' </summary>
    Friend Shared Function Get_RMC_Flag(ByVal Flag As UInt32) As Boolean
        Return (RMCparameters.OptionsFlags And Flag) <> 0
    End Function
    ''' <summary>
    ''' Same clear-then-set sequence as SetGetFlag, applied to the shared
    ''' RMCparameters.OptionsFlags; returns the earlier state of Flag.
    ''' </summary>
    Friend Shared Function Set_RMC_Flag(ByVal Flag As UInt32, ByVal OnOff As Boolean) As Boolean
        Dim RMCflagResult As Boolean

        RMCflagResult = (RMCparameters.OptionsFlags And Flag) <> 0
        RMCparameters.OptionsFlags = RMCparameters.OptionsFlags And Not Flag
        ' CInt(True) is -1, so And Flag leaves exactly Flag's bits; CInt(False) is 0 and adds
        ' nothing.
        RMCparameters.OptionsFlags = RMCparameters.OptionsFlags Or (CInt(OnOff) And Flag)
        Return RMCflagResult 'This is the way to return result.
    End Function
    Friend Shared Function Get_Array_Flag(ByRef Array1 As SignalArray_t, ByVal Flag As UInt32) As Boolean 'Applied on Flags in SignalArray_cx
        Return (Array1.Flags And Flag) <> 0
    End Function
    ''' <summary>
    ''' Updates Flags inside the caller's SignalArray_t through ByRef and returns whether Flag was
    ''' set before.
    ''' </summary>
    Friend Shared Function Set_Array_Flag(ByRef Array1 As SignalArray_t, ByVal Flag As UInt32, ByVal OnOff As Boolean) As Boolean 'Applied on Flags in SignalArray_c
        Dim IsSet As Boolean

        IsSet = (Array1.Flags And Flag) <> 0
        Array1.Flags = Array1.Flags And Not Flag
        Array1.Flags = Array1.Flags Or (OnOff And Flag)
        Return IsSet 'This is the way to return result.
    End Function
#Region "Coefficient Calculations"
    ''' <summary>
    ''' Copies the five coefficients of 1-based FilterNumber from row FilterNumber-1 of Source.
    ''' There is no range check, and Destination must hold at least five entries.
    ''' </summary>
    Friend Sub GetCoefficients(ByVal FilterNumber As Integer, ByRef Source As Double(,), ByRef Destination As Double())
        Dim i As Integer

        For i = 0 To 4
            Destination(i) = Source(FilterNumber - 1, i)
        Next i
    End Sub
    ''' <summary>
    ''' The returned error code is a bit set: 1 bad Q, 2 bad Fo, 4 Boost too high, 8 Gain too high,
    ''' 16 coefficient overflow or rejected typed coefficients. Zero means FilterBlock.Valid is
    ''' True.
    ''' </summary>
    Private Function CalculateCoefficients(ByRef FilterBlock As FilterBlock_t) As Integer
        'Calculate filter coefficients from specifications found in the screen text boxes
        'Coefficients are placed into FilterBlock.Coeff and in the form A1, A2, B0, B1, B2.
        Dim ErrorCode As Integer
        Dim ErrorText As String = " "

        SetCoefsToColor(Color.White)
        ' Type 7 skips the design step and reads the five coefficients from their boxes instead.
        If SelectedFilterType <> 7 Then
            ErrorCode = 0
            FilterBlock.Valid = False
            GetFilterDataFromBoxes(FilterBlock)  ' Put filter specifications from text boxes to FilterBlock.
            ' Type 0 ignores Fo, Q and Boost and zeroes them, so none of the range checks apply;
            ' Gain is left as typed.
            If SelectedFilterType = 0 Then
                FilterBlock.Spec.Fo = 0
                FilterBlock.Spec.Q = 0
                FilterBlock.Spec.Boost = 0
            Else
                If FilterBlock.Spec.Q < 0 Or FilterBlock.Spec.Q > 80 Then
                    BoxQ.Text = "Wrong"
                    ErrorCode = 1
                    ErrorText = " Invalid Q"
                End If

                ' Fo must lie strictly inside 0 and Fs/2.2. For example, with a 48000 Hz rate the
                ' limit is about 21818 Hz.
                If FilterBlock.Spec.Fo <= 0 Or FilterBlock.Spec.Fo >= Selected_Fs / 2.2 Then
                    BoxFo.Text = "Wrong"
                    ErrorCode = ErrorCode Or 2
                    ErrorText &= " Invalid Fo"
                End If
                If Abs(FilterBlock.Spec.Boost) > 24 Then
                    BoostBox.Text = "Wrong"
                    ErrorCode = ErrorCode Or 4
                    ErrorText &= " Too high Boost"
                End If
                If Abs(FilterBlock.Spec.Gain) > 24 Then
                    GainBox.Text = "Wrong"
                    ErrorCode = ErrorCode Or 8
                    ErrorText &= " Too high Gain"
                End If
            End If
            ' Coefficients are designed, given unit scale and shown in the boxes before they are
            ' checked, so the boxes still display values that overflow.
            If ErrorCode = 0 Then
                CalcFilters(FilterBlock.Spec, FilterBlock.Coeff)
                FilterBlock.Scale = 1.0!
                DisplayFilterCoefficients(FilterBlock.Coeff, FilterBlock.Scale)
                ' Only this path sets Valid; every error path leaves the False set above.
                If CheckCoeffs(FilterBlock.Coeff) Then
                    FilterBlock.Valid = True
                    Return ErrorCode
                End If
                ErrorCode = ErrorCode Or 16
                ErrorText &= " Coefficients Overflow"
            End If
            ' Reached for range errors and for overflow: the boxes turn pink and all collected
            ' messages are shown together.
            SetCoefsToColor(Color.Pink)
            Wav.PlaceMessage("Error:" & ErrorText)
        Else
            ' Rejected typed coefficients give code 16 without a message; GetCoefficientsFromBoxes
            ' has already coloured the bad boxes.
            If Not GetCoefficientsFromBoxes(FilterBlock) Then ErrorCode = 16
        End If
        Return ErrorCode
    End Function
    Private Sub SetCoefsToColor(ByVal CoefColor As Color)
        CoefA1.BackColor = CoefColor
        CoefA2.BackColor = CoefColor
        CoefB0.BackColor = CoefColor
        CoefB1.BackColor = CoefColor
        CoefB2.BackColor = CoefColor
    End Sub
    ''' <summary>
    ''' Works on the shared Fblock and returns True when any error occurred, not on success.
    ''' </summary>
    Friend Function CalculateCoefficients() As Boolean
        Dim ErrorCode As Integer

        ErrorCode = CalculateCoefficients(Fblock)
        Return (ErrorCode <> 0)
    End Function
    ''' <summary>
    ''' Val reads the leading number in each box; empty or non-numeric text gives 0, which then
    ''' fails the Fo check for every filter type except 0.
    ''' </summary>
    Private Sub GetFilterDataFromBoxes(ByRef FilterBlock As FilterBlock_t)

        FilterBlock.Spec.Type = SelectedFilterType
        FilterBlock.Spec.Fo = Val(BoxFo.Text)
        FilterBlock.Spec.Q = Val(BoxQ.Text)
        FilterBlock.Spec.Gain = Val(GainBox.Text)
        FilterBlock.Spec.Boost = Val(BoostBox.Text)
        FilterBlock.Spec.FsIndex = SelectedFsIndex
    End Sub
    ''' <summary>
    ''' Negates A1 and A2 and divides B1 and B2 by B0, leaving B0 itself unchanged. When B0 is 0 it
    ''' is set to 1 and B1 and B2 are kept as they are, which avoids a division by zero.
    ''' </summary>
    Private Sub Convert_IIR_Coefficients(ByRef Coef As Double())

        Coef(0) = -Coef(0)
        Coef(1) = -Coef(1)

        If Coef(2) <> 0 Then
            Coef(3) = Coef(3) / Coef(2)
            Coef(4) = Coef(4) / Coef(2)
        Else
            Coef(2) = 1
        End If
    End Sub

    ''' <summary>
    ''' Filter numbers run from 1 to 22; the overloads below ignore any other number and leave the
    ''' destination unchanged.
    ''' </summary>
    Private Sub TransferFromBankToBlock(ByVal FilterNumber As Integer)
        CopyFiltersFromTo(FilterNumber, Fbank, Fblock)
    End Sub
    Private Sub TransferFromBlockToBank(ByVal FilterNumber As Integer)
        CopyFiltersFromTo(FilterNumber, Fblock, Fbank)
    End Sub
    ''' <summary>
    ''' Copies spec, scale and coefficients of one bank slot into the block; Valid is not copied, so
    ''' the caller's block keeps its own flag.
    ''' </summary>
    Private Sub CopyFiltersFromTo(ByVal FilterNumber As Integer, ByRef Source As FilterData_t, ByRef Destination As FilterBlock_t)

        If (FilterNumber > 0 And FilterNumber <= 22) Then
            FilterNumber = FilterNumber - 1
            Destination.Spec.Type = Source.Spec(FilterNumber).Type
            Destination.Spec.Fo = Source.Spec(FilterNumber).Fo
            Destination.Spec.Q = Source.Spec(FilterNumber).Q
            Destination.Spec.Boost = Source.Spec(FilterNumber).Boost
            Destination.Spec.Gain = Source.Spec(FilterNumber).Gain
            Destination.Spec.FsIndex = Source.Spec(FilterNumber).FsIndex
            Destination.Scale = Source.Scale(FilterNumber)
            For i As Integer = 0 To 4
                Destination.Coeff(i) = Source.Coeff(FilterNumber, i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reverse direction: the block overwrites bank slot FilterNumber, and the range is checked by
    ''' CheckFilterNumber instead of inline.
    ''' </summary>
    Private Sub CopyFiltersFromTo(ByVal FilterNumber As Integer, ByRef Source As FilterBlock_t, ByRef Destination As FilterData_t)

        If CheckFilterNumber(FilterNumber) Then
            FilterNumber = FilterNumber - 1
            Destination.Spec(FilterNumber).Type = Source.Spec.Type
            Destination.Spec(FilterNumber).Fo = Source.Spec.Fo
            Destination.Spec(FilterNumber).Q = Source.Spec.Q
            Destination.Spec(FilterNumber).Boost = Source.Spec.Boost
            Destination.Spec(FilterNumber).Gain = Source.Spec.Gain
            Destination.Spec(FilterNumber).FsIndex = Source.Spec.FsIndex
            Destination.Scale(FilterNumber) = Source.Scale
            For i = 0 To 4
                Destination.Coeff(FilterNumber, i) = Source.Coeff(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies every field of one bank slot to another inside Fbank. It returns False and changes
    ''' nothing if either number fails CheckFilterNumber; equal numbers copy a slot onto itself.
    ''' </summary>
    Friend Function CopyFilterToFilter(ByVal SourceFilter As Integer, ByVal DestinationFilter As Integer) As Boolean

        If CheckFilterNumber(SourceFilter) And CheckFilterNumber(DestinationFilter) Then
            SourceFilter = SourceFilter - 1
            DestinationFilter = DestinationFilter - 1
            Fbank.Spec(DestinationFilter).Type = Fbank.Spec(SourceFilter).Type
            Fbank.Spec(DestinationFilter).Fo = Fbank.Spec(SourceFilter).Fo
            Fbank.Spec(DestinationFilter).Q = Fbank.Spec(SourceFilter).Q
            Fbank.Spec(DestinationFilter).Boost = Fbank.Spec(SourceFilter).Boost
            Fbank.Spec(DestinationFilter).Gain = Fbank.Spec(SourceFilter).Gain
            Fbank.Spec(DestinationFilter).FsIndex = Fbank.Spec(SourceFilter).FsIndex
            Fbank.Scale(DestinationFilter) = Fbank.Scale(SourceFilter)
            For i = 0 To 4
                Fbank.Coeff(DestinationFilter, i) = Fbank.Coeff(SourceFilter, i)
            Next
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The design is done by IIRcalc and then rounded, so CoeffResult always holds multiples of
    ''' 2^-20.
    ''' </summary>
    Friend Sub CalcFilters(ByVal FilterParameters As Define.Filter_Spec, ByRef CoeffResult As Double())
        IIRcalc.CalculateIIR(FilterParameters, CoeffResult)
        QuantizeCoefs(CoeffResult)
    End Sub
    Private Sub QuantizeCoefs(ByRef Coeffs As Double())
        Dim i As Integer

        For i = 0 To 4
            Coeffs(i) = Quantize2_20(Coeffs(i))
        Next
    End Sub
    ''' <summary>
    ''' Rounds to the nearest multiple of 2^-20. Example: 0.3 × 2^20 = 314572.8, rounded to 314573,
    ''' back to about 0.30000019. Math.Round sends exact halves to the even integer.
    ''' </summary>
    Private Function Quantize2_20(ByVal X As Double) As Double
        Dim Y As Integer
        Dim R As Double

        X = X * 2 ^ 20
        Y = Round(X)
        R = Y / (2 ^ 20)
        Return R
    End Function
    ''' <summary>
    ''' Returns False and leaves F_Block untouched unless the selected type is 7.
    ''' </summary>
    Private Function GetCoefficientsFromBoxes(ByRef F_Block As FilterBlock_t) As Boolean
        Dim Coeff(4) As Double
        Dim ReturnResult As Boolean = False

        SetCoefsToColor(Color.White)
        ' Each box is checked on its own so that every out-of-range box turns pink, not only the
        ' first one.
        If SelectedFilterType = 7 Then
            F_Block.Valid = True
            Coeff(0) = Val(CoefA1.Text)
            If Not CheckCoeff(Coeff(0)) Then
                CoefA1.BackColor = Color.Pink
                F_Block.Valid = False
            End If
            Coeff(1) = Val(CoefA2.Text)
            If Not CheckCoeff(Coeff(1)) Then
                CoefA2.BackColor = Color.Pink
                F_Block.Valid = False
            End If
            Coeff(2) = Val(CoefB0.Text)
            If Not CheckCoeff(Coeff(2)) Then
                CoefB0.BackColor = Color.Pink
                F_Block.Valid = False
            End If
            Coeff(3) = Val(CoefB1.Text)
            If Not CheckCoeff(Coeff(3)) Then
                CoefB1.BackColor = Color.Pink
                F_Block.Valid = False
            End If
            Coeff(4) = Val(CoefB2.Text)
            If Not CheckCoeff(Coeff(4)) Then
                CoefB2.BackColor = Color.Pink
                F_Block.Valid = False
            End If
            ' Coefficients are written only when all five passed, so a partial entry never
            ' replaces the block's previous values. The spec is then marked as typed by hand with
            ' its parameters zeroed.
            If F_Block.Valid Then
                For i As Integer = 0 To 4
                    F_Block.Coeff(i) = Coeff(i)
                Next
                F_Block.Spec.Type = 7
                F_Block.Spec.Q = 0
                F_Block.Spec.Fo = 0
                F_Block.Spec.Boost = 0
                F_Block.Spec.Gain = 0
                F_Block.Spec.FsIndex = SelectedFsIndex
            End If
            ReturnResult = F_Block.Valid
        End If
        Return ReturnResult
    End Function
    ''' <summary>
    ''' Accepts types 0 to 7, Fo from 0 to Fs/2.1, Q from 0 to 80, and Boost and Gain within ±24.
    ''' The Fo limit here is looser than the Fs/2.2 used while calculating.
    ''' </summary>
    Private Function CheckFspec(ByRef Fspec As Define.Filter_Spec) As Boolean

        If Fspec.Type < 0 Or Fspec.Type >= 8 _
        Or Fspec.Fo < 0.0R Or Fspec.Fo > IIRfreq.GetSamplingFreq() / 2.1R _
        Or Fspec.Q < 0.0R Or Fspec.Q > 80.0R Or Abs(Fspec.Boost) > 24.0R Or Abs(Fspec.Gain) > 24.0R Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Magnitudes up to and including 1.999999 pass.
    ''' </summary>
    Private Function CheckCoeff(ByVal Coeff As Double) As Boolean
        If Abs(Coeff) <= 1.999999R Then
            Return True
        End If
        Return False
    End Function
    Private Function CheckCoeffs(ByVal Coeff As Double()) As Boolean

        ' A1 and A2 are always checked. B0, B1 and B2 are checked only when FORMAT_Z_STUFF is
        ' set; otherwise large B values pass.
        If Not CheckCoeff(Coeff(0)) Or Not CheckCoeff(Coeff(1)) Then Return False
        If (FDPflags And FilterDesignFlags.FORMAT_Z_STUFF) > 0 Then
            If Not CheckCoeff(Coeff(2)) Or Not CheckCoeff(Coeff(3)) Or Not CheckCoeff(Coeff(4)) Then Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns -1 when A1 or A2 is out of range. Otherwise it returns the factor applied to B0, B1
    ''' and B2 in the caller's array, or 1 when no scaling is needed.
    ''' </summary>
    Private Function ScaleCoefficients(ByVal Coeff As Double()) As Double
        Dim G As Double

        If Abs(Coeff(0)) > 1.999999R Or Abs(Coeff(1)) > 1.999999R Then Return -1
        G = Abs(Coeff(2))
        If Abs(Coeff(3)) > G Then G = Abs(Coeff(3))
        If Abs(Coeff(4)) > G Then G = Abs(Coeff(4))

        ' Example: largest |B| of 4 gives G = 3.9999960000010004 / 8 ≈ 0.4999995, which brings
        ' that coefficient to about 1.999998, just within the limit.
        If G > 1.999999R Then
            G = 3.9999960000010004R / (2.0R * G)
            Coeff(2) *= G
            Coeff(3) *= G
            Coeff(4) *= G
        Else
            G = 1.0R
        End If
        Return G
    End Function
    ''' <summary>
    ''' Scales bank filters 1 to 22 in order and stops at the first one whose A coefficients are out
    ''' of range. Filters before it stay scaled.
    ''' </summary>
    Friend Function ScaleAllCoefficients() As Boolean
        Dim Scale As Double

        For i = 1 To 22
            Scale = ScaleFilterCoefficients(i)
            If Scale < 0 Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Computes the scale a bank filter would need without changing it. It returns 0 for a bad
    ''' filter number, -1 when A1 or A2 is too large, 1 when the B values already fit, and otherwise
    ''' a factor below 1.
    ''' </summary>
    Friend Function CheckFilterCoefficients(ByVal FilterNumber As Integer) As Double
        Dim G As Double

        If CheckFilterNumber(FilterNumber) Then
            FilterNumber = FilterNumber - 1
            If Abs(Fbank.Coeff(FilterNumber, 0)) > 1.999999R Or Abs(Fbank.Coeff(FilterNumber, 1)) > 1.999999R Then Return -1
            G = Abs(Fbank.Coeff(FilterNumber, 2))
            If Abs(Fbank.Coeff(FilterNumber, 3)) > G Then G = Abs(Fbank.Coeff(FilterNumber, 3))
            If Abs(Fbank.Coeff(FilterNumber, 4)) > G Then G = Abs(Fbank.Coeff(FilterNumber, 4))

            If G > 1.999999R Then
                G = 3.9999960000010004R / (2.0R * G)
            Else
                G = 1.0R
            End If
            Return G
        End If
        Return 0.0R
    End Function
    ''' <summary>
    ''' Applies the factor from CheckFilterCoefficients to the B coefficients in Fbank. A bad number
    ''' and an A overflow both become -1, so callers only test for a negative result. The bank's
    ''' Scale entry is not updated here.
    ''' </summary>
    Friend Function ScaleFilterCoefficients(ByVal FilterNumber As Integer) As Double

        Dim G As Double = CheckFilterCoefficients(FilterNumber)
        If G > 0R Then
            If G <> 1.0R Then
                FilterNumber = FilterNumber - 1
                Fbank.Coeff(FilterNumber, 2) *= G
                Fbank.Coeff(FilterNumber, 3) *= G
                Fbank.Coeff(FilterNumber, 4) *= G
            End If
        Else
            G = -1.0R
        End If
        Return G
    End Function
    ''' <summary>
    ''' Tries the gain on a copy of the coefficients, so Fbank is not changed. It returns the scale
    ''' factor that the multiplied B values would need, or 0 for a bad filter number.
    ''' </summary>
    Friend Function FilterGainAdjust_Check(ByVal FilterNumber As Integer, ByVal Gain As Double) As Double
        Dim G As Double
        Dim Coeff(4) As Double

        If CheckFilterNumber(FilterNumber) Then
            For i = 0 To 4
                Coeff(i) = Fbank.Coeff(FilterNumber - 1, i)
            Next
            Coeff(2) *= Gain
            Coeff(3) *= Gain
            Coeff(4) *= Gain
            G = Coeff(2)
            ' The largest signed B value decides G here, unlike CheckFilterCoefficients, which
            ' compares magnitudes.
            If Coeff(3) > G Then G = Coeff(3)
            If Coeff(4) > G Then G = Coeff(4)

            If G > 1.999999R Then
                G = 3.9999960000010004R / (2.0R * G)
            Else
                G = 1.0R
            End If
        Else
            G = 0R
        End If
        Return G
    End Function
    ''' <summary>
    ''' Multiplies the bank's B coefficients by Gain in place, then reports through
    ''' CheckFilterCoefficients the factor still needed (1, below 1, or -1). That factor is not
    ''' applied here.
    ''' </summary>
    Friend Function FilterGain_Adjust(ByVal FilterNumber As Integer, ByVal Gain As Double) As Double

        If CheckFilterNumber(FilterNumber) Then
            Fbank.Coeff(FilterNumber - 1, 2) *= Gain
            Fbank.Coeff(FilterNumber - 1, 3) *= Gain
            Fbank.Coeff(FilterNumber - 1, 4) *= Gain
            Return CheckFilterCoefficients(FilterNumber)
        End If
        Return 0R
    End Function

#End Region

#Region "Flat filter"
    ''' <summary>
    ''' Resets all 22 slots of the given bank to flat.
    ''' </summary>
    Friend Sub FlatAllFilters(ByRef F_bank As FilterData_t)
        For i As Integer = 1 To 22
            FlatFilter(i, F_bank)
        Next
    End Sub
    ''' <summary>
    ''' A1 = A2 = 0, B0 = 1 and B1 = B2 = 0 make the output equal to the input. The spec becomes
    ''' type 0 at the current sampling rate index, and the Scale entry is left as it was.
    ''' </summary>
    Friend Sub FlatFilter(ByVal FilterNumber As Integer, ByRef F_Bank As FilterData_t)

        If CheckFilterNumber(FilterNumber) Then
            FilterNumber = FilterNumber - 1
            F_Bank.Coeff(FilterNumber, 0) = 0.0!
            F_Bank.Coeff(FilterNumber, 1) = 0.0!
            F_Bank.Coeff(FilterNumber, 2) = 1.0!
            F_Bank.Coeff(FilterNumber, 3) = 0.0!
            F_Bank.Coeff(FilterNumber, 4) = 0.0!
            F_Bank.Spec(FilterNumber).Type = 0
            F_Bank.Spec(FilterNumber).Fo = 0.0
            F_Bank.Spec(FilterNumber).Q = 0.0
            F_Bank.Spec(FilterNumber).Boost = 0.0
            F_Bank.Spec(FilterNumber).Gain = 0.0
            F_Bank.Spec(FilterNumber).FsIndex = SelectedFsIndex
        End If
    End Sub
    Friend Sub FlatFilter(ByVal FilterNumber As Integer)
        FlatFilter(FilterNumber, Fbank)
    End Sub
    Friend Sub FlatAllFilters()
        FlatAllFilters(Fbank)
    End Sub
#End Region

#Region "Spec"
    ''' <summary>
    ''' Encodes X × Scaling as 22-bit two's complement. Example: -0.5 × 2^20 = -524288, masked to
    ''' &amp;H380000, gives " 56,0,0" with a "," separator. Str puts a leading space before a
    ''' non-negative value.
    ''' </summary>
    Private Function To3Bytes(ByVal X As Double, ByVal Scaling As Double, ByVal Separator As String) As String
        Dim Y As Integer

        ' The ±2 range check applies only when Scaling is not 1; with a scaling of 1 any value is
        ' masked to 22 bits.
        If Scaling <> 1.0R Then
            If Abs(X) >= 2.0R Then Return "Error"
        End If
        Y = CInt(X * Scaling) And &H3FFFFF
        If Separator.Length > 0 Then
            Return Str((Y >> 16) And &HFF) & Separator & ((Y >> 8) And &HFF) & Separator & (Y And &HFF)
        Else
            Return Str(Y)
        End If
    End Function
    ''' <summary>
    ''' Example: 0.5 gives &amp;H80000, padded to "080000", and with "-" becomes "08-00-00". -0.25
    ''' gives -262144, masked to &amp;H3C0000, so the result is "3C0000".
    ''' </summary>
    Friend Function To6Hex(ByVal X As Double, ByVal Separator As String) As String
        Dim Y As Integer
        Dim Result As String

        Y = CInt(X * 2 ^ 20) And &H3FFFFF
        Result = Hex(Y)
        While Result.Length < 6
            Result = "0" & Result
        End While
        If Separator.Length > 0 Then
            Result = Mid(Result, 1, 2) & Separator & Mid(Result, 3, 2) & Separator & Mid(Result, 5, 2)
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Same padding and splitting as To6Hex, but X is converted as a whole number with no 2^20
    ''' factor and no 22-bit mask.
    ''' </summary>
    Friend Function To6HexNoScaling(ByVal X As Double, ByVal Separator As String) As String
        Dim Result As String

        Result = Hex(X)
        While Result.Length < 6
            Result = "0" & Result
        End While
        If Separator.Length > 0 Then
            Result = Mid(Result, 1, 2) & Separator & Mid(Result, 3, 2) & Separator & Mid(Result, 5, 2)
        End If
        Return Result
    End Function
#End Region

#Region "DSP Parameters"
    Private Sub InitDSPParameters()
        InitDSP(D_S_P)
    End Sub
    ''' <summary>
    ''' Order matters: parameters first, then the bank is flattened, then the GUI is refreshed so it
    ''' shows the reset values.
    ''' </summary>
    Private Sub ResetDSP()
        InitDSPParameters()
        FlatAllFilters()
        RefreshGUI()
    End Sub
    ''' <summary>
    ''' Only type 7 lets the user edit the coefficient boxes (white). Calculated types show them
    ''' read-only in light yellow.
    ''' </summary>
    Private Sub SetCoefBoxes(ByVal Filter_Type As Integer)
        If Filter_Type = 7 Then
            CoefA1.ReadOnly = False
            CoefA2.ReadOnly = False
            CoefB0.ReadOnly = False
            CoefB1.ReadOnly = False
            CoefB2.ReadOnly = False
            SetCoefsToColor(Color.White)
        Else
            CoefA1.ReadOnly = True
            CoefA2.ReadOnly = True
            CoefB0.ReadOnly = True
            CoefB1.ReadOnly = True
            CoefB2.ReadOnly = True
            SetCoefsToColor(Color.LightYellow)
        End If
    End Sub
    ''' <summary>
    ''' Writes indices 0 to 18, so the array must hold at least 19 entries.
    ''' </summary>
    Friend Shared Sub InitVarious(ByRef VariousArray As Double())
        VariousArray(0) = 120 'Threshold  
        VariousArray(1) = 1 'Expander Ratio
        VariousArray(2) = 0 'Gate Ratio 
        VariousArray(3) = 120 'Compressor Threshold
        VariousArray(4) = 1   'Compressor ratio
        VariousArray(5) = 3   'Compressor attack 
        VariousArray(6) = 0   'Compressor release
        VariousArray(7) = 0   ' Limiter attack
        VariousArray(8) = 0   'Limiter release
        VariousArray(9) = 0   'RMS low pass cutoff frequency
        VariousArray(10) = 0 'BBE
        VariousArray(11) = 0 'Volume Main
        VariousArray(12) = 0 'Volume Sub
        VariousArray(13) = 0.5 'Mixer
        VariousArray(14) = 0.5 'Mixer 2
        VariousArray(15) = 0 'Compressor Make up gain  
        VariousArray(16) = 0 'Limiter Make up gain
        VariousArray(17) = 4597000   'Subwoofer high pass cutoff frequency
        VariousArray(18) = 4597000   'Subwoofer Mono high pass cutoff frequency
    End Sub
    ''' <summary>
    ''' Sets every entry to 1; an empty array is left as it is.
    ''' </summary>
    Friend Shared Sub InitLUT(ByRef LUT As Double())
        For i As Integer = 0 To LUT.Length - 1
            LUT(i) = 1.0!
        Next
    End Sub
    Friend Shared Sub InitLUTs(ByRef MainLUT As Double(), ByRef SubLUT As Double())
        InitLUT(MainLUT)
        InitLUT(SubLUT)
    End Sub
    Friend Shared Sub InitVolumes(ByRef Vols As Double())
        For i As Integer = 0 To Vols.Length - 1
            Vols(i) = 1
        Next
    End Sub
    Friend Shared Sub InitDSP(ByRef DSP_Parameters As DSP_t)
        InitVarious(DSP_Parameters.Various)
        InitLUTs(DSP_Parameters.MainLUT, DSP_Parameters.SubLUT)
        InitVolumes(DSP_Parameters.Volumes)
    End Sub
#End Region

#Region "Misc"
    ''' <summary>
    ''' Reads from DSPSIM.DSPform.Fbank, not from this instance's bank. It returns False for a bad
    ''' filter number and leaves Coeff unchanged in that case.
    ''' </summary>
    Friend Function GetFilterCoeffs(ByVal FilterNumber As Integer, ByRef Coeff As Double()) As Boolean
        Dim ReturnResult As Boolean

        ReturnResult = CheckFilterNumber(FilterNumber)
        If ReturnResult Then
            FilterNumber = FilterNumber - 1
            If Coeff.Length >= 4 Then
                For i As Integer = 0 To 4
                    Coeff(i) = DSPSIM.DSPform.Fbank.Coeff(FilterNumber, i)
                Next
                ReturnResult = True
            Else
                SetFlatCoeff(Coeff)
                ReturnResult = False
            End If
        End If
        Return ReturnResult
    End Function

    ''' <summary>
    ''' Writes the flat filter's five values, the same ones FlatFilter stores in the bank.
    ''' </summary>
    Friend Sub SetFlatCoeff(ByRef AB As Double())
        For i As Integer = 0 To 4
            AB(i) = 0.0R
        Next
        AB(2) = 1.0R
    End Sub
    ''' <summary>
    ''' Only row 2 is cleared across all columns, so Farray needs at least three rows.
    ''' </summary>
    Private Sub ZeroArrayFreq(ByRef Farray As Double(,)) 'f(2)= Linear f(1) = Log 10 
        For i As Integer = 0 To Farray.GetLength(1) - 1
            Farray(2, i) = 0.0R
        Next
    End Sub
    ''' <summary>
    ''' When FreqResponseScaling is set, it returns a new array with the B coefficients multiplied
    ''' by Scale, so the stored block is unchanged. Example: B0 1.5 with Scale 0.5 plots as 0.75.
    ''' Otherwise the same array object is returned.
    ''' </summary>
    Private Function AdjustCoeffs(ByVal Array1 As Double(), ByVal Scale As Double) As Array

        If FreqResponseScaling Then 'adjust coeffs to actual scale so that freq response curve shows it.
            Dim Array2(Array1.Length - 1) As Double
            Array2(0) = Array1(0)
            Array2(1) = Array1(1)
            Array2(2) = Array1(2) * Scale
            Array2(3) = Array1(3) * Scale
            Array2(4) = Array1(4) * Scale
            Return Array2
        Else
            Return Array1
        End If
    End Function
    ''' <summary>
    ''' Row 2 holds the frequencies. EndIndex is clipped to the last column, and arrays with fewer
    ''' than three rows give False.
    ''' </summary>
    Friend Function CheckFreq(ByRef Farray As Double(,), ByVal EndIndex As Integer) As Boolean
        Dim FreqOK As Boolean = False

        If EndIndex > Farray.GetLength(1) - 1 Then EndIndex = Farray.GetLength(1) - 1
        If Farray.GetLength(0) > 2 Then
            For n As Integer = 1 To EndIndex
                ' Scanning stops at the first pair that does not increase. The result is True if
                ' at least one increasing pair came before it, so a failing first pair gives
                ' False.
                If Farray(2, n - 1) >= Farray(2, n) Then
                    Exit For
                End If
                FreqOK = True 'Ok
            Next n
        End If
        Return FreqOK
    End Function
    Friend Function CheckFreq(ByRef Farray As Double(,)) As Boolean
        Return CheckFreq(Farray, Farray.GetLength(1) - 1)
    End Function
    ''' <summary>
    ''' Uses the bank's own coefficients and scales.
    ''' </summary>
    Friend Function FreqResOfPath(ByRef FrqResult As Double(,), ByVal Path As Integer) As Boolean

        FreqResOfPath = FreqResOfPath(Fbank.Coeff, Fbank.Scale, FrqResult, Path)
    End Function
    ''' <summary>
    ''' A Path of 0 or more selects a plot: 0 is the filter being edited, 1 to 10 are groups of bank
    ''' filters, and any other value gives False. A negative Path plots only bank filter |Path|,
    ''' unscaled.
    ''' </summary>
    Friend Function FreqResOfPath(ByRef FilterCoeff As Double(,), ByRef Scale As Double(), ByRef FrqResult As Double(,), ByVal Path As Integer) As Boolean
        Dim ErrCode As Integer = 0
        Dim AllFilters As New Silo_t(22)

        ' An invalid frequency axis is zeroed first, so the response routines start from a cleared
        ' axis.
        If Not CheckFreq(FrqResult) Then ZeroArrayFreq(FrqResult)
        If Path >= 0 Then
            AllFilters.Clear()
            Select Case Path
                Case 0
                    ' Path 0 always uses Fblock, whatever coefficient array was passed in, with
                    ' its scale applied only when FreqResponseScaling is set.
                    ErrCode = IIRfreq.FreqResponse(AdjustCoeffs(Fblock.Coeff, Fblock.Scale), FrqResult)
                Case 9
                    ' Each group is handed to CollectFilters as a first and last filter number,
                    ' then evaluated together with the matching scales.
                    CollectFilters(1, 5, AllFilters)
                    ErrCode = CalcFresponse(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 10
                    CollectFilters(8, 12, AllFilters)
                    ErrCode = CalcFresponse(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 1 'Main left 
                    CollectFilters(1, 7, AllFilters)
                    ErrCode = CalcFresponse(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 2
                    CollectFilters(8, 14, AllFilters)
                    ErrCode = CalcFresponse(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 3
                    CollectFilters(15, 16, AllFilters)
                    ErrCode = CalcFresponse(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 4
                    CollectFilters(17, 18, AllFilters)
                    ErrCode = CalcFresponse(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 5
                    CollectFilters(19, 21, AllFilters)
                    ErrCode = CalcFresponse(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 6 'Left 
                    ErrCode = LeftPathFreq(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 7
                    ErrCode = RightPathFreq(FilterCoeff, Scale, AllFilters, FrqResult)
                Case 8
                    ' FDPflags bit 4 switches path 8 between SubOutput and SubPathFreq.
                    If (FDPflags And 4UI) <> 0 Then
                        ErrCode = SubOutput(FilterCoeff, Scale, AllFilters, FrqResult)
                    Else
                        ErrCode = SubPathFreq(FilterCoeff, Scale, AllFilters, FrqResult)
                    End If
                Case Else
                    ErrCode = 0
            End Select
            If ErrCode > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            ' The result defaults to False, so an out-of-range filter number or a failed response
            ' returns False.
            FreqResOfPath = False
            Path = Abs(Path)
            If Path > 0 And Path <= 22 Then
                Dim AB(4) As Double

                GetCoefficients(Path, FilterCoeff, AB)
                If IIRfreq.FreqResponse(AB, FrqResult) > 0 Then Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' FilterNumber 0 plots the filter being edited; 1 to 22 plot bank filters. With FDPflags
    ''' bit 256 set and a valid axis, the new response is multiplied onto the combined response
    ''' P_array, or without one onto the response already in FrqResult, copied before it is
    ''' overwritten.
    ''' </summary>
    Friend Function FreqResponseOfFilter(ByVal FilterNumber As Integer, ByVal FrqResult As Double(,)) As Integer
        Dim AB(4) As Double
        Dim ErrCode As Integer
        Dim SigArrayTmp As Double(,) = Nothing

        ' With an invalid axis the whole array is cleared and nothing is saved for multiplying.
        If Not CheckFreq(FrqResult) Then
            Array.Clear(FrqResult, 0, FrqResult.Length)
        ElseIf (FDPflags And 256UI) <> 0 Then
            ' Three rows like FrqResult. The combined response P_array is copied when it exists,
            ' otherwise the current FrqResult is copied before it is overwritten.
            ReDim SigArrayTmp(2, FrqResult.GetLength(1) - 1)
            SIG.CopyArray(If(P_array, FrqResult), SigArrayTmp)
        End If

        If FilterNumber = 0 Then 'Overall
            IIRfreq.SetFreqForAudio(7)
            ErrCode = IIRfreq.FreqResponse(Fblock.Coeff, FrqResult)
        ElseIf CheckFilterNumber(FilterNumber) Then
            GetCoefficients(FilterNumber, Fbank.Coeff, AB)
            IIRfreq.SetFreqForAudio(7)
            ErrCode = IIRfreq.FreqResponse(AB, FrqResult)
        Else
            ErrCode = 0
        End If
        ' Multiplying happens only after a successful response. SetClearFreqFlag(False) is then
        ' called, keeping the combined curve rather than a fresh one.
        If (ErrCode > 0) And (FDPflags And 256UI) <> 0 Then
            SIG.MultArrays(FrqResult, SigArrayTmp)
            SetClearFreqFlag(False)
        End If
        Return ErrCode
    End Function
    ''' <summary>
    ''' Copies the filter numbers into a Silo_t of the same length and evaluates them together over
    ''' the bank's coefficients and scales. The error code from CalcFresponse is returned as it is.
    ''' </summary>
    Friend Function FreqResponseOfFilters(ByRef Filters As Integer(), ByRef FrqResult As Double(,)) As Integer
        Dim AllBank As New Silo_t(Filters.Length)
        Dim ErrCode As Integer

        For i As Integer = 0 To Filters.Length - 1
            AllBank.Silo(i) = Filters(i)
        Next
        ErrCode = CalcFresponse(Fbank.Coeff, Fbank.Scale, AllBank, FrqResult)
        Return ErrCode
    End Function
#End Region

End Class
