' Sends filter coefficients, volumes and mixer gains from the form's state to the DSP, and
' provides flat pass-through presets for the EQ and crossover paths, a debug array dump, an FFT
' wrapper, and the structures and enumerations that hold DSP data. The higher-level senders work
' through OutputFilterCoefficients or Send_Filter. OutputFilterCoefficients checks the 1-based
' filter number with DSPSIM, writes five coefficients to consecutive DSP addresses, then sets a
' bit in R1 so the DSP maps them. The RMC EQ senders mute the output around their writes. The
' button handlers share the EnableEvents flag as a gate. Volumes are scaled by the
' DSPSIM.RMCparameters balance values before they are written.
Partial Friend Class FilterDesign_c
    Inherits System.Windows.Forms.Form

    'Main Components

#Region "---------- Filter Settings ----------"

    'Is the filter number in the legal range?
    'For troubleshooting for now we will allow the user to access the internal coefficients
    Friend Sub OutputFilterCoefficients(ByVal FilterNumber As Integer, ByRef FilterCoeff() As Double)
        ' A filter number rejected by DSPSIM.CheckFilterNumber makes the whole call do nothing,
        ' and R1 is not written either.
        If DSPSIM.CheckFilterNumber(FilterNumber) = True Then
            FilterNumber -= 1        'display numbering starts with 1 while SSM2 numbering starts with zero
            ' Each filter occupies five consecutive addresses. For example, filter 3 becomes 2 and
            ' gets base 10, so its coefficients land at addresses 10 to 14.
            Dim BaseAddress As UInt16 = FilterNumber * 5
            'Send all the coefficients
            Dim K As UInt16 = 0
            ' Five writes, each preceded by a 1 ms sleep, so one filter takes at least about 5 ms
            ' before the R1 map command is issued.
            While (K < 5)
                System.Threading.Thread.Sleep(1)
                ' Define.ABindexing translates address slot K into an index in FilterCoeff, so the
                ' array order of the caller need not match the DSP address order.
                OutputParameterToAddress(FilterCoeff(Define.ABindexing(K)), BaseAddress + K)
                K += 1
            End While

            'Tell the DSP to map the new filter coefficients
            OutR1(SPIR1 Or 512US)
        End If
    End Sub

    ''' <summary>
    ''' Only index 2 is nonzero and holds unity gain. This is the same default pattern that
    ''' FilterData_t and FilterBlock_t use.
    ''' </summary>
    Friend Sub SendFlatFilter(ByVal FilterNumber As Integer)
        Const Gain As Double = 1.0
        Dim FilterCoeff() As Double = {0.0, 0.0, Gain, 0.0, 0.0}
        OutputFilterCoefficients(FilterNumber, FilterCoeff)
    End Sub

    Friend Sub SendFlatFilterWithGain(ByVal FilterNumber As Integer, ByVal Gain As Double, ByVal LinDB As Boolean)
        ' With LinDB True, Gain is taken in dB and converted to linear. For example, 6 dB gives
        ' 10^0.3, about 1.995.
        If LinDB Then Gain = 10 ^ (Gain / 20.0)
        ' The magnitude is kept below 2 and the sign is preserved. For example, 2.0 becomes
        ' 1.999999 and -3 becomes -1.999999; a 6.03 dB request also lands on the limit.
        If Math.Abs(Gain) > 1.999999 Then
            Gain = 1.999999 * Math.Sign(Gain)
        End If
        Dim FilterCoeff() As Double = {0.0, 0.0, Gain, 0.0, 0.0}
        OutputFilterCoefficients(FilterNumber, FilterCoeff)
    End Sub

    Friend Sub Send_RMC_EQ_Flat() 'Send data to filters coefficients RAM
        Const Gain As Double = 1.0
        Dim FilterCoeff() As Double = {0.0, 0.0, Gain, 0.0, 0.0}
        ' Muting first, waiting 20 ms, and waiting 250 ms after the writes keeps the coefficient
        ' changes from being heard while the filters are rewritten.
        MuteOnOff(True) 'Mute
        System.Threading.Thread.Sleep(20)
        'EQ
        For I As Integer = 1 To 5
            OutputFilterCoefficients(I, FilterCoeff)
            OutputFilterCoefficients(I + 7, FilterCoeff)
        Next
        System.Threading.Thread.Sleep(250)
        MuteOnOff(False) 'Un-mute
    End Sub

    Friend Sub Send_RMC_EQ() 'Send data to filters coefficients RAM

        'Calculate Filters portion of parameters
        MuteOnOff(True) 'Mute
        System.Threading.Thread.Sleep(20)
        'EQ
        For I As Integer = 1 To 5
            ' Same filter numbers as Send_RMC_EQ_Flat, but Send_Filter sends each filter's stored
            ' design instead of a flat one.
            Send_Filter(I)
            Send_Filter(I + 7)
        Next
        System.Threading.Thread.Sleep(250)
        MuteOnOff(False) 'Un-mute
    End Sub
    Private Sub DSP_Reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DSP_Reset.Click
        ' Clearing EnableEvents for the duration of the reset makes the other handlers in this
        ' class ignore clicks until the flag is set back to True.
        If EnableEvents = False Then Exit Sub
        EnableEvents = False
        Dim ButtonText As String
        Dim ButtonColor As Color = Color.LightGreen
        ButtonText = "Reseting"
        DSPSIM.DSPform.WorkButton(sender, ButtonColor, ButtonText)
        MyTC.Reset_DSP_And_Panels()
        DSPSIM.DSPform.WorkButton(sender, ButtonColor, ButtonText)
        MessageBoard.Text = "DSP device is reset"
        EnableEvents = True
    End Sub
    Private Sub SendRMC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendRMC.Click
        If EnableEvents = False Then Exit Sub
        ' Unlike the reset handler, this one leaves EnableEvents set while it sends.
        Send_RMC_EQ()
        MessageBoard.Text = "RMC Filters sent to DSP"

    End Sub
    Private Sub SendFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendFilter.Click
        If EnableEvents = False Then Exit Sub
        ' SelectedFilterNumber is passed in display numbering, starting at 1.
        Send_Filter(SelectedFilterNumber)
        MessageBoard.Text = "Filter " & CStr(SelectedFilterNumber) & " sent to DSP"
    End Sub

    Private Sub SendAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendAll.Click
        If EnableEvents = False Then Exit Sub
        Send_All_Parameters()
        MessageBoard.Text = "All Filters, Gains and Volumes sent to DSP"
    End Sub

    Private Sub Send_All_Filters()
        ' Numbers 1 to 22 cover KEY values LEQ1 (1) through SXO3 (21), plus 22, which is RMS in
        ' the KEY enumeration.
        For I As Integer = 1 To 22
            Send_Filter(I)
        Next I
    End Sub

    Friend Sub Send_All_Parameters()
        Send_All_Filters()
        ' Entries 13 and 14 of D_S_P.Various are passed as the two mixer gains.
        Send_Mixer_Gains(D_S_P.Various(13), D_S_P.Various(14))
        Send_Volumes()
    End Sub
    Friend Sub Send_Volumes()
        SendVolume(0) 'Left
        SendVolume(1) 'Right
        SendVolume(2) 'Subwoofer
    End Sub

    Friend Sub SendVolume(ByVal VolumeChannel As Integer)
        ' The stored level is read from DSPSIM.DSPform's D_S_P.Volumes, not from this instance's
        ' own fields.
        SendVolume(VolumeChannel, DSPSIM.DSPform.D_S_P.Volumes(VolumeChannel))
    End Sub
    Friend Sub SendVolume(ByVal VolumeChannel As Integer, ByVal Level As Double)
        ' The balance is in dB and multiplies the level. For example, Balance_Left = -6 scales the
        ' level by about 0.501.
        If VolumeChannel = 0 Then
            Level = Level * 10 ^ (DSPSIM.RMCparameters.Balance_Left / 20)
        ElseIf VolumeChannel = 1 Then
            Level = Level * 10 ^ (DSPSIM.RMCparameters.Balance_Right / 20)
        ElseIf VolumeChannel = 2 Then
            Level = Level * 10 ^ (DSPSIM.RMCparameters.Balance_Sub / 20)
        Else
            ' Channels other than 0, 1 and 2 are ignored and nothing is written.
            Exit Sub
        End If
        ' The result is clamped to 0 through 1.999999, so unlike SendFlatFilterWithGain, negative
        ' levels become 0 rather than keeping their sign.
        If Level < 0 Then Level = 0
        If Level > 1.999999 Then Level = 1.999999      'Overflow protect
        ' Channels 0, 1 and 2 map to addresses 258, 259 and 260.
        DSPSIM.DSPform.OutputParameterToAddress(Level, VolumeChannel + 258)
    End Sub

