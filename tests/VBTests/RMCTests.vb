Imports QUAREZO

''' <summary>
''' Room measurement and correction through DSPSIM, on captures the tests make from the program's
''' own sweep, and through the loop-back sound card.
''' </summary>
Public Class RMCTests

    ''' <summary>
    ''' Scaling both channels to 0.5 and writing the RMC files into the fresh folder provides the
    ''' FREQ_SWEEP.wav that Sweep reads.
    ''' </summary>
    Private Function RMCSim() As DSPSIM
        Dim DSP As DSPSIM = NewSim()
        DSP.setSignalScalingLevel(0.5, 0.5)
        DSP.MakeRMCFiles()
        Return DSP
    End Function

    Private Function Sweep(ByVal DSP As DSPSIM) As Double()
        ' The buffer has 3 rows of 16384 samples. Only row 0 is copied out, trimmed to the count
        ' ReadWavFile returns, and a count of 0 gives an empty array.
        Dim Samples(2, 16383) As Double
        Dim Count As Integer = DSP.ReadWavFile(Samples, Folder & "FREQ_SWEEP.wav")
        Dim Result(Count - 1) As Double
        For I As Integer = 0 To Count - 1
            Result(I) = Samples(0, I)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' 16-bit stereo frames, as the host hands captures over.
    ''' </summary>
    Private Function Capture(ByVal Samples() As Double) As Byte()
        Dim Bytes(Samples.Length * 4 - 1) As Byte
        For I As Integer = 0 To Samples.Length - 1
            ' Clamping to ±32767 before CShort keeps full scale from overflowing. 1.0 gives 32767
            ' and -1.0 gives -32767, so clipped captures stay in range.
            Dim Value As Short = CShort(Math.Max(-32767, Math.Min(32767, Samples(I) * 32767)))
            ' Bytes are written little-endian, low byte first. For -32767 (&H8001), the shift
            ' gives -128, and And &HFF turns it into &H80.
            Bytes(4 * I) = CByte(Value And &HFF) : Bytes(4 * I + 1) = CByte((Value >> 8) And &HFF)
            ' The right channel copies the left, so each frame is 4 bytes with identical channels.
            Bytes(4 * I + 2) = Bytes(4 * I) : Bytes(4 * I + 3) = Bytes(4 * I + 1)
        Next
        Return Bytes
    End Function

    ''' <summary>
    ''' The room: a peaking resonance applied to the signal.
    ''' </summary>
    Private Function Room(ByVal X() As Double, ByVal Fo As Double, ByVal BoostDB As Double, ByVal Q As Double) As Double()
        ' These are peaking-biquad coefficients at a fixed 8000 Hz rate, all divided by A0. A is
        ' 10^(dB/40), so the 9 dB used below gives A ≈ 1.679, and Fo 120 gives W ≈ 0.0942.
        Dim A As Double = 10 ^ (BoostDB / 40), W As Double = 2 * Math.PI * Fo / 8000, Alpha As Double = Math.Sin(W) / (2 * Q)
        Dim A0 As Double = 1 + Alpha / A
        Dim B() As Double = {(1 + Alpha * A) / A0, -2 * Math.Cos(W) / A0, (1 - Alpha * A) / A0}
        Dim D() As Double = {-2 * Math.Cos(W) / A0, (1 - Alpha / A) / A0}
        Dim Y(X.Length - 1) As Double
        For N As Integer = 0 To X.Length - 1
            Y(N) = B(0) * X(N)
            If N > 0 Then Y(N) += B(1) * X(N - 1) - D(0) * Y(N - 1)
            If N > 1 Then Y(N) += B(2) * X(N - 2) - D(1) * Y(N - 2)
        Next
        Return Y
    End Function

    <Fact>
    Public Sub CorrectsARoomResonance()
        Dim DSP As DSPSIM = RMCSim()
        ' The room adds +9 dB at 120 Hz with Q 4, and the same capture is passed for all three
        ' inputs.
        Dim Heard As Byte() = Capture(Room(Sweep(DSP), 120, 9, 4))
        Assert.True(DSP.Start_RMC(Heard, Heard, Heard) > 0)
        Dim Correction As CM_IIR_1.Define.Filter_Spec = DSP.GetFilterSpec(1)
        Assert.Equal(CInt(CM_IIR_1.Define.FilterType.PEAKING), Correction.Type)
        ' The correction must be a peaking filter placed near 120 Hz with a cut of 5 to 12 dB,
        ' opposing the +9 dB boost.
        Assert.InRange(Correction.Fo, 105, 135)
        Assert.InRange(Correction.Boost, -12, -5)
        Assert.True(IO.File.Exists(DSP.GetDSPFileName()))
    End Sub

    <Fact>
    Public Sub LeavesAFlatRoomAlone()
        Dim DSP As DSPSIM = RMCSim()
        Dim Heard As Byte() = Capture(Sweep(DSP))
        ' With no resonance, Start_RMC returns 0 and filters 1 to 5 keep type 0.
        Assert.Equal(0, DSP.Start_RMC(Heard, Heard, Heard))
        For N As Integer = 1 To 5
            Assert.Equal(0, DSP.GetFilterSpec(N).Type)
        Next
    End Sub

    <Fact>
    Public Sub ReportsBadCaptures()
        Dim DSP As DSPSIM = RMCSim()
        DSP.SetMessageString("")
        ' 16384 zero samples produce the No_Signal_Found code and its message.
        Dim Silence As Byte() = Capture(New Double(16383) {})
        Assert.Equal(CInt(FilterDesign_c.MRS.No_Signal_Found), DSP.Start_RMC(Silence, Silence, Silence))
        Assert.Contains("No signal found", DSP.GetMessages())
        ' Math.Sign turns every nonzero sample into ±1, which is full scale after Capture, so the
        ' clip check fires.
        Dim Clipped As Byte() = Capture(Sweep(DSP).Select(Function(X) Math.Sign(X) * 1.0).ToArray())
        Assert.Equal(CInt(FilterDesign_c.MRS.CLIPPING_OF_DATA), DSP.Start_RMC(Clipped, Clipped, Clipped))
        ' Ignoring overflow lets the clipped capture through.
        DSP.SetGetRMCFlags(RMCflags.Ignore_Overflow, True)
        Assert.True(DSP.Start_RMC(Clipped, Clipped, Clipped) >= 0)
        ' A missing reference is made again, an unreadable one is reported.
        IO.File.WriteAllText(Folder & "SWEEP_FFT.txt", "")
        Dim Heard As Byte() = Capture(Sweep(DSP))
        DSP.SetMessageString("")
        Assert.Equal(CInt(FilterDesign_c.MRS.FFT_File_Not_Found), DSP.Start_RMC(Heard, Heard, Heard))
        Assert.Contains("Ref-FFT not found", DSP.GetMessages())
    End Sub

    <Fact>
    Public Sub MeasuresTheLoopBackDelay()
        Dim DSP As DSPSIM = RMCSim()
        ' Shifting the sweep 80 samples at 8000 Hz gives the expected 10 ms delay. Precision 0
        ' compares SystemDelay rounded to a whole millisecond.
        Dim Delayed(16383) As Double
        Dim Original() As Double = Sweep(DSP)
        Array.Copy(Original, 0, Delayed, 80, 16384 - 80)
        ' Halving the samples matches the 0.5 signal scaling set in RMCSim.
        Assert.Equal(0, DSP.LoopbackCal(Capture(Delayed.Select(Function(X) X * 0.5).ToArray()), False))
        Assert.Equal(10.0, DSP.Get_RMC_Parameters(Nothing).SystemDelay, 0)
        Assert.True(IO.File.Exists(Folder & "CALIBRATED_REF_FFT.txt"))
    End Sub

    <Fact>
    Public Sub MeasuresTheRoomLevel()
        Dim DSP As DSPSIM = RMCSim()
        Dim Noise(7999) As Double
        Dim Random As New Random(1)
        For I As Integer = 0 To 7999
            ' The noise is uniform in ±0.2, so its mean absolute value is 0.1, or -20 dB. Its RMS,
            ' about 0.115, would fail the 2-decimal check on ReturnAudioLevel.
            Noise(I) = 0.2 * (2 * Random.NextDouble() - 1)
        Next
        Assert.Equal(0, DSP.ListenToTheRoom(Capture(Noise)))
        Assert.Equal(20 * Math.Log10(0.1), DSP.Get_RMC_Parameters(Nothing).MeasuredAmbient, 0)
        Assert.Equal(0.1, DSP.ReturnAudioLevel(Capture(Noise)), 2)
        ' With the ambient check on, noise above AmbientNoise is refused.
        DSP.SetGetRMCFlags(RMCflags.Use_Paused, True)
        Assert.Equal(-2, DSP.ListenToTheRoom(Capture(Noise)))
        ' A silent capture passes the ambient check that the noise failed.
        Assert.Equal(0, DSP.ListenToTheRoom(Capture(New Double(7999) {})))
    End Sub

    <Fact>
    Public Sub RMCParametersRoundTrip()
        Dim DSP As DSPSIM = NewSim()
        DSP.SetAverageSoundLevel(-12.25)
        DSP.SetGetRMCFlags(RMCflags.BetaFixVariable, True)
        Dim Written As Define.RMC_t = DSP.Get_RMC_Parameters(Nothing)
        Assert.True(DSP.WriteRMC_Parameters(Folder & "rmc.txt"))
        DSP.Default_RMC_Parameters()
        ' NotEqual confirms the defaults differ from what was written (level -12.25 and
        ' BetaFixVariable), so the read that follows proves a real restore.
        Assert.NotEqual(Written, DSP.Get_RMC_Parameters(Nothing))
        Assert.True(DSP.ReadRMC_Parameters(Folder & "rmc.txt"))
        Assert.Equal(Written, DSP.Get_RMC_Parameters(Nothing))
        ' ReadRMC_Parameters returns False for a file that does not exist.
        Assert.False(DSP.ReadRMC_Parameters(Folder & "missing.txt"))
    End Sub

    <Fact>
    Public Sub RunsThroughTheLoopBackSoundCard()
        Dim DSP As DSPSIM = RMCSim()
        DSP.setSignalScalingLevel(0.95, 0.95)
        DSP.MakeRMCFiles(False, True)
        Assert.Equal(0, DSP.LoopBackCalibration(False))
        Assert.True(IO.File.Exists(Folder & "CALIBRATED_REF_FFT.txt"))
        Assert.Equal(0, DSP.LinearityTest())
        Assert.InRange(DSP.Get_RMC_Parameters(Nothing).MeasuredLinearity, 0, 0.5)
        ' The noise the host plays comes back at the wave-out volume.
        Assert.Equal(0.0, DSP.Calibrate(1))
        DSP.PlayTestSignal(False, True, True)
        Dim Level As Double = DSP.Calibrate(1)
        DSP.PlayTestSignal(False, True, False)
        DSP.PlayTestSignal(True, True, True)
        Assert.True(DSP.Calibrate(1) > 0)
        DSP.PlayTestSignal(True, True, False)
        Dim Volume As Double = DSP.GetWaveOutVolume().Left
        Assert.Equal(0.5 * 0.5 * Volume, Level, 2)
        Assert.Equal(20 * Math.Log10(Level), DSP.GetSoundLevel(), 0)
        ' The balance values are the third level minus each of the first two: -23 - (-20) = -3 and
        ' -23 - (-18) = -5.
        DSP.GetBalanceGains(-20, -18, -23)
        Assert.Equal(-3.0, DSP.Get_RMC_Parameters(Nothing).Balance_Left)
        Assert.Equal(-5.0, DSP.Get_RMC_Parameters(Nothing).Balance_Right)
        Assert.Equal(0, DSP.Start_RMC(0))
        ' With capture off, the last capture is measured again.
        DSP.SetGetRMCFlags(RMCflags.Use_Capture, False)
        Assert.Equal(0, DSP.Start_RMC(0))
    End Sub

    <Fact>
    Public Sub RunsRMCOnAFreshStart()
        Dim DSP As DSPSIM = NewSim()
        DSP.setSignalScalingLevel(0.5, 0.5)
        ' No MakeRMCFiles call precedes this, and Start_RMC(0) still returns 0.
        Assert.Equal(0, DSP.Start_RMC(0))
    End Sub

    <Fact>
    Public Sub CalibratesAndRunsFromTheRMCPanel()
        Dim DSP As DSPSIM = RMCSim()
        DSP.DisplayRMCPanel()
        Dim Panel As RMC_c = FilterDesign_c.MyRMC
        Try
            ' PIDloops is set on the shared parameters before the click, so AutoCalibrate reads
            ' it.
            DSPSIM.RMCparameters.PIDloops = 3
            Panel.AutoCalibrate.PerformClick()
            Assert.StartsWith("Calibrated level = ", Panel.RMCmessages.Text)
            Assert.InRange(DSP.Get_RMC_Parameters(Nothing).MeasuredAverage, -28, -16)
            ' The volume slider runs 0 to 100 and must match the wave-out left volume to one
            ' decimal.
            Assert.Equal(Panel.VolumeTrack.Value / 100, DSP.GetWaveOutVolume().Left, 1)
            Panel.PlaySweep.PerformClick()
            ' While the sweep plays, Calibrate reads a level above 0; StopSound ends it before RMC
            ' runs.
            Assert.True(DSP.Calibrate(1) > 0)
            Panel.StopSound.PerformClick()
            Panel.RunRMC.PerformClick()
            Assert.EndsWith("RMC: OK", Panel.RMCmessages.Text)
        Finally
            Panel.Close()
        End Try
    End Sub
End Class
