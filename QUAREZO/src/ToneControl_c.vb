''' <summary>
''' Bass and treble of both EQ paths (filters 6, 13 and 7, 14) and the crossovers: the sub low
''' pass (filter 19) and the high pass of the left and right outputs (filters 15 and 17).
''' </summary>
Public Class ToneControl_c
    Private EnableEvents As Boolean = False
    Private ReadOnly BassFilters() As Integer = {6, 13}
    Private ReadOnly TrebleFilters() As Integer = {7, 14}

    Private Sub ToneControl_c_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UpDate_EQ_Displays(DSPSIM.DSPform.TC1, DSPSIM.DSPform.SUB1, DSPSIM.DSPform.HiPass1)
    End Sub

    ''' <summary>
    ''' Bass is a low shelf; treble is the same shelf turned over (its boost below, its gain above
    ''' the corner). A missing corner frequency takes 100 Hz or 10 kHz.
    ''' </summary>
    Private Function ToneSpecs(ByRef TC As Define.ToneControl_t) As Filter_Spec()
        If TC.BassFreq <= 0 Then TC.BassFreq = 100
        If TC.TrebleFreq <= 0 Then TC.TrebleFreq = 10000
        Dim Bass, Treble As Filter_Spec
        Bass.Type = Define.FilterType.ShelfLo : Bass.Fo = TC.BassFreq : Bass.Q = 0.707 : Bass.Boost = TC.BassGain
        Treble.Type = Define.FilterType.ShelfLo : Treble.Fo = TC.TrebleFreq : Treble.Q = 0.707
        Treble.Boost = -TC.TrebleGain : Treble.Gain = TC.TrebleGain
        Return New Filter_Spec() {Bass, Treble}
    End Function

    Friend Sub Calculate_TC_Filters(ByRef TC As Define.ToneControl_t)
        Dim Specs() As Filter_Spec = ToneSpecs(TC)
        For I As Integer = 0 To 1
            DSPSIM.DSPform.Calculate_StoreFilter(BassFilters(I), Specs(0))
            DSPSIM.DSPform.Calculate_StoreFilter(TrebleFilters(I), Specs(1))
        Next
    End Sub

    ''' <summary>
    ''' Response of the bass and treble filters for TC at the frequencies in row 2 of Array1;
    ''' returns the number of points.
    ''' </summary>
    Friend Function Get_Tone_Control(ByRef TC As Define.ToneControl_t, ByRef Array1(,) As Double) As Integer
        Dim Coeff(4) As Double
        Dim Shelf(2, Array1.GetLength(1) - 1) As Double
        FilterDesign_c.SIG.FillArray(Array1, FilterDesign_c.SIG.ComplexNumber(1, 0))
        For Each Spec As Filter_Spec In ToneSpecs(TC)
            FilterDesign_c.SIG.CopyArrayRows(Array1, Shelf, 4)
            DSPSIM.DSPform.Calculate_Filter(Spec, Coeff)
            Get_Tone_Control = DSPSIM.DSPform.IIRfreq.FreqResponse(Coeff, Shelf)
            FilterDesign_c.SIG.CopyArrayRows(Shelf, Array1, 4)
            FilterDesign_c.SIG.MultArrays(Array1, Shelf)
        Next
    End Function

    Friend Sub UpDate_EQ_Displays(ByRef TC As Define.ToneControl_t, ByRef SUB1 As Define.XoverFilter_t, ByRef HiPass1 As Define.XoverFilter_t)
        EnableEvents = False
        BassGain.Value = CDec(Math.Max(Math.Min(TC.BassGain, 12), -12))
        BassFreq.Text = CStr(TC.BassFreq)
        TrebleGain.Value = CDec(Math.Max(Math.Min(TC.TrebleGain, 12), -12))
        TrebleFreq.Text = CStr(TC.TrebleFreq)
        SubXoverFo.Text = CStr(SUB1.Fo)
        SubXoverQ.Text = CStr(SUB1.Q)
        HighPassFo.Text = CStr(HiPass1.Fo)
        HighPassQ.Text = CStr(HiPass1.Q)
        EnableEvents = True
    End Sub

    ''' <summary>
    ''' Tone flat and crossovers flat, the DSP restarted and sent everything, the panels redrawn.
    ''' </summary>
    Friend Sub Reset_DSP_And_Panels()
        With DSPSIM.DSPform
            .TC1 = New Define.ToneControl_t
            .SUB1 = New Define.XoverFilter_t
            .HiPass1 = New Define.XoverFilter_t
            Calculate_TC_Filters(.TC1)
            For N As Integer = 15 To 21
                .FlatFilter(N)
            Next
            .InitDSPDevice(1)
            .Send_All_Parameters()
            .RefreshGUI()
            UpDate_EQ_Displays(.TC1, .SUB1, .HiPass1)
        End With
    End Sub

    Private Sub ApplyTone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyTone.Click
        If Not EnableEvents Then Exit Sub
        Dim Xover As Filter_Spec
        With DSPSIM.DSPform
            .TC1.BassGain = BassGain.Value : .TC1.BassFreq = Val(BassFreq.Text)
            .TC1.TrebleGain = TrebleGain.Value : .TC1.TrebleFreq = Val(TrebleFreq.Text)
            .SUB1.Fo = Val(SubXoverFo.Text) : .SUB1.Q = Val(SubXoverQ.Text)
            .HiPass1.Fo = Val(HighPassFo.Text) : .HiPass1.Q = Val(HighPassQ.Text)
            Calculate_TC_Filters(.TC1)
            .SendEQFilters()
            If .SUB1.Fo > 0 Then
                Xover.Type = Define.FilterType.LOWPASS : Xover.Fo = .SUB1.Fo : Xover.Q = .SUB1.Q
                .Calculate_StoreFilter(19, Xover)
                .Send_Filter(19)
            End If
            If .HiPass1.Fo > 0 Then
                Xover.Type = Define.FilterType.HIGHPASS : Xover.Fo = .HiPass1.Fo : Xover.Q = .HiPass1.Q
                .Calculate_StoreFilter(15, Xover)
                .Calculate_StoreFilter(17, Xover)
                .SendLeftRightXovers()
            End If
            UpDate_EQ_Displays(.TC1, .SUB1, .HiPass1)
        End With
    End Sub

    Private Sub ResetTone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetTone.Click
        Reset_DSP_And_Panels()
    End Sub
End Class
