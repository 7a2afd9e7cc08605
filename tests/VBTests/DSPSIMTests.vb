Imports QUAREZO

''' <summary>
''' The jobs DSPSIM offers a host, each through DSPSIM as the host calls it.
''' </summary>
Public Class DSPSIMTests

    ''' <summary>
    ''' Loading a configuration is checked by what it changes: the port address, the stored filters,
    ''' the RMC parameters and the status text.
    ''' </summary>
    <Fact>
    Public Sub StartLoadsTheConfigurationFile()
        Dim DSP As DSPSIM = NewSim()
        DSP.CalculateAndStoreFilter(2, Spec(3, 250, 4, -6, 0))
        Assert.True(DSP.WriteParametersFile(Folder & "filters.txt"))
        ' Filter 2 is flattened after the file is written, so the Fo of 250 checked below can only
        ' come back from the Filters= file that the configuration names.
        DSP.FilterFlat(2)
        Dim Config As String = Folder & "config.txt"
        ' RMC= points back at this same file, which holds the [RMCPARAMETERS] section with the
        ' MaxQ=12 checked below. Port is read as hexadecimal, so 278 becomes &H278.
        IO.File.WriteAllLines(Config, {"[QUAREZO]", "[CONFIGURATION]", "Port=278", "Filters=" & Folder & "filters.txt",
            "RMC=" & Folder & "config.txt", ";", ";", "[RMCPARAMETERS]", "MaxQ=12"})
        Assert.True(DSP.LoadConfigurationFile(Config))
        Assert.Equal(&H278US, FilterDesign_c.PortAddress)
        Assert.Equal(250.0, DSP.GetFilterSpec(2).Fo)
        Assert.Equal(12.0, DSP.Get_RMC_Parameters(Nothing).MaxQ)
        ' After a successful load, the status reports functionality as enabled.
        Assert.Equal("DRADETIA DSP Simulator V1.0. Functionality is Enabled", DSP.GetStatus())
        ' A path that cannot be opened returns False rather than throwing.
        Assert.False(DSP.LoadConfigurationFile(Folder & "missing.txt"))
        ' The host's RMC sampling rate is kept.
        Assert.Equal(16000.0, New DSPSIM(48000, 16000).Get_RMC_Parameters(Nothing).Fs)
    End Sub

    <Fact>
    Public Sub DesignsAndStoresAFilter()
        Dim DSP As DSPSIM = NewSim()
        Dim C(4) As Double
        ' CalculateFilter only computes into C, while CalculateAndStoreFilter also keeps the spec
        ' and coefficients in the bank. Equal coefficients show that both use the same design.
        Assert.True(DSP.CalculateFilter(Spec(3, 1000, 2, 6, 0), C))
        Assert.True(DSP.CalculateAndStoreFilter(3, Spec(3, 1000, 2, 6, 0)))
        Dim Stored As Define.Filter_t = DSP.GetFilterSpecAndCoeff(3)
        Assert.Equal(C, Stored.Coeff)
        Assert.Equal(1000.0, Stored.Spec.Fo)
        Assert.Equal(6.0, Stored.Spec.Boost)
        ' A spec is stored without touching the coefficients; one past Fs/2.1 is refused.
        Assert.True(DSP.SetFilterSpec(3, Spec(3, 2000, 1, 3, 0)))
        Assert.Equal(2000.0, DSP.GetFilterSpec(3).Fo)
        Assert.Equal(C, DSP.GetFilterSpecAndCoeff(3).Coeff)
        Assert.False(DSP.SetFilterSpec(3, Spec(3, 23000, 1, 3, 0)))
        ' A failed store leaves the filter flat; an invalid number changes nothing.
        Assert.False(DSP.CalculateAndStoreFilter(3, Spec(3, 23000, 1, 3, 0)))
        ' A flat filter is 1 at index 2 and 0 elsewhere, the same form FilterFlat gives.
        Assert.Equal({0.0, 0.0, 1.0, 0.0, 0.0}, DSP.GetFilterSpecAndCoeff(3).Coeff)
        Assert.False(DSP.CalculateAndStoreFilter(23, Spec(3, 1000, 2, 6, 0)))
        ' Filter 23 lies outside the bank, so its spec reads back with Type -1.
        Assert.Equal(-1, DSP.GetFilterSpec(23).Type)
    End Sub

    <Fact>
    Public Sub KeepsTheFilterBank()
        Dim DSP As DSPSIM = NewSim()
        Dim C(4) As Double
        Assert.True(DSP.SetFilterCoefficients(5, {0.1, 0.2, 0.5, 0.25, -0.5}))
        Assert.True(DSP.GetFilterCoefficients(5, C))
        Assert.Equal({0.1, 0.2, 0.5, 0.25, -0.5}, C)
        ' Each coefficient is three hex bytes. The separator passed goes between bytes, and the
        ' other of comma and semicolon goes between coefficients. The bytes match the value times
        ' 2^20 in 22-bit two's complement: 0.5 gives 080000, 0.1 rounds to 01999A, and -0.5 gives
        ' 400000 - 080000 = 380000.
        Assert.Equal("01,99,9A;03,33,33;08,00,00;04,00,00;38,00,00", DSP.GetFilterCoefficients(5, ","))
        Assert.Equal("01;99;9A,03;33;33,08;00;00,04;00;00,38;00;00", DSP.GetFilterCoefficients(5, ";"))
        ' Filter 0 gives an empty string rather than bytes.
        Assert.Equal("", DSP.GetFilterCoefficients(0, ","))
        DSP.CalculateAndStoreFilter(6, Spec(3, 100, 1, 3, 0))
        ' The move copies filter 5, so filter 7 ends up with the coefficients already read into C.
        Assert.True(DSP.MoveFilterToFilter(5, 7))
        Assert.Equal(C, DSP.GetFilterSpecAndCoeff(7).Coeff)
        Assert.False(DSP.MoveFilterToFilter(5, 23))
        ' A swap exchanges coefficients and spec together. Filter 6 takes what was copied into 7,
        ' and 7 takes the 100 Hz spec that was stored in 6.
        Assert.True(DSP.SwapFilters(6, 7))
        Assert.Equal(C, DSP.GetFilterSpecAndCoeff(6).Coeff)
        Assert.Equal(100.0, DSP.GetFilterSpec(7).Fo)
        DSP.FilterFlat(6)
        Assert.Equal({0.0, 0.0, 1.0, 0.0, 0.0}, DSP.GetFilterSpecAndCoeff(6).Coeff)
    End Sub

    <Fact>
    Public Sub ScalesFiltersThatOverflow()
        Dim DSP As DSPSIM = NewSim()
        Dim C(4) As Double
        ' A value of 3.0 at index 2 is past the range just under 2. Scaling multiplies by 1.999998
        ' / 3, so index 2 becomes 1.999998 and index 3 becomes 1.0 × 1.999998 / 3 = 3.999996 / 6.
        DSP.SetFilterCoefficients(1, {0.1, 0.2, 3.0, 1.0, 0.5})
        Assert.True(DSP.ScaleFilter(1))
        DSP.GetFilterCoefficients(1, C)
        Assert.Equal(1.999998, C(2), 6)
        Assert.Equal(3.999996 / 6, C(3), 6)
        ' Nothing to scale, or A terms out of range: no scaling.
        Assert.False(DSP.ScaleFilter(1))
        ' A large negative B is scaled by its size.
        DSP.SetFilterCoefficients(4, {0.1, 0.2, -3.0, 1.0, 0.5})
        Assert.True(DSP.ScaleFilter(4))
        DSP.GetFilterCoefficients(4, C)
        Assert.Equal(-1.999998, C(2), 6)
        DSP.SetFilterCoefficients(2, {2.5, 0, 1, 0, 0})
        ' A value of 2.5 at index 0 is not fixed by this scaling, so the call refuses. While
        ' filter 2 holds it, ScaleAllFilters reports False; once 2 is flat, the whole bank scales.
        Assert.False(DSP.ScaleFilter(2))
        Assert.False(DSP.ScaleAllFilters())
        DSP.FilterFlat(2)
        Assert.True(DSP.ScaleAllFilters())
        ' +12 dB on a unity filter needs a factor to stay below 2; +3 dB does not.
        DSP.FilterFlat(3)
        ' The factor keeps a boosted unity filter at or below 1.999998. A boost of 10^(3/20) ≈
        ' 1.41 needs no factor, while 10^(12/20) ≈ 3.98 needs 1.999998 / 3.98 ≈ 0.502.
        Assert.Equal(1.0, DSP.FilterGainAdjustCheck(3, 3))
        Assert.Equal(3.999996 / (2 * 10 ^ (12 / 20)), DSP.FilterGainAdjustCheck(3, 12), 6)
    End Sub

    <Fact>
    Public Sub GivesResponses()
        Dim DSP As DSPSIM = NewSim()
        DSP.CalculateAndStoreFilter(1, Spec(3, 1000, 2, 6, 0))
        DSP.CalculateAndStoreFilter(2, Spec(3, 1000, 2, 6, 0))
        ' Row 2 of the grid holds the frequencies, and each response is written into rows 0 and 1.
        ' That is why a fresh grid is made before each call.
        Dim Farray(,) As Double = LogGrid(DSP, 400)
        ' With True, row 0 is left in dB (6 at the peak), while the returned Value stays linear at
        ' 10^(6/20) ≈ 1.995. Index points at the column near 1000 Hz.
        Dim Peak As Define.ValueIndex_t = DSP.GetFilterResponse(1, Farray, True)
        Assert.Equal(10 ^ (6 / 20), Peak.Value, 2)
        Assert.Equal(6.0, Farray(0, Peak.Index), 1)
        Assert.InRange(Farray(2, Peak.Index), 950, 1050)
        Farray = LogGrid(DSP, 400)
        ' Two 6 dB peaks at the same frequency multiply: 1.995 × 1.995 ≈ 3.98, which is 12 dB.
        Assert.Equal(10 ^ (12 / 20), DSP.GetResponseOfFilters({1, 2}, Farray, False).Value, 2)
        ' Path 1 is filters 1 to 7 in cascade.
        Farray = LogGrid(DSP, 400)
        ' Filters 3 to 7 add no gain here, so path 1 reads the same 12 dB as filters 1 and 2
        ' alone.
        Assert.Equal(10 ^ (12 / 20), DSP.GetPathResponse(1, Farray, False).Value, 2)
        Assert.False(DSP.GetPathResponse(9, Farray))
        ' Path 8 with option bit 4 is the sub output: the sub path through its low-pass.
        DSP.SetOptionFlag(4, True)
        Farray = LogGrid(DSP, 400)
        Assert.True(DSP.GetPathResponse(8, Farray))
        ' The last of the 400 points sits at 20000 Hz. There the sub low-pass is more than 20 dB
        ' below the lowest point.
        Assert.Equal(20000.0, Farray(2, 399), 3)
        Assert.True(DB(Farray, 399) < DB(Farray, 0) - 20)
    End Sub

    <Fact>
    Public Sub LoadsFrequencyGrids()
        Dim DSP As DSPSIM = NewSim()
        ' The grid is given only two rows, and LoadLinearFreq remakes it with three, putting the
        ' frequencies in row 2.
        Dim Grid(1, 9) As Double
        ' Ten points 100 Hz apart run from 100 to 1000 Hz.
        Assert.Equal(10, DSP.LoadLinearFreq(1000, 100, Grid))
        Assert.Equal(3, Grid.GetLength(0))
        Assert.Equal(100.0, Grid(2, 0), 6)
        Assert.Equal(200.0, Grid(2, 1), 6)
        Assert.Equal(1000.0, Grid(2, 9), 6)
        Dim LogArray(2, 3) As Double
        ' A start of 5 still gives a first point of 20 Hz. Four points from 20 to 20000 step one
        ' decade each, so point 1 is 200 Hz.
        Assert.Equal(4, DSP.LoadLog10Freq(5, 20000, LogArray))
        Assert.Equal(20.0, LogArray(2, 0), 6)
        Assert.Equal(20000.0, LogArray(2, 3), 3)
        Assert.Equal(200.0, LogArray(2, 1), 3)
    End Sub

    <Fact>
    Public Sub CombinesAnExternalResponse()
        Dim DSP As DSPSIM = NewSim()
        DSP.CalculateAndStoreFilter(1, Spec(3, 1000, 2, 6, 0))
        Dim External(,) As Double = LogGrid(DSP, 200)
        ' This is a flat external response of 0.5 in row 0, over the same 200 frequencies as the
        ' grid.
        For I As Integer = 0 To 199
            External(0, I) = 0.5
        Next
        ' Once combined, filter 1's peak of about 1.995 reads about 0.998, so responses are
        ' multiplied by the external one.
        Assert.True(DSP.CombineFrequencyResponse(External, True))
        Dim Farray(,) As Double = LogGrid(DSP, 200)
        Assert.InRange(DSP.GetFilterResponse(1, Farray, False).Value, 0.99, 1.0)
        ' A 4-point array does not match and is refused. Afterwards filter 1 reads its own peak of
        ' about 1.995 again, so the earlier combination no longer applies.
        Assert.False(DSP.CombineFrequencyResponse(New Double(2, 3) {}, True))
        Farray = LogGrid(DSP, 200)
        Assert.InRange(DSP.GetFilterResponse(1, Farray, False).Value, 1.98, 2.0)
    End Sub

    <Fact>
    Public Sub KeepsTheDSPParameters()
        Dim DSP As DSPSIM = NewSim()
        ' Volumes are held just inside ±2: 3 becomes 1.999999 and -3 becomes -1.999999. 0.5 reads
        ' back as the bytes 08,00,00.
        DSP.SetVolumes(3, -3, 0.5)
        Assert.Equal(1.999999, DSP.GetLeftVolume())
        Assert.Equal(-1.999999, DSP.GetRightVolume())
        Assert.Equal("08,00,00", DSP.GetSubVolume(","))
        Dim LUT(39) As Double
        ' The main LUT is given 40 entries of I / 20. Entry 32 keeps 1.6, but entry 33 reads 0.
        For I As Integer = 0 To 39
            LUT(I) = I / 20
        Next
        DSP.SetMainLUT(LUT)
        Assert.Equal(1.6, DSP.GetMainLUTGain(32))
        Assert.Equal(0.0, DSP.GetMainLUTGain(33))
        ' This is a one-entry sub LUT. Its 5.0 is held at 1.999999, and entry 1, which is not
        ' given, reads 1.0.
        DSP.SetSubLUT({5.0})
        Assert.Equal(1.999999, DSP.GetSubLUTGain(0))
        Assert.Equal(1.0, DSP.GetSubLUTGain(1))
        ' SetLUT_Gains writes entry 4 of both tables: main 0.25, which reads as the bytes
        ' 04,00,00, and sub 0.75.
        DSP.SetLUT_Gains(0.25, 0.75, 4)
        Assert.Equal("04,00,00", DSP.GetMainLUTGain(4, ","))
        Assert.Equal(0.75, DSP.GetSubLUTGain(4))
        ' Both compressor gains land on the form's LUTgain. The main comes from 12 and reads
        ' 10^(6/20) ≈ 1.995; the sub comes from -6 and reads 10^(-6/20) ≈ 0.501.
        DSP.SetCompressorsGain(12, -6)
        Assert.Equal(10 ^ (6 / 20), DSPSIM.DSPform.LUTgain.MainLUT, 6)
        Assert.Equal(10 ^ (-6 / 20), DSPSIM.DSPform.LUTgain.SubLUT, 6)
        ' The fourth gain, 4, is held at 1.999999. The gain of -0.25 reads as 3C,00,00, which is
        ' 400000 - 040000.
        DSP.SetGains(0.25, 0.5, -0.25, 4)
        Assert.Equal(0.25, DSP.GetLeftInGain())
        Assert.Equal(0.5, DSP.GetRightInGain())
        Assert.Equal(-0.25, DSP.GetSubToLeftGain())
        Assert.Equal(1.999999, DSP.GetSubToRightGain())
        Assert.Equal("3C,00,00", DSP.GetSubToLeftGain(","))
        ' Delays are held in range: 5 becomes 3.4 and -1 becomes 0.
        DSP.SetDelays(5, -1, 1.5)
        Assert.Equal(3.4, DSP.GetLeftDelay())
        Assert.Equal(0.0, DSP.GetRightDelay())
        Assert.Equal(1.5, DSP.GetSubDelay())
        ' SetOptionFlag returns the state before the change. It gives False when setting a clear
        ' bit and True when clearing a set one.
        Assert.False(DSP.SetOptionFlag(&H4UI, True))
        Assert.True(DSP.GetOptionFlag(&H4UI))
        Assert.True(DSP.SetOptionFlag(&H4UI, False))
        Assert.False(DSP.GetOptionFlag(&H4UI))
    End Sub

    <Fact>
    Public Sub ParameterFilesRoundTrip()
        Dim DSP As DSPSIM = NewSim()
        DSP.CalculateAndStoreFilter(9, Spec(3, 400, 3, -4, 0))
        ' Filter 22 is given a gain of -2, so the round trip shows that Gain survives the file as
        ' well as Fo.
        DSP.CalculateAndStoreFilter(22, Spec(1, 5000, 0.7, 0, -2))
        DSP.SetVolumes(0.5, 0.25, 1.5)
        DSP.SetDelays(1, 2, 3)
        DSP.SetLUT_Gains(0.5, 0.125, 7)
        DSP.SetGetRMCFlags(&H100000UI, True)
        DSP.SetAverageSoundLevel(-31.5)
        Dim C(4) As Double
        DSP.GetFilterCoefficients(9, C)
        ' These parameters are taken before writing, to compare with what the second instance
        ' reads back.
        Dim Parameters As Define.RMC_t = DSP.Get_RMC_Parameters(Nothing)
        Dim File As String = Folder & "parameters.txt"
        Assert.True(DSP.WriteParametersFile(File))

        Dim Other As DSPSIM = NewSim()
        ' RMCparameters and DSPform are reached through the type name, so both instances share
        ' them. Resetting to defaults first means the comparison below passes only if the file
        ' restores the values.
        Other.Default_RMC_Parameters()
        Assert.True(Other.ReadParametersFile(File))
        Dim Back(4) As Double
        Other.GetFilterCoefficients(9, Back)
        Assert.Equal(C, Back)
        Assert.Equal(5000.0, Other.GetFilterSpec(22).Fo)
        Assert.Equal(-2.0, Other.GetFilterSpec(22).Gain)
        Assert.Equal(0.25, Other.GetRightVolume())
        Assert.Equal(3.0, Other.GetSubDelay())
        Assert.Equal(0.5, Other.GetMainLUTGain(7))
        Assert.Equal(0.125, Other.GetSubLUTGain(7))
        Assert.Equal(Parameters, Other.Get_RMC_Parameters(Nothing))
        Assert.True(Other.GetRMCFlag(&H100000UI))
        Assert.Equal(-31.5, Other.GetAverageSoundLevel())
    End Sub

    <Fact>
    Public Sub ParameterFileReadFailsWithoutTheDSPSection()
        Dim DSP As DSPSIM = NewSim()
        Dim File As String = Folder & "rmc-only.txt"
        ' A file written by WriteRMC_Parameters holds RMC parameters only. ReadRMC_Parameters
        ' reads it back, but ReadParametersFile, which also needs the DSP section, returns False.
        Assert.True(DSP.WriteRMC_Parameters(File))
        Assert.True(DSP.ReadRMC_Parameters(File))
        Assert.False(DSP.ReadParametersFile(File))
        Assert.False(DSP.ReadParametersFile(Folder & "missing.txt"))
    End Sub

    <Fact>
    Public Sub RunsCommandsAndBatchFiles()
        Dim DSP As DSPSIM = NewSim()
        ' A PEAKING command names the frequency, Q, boost and gain, and the filter that takes
        ' them.
        Assert.True(DSP.Command("PEAKING F=800 Q=2 B=-5 G=0 FILTER=4"))
        Assert.Equal(800.0, DSP.GetFilterSpec(4).Fo)
        Assert.Equal(-5.0, DSP.GetFilterSpec(4).Boost)
        ' VOLUME takes dB for left, right and sub: -6 dB is about 0.501 linear and +6 dB about
        ' 1.995.
        Assert.True(DSP.Command("VOLUME L=-6 R=0 S=6"))
        Assert.Equal(10 ^ (-6 / 20), DSP.GetLeftVolume(), 6)
        Assert.Equal(10 ^ (6 / 20), DSP.GetSubVolume(), 6)
        ' POLARITY inverts each channel listed with a trailing minus, here left and sub; right
        ' stays positive.
        Assert.True(DSP.Command("POLARITY VL- VS-"))
        Assert.True(DSP.GetLeftVolume() < 0)
        Assert.True(DSP.GetRightVolume() > 0)
        Assert.True(DSP.GetSubVolume() < 0)
        ' A new volume keeps the polarity; a muted channel takes the level given.
        Assert.True(DSP.Command("VOLUME L=-6 R=-120 S=6"))
        Assert.Equal(-10 ^ (-6 / 20), DSP.GetLeftVolume(), 6)
        Assert.True(DSP.Command("VOLUME L=-6 R=-3 S=6"))
        Assert.Equal(10 ^ (-3 / 20), DSP.GetRightVolume(), 6)
        Assert.False(DSP.Command("NONSENSE"))
        ' A rejected command reports its error on the form's MessageBoard control.
        Assert.Equal("Invalid Command", DSP.GetFilterObject().Controls.Find("MessageBoard", True)(0).Text)
        Dim Batch As String = Folder & "batch.txt"
        ' A batch file holds its commands between [BATCH] and [END], and the ; line before them is
        ' a comment.
        IO.File.WriteAllLines(Batch, {"; test", "[BATCH]", "LOWPASS F=300 Q=0.7 G=0 FILTER=15", "GAINS LinS=-6 RinS=-6", "[END]"})
        Assert.True(DSP.Command("BATCH " & Batch))
        Dim Samples As String = Folder & "tarray.txt"
        ' The % lines give Type, Fs, Fbin, Flags and Scale before [DATA]. Each data row is time
        ' and then value, so the row at 1/8000 s gives sample 1 the value -0.5.
        IO.File.WriteAllLines(Samples, {"% Type=1", "% Fs=8000", "% Fbin=0", "% Flags=0", "% Scale=1", "% [DATA]", "0,0.5,0", "0.000125,-0.5,0"})
        Assert.True(DSP.Command("LOAD TARRAY " & Samples))
        Assert.Equal(2, FilterDesign_c.Wav.Tarray.Samples)
        Assert.Equal(-0.5, FilterDesign_c.Wav.Tarray.Signal(0, 1))
        ' The batch commands have run by this point: its two lines set filter 15 and the left
        ' input gain.
        Assert.Equal(300.0, DSP.GetFilterSpec(15).Fo)
        Assert.Equal(10 ^ (-6 / 20), DSP.GetLeftInGain(), 6)
        ' An inverted input gain stays negative when a new level is given.
        Assert.True(DSP.Command("POLARITY LinS-"))
        Assert.True(DSP.Command("GAINS LinS=-12 RinS=-6"))
        Assert.Equal(-10 ^ (-12 / 20), DSP.GetLeftInGain(), 6)
    End Sub

    <Fact>
    Public Sub KeepsMessages()
        Dim DSP As DSPSIM = NewSim()
        ' The message string is emptied so that only the messages sent below are read back.
        DSP.SetMessageString("")
        DSP.SendMessage("one", False)
        DSP.SendMessage(" two", True)
        Assert.Equal("one two", DSP.GetMessages())
        ' MessagesOnOff returns the previous state. While messages are off, sent text is not kept.
        Assert.True(DSP.MessagesOnOff(False))
        DSP.SendMessage("three", False)
        Assert.Equal("one two", DSP.GetMessages())
        Assert.False(DSP.MessagesOnOff(True))
        ' Once messages are on again, only text sent after that point comes back: four, without
        ' the earlier one two.
        DSP.SendMessage("four", False)
        Assert.Equal("four", DSP.GetMessages())
    End Sub

    <Fact>
    Public Sub WritesAndReadsWaveFiles()
        Dim DSP As DSPSIM = NewSim()
        Dim File As String = Folder & "sine.wav"
        ' 1000 Hz at 8000 Hz for 10 ms gives 80 samples. 4000 Hz, half the sampling rate, is
        ' refused.
        Assert.True(DSP.MakeSineWave(1000, 8000, 0.5, 10, File))
        Assert.False(DSP.MakeSineWave(4000, 8000, 0.5, 10, File & "x"))
        Dim Header As New Define.WaveFileHeader_t
        ' Given a header to fill, GetWavInfo returns the sample count. Without one, it returns a
        ' text summary, or an error string for a file that cannot be read.
        Assert.Equal(80, DSP.GetWavInfo(File, Header))
        Assert.Equal(8000, Header.SamplingFreq)
        Assert.Equal(2US, Header.NumberOfChannels)
        Assert.Matches("8000Hz.* 80 samples", DSP.GetWavInfo(File))
        Assert.Equal("Error reading wave file", DSP.GetWavInfo(Folder & "missing.wav"))
        Dim Samples(2, 99) As Double
        ' The array may be larger than the file: 80 samples are read into 100 columns. Sample 1 is
        ' 0.5 × sin(2π × 1000 / 8000).
        Assert.Equal(80, DSP.ReadWavFile(Samples, File))
        Dim Peak As Double = 0
        For I As Integer = 0 To 79
            Peak = Math.Max(Peak, Math.Abs(Samples(0, I)))
        Next
        Assert.Equal(0.5, Peak, 2)
        Assert.Equal(0.5 * Math.Sin(2 * Math.PI / 8), Samples(0, 1), 3)
        ' A file that cannot be read gives 0 samples.
        Assert.Equal(0, DSP.ReadWavFile(Samples, Folder & "missing.wav"))
        ' A wave of no samples reads none, into an array not yet made.
        Assert.True(DSP.MakeSineWave(1000, 8000, 0.5, 0, Folder & "empty.wav"))
        Assert.Equal(0, DSP.ReadWavFile(Nothing, Folder & "empty.wav"))
        ' Channels in opposite polarity are read as their difference.
        DSPSIM.RMCparameters.PolarityFlags = RoomParameters.InvertPolarity Or RoomParameters.InvertMono Or RoomParameters.InvertSub Or RoomParameters.SwapSub
        Assert.True(DSP.MakeSineWave(1000, 8000, 0.5, 10, File))
        DSP.ReadWavFile(Samples, File)
        Assert.Equal(0.5 * Math.Sin(2 * Math.PI / 8), Samples(0, 1), 3)
    End Sub

    <Fact>
    Public Sub MakesTheRMCFiles()
        Dim DSP As DSPSIM = NewSim()
        ' Both signal levels are set to 0.9 before the files are made.
        DSP.setSignalScalingLevel(0.9, 0.9)
        ' Everything but the calibrated reference, which only the loop-back test makes.
        Assert.Equal(-25, DSP.MakeRMCFiles())
        For Each Name As String In {"FREQ_SWEEP.wav", "TEST_TONE.wav", "LOW_TEST_TONE.wav", "NOISE_SIGNAL.wav", "SWEEP_FFT.txt",
                                    "FLIP_REF_FFT.txt", "DEFAULT_RMC_PARAMETERS.txt"}
            Assert.True(IO.File.Exists(Folder & Name), Name)
        Next
        Dim Noise(2, 16383) As Double
        ' 16384 noise samples are read. The sum of three squares only shows that the samples are
        ' not all zero.
        Assert.Equal(16384, DSP.ReadWavFile(Noise, Folder & "NOISE_SIGNAL.wav"))
        Assert.InRange(Noise(0, 100) ^ 2 + Noise(0, 200) ^ 2 + Noise(0, 300) ^ 2, 0.000001, 3)
        ' The tone is at the default RMC amplitude, 0.9, of the loop-back level.
        Dim Tone(2, 1999) As Double
        Assert.Equal(2000, DSP.ReadWavFile(Tone, Folder & "TEST_TONE.wav"))
        Assert.Equal(0.9 * 0.9, Enumerable.Range(0, 2000).Max(Function(I) Tone(0, I)), 2)
    End Sub

    <Fact>
    Public Sub PlotsIntoThePlotWindow()
        Dim DSP As DSPSIM = NewSim()
        DSP.CalculateAndStoreFilter(4, Spec(3, 1000, 2, 6, 0))
        ' By default, PlotFilter draws 1000 points on trace 0, with X in Hz and Y as linear gain.
        Assert.True(DSP.PlotFilter(4))
        Dim Plot As AxiPlotLibrary.AxiPlotX = DSPSIM.DSPform.MyPlot.GraphObject
        Dim Points As List(Of Drawing.PointF) = PlotPoints(Plot, 0)
        Assert.Equal(1000, Points.Count)
        Dim Top As Drawing.PointF = Points(0)
        For Each P As Drawing.PointF In Points
            If P.Y > Top.Y Then Top = P
        Next
        Assert.InRange(Top.X, 950, 1050)
        Assert.Equal(10 ^ (6 / 20), Top.Y, 2)
        ' In dB the same peak reads 6.
        Dim Options As Define.PlotOptions_t = DSP.GetPlotOptions()
        Options.YaxisDB = True
        DSP.SetPlotOptions(Options)
        Assert.True(DSP.PlotFilter(4))
        Assert.Equal(6.0, PlotPoints(Plot, 0).Max(Function(P) P.Y), 1)
        ' A low-pass falls more than the 40 dB span, which the axis keeps.
        DSP.CalculateAndStoreFilter(5, Spec(1, 1000, 0.7, 0, 0))
        Assert.True(DSP.PlotFilter(5))
        Assert.Equal(40.0, Plot.YAxis(0).Span, 6)
        Assert.True(DSP.PlotPath(1))
        Assert.False(DSP.PlotFilter(23))
        DSP.GraphCompressorLUT()
        ' The compressor LUT graph has 33 points, as many as the LUT entries that keep their
        ' values.
        Assert.Equal(33, PlotPoints(FilterDesign_c.GraphLUT.AxiPlotX2, 0).Count)
        ' An FFT on trace 2 sits at its bins; a linear range of negative values keeps Min below Max.
        Dim Spectrum As New CM_SIGNAL_MATHS_1.SignalArray_t(8, "FFT") With {.Type = 5, .Fs = 80, .Fbin = 10, .Samples = 8, .Flags = 8192, .Scale = 1}
        Assert.True(DSPSIM.DSPform.PlotSignalArray(Spectrum, 2, ""))
        ' Point 3 of the spectrum lands at 3 × Fbin = 30 Hz.
        Assert.Equal(30.0F, PlotPoints(Plot, 2)(3).X)
        Dim Values As New CM_SIGNAL_MATHS_1.SignalArray_t(4, "Values") With {.Samples = 4}
        For I As Integer = 0 To 3
            Values.Signal(0, I) = -0.5 - I * 0.01
        Next
        Assert.True(DSPSIM.DSPform.PlotSignalArray(Values, 0, ""))
        ' All four values are negative, and the axis still has a positive span.
        Assert.True(Plot.YAxis(0).Span > 0)
    End Sub

    <Fact>
    Public Sub MakesAndPlotsWaveFiles()
        Dim DSP As DSPSIM = NewSim()
        ' The test tone has 2000 samples. Its wave plot has one point per sample, and its FFT plot
        ' has 1024 points.
        DSP.CreateTestTone()
        Dim Header As New Define.WaveFileHeader_t
        Assert.Equal(2000, DSP.GetWavInfo(Folder & "TEST_TONE.wav", Header))
        DSP.PlotWaveFile(Folder & "TEST_TONE.wav")
        Assert.Equal(2000, PlotPoints(DSPSIM.DSPform.MyPlot.GraphObject, 0).Count)
        DSP.PlotWaveFileFFT(Folder & "TEST_TONE.wav")
        Assert.Equal(1024, PlotPoints(DSPSIM.DSPform.MyPlot.GraphObject, 0).Count)
        ' The default folder comes back for an empty name.
        DSP.SetRootDirectory("")
        Assert.EndsWith("DRADETIA Professional\MSC1\", DSP.GetRootDirectory())
    End Sub

    <Fact>
    Public Sub ListensToTheRoom()
        Dim DSP As DSPSIM = NewSim()
        ' The lowest level reads -100 dB, the same floor LinearToDecibels gives for zero.
        Dim Quiet As Define.MinMax_t = DSP.Listen(True)
        Assert.InRange(Quiet.IndexMax, 1800, 16384)
        Assert.Equal(-100.0, Quiet.Min)
    End Sub

    <Fact>
    Public Sub GivesTheToneControlResponse()
        Dim DSP As DSPSIM = NewSim()
        Dim Farray(,) As Double = LogGrid(DSP, 300)
        ' Bass is +6 dB at 100 Hz and treble is -6 dB at 5000 Hz. The lowest grid point reads +6,
        ' 1000 Hz reads 0 and the highest point -6, and the call returns the point count.
        Dim TC As New Define.ToneControl_t With {.BassGain = 6, .BassFreq = 100, .TrebleGain = -6, .TrebleFreq = 5000}
        Assert.Equal(300, DSP.GetToneControlResponse(TC, Farray, False))
        Assert.Equal(6.0, DB(Farray, 0), 0)
        Assert.Equal(0.0, DB(Farray, Column(Farray, 1000)), 0)
        Assert.Equal(-6.0, DB(Farray, 299), 0)
        ' In dB, row 0 holds the gains.
        Farray = LogGrid(DSP, 300)
        DSP.GetToneControlResponse(TC, Farray, True)
        Assert.Equal({6.0, -6.0}, {Math.Round(Farray(0, 0)), Math.Round(Farray(0, 299))})
    End Sub

    <Fact>
    Public Sub ConvertsDecibels()
        Dim DSP As DSPSIM = NewSim()
        ' 20·log10(2) dB converts back to 2. LinearToDecibels takes the size of a negative value,
        ' so -0.5 gives -6.0206, and 0 gives the -100 dB floor.
        Assert.Equal(2.0, DSP.DecibelsToLinear(20 * Math.Log10(2)), 9)
        Assert.Equal(-6.0206, DSP.LinearToDecibels(-0.5), 4)
        Assert.Equal(-100.0, DSP.LinearToDecibels(0))
    End Sub
End Class
