Partial Public Class RMCoptions_c
    ''' <summary>
    ''' Check boxes and the RMC option flag each one shows; boxes named Check... show the flag
    ''' that ignores the fault, inverted.
    ''' </summary>
    Private FlagBoxes As Dictionary(Of CheckBox, RMCflags)

    ''' <summary>
    ''' Events are enabled only after OptionsInit has filled the controls, so filling them doesn't
    ''' write the values back.
    ''' </summary>
    Private Sub RMCoptions_c_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        OptionsInit()
        EnableEvents = True
    End Sub

    Private Function FilterBoxes() As CheckBox()
        ' Index N-1 holds the box for filter N. Filters 6 and 7 have no box, so CheckREQ1 at index
        ' 7 is filter 8.
        Return New CheckBox() {CheckLEQ1, CheckLEQ2, CheckLEQ3, CheckLEQ4, CheckLEQ5, Nothing, Nothing,
            CheckREQ1, CheckREQ2, CheckREQ3, CheckREQ4, CheckREQ5}
    End Function

    ''' <summary>
    ''' True when filter n (bit n-1 of UseFilters) may be changed by the optimizer; n = 15 is the
    ''' side it works on, True for the right EQ.
    ''' </summary>
    Friend Function GetCheckedFilter(ByVal FilterNumber As Integer) As Boolean
        ' The mask 1UI << (n-1) selects the bit for filter n, for example filter 8 tests 128 and
        ' filter 15 tests 16384.
        Return (RMCparameters.UseFilters And (1UI << (FilterNumber - 1))) <> 0
    End Function

    Friend Sub RefreshCheckBoxes()
        ' The caller's EnableEvents value is saved and events are turned off, so that setting
        ' Checked below doesn't run the handlers; the saved value is put back at the end.
        Dim EnableSave As Boolean = EnableEvents
        EnableEvents = False
        ' The map is built on the first call, when the check boxes already exist, and is kept
        ' after that.
        If FlagBoxes Is Nothing Then
            FlagBoxes = New Dictionary(Of CheckBox, RMCflags) From {{RMC_Sweep, RMCflags.Use_Capture},
                {DivRefFFT, RMCflags.Use_Sweep_Calibration}, {DivLoopBackFFT, RMCflags.Use_PreCalibrate},
                {FileRMCresults, RMCflags.CreateFiles}, {FFTdc, RMCflags.UseRemoveDC}, {AmbientCheck, RMCflags.Use_Paused},
                {UseLastMedian, RMCflags.Use_Anther_Measured_Median}, {FixBeta, RMCflags.BetaFixVariable},
                {FilterOptimizer, RMCflags.Optimize_Filters}, {PlotOnOff, RMCflags.Plot_Filters},
                {CheckSignal, RMCflags.Ignore_Noisy_Data}, {CheckSignalHigh, RMCflags.Ignore_Overflow},
                {CheckSignalLow, RMCflags.Ignore_No_Data}}
        End If
        For Each Box As KeyValuePair(Of CheckBox, RMCflags) In FlagBoxes
            ' Xor inverts the boxes whose names start with "Check". For example, with
            ' Ignore_Noisy_Data set, CheckSignal shows unchecked.
            Box.Key.Checked = Get_RMC_Flag(Box.Value) Xor Box.Key.Name.StartsWith("Check")
        Next
        Dim Boxes() As CheckBox = FilterBoxes()
        For N As Integer = 1 To Boxes.Length
            ' The empty slots for filters 6 and 7 are skipped.
            If Boxes(N - 1) IsNot Nothing Then Boxes(N - 1).Checked = GetCheckedFilter(N)
        Next
        RightFilters.Checked = GetCheckedFilter(15)
        ' LeftFilters is always shown as the opposite of RightFilters.
        LeftFilters.Checked = Not RightFilters.Checked
        EnableEvents = EnableSave
    End Sub

    Private Sub FlagBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RMC_Sweep.CheckedChanged,
            DivRefFFT.CheckedChanged, DivLoopBackFFT.CheckedChanged, FileRMCresults.CheckedChanged, FFTdc.CheckedChanged,
            AmbientCheck.CheckedChanged, UseLastMedian.CheckedChanged, FixBeta.CheckedChanged, FilterOptimizer.CheckedChanged,
            PlotOnOff.CheckedChanged, CheckSignal.CheckedChanged, CheckSignalHigh.CheckedChanged, CheckSignalLow.CheckedChanged
        If Not EnableEvents Then Exit Sub
        Dim Box As CheckBox = CType(sender, CheckBox)
        ' The same Xor as in RefreshCheckBoxes maps the box back. Ticking CheckSignal clears
        ' Ignore_Noisy_Data, for example.
        Set_RMC_Flag(FlagBoxes(Box), Box.Checked Xor Box.Name.StartsWith("Check"))
    End Sub

    Private Sub FilterBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckLEQ1.CheckedChanged,
            CheckLEQ2.CheckedChanged, CheckLEQ3.CheckedChanged, CheckLEQ4.CheckedChanged, CheckLEQ5.CheckedChanged,
            CheckREQ1.CheckedChanged, CheckREQ2.CheckedChanged, CheckREQ3.CheckedChanged, CheckREQ4.CheckedChanged,
            CheckREQ5.CheckedChanged, RightFilters.CheckedChanged
        If Not EnableEvents Then Exit Sub
        Dim Boxes As New List(Of CheckBox)(FilterBoxes())
        ' RightFilters stands for bit 15. Any other box's position in FilterBoxes plus one gives
        ' its filter number, for example CheckREQ2 at index 8 gives 9.
        Dim FilterNumber As Integer = If(sender Is RightFilters, 15, Boxes.IndexOf(CType(sender, CheckBox)) + 1)
        ' Sets or clears that one bit of UseFilters to match the box; the other bits are left
        ' alone.
        SetGetFlag(RMCparameters.UseFilters, 1UI << (FilterNumber - 1), sender.Checked)
    End Sub

    ''' <summary>
    ''' Fills every box from DSPSIM.RMCparameters.
    ''' </summary>
    Friend Sub OptionsInit()
        ' Each text box shows one parameter. Pairs and the PID group are joined with commas so
        ' that GetValues in EnterValues_Click can split them again.
        With RMCparameters
            StartSweep.Text = CStr(.SweepLowHz)
            EndSWeep.Text = CStr(.SweepHighHz)
            SweepSamples.Text = CStr(.Samples)
            MedianStart.Text = CStr(.MedianStartHz)
            MedianEnd.Text = CStr(.MedianEndHz)
            MinRMCfreq.Text = CStr(.RMClowHz)
            MaxRMCfreq.Text = CStr(.RMChighHz)
            IgnoreFreq.Text = CStr(.IgnoreFreqL)
            IgnoreFreqH.Text = CStr(.IgnoreFreqH)
            SubFreq.Text = CStr(.SubFrequency)
            MaxFilters.Text = CStr(.MaxResonances)
            RMC_Max_Q.Text = CStr(.MaxQ)
            QskewBox.Text = CStr(.Qskew)
            ThresholdBox.Text = CStr(.Threshold)
            DeltaSlope.Text = CStr(.DeltaSlope)
            Diff_A1.Text = CStr(.DiffAlpha)
            Ambient.Text = CStr(.AmbientNoise)
            NoiseFloor.Text = CStr(.NoiseData)
            GoodLevel.Text = CStr(.HighSignalLevel)
            PoorLevel.Text = CStr(.LowSignalLevel)
            CalibHigh.Text = CStr(.CalibrationHigh)
            CalibLow.Text = CStr(.CalibrationLow)
            LoopHigh.Text = CStr(.LoopBackHigh)
            LoopLow.Text = CStr(.LoopBackLow)
            ToneFreq.Text = CStr(.ToneFrequency)
            MaxFlyTime.Text = CStr(.MaxFlyTime)
            CorrQ.Text = CStr(.CorrelationQuality)
            MA_Bins.Text = CStr(.Window_Bins)
            FFTScale.Text = CStr(.FFTscale)
            SetAudioLevel.Text = CStr(.UsedRMCMedian)
            SysDelay.Text = CStr(.SystemDelay)
            F1_F2.Text = .Beta_F1 & "," & .Beta_F2
            B1_B2.Text = .Beta_1 & "," & .Beta_2
            PID_Values.Text = .PropGain & "," & .IntegralGain & "," & .DerivGain & "," & .PIDloops
        End With
        ' Setting the method while events are still off doesn't call RMCmethod_SelectedItemChanged
        ' a second time.
        SetRMCchannels(FilterDesign_c.Wav.Selected_RMC_Mode)
        RefreshCheckBoxes()
        DisplayMeasurements(True)
    End Sub

    ''' <summary>
    ''' Shows the last measurements, or clears them.
    ''' </summary>
    Friend Sub DisplayMeasurements(ByVal OnOff As Boolean)
        ' Boxes and Values are matched by position, so the two lists must stay in the same order.
        Dim Boxes() As TextBox = {CorrQValue, MeanLevel, PeakLevel, Mambient, MedianLevel, MeasDelay, FlyDelay, LinearityBox}
        Dim Values() As Double = {RMCparameters.MeasuredCorrelationQ, RMCparameters.MeasuredAverage, RMCparameters.MeasuredPeak,
            RMCparameters.MeasuredAmbient, RMCparameters.MeasuredMedian, RMCparameters.MeasuredDelay, RMCparameters.FlyTime,
            RMCparameters.MeasuredLinearity}
        For I As Integer = 0 To Boxes.Length - 1
            ' OnOff False empties every box but leaves the measurements stored as they were.
            Boxes(I).Text = If(OnOff, FilterDesign_c.MyFormat(Values(I)), "")
        Next
    End Sub

    ''' <summary>
    ''' Keeps the smoothing window usable: an odd number of bins from 3 up, a known window type
    ''' and two distinct beta frequencies.
    ''' </summary>
    Friend Sub Check_Window()
        ' For example, 4 bins becomes 5 and 1 becomes 3, since 3 is already odd.
        If RMCparameters.Window_Bins < 3 Then RMCparameters.Window_Bins = 3
        If RMCparameters.Window_Bins Mod 2 = 0 Then RMCparameters.Window_Bins += 1
        ' A window type outside 0 to 3 becomes type 3.
        If RMCparameters.WinType < 0 Or RMCparameters.WinType > 3 Then RMCparameters.WinType = 3
        ' When F2 equals F1 it is set to F1 + 1, so the two frequencies always differ afterwards.
        If RMCparameters.Beta_F2 = RMCparameters.Beta_F1 Then RMCparameters.Beta_F2 = RMCparameters.Beta_F1 + 1
    End Sub

    ''' <summary>
    ''' Selects the RMC method (0 all channels .. 4 left and right) that StartRMC uses.
    ''' </summary>
    Friend Sub SetRMCchannels(ByVal RMC_Mode As Integer)
        ' An index outside the list is ignored and leaves both the list and Wave_c's mode as they
        ' were.
        If RMC_Mode >= 0 And RMC_Mode < RMCmethod.Items.Count Then
            RMCmethod.SelectedIndex = RMC_Mode
            FilterDesign_c.Wav.Selected_RMC_Mode = RMC_Mode
        End If
    End Sub

    Private Sub RMCmethod_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RMCmethod.SelectedItemChanged
        If EnableEvents Then SetRMCchannels(RMCmethod.SelectedIndex)
    End Sub

    Private Sub EnterValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnterValues.Click
        ' The array sizes set how many comma-separated numbers are read: two frequencies, two
        ' betas and four PID values, in the order that OptionsInit writes them.
        Dim Beta(1), Frequencies(1), PID(3) As Double
        GetValues(F1_F2.Text, Frequencies)
        GetValues(B1_B2.Text, Beta)
        GetValues(PID_Values.Text, PID)
        With RMCparameters
            ' Val gives 0 for an empty box or one that is not a number, so a bad entry becomes 0
            ' until CheckRMCparameters corrects it.
            .SweepLowHz = Val(StartSweep.Text)
            .SweepHighHz = Val(EndSWeep.Text)
            .Samples = CInt(Val(SweepSamples.Text))
            .MedianStartHz = Val(MedianStart.Text)
            .MedianEndHz = Val(MedianEnd.Text)
            .RMClowHz = Val(MinRMCfreq.Text)
            .RMChighHz = Val(MaxRMCfreq.Text)
            .IgnoreFreqL = Val(IgnoreFreq.Text)
            .IgnoreFreqH = Val(IgnoreFreqH.Text)
            .SubFrequency = Val(SubFreq.Text)
            .MaxQ = Val(RMC_Max_Q.Text)
            .Qskew = Val(QskewBox.Text)
            .Threshold = Val(ThresholdBox.Text)
            .DeltaSlope = Val(DeltaSlope.Text)
            .DiffAlpha = Val(Diff_A1.Text)
            .AmbientNoise = Val(Ambient.Text)
            .NoiseData = Val(NoiseFloor.Text)
            .HighSignalLevel = Val(GoodLevel.Text)
            .LowSignalLevel = Val(PoorLevel.Text)
            .CalibrationHigh = Val(CalibHigh.Text)
            .CalibrationLow = Val(CalibLow.Text)
            .LoopBackHigh = Val(LoopHigh.Text)
            .LoopBackLow = Val(LoopLow.Text)
            .ToneFrequency = Val(ToneFreq.Text)
            .MaxFlyTime = Val(MaxFlyTime.Text)
            .CorrelationQuality = Val(CorrQ.Text)
            .Window_Bins = CInt(Val(MA_Bins.Text))
            .FFTscale = Val(FFTScale.Text)
            .UsedRMCMedian = Val(SetAudioLevel.Text)
            .SystemDelay = Val(SysDelay.Text)
            .Beta_F1 = Frequencies(0) : .Beta_F2 = Frequencies(1)
            .Beta_1 = Beta(0) : .Beta_2 = Beta(1)
            .PropGain = PID(0) : .IntegralGain = PID(1) : .DerivGain = PID(2) : .PIDloops = PID(3)
        End With
        ' A False result from CheckRMCparameters means some values were corrected.
        If Not FilterDesign_c.Wav.CheckRMCparameters() Then
            FilterDesign_c.Wav.PlaceMessage("RMC values out of range were corrected")
        End If
        ' The boxes are filled again so that any corrected values are shown.
        OptionsInit()
    End Sub

    Private Sub Defaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Defaults.Click
        ' The defaults replace every parameter; OptionsInit then shows them all.
        FilterDesign_c.Wav.DefaultRMC()
        OptionsInit()
    End Sub

    Private Sub CreateFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateFiles.Click
        FilterDesign_c.Wav.CreateRMCFiles(True, True)
    End Sub

    Private Sub ClearMdisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearMdisplay.Click
        DisplayMeasurements(False)
    End Sub

    Private Sub UpdateMDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateMDisplay.Click
        DisplayMeasurements(True)
    End Sub
End Class