#End Region

#Region "---------- Write / Read ----------"

    Friend Sub SendFlatLeftEQPath()
        ' Writes flat filters to numbers 1 to 7, which are LEQ1 to LEQ7 by the KEY values.
        Dim FilterCoeff() As Double = {0.0, 0.0, 1.0, 0.0, 0.0}

        For I As Integer = 1 To 7
            OutputFilterCoefficients(I, FilterCoeff)
        Next
    End Sub

    Friend Sub SendFlatRightEQPath()
        Dim FilterCoeff() As Double = {0.0, 0.0, 1.0, 0.0, 0.0}

        ' KEY.REQ1 to KEY.REQ7 are 8 to 14, the right-side counterpart of SendFlatLeftEQPath.
        For I As Integer = KEY.REQ1 To KEY.REQ7
            OutputFilterCoefficients(I, FilterCoeff)
        Next
    End Sub

    Friend Sub SendFlatEQPath()
        SendFlatLeftEQPath()
        SendFlatRightEQPath()
    End Sub

    Friend Sub SendEQFilters()
        ' Only EQ6 (low) and EQ7 (high) of each side are sent here; EQ1 to EQ5 are sent by
        ' Send_RMC_EQ.
        SendLowEQFilters()
        SendHighEQFilters()
    End Sub

    Friend Sub SendLowEQFilters()
        Send_Filter(KEY.LEQ6)
        Send_Filter(KEY.REQ6)
    End Sub

    Friend Sub SendHighEQFilters()
        Send_Filter(KEY.LEQ7)
        Send_Filter(KEY.REQ7)
    End Sub

    Friend Sub SendLeftXovers()
        Send_Filter(KEY.LXO1)
        Send_Filter(KEY.LXO2)
    End Sub

    Friend Sub SendRightXovers()
        Send_Filter(KEY.RXO1)
        Send_Filter(KEY.RXO2)
    End Sub

    Friend Sub SendLeftRightXovers()
        SendLeftXovers()
        SendRightXovers()
    End Sub

    Friend Sub SendFlatAllXovers()
        SendFlatLeftXover()
        SendFlatRightXover()
        SendFlatSubXover()
    End Sub

    Friend Sub SendFlatLeftRightXovers()
        SendFlatLeftXover()
        SendFlatRightXover()
    End Sub
    Friend Sub SendFlatLeftXover()
        ' A linear gain of 2.0 is clamped to 1.999999 inside SendFlatFilterWithGain, and the
        ' second crossover stage stays at unity.
        SendFlatFilterWithGain(KEY.LXO1, 2.0, False)
        SendFlatFilter(KEY.LXO2)
    End Sub

    Friend Sub SendFlatRightXover()
        SendFlatFilterWithGain(KEY.RXO1, 2.0, False)
        SendFlatFilter(KEY.RXO2)
    End Sub

    Friend Sub SendFlatSubXover()
        ' The sub path has three unity stages and, unlike the left and right paths, no raised-gain
        ' stage.
        SendFlatFilter(KEY.SXO1)
        SendFlatFilter(KEY.SXO2)
        SendFlatFilter(KEY.SXO3)
    End Sub

#Region "---------- Ready to debug on your Visual Studio ----------"

    ' RWD code for debug, part 2 of 3:

    ' Dump array on screen, just for debug
    Public Shared Sub Debug_DisplayArray(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal I_Start As Integer, ByVal I_End As Integer, ByVal Legend As String, ByVal DumpDataName As String)
        ' Nothing is printed or exported unless Debug_Flag is True.
        If Debug_Flag = True Then
            Dim I As Integer
            Dim J As Integer
            Console.WriteLine("===========================================")
            Console.WriteLine(Legend)
            Console.WriteLine("Name=" & Array1.Name)
            Console.WriteLine("Type=" & SIG.GetArrayTypeName(Array1.Type))
            Console.WriteLine("Size=" & Array1.Signal.GetLength(1))
            Console.WriteLine("Fbin=" & CStr(Array1.Fbin))
            ' Highest frequency is Fbin × (Samples - 1). For example, Fbin 10 with 101 samples
            ' gives 1000.
            Console.WriteLine("Samples=" & CStr(Array1.Samples) & ". Max Freq=" & CStr(Array1.Fbin * (Array1.Samples - 1)))
            Console.WriteLine("Fs=" & CStr(Array1.Fs))
            Console.WriteLine("Flags=" & Hex(Array1.Flags))
            Console.WriteLine("Scale=" & CStr(Array1.Scale))
            ' The range is clamped into 0 to length - 1 and swapped if reversed. For example, with
            ' length 100, a range of 150 to -5 becomes 99 to 0 and then 0 to 99.
            If I_Start < 0 Then I_Start = 0
            If I_End < 0 Then I_End = 0
            If I_Start > Array1.Signal.GetLength(1) - 1 Then I_Start = Array1.Signal.GetLength(1) - 1
            If I_End > Array1.Signal.GetLength(1) - 1 Then I_End = Array1.Signal.GetLength(1) - 1
            If I_Start > I_End Then
                J = I_Start
                I_Start = I_End
                I_End = J
            End If
            For I = I_Start To I_End
                Console.WriteLine("R=" & Array1.Signal(0, I) & ". I=" & Array1.Signal(1, I) & ". F=" & Array1.Signal(2, I))
            Next
            'Write the array inside the Wave to a file
            If DumpDataName.Length > 0 Then
                ' The file name is appended directly to Wav.WorkDirectory; an empty DumpDataName
                ' skips the export.
                Wav.ExportArray(Array1, Wav.WorkDirectory & DumpDataName, False)
            End If
            Console.WriteLine("===========================================")
        End If
    End Sub

    ' Wrapper for FFT of an array
    ' _ToFFT is the input, use or Imaginary Array as input, so _ToFFT gets allocated with 2 channels. First channel is Real, second is Imaginary.
    ' _FFT is the double sided spectrum output
    ' _SemiFFT is the single sided spectrum output. Array is allocated and calculated.
    Public Sub SafeFFT_Routine(ByRef _ToFFT As CM_SIGNAL_MATHS_1.SignalArray_t, _
         ByRef _FFT As CM_SIGNAL_MATHS_1.SignalArray_t, _
         ByRef _SemiFFT As CM_SIGNAL_MATHS_1.SignalArray_t, _
         ByVal FSdivNS As Double, _
         ByVal Name As String)
        Dim NS_Is_Odd As Boolean = True
        Dim NS As Integer
        Dim ChangeOfName As Boolean = False
        Dim OrgNS As Integer
        ' Fs / Samples is scaled by 1000 and rounded into a UInt32. For example, Fs 48000 with
        ' 4800 samples gives 10 Hz, stored as 10000.
        Dim NewFbin As UInt32 = (_ToFFT.Fs / _ToFFT.Samples) * 1000
        ' Fbin is msec aacuracy, so the FSdivNS has to be kHz accuracy round number, as much as possible. Same for Fs of course (in Hz).
        If _ToFFT.Fbin <> NewFbin Then
            ChangeOfName = True
            ' Taken when the stored Fbin is larger than the recomputed value. _ToFFT.Samples is
            ' set to OrgNS around the transform, with CopyArrayToArray calls on _ToFFT before and
            ' after it.
            If (_ToFFT.Fbin) > NewFbin Then
                NS = _ToFFT.Samples
                OrgNS = CInt(_ToFFT.Fs / _ToFFT.Fbin / 1000)
                SIG.CopyArrayToArray(_ToFFT, 0, OrgNS - 1, _ToFFT, NS, 0)
                _ToFFT.Samples = OrgNS
                NS = _ToFFT.Samples
                CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_FFT, 0, NS - 1, 0, -1, _ToFFT.Fs, NS, "x", _ToFFT.Flags, _ToFFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Tcomplex)
                _FFT.Samples = NS
                _FFT.Fbin = _ToFFT.Fs / NS
                ' We have allocated an array for the single sided spectrum, as the number of samples is known, bin size is known.
                CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_SemiFFT, 0, NS \ 2 - 1, 0, -1, _ToFFT.Fs, (_ToFFT.Fs \ 2) \ (_ToFFT.Fbin), String.Concat(_FFT.Name, FSR1), _FFT.Flags Or CM_SIGNAL_MATHS_1.ManifestConstants.arf_Semi, _FFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Treal)
                SIG.FFT_T(_ToFFT, CM_SIGNAL_MATHS_1.DMAX, _FFT, CM_SIGNAL_MATHS_1.AliasDirection_t.MinusToPlus)
                SIG.CopyArrayToArray(_ToFFT, 0, OrgNS - 1, _ToFFT, 0, NS)
                _ToFFT.Samples = OrgNS
            Else
                NS = _ToFFT.Samples
                ' _ToFFT is reallocated as complex with Fs \ NewFbin samples and the AC and Clear
                ' flags, and the FFT arrays are then sized from its new Samples.
                CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_ToFFT, 0, (_ToFFT.Fs / NewFbin) - 1, 0, -1, _ToFFT.Fs, _ToFFT.Fs \ NewFbin, "x1", CM_SIGNAL_MATHS_1.ManifestConstants.arf_AC Or CM_SIGNAL_MATHS_1.ManifestConstants.arf_Clear, _ToFFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Tcomplex)
                NS = _ToFFT.Samples
                CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_FFT, 0, NS - 1, 0, -1, _ToFFT.Fs, NS, "x", _ToFFT.Flags, _ToFFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Tcomplex)
                _FFT.Samples = NS
                _FFT.Fbin = _ToFFT.Fs / NS
                ' We have allocated an array for the single sided spectrum, as the number of samples is known, bin size is known.
                CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_SemiFFT, 0, NS \ 2 - 1, 0, -1, _ToFFT.Fs, (_ToFFT.Fs \ 2) \ (_ToFFT.Fbin), String.Concat(_FFT.Name, FSR1), _FFT.Flags Or CM_SIGNAL_MATHS_1.ManifestConstants.arf_Semi, _FFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Treal)
                SIG.FFT_T(_ToFFT, CM_SIGNAL_MATHS_1.DMAX, _FFT, CM_SIGNAL_MATHS_1.AliasDirection_t.MinusToPlus)
                SIG.CopyArrayToArray(_ToFFT, 0, NS - 1, _ToFFT, 0, _ToFFT.Samples)
            End If
        Else
            ' An odd sample count is rounded up to even. For example, 1000 samples gives NS 999
            ' and 1000 entries, while 1001 gives NS 1001 and 1002 entries.
            NS = _ToFFT.Samples - 1 + (_ToFFT.Samples Mod 2)
            CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_ToFFT, 0, NS, 0, -1, _ToFFT.Fs, NS + 1, "x", _ToFFT.Flags, _ToFFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Tcomplex)
            CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_FFT, 0, NS, 0, -1, _FFT.Fs, NS + 1, "x", _FFT.Flags, _FFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Tcomplex)
            ' We have allocated an array for the single sided spectrum, as the number of samples is known, bin size is known.
            CM_SIGNAL_MATHS_1.ArrayMaths.AllocateArray(_SemiFFT, 0, (NS + 1) \ 2 - 1, 0, -1, _ToFFT.Fs, (_ToFFT.Fs \ 2) \ (_ToFFT.Fbin), String.Concat(_FFT.Name, FSR1), _FFT.Flags Or CM_SIGNAL_MATHS_1.ManifestConstants.arf_Semi, _FFT.Scale, CM_SIGNAL_MATHS_1.SamplesType_t.Treal)
            SIG.FFT_T(_ToFFT, CM_SIGNAL_MATHS_1.DMAX, _FFT, CM_SIGNAL_MATHS_1.AliasDirection_t.MinusToPlus)
        End If
        ' Whatever branch ran, _FFT ends with _ToFFT's Samples and Fbin, overriding the values set
        ' inside the branches.
        _FFT.Samples = _ToFFT.Samples
        _FFT.Fbin = _ToFFT.Fbin
        'Dump input for FFT
        Wav.ExportArray(_ToFFT, Wav.WorkDirectory & "FFT0.txt", False)
        ' The double-sided and single-sided spectra are exported and plotted under _FFT.Name.
        Me.ExportAndPlotFFT(_FFT, _SemiFFT, _FFT.Name)
    End Sub
#End Region
#End Region

    Friend Structure LUTgain_t
        Dim MainLUT As Double
        Dim SubLUT As Double
    End Structure

    Friend Structure DSP_t
        Dim MainLUT() As Double     ' Two LUTs
        Dim SubLUT() As Double
        Dim Volumes() As Double     ' Three volumes
        Dim Various() As Double     ' 16-bit variables
        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so Dummy only enables this
        ''' one. The arrays get 33 LUT entries each, 3 volumes and 19 Various entries before the
        ''' Init routines fill them.
        ''' </summary>
        Public Sub New(ByVal Dummy As Integer)
            ReDim Preserve MainLUT(32)
            ReDim Preserve SubLUT(32)
            ReDim Preserve Volumes(2)
            ReDim Preserve Various(18)
            InitVolumes(Volumes)
            InitLUTs(MainLUT, SubLUT)
            InitVarious(Various)
        End Sub
    End Structure

    Friend Structure FilterData_t
        Dim Coeff(,) As Double      'Used for probe to send all filter data at once
        Dim Spec() As CM_IIR_1.Define.Filter_Spec
        Dim Scale() As Double
        Dim Valid As Boolean
        Public Sub New(ByVal NumberOfFilters As Integer)
            ' One row per filter with five coefficient columns. Every row starts flat, with index
            ' 2 set to 1, Scale 1 and type Unknown.
            ReDim Coeff(NumberOfFilters - 1, 4)      'Set Filter Data
            ReDim Spec(NumberOfFilters - 1)
            ReDim Scale(NumberOfFilters - 1)

            For I As Integer = 0 To NumberOfFilters - 1
                Spec(I).Type = CM_IIR_1.Define.FilterType.Unknown
                Spec(I).Q = 0
                Spec(I).Fo = 0
                Spec(I).Boost = 0
                Spec(I).Gain = 0
                Spec(I).FsIndex = 7
                Coeff(I, 0) = 0.0
                Coeff(I, 1) = 0.0
                Coeff(I, 2) = 1.0
                Coeff(I, 3) = 0.0
                Coeff(I, 4) = 0.0
                Scale(I) = 1.0
            Next
            Valid = True
        End Sub
    End Structure

    Friend Structure FilterBlock_t    'Only one!
        Dim Coeff() As Double   'One filter only array
        Dim Spec As CM_IIR_1.Define.Filter_Spec
        Dim Fnumber As Integer  'Filter number
        Dim Scale As Double
        Dim Valid As Boolean
        ''' <summary>
        ''' With Flag False, Coeff stays unallocated and Valid is False, while Fnumber is still set
        ''' to 1.
        ''' </summary>
        Public Sub New(ByVal Flag As Boolean)
            Fnumber = 1
            If Flag Then
                ReDim Coeff(4)

                Spec.Type = CM_IIR_1.Define.FilterType.Unknown
                Spec.Q = 0
                Spec.Fo = 0
                Spec.Boost = 0
                Spec.Gain = 0
                Spec.FsIndex = 7
                Scale = 1.0
                Coeff(0) = 0.0
                Coeff(1) = 0.0
                Coeff(2) = 1.0
                Coeff(3) = 0.0
                Coeff(4) = 0.0
            End If
            Valid = Flag
        End Sub
    End Structure

    Private Structure Silo_t
        Dim Index As Integer
        Dim Silo() As Integer
        Public Sub New(ByVal SiloSize As Integer)
            ' Holds SiloSize entries. A SiloSize of 0 gives an empty array, so every Push then
            ' stores nothing and returns 0.
            ReDim Preserve Silo(SiloSize - 1)
            Index = 0
            Array.Clear(Silo, 0, Silo.Length)
        End Sub
        ''' <summary>
        ''' Returns the number of free slots left. For example, with size 3, two pushes return 2 and
        ''' then 1; once full, pushes are ignored and return 0.
        ''' </summary>
        Public Function Push(ByVal FilterNumber As Integer) As Integer
            If Index < Silo.Length Then
                Silo(Index) = FilterNumber
                Index += 1
            End If
            Push = Silo.Length - Index
        End Function
        Public Sub Clear()
            ' Clear resets the write position and zeroes every slot, so the next Push stores at 0
            ' again.
            Index = 0
            Array.Clear(Silo, 0, Silo.Length)
        End Sub
    End Structure

    ' For uM programming only
    Friend Enum DSP_PATH As UInt16
        ''' <summary>
        ''' Members number upward from 0, so COEFFICIENTS is 0.
        ''' </summary>
        COEFFICIENTS
        LEFT_EQ
        RIGHT_EQ
        LEFT_XO
        RIGHT_XO
        SUB_XO
        LEFT_PATH
        RIGHT_PATH
        SUB_PATH
        LEFT_RMC
        RIGHT_RMC
    End Enum

    'Coefficients and other RWD Addresses
    Friend Enum KEY As UInt16
        ''' <summary>
        ''' COEFFICIENT is 0, so LEQ1 to LEQ7 equal the 1-based filter numbers 1 to 7, REQ are 8 to
        ''' 14, LXO 15 to 16, RXO 17 to 18 and SXO 19 to 21. For example, LXO1 = 15 writes at base
        ''' address 70.
        ''' </summary>
        COEFFICIENT
        LEQ1
        LEQ2
        LEQ3
        LEQ4
        LEQ5
        LEQ6
        LEQ7
        REQ1
        REQ2
        REQ3
        REQ4
        REQ5
        REQ6
        REQ7
        LXO1
        LXO2
        RXO1
        RXO2
        SXO1
        SXO2
        SXO3
        RMS
        ID_KEY
        ID_KEY_2
        MAIN_COMPRESSOR
        SUB_COMPRESSOR
        VARIOUS
        VOLUMES
        PARAM_END
    End Enum

    'Text Script Parser
    Friend Enum Com As Integer  'Constants Must Match List1.Item Order!
        ''' <summary>
        ''' Numbering starts at 0 with CLEAR, and END_OF_COMMANDS, being last, equals the count of
        ''' commands listed before it.
        ''' </summary>
        CLEAR
        LPT_PORT
        CALC_AND_PLOT
        CALC_AND_STORE
        STORE_AND_SEND
        SCALE_AND_STORE
        AUTO_INCREAMENT
        FILE_HEX
        FILE_TEXT
        AUTOFILE
        DAC
        DISPLAY
        MAIN_COMP_GAIN
        SUB_COMP_GAIN
        VOLUMES
        PATH_GAINS
        POLARITY
        RESET
        SETTINGS
        REFRESH
        PLOT
        TONE
        LOAD
        SAVE
        RMC
        CALIBRATE
        FLAT
        LOWPASS
        HIGHPASS
        PEAKING
        RESONATOR
        ALLPASS
        SHELVING
        TERMINATE
        SHOW
        FILTER
        VERSION
        BALANCE
        LINEARITY
        SHIFT
        FLIP
        SWAP_RI
        EXCHANGE_TF
        NORMALIZE
        COPY_T_IN_F
        COPY_F_IN_T
        MULT_FXT
        MULT_TXF
        MULT_TXK
        MULT_FXK
        WAIT_MSEC
        FFT
        CORRELATE
        BATCH
        DEBUG
        ZEROPAD
        END_OF_COMMANDS
    End Enum
End Class
