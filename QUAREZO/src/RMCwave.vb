' Measures a room's response through the sound card and turns its resonances into correction
' filters. Test signals (sweep, tone, noise) are synthesised by GenerateSignal and written as
' 16-bit stereo WAV files, and recordings are taken through MCI while they play. The captured
' bytes are unpacked into the shared Tarray and transformed into Farray, then aligned by
' correlating with a time-reversed sweep spectrum, smoothed, and scanned for peaks that
' CalculateRMCFilters stores through DSPform. Settings and measured results live in the global
' RMCparameters, which most methods read and several overwrite. CreateRMCFiles must have written
' the sweep, its spectrum and the flipped reference before StartRMC or GetRoomFFT runs, since the
' analysis reads those files back.
Imports CM_SIGNAL_MATHS_1.Define
Public Class Wave_c
#Region "DECLARATIONS AND LOW LEVEL CODE"
    ''' <summary>
    ''' Playback hook used by SoundOutFunction in place of PlaySound when the DeBug flag is set;
    ''' while it is Nothing those plays return False.
    ''' </summary>
    Friend SoundOut As TemplateSoundOut = Nothing
    ''' <summary>
    ''' Gate for PlaceMessage. CreateRMCFiles and the loop-back tests replace it for their run and
    ''' put the old value back afterwards.
    ''' </summary>
    Friend TextOnOff As Boolean = True
    ''' <summary>
    ''' PlaceMessage appends to or replaces this text only when it is already non-Nothing, so it
    ''' stays Nothing until something assigns it, such as LoadWaveFile's file-not-found message.
    ''' </summary>
    Friend MessageText As String = Nothing
    ''' <summary>
    ''' Set by SetUpFilingSystem and always ending in a backslash; WorkDirectory and
    ''' DSPfilesDirectory are set equal to it there.
    ''' </summary>
    Friend RootDirectory As String
    Friend DSPfilesDirectory As String
    Friend WorkDirectory As String
    ''' <summary>
    ''' Full paths built by SetUpFilingSystem from the two directories. SetCalibrateWaveName and
    ''' SetCaptureWaveName can replace the first two afterwards, and every generator, loader and
    ''' exporter below reads these fields rather than taking paths from callers.
    ''' </summary>
    Friend CalibrateFileName As String
    Friend CapturedWave_FileName As String
    Friend SweepFileName As String
    Friend SweepFFT_FileName As String
    Friend CalibRef_FileName As String
    Friend FlipFFTrefFileName As String
    Friend ToneWaveFileName As String
    Friend ToneWaveFileName2 As String
    Friend NoiseSignal_FileName As String
    Friend RMC_Filters_FileName As String
    Friend RMC_Parameters_FileName As String
    Friend TestWave_FileName As String
    Friend RoomTime_FileName As String
    Friend RoomRawFFT_FileName As String
    Friend RoomFFT_FileName As String
    Friend RMC_FFT_FileName As String
    Friend RoomWindowedFFT_FileName As String
    Friend RoomDeltaFFT_FileName As String
    Friend Correlation_FileName As String
    Friend RMC_Resonances_FileName As String
    Friend Selected_RMC_Mode As Integer = -1

    ''' <summary>
    ''' ANSI MCI command interface. It returns 0 on success or an error code that DisplayMCIerror
    ''' turns into text; any reply lands zero-terminated in the byte buffer.
    ''' </summary>
    Friend Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" _
    (ByVal lpstrCommand As String, ByVal lpstrReturnString As Byte(), ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer
    Friend Declare Function mciErrorString Lib "winmm.dll" Alias "mciGetErrorStringA" _
    (ByVal fdwError As UInt32, ByVal lpszErrorText As Byte(), ByVal cchErrorText As UInt32) As Boolean
    ''' <summary>
    ''' Callers OR in SND_FILENAME so the string is taken as a file path. A flag value of zero plays
    ''' synchronously and returns when the sound ends.
    ''' </summary>
    Friend Declare Function PlaySound Lib "winmm.dll" Alias _
    "PlaySoundA" (ByVal lpszSoundName As String, ByVal NullModuleHandle As System.ModuleHandle, ByVal uFlags As UInt32) As UInt32
    ''' <summary>
    ''' The 32-bit volume word holds the left level in its low 16 bits and the right level in its
    ''' high 16 bits; GetWaveOutVolumes and SetWaveOutVolumes unpack and pack it for device 0.
    ''' </summary>
    Friend Declare Function WaveOutGetVolume Lib "winmm.dll" Alias "waveOutGetVolume" _
    (ByVal wDeviceID As Integer, ByRef lpdwvolume As Long) As Integer
    Friend Declare Function WaveOutSetVolume Lib "winmm.dll" Alias "waveOutSetVolume" _
    (ByVal wDeviceID As Integer, ByVal dwVolume As UInt32) As Integer

    ''' <summary>
    ''' One zero byte, passed with length 0 as the reply buffer for MCI commands whose reply is not
    ''' read.
    ''' </summary>
    Friend ReadOnly NullString As Byte() = New Byte() {0}
    ''' <summary>
    ''' Pixel position of the VU panel's bottom edge, taken from FilterDesign_c.MyRMC when the
    ''' object is built.
    ''' </summary>
    Friend LevelLineLength As Integer
    ''' <summary>
    ''' Shared working arrays of 16384 columns. Tarray holds time signals and Farray spectra. Most
    ''' analysis methods overwrite them in place, so each run discards the previous contents. Row 0
    ''' carries the value or real part, row 1 the imaginary part or second channel, and row 2 the
    ''' frequency axis when a text file is loaded.
    ''' </summary>
    Friend Tarray As New CM_SIGNAL_MATHS_1.SignalArray_t(16384, "T")
    Friend Farray As New CM_SIGNAL_MATHS_1.SignalArray_t(16384, "F")
    Friend Harray As New CM_SIGNAL_MATHS_1.SignalArray_t(16384, "H")
    ''' <summary>
    ''' Set by the Tick handlers and polled by WaitForTimer and WaitForTimer2.
    ''' </summary>
    Private Timer1Ellapsed As Boolean = False
    Private Timer2Ellapsed As Boolean = False
    ''' <summary>
    ''' Tick events arrive through the message loop, which is why the wait loops pump
    ''' Application.DoEvents while polling the flags.
    ''' </summary>
    Private WithEvents Timer1 As New Timer()
    Private WithEvents Timer2 As New Timer()
    ''' <summary>
    ''' Computed once by the constructor from AirTemperature.
    ''' </summary>
    Private SpeedOfSound As Double
    Private AirTemperature As Double
    ''' <summary>
    ''' Peak amplitude given to the sweep, test sweep and noise generators; SignalScaleLoopBack
    ''' multiplies the requested amplitude of tones.
    ''' </summary>
    Friend SignalScale As Double
    Friend SignalScaleLoopBack As Double
    ''' <summary>
    ''' Supplies the window functions and transforms used by TakeFFT, WindowedAverage and the
    ''' correlation methods.
    ''' </summary>
    Friend Fourier As New DORRODEX.Spectral_Windows
    ''' <summary>
    ''' Recording format filled by Capture_Initialize and handed out by GetWaveParameters.
    ''' </summary>
    Friend WavParams As WaveParameters_t
#End Region 'Declarations and low level

#Region "INITIALISATION"
    ''' <summary>
    ''' Order matters here. DefaultRMC overwrites every parameter including Fs and Samples, so the
    ''' requested rate is applied after it. ResetSignalArrays runs after that, so the working arrays
    ''' carry the final rate. The handlers are attached here, but the timers stay disabled until a
    ''' wait starts.
    ''' </summary>
    Public Sub New(ByVal RMC_SamplingFrequency As Double)
        SetUpFilingSystem(path & "")
        RMCparameters.Samples = 16384
        ' Reads FilterDesign_c.MyRMC, so that object must already exist when this class is
        ' constructed.
        LevelLineLength = FilterDesign_c.MyRMC.VuMeterPanel.Height + FilterDesign_c.MyRMC.VuMeterPanel.Location.Y
        DefaultRMC()
        ' The given rate replaces DefaultRMC's; a zero rate falls back to 8000 Hz.
        RMCparameters.Fs = RMC_SamplingFrequency
        If RMCparameters.Fs = 0 Then RMCparameters.Fs = 8000
        ResetSignalArrays()
        AirTemperature = 25
        ' At 25 degrees: 331.3 × sqrt(1 + 25/273.15) = 331.3 × 1.0448 ≈ 346.1 m/s.
        SpeedOfSound = Speed_Of_Sound()
        Timer1.Enabled = False
        Timer2.Enabled = False
        AddHandler Timer1.Tick, AddressOf Timer1Event
        AddHandler Timer2.Tick, AddressOf Timer2Event
    End Sub

    Friend Function Speed_Of_Sound() As Double
        ' Speed of sound in m/s from AirTemperature in degrees Celsius: 331.3 at 0, rising with
        ' the square root of absolute temperature.
        Return 331.3 * Math.Sqrt(1 + AirTemperature / 273.15)
    End Function

    ''' <summary>
    ''' Builds every file name from one root and makes sure the folder exists. An empty argument
    ''' falls back to path. Any exception jumps to Failed and returns False, leaving whichever names
    ''' were already assigned; otherwise the result is True.
    ''' </summary>
    Friend Function SetUpFilingSystem(ByVal Root_Dir As String) As Boolean
        On Error GoTo Failed
        SetUpFilingSystem = True
        If Root_Dir = "" Then
            RootDirectory = path & ""
        Else
            RootDirectory = Root_Dir
        End If
        ' Without the trailing backslash, "C:\Data" & "SWEEP_FFT.txt" would name a file in the
        ' parent folder.
        If Not RootDirectory.EndsWith("\") Then RootDirectory &= "\"
        ' Both sub-directories equal the root, so all files share one folder and the three
        ' creations below target the same path. Creating a directory that already exists does not
        ' throw.
        WorkDirectory = RootDirectory & ""
        DSPfilesDirectory = RootDirectory & ""
        CalibrateFileName = DSPfilesDirectory & "CALIBRATE_SWEEP.wav"
        CapturedWave_FileName = WorkDirectory & "CAPTURED_WAVE.wav"
        SweepFileName = DSPfilesDirectory & "FREQ_SWEEP.wav"
        SweepFFT_FileName = DSPfilesDirectory & "SWEEP_FFT.txt"
        CalibRef_FileName = DSPfilesDirectory & "CALIBRATED_REF_FFT.txt"
        FlipFFTrefFileName = DSPfilesDirectory & "FLIP_REF_FFT.txt"
        ToneWaveFileName = DSPfilesDirectory & "TEST_TONE.wav"
        ToneWaveFileName2 = DSPfilesDirectory & "LOW_TEST_TONE.wav"
        TestWave_FileName = DSPfilesDirectory & "TEST_WAVE.wav"
        NoiseSignal_FileName = DSPfilesDirectory & "NOISE_SIGNAL.wav"
        RMC_Filters_FileName = WorkDirectory & "DSP_PARAMETERS.filter"
        RMC_Parameters_FileName = DSPfilesDirectory & "DEFAULT_RMC_PARAMETERS.txt"
        RoomTime_FileName = WorkDirectory & "ROOM_TIME_RESPONSE.wav"
        RoomRawFFT_FileName = WorkDirectory & "RAW_ROOM_FFT.txt"
        RoomFFT_FileName = WorkDirectory & "ROOM_FFT.txt"
        RMC_FFT_FileName = WorkDirectory & "MAG_ROOM_FFT.txt"
        RoomWindowedFFT_FileName = WorkDirectory & "MAG_ROOM_FFT_WINDOWED.txt"
        RoomDeltaFFT_FileName = WorkDirectory & "ROOM_DELTA_FFT.txt"
        Correlation_FileName = WorkDirectory & "CORRELATION.txt"
        RMC_Resonances_FileName = WorkDirectory & "RMC_RESONANCES.txt"

        If Not My.Computer.FileSystem.DirectoryExists(RootDirectory) Then
            My.Computer.FileSystem.CreateDirectory(RootDirectory)
            My.Computer.FileSystem.CreateDirectory(WorkDirectory)
            My.Computer.FileSystem.CreateDirectory(DSPfilesDirectory)
        Else
            If Not My.Computer.FileSystem.DirectoryExists(WorkDirectory) Then
                My.Computer.FileSystem.CreateDirectory(WorkDirectory)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(DSPfilesDirectory) Then
                My.Computer.FileSystem.CreateDirectory(DSPfilesDirectory)
            End If
        End If
        Exit Function
Failed: Return False
    End Function

    ''' <summary>
    ''' Sets every parameter to its starting value: frequencies in Hz, levels in dB, the PID gains
    ''' used by SoundCalibrate, and Fs 8000 with 16384 samples. The 10–2000 Hz sweep fits
    ''' CheckRMCparameters's Fs/4 limit exactly at 8000 Hz.
    ''' </summary>
    Friend Sub DefaultRMC()
        RMCparameters.PolarityFlags = 0
        RMCparameters.SweepLowHz = 10
        RMCparameters.SweepHighHz = 2000
        RMCparameters.MedianStartHz = 700
        RMCparameters.MedianEndHz = 1800
        RMCparameters.RMChighHz = 1000
        RMCparameters.RMClowHz = 20
        RMCparameters.IgnoreFreqH = 0
        RMCparameters.IgnoreFreqL = 0
        RMCparameters.MaxResonances = 5
        RMCparameters.MaxQ = 20
        RMCparameters.Qskew = 4
        RMCparameters.Threshold = 3
        RMCparameters.AmbientNoise = -80
        RMCparameters.NoiseData = -96
        RMCparameters.HighSignalLevel = -4
        RMCparameters.LowSignalLevel = -22
        RMCparameters.SpectralWindow = 0
        RMCparameters.SpectralBeta = 2.5
        RMCparameters.Window_Bins = 31
        RMCparameters.WinType = 3
        RMCparameters.Beta_F1 = 100
        RMCparameters.Beta_F2 = 500
        RMCparameters.Beta_1 = 8
        RMCparameters.Beta_2 = 2
        RMCparameters.Fs = 8000
        RMCparameters.Samples = 16384
        RMCparameters.ToneFrequency = 500
        RMCparameters.ToneAmplitude = 0.9
        RMCparameters.FlyTime = 0
        RMCparameters.MeasuredDelay = 0
        RMCparameters.MeasuredLinearity = 0
        RMCparameters.MaxFlyTime = 100
        RMCparameters.CorrelationQuality = -30
        RMCparameters.MeasuredCorrelationQ = -100
        RMCparameters.MeasuredAverage = -100
        RMCparameters.MeasuredPeak = -100
        RMCparameters.SubFrequency = 80
        RMCparameters.CalibrationLow = -28
        RMCparameters.CalibrationHigh = -16
        RMCparameters.CalibrationHigh = -16
        RMCparameters.LoopBackLow = -20
        RMCparameters.LoopBackHigh = -14
        RMCparameters.DeltaSlope = 2
        RMCparameters.DiffAlpha = 0.6
        RMCparameters.PropGain = 3
        RMCparameters.IntegralGain = 0.4
        RMCparameters.DerivGain = 0.2
        RMCparameters.PIDloops = 100
        RMCparameters.LinearityDeviation = 3
        RMCparameters.SystemDelay = 0
        RMCparameters.MeasuredMedian = -100
        RMCparameters.UsedRMCMedian = -100
        ' Multiplier that GetRoomFFT applies to Farray when asked to scale the spectrum.
        RMCparameters.FFTscale = 32
        RMCparameters.DCscale = 3.922
        RMCparameters.UseFilters = &H3FFF
        RMCparameters.FFT_Averages = 1
        RMCparameters.OptionsFlags = &H63FDD4
    End Sub

    ''' <summary>
    ''' Empties the three working arrays without reallocating them. Each is stamped with the current
    ''' Fs, zero Samples and unit Scale, and its name and type are restored.
    ''' </summary>
    Friend Sub ResetSignalArrays()
        With Tarray
            .Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
            .Fs = RMCparameters.Fs
            .Fbin = 0
            .Flags = 0
            .Samples = 0
            .Name = "T"
            .Scale = 1

            ' For a two-dimensional array Length counts every element, so all rows are cleared.
            Array.Clear(.Signal, 0, .Signal.Length)
        End With
        With Farray
            .Type = CM_SIGNAL_MATHS_1.Define.SignalType.Frequency
            .Fs = RMCparameters.Fs
            .Fbin = 0
            .Flags = 0
            .Samples = 0
            .Name = "F"
            .Scale = 1

            Array.Clear(.Signal, 0, .Signal.Length)
        End With
        With Harray
            .Type = CM_SIGNAL_MATHS_1.Define.SignalType.Unknown
            .Fs = RMCparameters.Fs
            .Fbin = 0
            .Flags = 0
            .Samples = 0
            .Name = "H"
            .Scale = 1

            Array.Clear(.Signal, 0, .Signal.Length)
        End With
    End Sub

    ''' <summary>
    ''' Leaves the pair in ascending order; equal values and already-ordered pairs are untouched.
    ''' </summary>
    Friend Sub SwapLowHigh(ByRef Low As Double, ByRef High As Double)
        Dim Temp As Double
        If Low > High Then
            Temp = Low
            Low = High
            High = Temp
        End If
    End Sub

    ''' <summary>
    ''' Clamps RMCparameters in place and returns False if any value had to be changed to fit;
    ''' reordering a swapped low/high pair alone does not count as a change. The sweep range is
    ''' fixed first because the RMC and median ranges are then clamped into it. Example at Fs 8000:
    ''' a SweepHighHz of 2500 exceeds 2000, so the sweep is reset to 10–2000 Hz and False is
    ''' returned.
    ''' </summary>
    Friend Function CheckRMCparameters() As Boolean
        Dim Success As Boolean = True

        SwapLowHigh(RMCparameters.SweepLowHz, RMCparameters.SweepHighHz)
        ' Ensure Fs can accomodate sweep high Hz
        If RMCparameters.SweepHighHz > (RMCparameters.Fs / 4) Then
            RMCparameters.SweepLowHz = 10
            RMCparameters.SweepHighHz = 2000
            Success = False
        End If
        If RMCparameters.SweepHighHz > (RMCparameters.Fs / 4) Then
            RMCparameters.SweepLowHz = 10
            RMCparameters.SweepHighHz = 2000
            Success = False
        End If
        SwapLowHigh(RMCparameters.SweepLowHz, RMCparameters.SweepHighHz)
        ' 16384 is the capacity of the working arrays; a count of 0 also falls back to it.
        If RMCparameters.Samples > 16384 Or RMCparameters.Samples = 0 Then RMCparameters.Samples = 16384 : Success = False
        ' Example: RMClowHz 5 with a 10 Hz sweep start becomes 10 and the result turns False.
        SwapLowHigh(RMCparameters.RMClowHz, RMCparameters.RMChighHz)
        If RMCparameters.RMChighHz > RMCparameters.SweepHighHz Then
            RMCparameters.RMChighHz = RMCparameters.SweepHighHz
            Success = False
        End If
        If RMCparameters.RMClowHz < RMCparameters.SweepLowHz Then
            RMCparameters.RMClowHz = RMCparameters.SweepLowHz
            Success = False
        End If
        SwapLowHigh(RMCparameters.RMClowHz, RMCparameters.RMChighHz)

        SwapLowHigh(RMCparameters.MedianStartHz, RMCparameters.MedianEndHz)
        If RMCparameters.MedianEndHz > RMCparameters.SweepHighHz Then
            RMCparameters.MedianEndHz = RMCparameters.SweepHighHz
            Success = False
        End If
        If RMCparameters.MedianStartHz < RMCparameters.SweepLowHz Then
            RMCparameters.MedianStartHz = RMCparameters.SweepLowHz
            Success = False
        End If
        SwapLowHigh(RMCparameters.MedianStartHz, RMCparameters.MedianEndHz)

        SwapLowHigh(RMCparameters.IgnoreFreqL, RMCparameters.IgnoreFreqH)

        ' SubFrequency is pulled into the RMC range without affecting the returned flag.
        If RMCparameters.SubFrequency < RMCparameters.RMClowHz Then RMCparameters.SubFrequency = RMCparameters.RMClowHz
        If RMCparameters.SubFrequency > RMCparameters.RMChighHz Then RMCparameters.SubFrequency = RMCparameters.RMChighHz

        ' Ranges kept: MaxQ 0.5–80, Qskew 1–10, Threshold 1–6 dB, NoiseData -96 to -60 dB.
        If RMCparameters.MaxQ > 80 Then RMCparameters.MaxQ = 80 : Success = False
        If RMCparameters.MaxQ < 0.5 Then RMCparameters.MaxQ = 0.5 : Success = False

        If RMCparameters.Qskew > 10 Then RMCparameters.Qskew = 10 : Success = False
        If RMCparameters.Qskew < 1 Then RMCparameters.Qskew = 1 : Success = False

        If RMCparameters.Threshold > 6 Then RMCparameters.Threshold = 6 : Success = False
        If RMCparameters.Threshold < 1 Then RMCparameters.Threshold = 1 : Success = False

        If RMCparameters.NoiseData > -60 Then RMCparameters.NoiseData = -60 : Success = False
        If RMCparameters.NoiseData < -96 Then RMCparameters.NoiseData = -96 : Success = False

        ' Each dB window is put in order first, then its upper end is capped at 0 dBFS.
        SwapLowHigh(RMCparameters.CalibrationLow, RMCparameters.CalibrationHigh)
        If RMCparameters.CalibrationHigh > 0 Then RMCparameters.CalibrationHigh = 0 : Success = False
        SwapLowHigh(RMCparameters.LoopBackLow, RMCparameters.LoopBackHigh)
        If RMCparameters.LoopBackHigh > 0 Then RMCparameters.LoopBackHigh = 0 : Success = False
        SwapLowHigh(RMCparameters.LowSignalLevel, RMCparameters.HighSignalLevel)
        If RMCparameters.HighSignalLevel > 0 Then RMCparameters.HighSignalLevel = 0 : Success = False
        If RMCparameters.AmbientNoise > 0 Then RMCparameters.AmbientNoise = 0 : Success = False
        ' Ambient noise cannot sit below the data noise floor: -100 with NoiseData -96 becomes
        ' -96.
        If RMCparameters.AmbientNoise < RMCparameters.NoiseData Then RMCparameters.AmbientNoise = RMCparameters.NoiseData : Success = False
        If RMCparameters.MaxResonances > 5 Then RMCparameters.MaxResonances = 5 : Success = False

        ' Window settings are checked by RMCoptions; the outcome does not enter the returned flag.
        RMCoptions.Check_Window()

        ' Tone limited to 20 Hz .. Fs/4, which is 2000 Hz at the default rate.
        If RMCparameters.ToneFrequency > RMCparameters.Fs / 4 Then RMCparameters.ToneFrequency = RMCparameters.Fs / 4 : Success = False
        If RMCparameters.ToneFrequency < 20 Then RMCparameters.ToneFrequency = 20 : Success = False
        If RMCparameters.MaxFlyTime > 100 Then RMCparameters.MaxFlyTime = 100 : Success = False
        If RMCparameters.CorrelationQuality > 0 Then RMCparameters.CorrelationQuality = 0 : Success = False

        ' DiffAlpha is kept below 1; values of 1 or more become 0.999.
        If RMCparameters.DiffAlpha >= 1 Then RMCparameters.DiffAlpha = 0.999 : Success = False
        Return Success
    End Function

    Friend Sub SetCalibrateWaveName(ByVal FileName As String)
        CalibrateFileName = FileName
    End Sub

    Friend Sub SetCaptureWaveName(ByVal FileName As String)
        CapturedWave_FileName = FileName
    End Sub

    ''' <summary>
    ''' Only the stored rate changes. The working arrays keep their old Fs until ResetSignalArrays,
    ''' and existing wave files keep the rate they were written at.
    ''' </summary>
    Friend Sub SetSamplingFrequency(ByVal SamplingFreq As Double)
        RMCparameters.Fs = SamplingFreq
    End Sub

    Friend Function GetWaveParameters() As WaveParameters_t
        Return WavParams
    End Function

    '-------------------------------------------------------------

#End Region 'Initialisation

#Region "SOUND CAPTURE AND PLAYING"
    ''' <summary>
    ''' Queries the device opened by Capture_Initialize with "status RMCwave &lt;item&gt;". A
    ''' nonzero MCI code is shown as error text; on success the reply is shown as "item=value".
    ''' Returns the MCI code.
    ''' </summary>
    Friend Function GetAudioStatus(ByVal StatusCommand As String) As Integer
        Dim ErrorCode As Integer
        ' 81 bytes, cleared so the reply is zero-terminated for ConvertToString.
        Dim ReturnString(80) As Byte
        Array.Clear(ReturnString, 0, ReturnString.Length)
        Dim MciStringCommand As String = "status RMCwave " & StatusCommand
        ErrorCode = mciSendString(MciStringCommand, ReturnString, ReturnString.Length, 0)
        If ErrorCode > 0 Then
            DisplayMCIerror(CUInt(ErrorCode))
        Else
            PlaceMessage(StatusCommand & "=" & ConvertToString(ReturnString))
        End If
        Return ErrorCode
    End Function

    ''' <summary>
    ''' Opens a fresh waveaudio recording device under the alias RMCwave and sets it to 16-bit
    ''' stereo at the current Fs. At 8000 Hz the block align is 2 × 16 / 8 = 4 bytes and the byte
    ''' rate is 32000. Returns 0 on success, otherwise the first MCI error; the format is only sent
    ''' when the open succeeded.
    ''' </summary>
    Friend Function Capture_Initialize() As Integer
        Dim RetVal As Integer
        ' Fs is rounded to a whole number of samples per second before MCI sees it.
        WavParams.RecSampleRate = CUInt(CInt(RMCparameters.Fs))
        WavParams.RecBits = 16
        WavParams.RecChannels = 2
        WavParams.RecBlockAlign = CShort(WavParams.RecChannels * WavParams.RecBits / 8)
        WavParams.RecBytesPerSec = CUInt(WavParams.RecSampleRate * WavParams.RecBlockAlign)
        Dim MciStringCommand As String = ("open new type waveaudio alias RMCwave")
        RetVal = mciSendString(MciStringCommand, NullString, 0, 0)
        If RetVal = 0 Then
            MciStringCommand = "set RMCwave samplespersec " & WavParams.RecSampleRate & _
            " channels " & WavParams.RecChannels & _
            " bitspersample " & WavParams.RecBits & _
            " alignment " & WavParams.RecBlockAlign & _
            " bytespersec " & WavParams.RecBytesPerSec
            RetVal = mciSendString(MciStringCommand, NullString, 0, 0)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Starts recording and returns at once. The caller decides how long to record, either by
    ''' waiting or by playing a sound synchronously, and then saves and closes.
    ''' </summary>
    Friend Function WavRecord() As Integer
        Dim RetVal As Integer
        Try
            Dim MciStringCommand As String = ("record RMCwave")
            RetVal = mciSendString(MciStringCommand, NullString, 0, 0)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Saves the recording to CapturedWave_FileName. While FilterDesign_c.IncrementFileName is
    ''' positive, each save is also copied to Auto_Saved_&lt;n&gt;.wav and the counter advances, so
    ''' successive captures are kept side by side.
    ''' </summary>
    Friend Function WavSave() As Integer
        Dim RetVal As Integer
        Dim MciStringCommand As String = "save RMCwave " & CapturedWave_FileName
        RetVal = mciSendString(MciStringCommand, NullString, 0, 0)
        If FilterDesign_c.IncrementFileName > 0 Then
            Dim S As String = WorkDirectory & "Auto_Saved_" & FilterDesign_c.IncrementFileName & ".wav"
            ' Deleting a missing file does not throw, so the copy always writes a fresh file.
            System.IO.File.Delete(S)
            System.IO.File.Copy(CapturedWave_FileName, S)
            FilterDesign_c.IncrementFileName += 1
        End If
        Return RetVal
    End Function

    Friend Function WavClose() As Integer
        Dim RetVal As Integer
        Dim MciStringCommand As String = "close RMCwave "
        RetVal = mciSendString(MciStringCommand, NullString, 0, 0)
        Return RetVal
    End Function

    ''' <summary>
    ''' Save must come before close, because the buffer of a device opened with "open new" is gone
    ''' once it is closed. Errors from both commands are ignored, so callers detect failure by the
    ''' captured file being missing or unreadable.
    ''' </summary>
    Friend Sub WavSaveAndClose()
        Dim MciStringCommand As String = "save RMCwave " & CapturedWave_FileName
        mciSendString(MciStringCommand, NullString, 0, 0)
        MciStringCommand = "close RMCwave "
        mciSendString(MciStringCommand, NullString, 0, 0)
    End Sub

    ''' <summary>
    ''' Routes playback to the SoundOut delegate; returns False when none is set.
    ''' </summary>
    Friend Function SoundOutFunction(ByVal WaveFileName As String, ByVal SoundMode As UInt32) As Boolean
        If SoundOut IsNot Nothing Then
            Return SoundOut(WaveFileName, SoundMode)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Plays a wave file and returns whether playback was handed off. With the DeBug flag clear,
    ''' the file goes to PlaySound and True is reported whatever PlaySound returns; with the flag
    ''' set, the SoundOut delegate decides. An empty name plays nothing: in synchronous mode the
    ''' call waits 500 ms on Timer2 and returns True, and in asynchronous mode it returns False.
    ''' </summary>
    Friend Function PlayWave(ByVal WaveFileName As String, ByVal SoundMode As UInt32) As Boolean
        PlayWave = False
        ' Left at its default value, so PlaySound gets no module handle.
        Dim NullHandle As System.ModuleHandle
        If WaveFileName.Length > 0 Then
            If Not FilterDesign_c.Get_RMC_Flag(RMCflags.DeBug) Then
                PlaySound(WaveFileName, NullHandle, SoundMode Or PlaySoundFlags.SND_FILENAME)
                PlayWave = True
            Else
                PlayWave = SoundOutFunction(WaveFileName, SoundMode)
            End If
        ElseIf (SoundMode And PlaySoundFlags.SND_ASYNC) = 0 Then
            WaitForTimer2(500)
            PlayWave = True
        End If
    End Function

    ''' <summary>
    ''' The noise file is generated only when missing, so later calls reuse it even if Fs or the
    ''' sample count changed since.
    ''' </summary>
    Friend Function PlayWhiteNoise(ByVal SoundMode As Integer) As Boolean
        If Not System.IO.File.Exists(NoiseSignal_FileName) Then
            If Not GenerateNoiseSignal() Then
                PlaceMessage("Error creating White-Noise wave File", False)
                Return False
            End If
        End If
        Return PlayWave(NoiseSignal_FileName, CUInt(SoundMode))
    End Function

    ''' <summary>
    ''' As with noise, the tone file is made only when missing, here at amplitude 0.9 for 250 ms.
    ''' </summary>
    Friend Function PlayTestTone(ByVal SoundMode As Integer) As Boolean
        If Not System.IO.File.Exists(ToneWaveFileName) Then
            If Not GenerateToneWave(0.9, ToneWaveFileName, 250) Then
                PlaceMessage("Error creating Test-Tone wave File", False)
                Return False
            End If
        End If
        Return PlayWave(ToneWaveFileName, CUInt(SoundMode))
    End Function

    ''' <summary>
    ''' Plays through FilterDesign_c.Wav's PlayWave rather than this instance's.
    ''' </summary>
    Friend Function PlayRMCSweep(ByVal SoundMode As UInt32) As Boolean
        If Not System.IO.File.Exists(SweepFileName) Then
            If Not GenerateSweepWave(False) Then
                PlaceMessage("Error creating Sweep wave file", False)
                Return False
            End If
        End If
        Return FilterDesign_c.Wav.PlayWave(SweepFileName, SoundMode)
    End Function

    Friend Function PlayTestSweep(ByVal SoundMode As UInt32) As Boolean
        ' The 0.25 s calibration sweep is created on first use under CalibrateFileName.
        If Not System.IO.File.Exists(CalibrateFileName) Then
            If Not GenerateTestSweep() Then
                PlaceMessage("Error creating Test Sweep wave file", False)
                Return False
            End If
        End If
        Return FilterDesign_c.Wav.PlayWave(CalibrateFileName, SoundMode)
    End Function

    ''' <summary>
    ''' Converts an MCI error code to text in an 81-byte buffer and shows it; returns whether the
    ''' text lookup succeeded.
    ''' </summary>
    Friend Function DisplayMCIerror(ByVal ErrorCode As UInt32) As Boolean
        Dim ReturnString(80) As Byte
        Dim RetVal As Boolean
        RetVal = mciErrorString(ErrorCode, ReturnString, CUInt(ReturnString.Length))
        PlaceMessage("MCI Error:" & ConvertToString(ReturnString))
        Return RetVal
    End Function

    ''' <summary>
    ''' PlaySoundA with a null name; Mono can't pass Nothing for a Declare's String.
    ''' </summary>
    Private Declare Function StopSound Lib "winmm.dll" Alias "PlaySoundA" (ByVal NullName As IntPtr, ByVal NullModuleHandle As IntPtr, ByVal uFlags As UInt32) As UInt32

    ''' <summary>
    ''' PlaySound with a null name stops whatever wave sound is playing.
    ''' </summary>
    Friend Sub StopPlayWave()
        StopSound(IntPtr.Zero, IntPtr.Zero, 0)
    End Sub

    ''' <summary>
    ''' Nudges a frequency so one period is a whole number of samples. At Fs 8000, 300 Hz gives
    ''' 26.67 samples, which rounds to 27, so 8000/27 = 296.3 Hz is returned.
    ''' </summary>
    Friend Function FitSamplesToFs(ByVal Frequency As Double) As Double
        Dim N As Integer = CInt(RMCparameters.Fs / Frequency)
        FitSamplesToFs = RMCparameters.Fs / N
    End Function

    ''' <summary>
    ''' Writes a sine or linear chirp by accumulating phase. The per-sample phase step starts at
    ''' 2π·StartFreq/Fs and grows by DeltaRate each sample, so the last sample runs close to
    ''' EndFreq. With the Decreasing flag the step starts at EndFreq's rate and shrinks. Example: a
    ''' 10 to 2000 Hz sweep over 16384 samples at Fs 8000 starts at 0.00785 rad per sample and adds
    ''' 9.5e-5 rad each sample. Returns Gen.Samples.
    ''' </summary>
    Friend Function GenerateSignal(ByRef Array1() As Double, ByRef Gen As Define.GenWave_t) As Integer
        Dim Angle_Index, ArrayOffset As Integer
        Dim Angle, AngleTmp, Amp, Dt As Double
        Dt = 1 / Gen.Fs
        Dim Pi2 = 2 * Math.PI
        Dim DifferentialDisp As Double
        Dim StartRate As Double = Pi2 * Dt * Gen.StartFreq
        Dim EndRate As Double = Pi2 * Dt * Gen.EndFreq
        Dim DeltaRate As Double = Pi2 * Dt * ((Gen.EndFreq - Gen.StartFreq) / Gen.Samples)
        DifferentialDisp = DeltaRate * 2
        Angle = 0
        ' Array1 is ByRef, so a resized array replaces the caller's.
        If Gen.Samples <> Array1.Length Then ReDim Array1(Gen.Samples - 1)

        Array.Clear(Array1, 0, Array1.Length)
        ' Frequencies equal to within 0.1 Hz mean a steady tone. The step stays constant, for
        ' example 2π·500/8000 = 0.393 rad per sample for a 500 Hz tone, and the Decreasing flag is
        ' cleared so the start rate is used.
        If CInt(Gen.EndFreq * 10) = CInt(Gen.StartFreq * 10) Then     'To test single short low frequencies
            DeltaRate = 0
            SetGetFlag(Gen.SweepMode, GenerationMode_e.Decreasing, False)
        End If
        For Angle_Index = 0 To Gen.Samples - 1
            AngleTmp = Math.Abs(Angle)
            ' Folding the angle back by 2π keeps the sine argument small over long signals without
            ' changing its value.
            If AngleTmp > Pi2 Then Angle = Math.Sign(Angle) * (AngleTmp - Pi2)
            Amp = Gen.Amplitude * Math.Sin(Angle)
            Array1(Angle_Index + ArrayOffset) = Amp
            If GetFlag(Gen.SweepMode, GenerationMode_e.Decreasing) Then
                Angle += EndRate - DeltaRate * Angle_Index
            Else
                Angle += StartRate + DeltaRate * Angle_Index
            End If
        Next
        Return Gen.Samples
    End Function

    ''' <summary>
    ''' Generates straight into row 0 of a signal array, first cutting Gen.Samples to the array's
    ''' column count. Gen is ByRef, so the caller sees the cut. The array's Samples, Fs and type are
    ''' updated to match.
    ''' </summary>
    Friend Function GenSignal(ByRef Sarray As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef Gen As Define.GenWave_t) As Integer
        If Gen.Samples > Sarray.Signal.GetLength(1) Then Gen.Samples = Sarray.Signal.GetLength(1)
        Dim NewSignal(Gen.Samples - 1) As Double
        Dim Index As Integer
        GenerateSignal(NewSignal, Gen)
        For Index = 0 To NewSignal.Length - 1
            Sarray.Signal(0, Index) = NewSignal(Index)
        Next
        Sarray.Samples = Gen.Samples
        Sarray.Fs = Gen.Fs
        Sarray.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
        Return Gen.Samples
    End Function

    ''' <summary>
    ''' One-pole integrator: v = u + A·z, output G·v, state z = v. With A and G both 0.5 and a
    ''' constant input of 1, the outputs run 0.5, 0.75, 0.875 and approach 1.
    ''' </summary>
    Private Function FirstOrderIntegrator(ByVal U As Double, ByVal A As Double, ByVal G As Double, ByRef Z As Double) As Double
        Dim Result As Double
        Dim V As Double
        V = (U + A * Z)
        Result = G * V
        Z = V
        Return Result
    End Function

    ''' <summary>
    ''' Asks a running SoundCalibrate to stop at its next pass and returns whether it had already
    ''' finished when called.
    ''' </summary>
    Friend Function CalibrationStop() As Boolean
        CalibrationFlag = False
        Return CalibrationStopped
    End Function

    ''' <summary>
    ''' Closed-loop level setting. The chosen source plays while the loop records 200 ms at a time,
    ''' measures the mean level, smooths it and shows it. With AutoCalibrate, a PID controller moves
    ''' the volume towards the middle of the CalibrationLow–High window. The run ends when the level
    ''' has stayed inside the inner window for PIDloops+1 passes in a row, when CalibrationStop is
    ''' called, or after 500 auto passes. Returns the final linear level, or -1 if already running,
    ''' if the source code is not 1–3, or if calibration failed.
    ''' </summary>
    Friend Function SoundCalibrate(ByVal AutoCalibrate As Boolean, _
                                   ByVal SoundSource As Integer, _
                                   ByVal VUmeterObject As Object, _
                                   ByVal VUTextBox As TextBox, _
                                   ByVal VolumeObject As Object, _
                                   ByVal VolumeTextBox As TextBox) As Double
        If CalibrationFlag Then Return -1
        Dim Wh As New WaveFileHeader_t
        ' A control named VolumeTrack is left to the user; any other volume object is read every
        ' pass and applied to the wave-out volume.
        If VolumeObject.Name = "VolumeTrack" Then
            MyVolSliderEnable = True
        Else
            MyVolSliderEnable = False
        End If
        CalibrationFlag = True

        ' As amplitude ratios, the defaults -16 and -28 dB are about 0.158 and 0.040. That gives a
        ' mid target of 0.099 and an inner window 3 dB in from each end, 0.056 to 0.112.
        Dim UpperLimit As Double = SIG.DBToLinear(RMCparameters.CalibrationHigh)
        Dim LowerLimit As Double = SIG.DBToLinear(RMCparameters.CalibrationLow)
        ' A zero-width window is widened by 3 dB each way so the level can fall inside it.
        If UpperLimit = LowerLimit Then
            UpperLimit *= Math.Sqrt(2)
            LowerLimit /= Math.Sqrt(2)
        End If
        Dim MidLimit As Double = (UpperLimit + LowerLimit) * 0.5
        Dim LowLimit As Double = LowerLimit * Math.Sqrt(2)
        Dim HighLimit As Double = UpperLimit / Math.Sqrt(2)
        ' When the window is narrower than 6 dB the inner limits would cross, so they fall back to
        ' the outer ones. For example, with -20 and -18 dB the inner low limit of 0.141 lies above
        ' the 0.126 top, so the outer limits are used instead.
        If LowLimit > UpperLimit Then LowLimit = LowerLimit
        If HighLimit < LowerLimit Then HighLimit = UpperLimit

        DisplaySoundLevel(0, LowerLimit, UpperLimit, VUmeterObject, VUTextBox)
        FilterDesign_c.MyRMC.SetCalibrationVolume(0, VolumeObject, VolumeTextBox)

        Dim VU_Level As Double = 0
        ' Counts down once per auto pass and ends the run as a failure at zero.
        Dim Failed As UInt32 = 500
        ' Cap on the integral sum, so that IntegralGain times the sum stays at or below 1: 2.5
        ' with the default gain of 0.4.
        Dim LimitOfTries As Double = 1 / RMCparameters.IntegralGain
        AutoCalibLoop = AutoCalibrate
        VU_Meter_Level = 0
        Dim NewZ, Z As Complex_t
        NewZ.real = 0 : NewZ.imag = 0
        Z.real = 0 : Z.imag = 0
        Dim DerivState As Double = 0
        Dim ErrorSignal As Double = 0
        Dim Integrated As Double = 0
        Dim VolumeChange As Double
        Dim NumberOfLoops As Integer = CInt(RMCparameters.PIDloops)
        Dim Loop_Count As Integer = NumberOfLoops + 1
        CalibrationStopped = False
        ' Zero scale and -100 dB markers stay in place if the run fails or is stopped before a
        ' level is stored.
        FilterDesign_c.Wav.Tarray.Scale = 0
        RMCparameters.MeasuredAverage = -100
        RMCparameters.MeasuredPeak = -100

        ' PlaySelectedWave only accepts source codes 1–3; anything else ends the run with -1
        ' before any recording.
        If Not PlaySelectedWave(SoundSource) Then
            SoundCalibrate = -1
            GoTo StopWave
        End If
        While (CalibrationFlag And Loop_Count > 0)
            If Not MyVolSliderEnable Then GetAndSetMyVolume(VolumeObject, VolumeTextBox)
            ' Each pass is a full open, record, save and close cycle, and the saved file is
            ' reloaded into Tarray.
            Capture_Initialize()
            WavRecord()
            WaitForTimer(200)
            WavSaveAndClose()
            WaitForTimer(5)
            LoadWaveFile(FilterDesign_c.Wav.Tarray, CapturedWave_FileName)
            ' The margin argument is 5% of the capture, which is 80 samples of a 1600-sample 200
            ' ms capture at 8000 Hz.
            VU_Level = SIG.AbsAverageInMargins(FilterDesign_c.Wav.Tarray, CInt(FilterDesign_c.Wav.Tarray.Samples * 0.05), _
                                        RMCparameters.AmbientNoise - 3, 4).Value
            ' Two-pole smoothing with unit gain at DC, so a steady level is reproduced after a few
            ' passes.
            VU_Level = Filter2RealPoles(VU_Level, 0.5, NewZ)
            ' The meter value is bounded to 0..1; the controller below uses the unlimited level.
            VU_Meter_Level = Limiter(VU_Level, 1, 0)
            DisplaySoundLevel(VU_Meter_Level, LowerLimit, UpperLimit, VUmeterObject, VUTextBox)
            If AutoCalibLoop Then  'Adjust volume
                'Use PID controller
                VolumeChange = DerivState - MidLimit + VU_Level
                ' DerivState holds the previous error (target minus level). VolumeChange, computed
                ' just above, is the previous error minus the current one and serves as the
                ' derivative term.
                DerivState = MidLimit - VU_Level
                ' The integral only grows while the last output was below 1, which limits wind-up,
                ' and it is clamped to 0..LimitOfTries.
                If Integrated < 1 Then ErrorSignal += DerivState : ErrorSignal = Limiter(ErrorSignal, LimitOfTries, 0)
                ' Output = Ki·sum + Kp·error + Kd·(previous − current error). On the first pass
                ' with the defaults, a target of 0.099 and a level of 0.05: 0.4·0.049 + 3·0.049 −
                ' 0.2·0.049 ≈ 0.157.
                Integrated = (ErrorSignal * RMCparameters.IntegralGain + DerivState * _
                        RMCparameters.PropGain + VolumeChange * RMCparameters.DerivGain)
                ' Heavy smoothing is applied before the volume is set. With Alfa 0.8 the first
                ' output is 0.04 × 0.157 ≈ 0.006, and later outputs rise towards the controller
                ' value.
                Integrated = Filter2RealPoles(Integrated, 0.8, Z)
                FilterDesign_c.MyRMC.SetCalibrationVolume(Integrated, VolumeObject, VolumeTextBox)
                ' PIDloops is reread each pass, so changing it mid-run restarts the count. At 0,
                ' neither the in-window count nor the failure counter runs, and the loop continues
                ' until stopped.
                If RMCparameters.PIDloops > 0 Then
                    If RMCparameters.PIDloops <> NumberOfLoops Then
                        NumberOfLoops = CInt(RMCparameters.PIDloops)
                        Loop_Count = NumberOfLoops + 1
                    End If
                    Failed -= 1UI
                    If Failed = 0 Then
                        PlaceMessage("Failed to calibrate")
                        VU_Meter_Level = 0
                        SoundCalibrate = -1
                        GoTo StopWave
                    End If
                    ' Each pass strictly inside the inner window counts down; any pass outside
                    ' restarts the count.
                    If (VU_Level < HighLimit And VU_Level > LowLimit) Then
                        Loop_Count -= 1
                    Else
                        Loop_Count = NumberOfLoops + 1
                    End If
                End If
            End If
            ' Lets the UI run, which is how CalibrationStop and slider moves reach the loop.
            Application.DoEvents()
        End While
        ' The result, the scale on Tarray and the measured average all come from the last smoothed
        ' level; the peak comes from the last capture.
        SoundCalibrate = VU_Level
        FilterDesign_c.Wav.Tarray.Scale = VU_Level
        RMCparameters.MeasuredAverage = SIG.LinearToDB(VU_Level)
        RMCparameters.MeasuredPeak = SIG.LinearToDB(SIG.AbsMinMax(SIG.SignalArrayMinMax(FilterDesign_c.Wav.Tarray, 0)).Value)
' Reached on success and on every failure, so playback always stops and the flags are reset.
StopWave: FilterDesign_c.Wav.StopPlayWave()
        CalibrationFlag = False
        CalibrationStopped = True
    End Function

    ''' <summary>
    ''' Copies a slider's value to its text box and sets both wave-out channels to value/100; a
    ''' value of 50 sets each channel to 32768 of 65535.
    ''' </summary>
    Private Sub GetAndSetMyVolume(ByVal VolSlider As Object, ByVal VolText As TextBox)
        Dim VolumeLevel As Double
        If VolSlider Is Nothing = False Then
            VolumeLevel = VolSlider.Value
            If VolText Is Nothing = False Then VolText.Text = FilterDesign_c.MyFormat(VolumeLevel)
            VolumeLevel /= 100
            FilterDesign_c.Wav.SetWaveOutVolumes(VolumeLevel, VolumeLevel)
        End If
    End Sub

    ''' <summary>
    ''' Every recognised code returns the level of a 200 ms capture; other codes return 0.
    ''' </summary>
    Friend Function CalibrateNoMixer(ByVal Start_Loop_Stop As Integer) As Double
        If Start_Loop_Stop = 1 Then 'Start
            CalibrateNoMixer = Get_Audio_Level()
        ElseIf Start_Loop_Stop = -1 Then 'check limits and send wave
            CalibrateNoMixer = Get_Audio_Level()
        ElseIf Start_Loop_Stop = 0 Then 'stop
            CalibrateNoMixer = Get_Audio_Level()
        End If
    End Function

    ''' <summary>
    ''' Treats the bytes as interleaved stereo samples without a header, loads them into Tarray and
    ''' returns the mean absolute value from SIG.
    ''' </summary>
    Friend Function Return_Audio_Level(ByVal byteArray As Byte()) As Double
        LoadWaveFile(FilterDesign_c.Wav.Tarray, byteArray)
        Dim results As Double = SIG.AbsAverageOfSignalArray(FilterDesign_c.Wav.Tarray).real
        Return results
    End Function

    Private Function Get_Audio_Level() As Double
        Return Return_Audio_Level(CaptureWave(0, 200))
    End Function

    ''' <summary>
    ''' Records through the sound card while wave file WaveFile (SelectWaveFile's codes, 1 the RMC
    ''' sweep) plays, or for Duration msec with 0; returns the capture's samples after its header.
    ''' </summary>
    Friend Function CaptureWave(ByVal WaveFile As Integer, ByVal Duration As Integer) As Byte()
        ' Recording starts before playback, so the capture includes the whole sound. Code 1 plays
        ' the RMC sweep, and other positive codes play through PlayWave with flag 0, which waits
        ' until the sound ends; code 0 records for Duration ms.
        Dim Samples() As Byte = New Byte() {}
        Capture_Initialize()
        WavRecord()
        If WaveFile = 1 Then
            PlayRMCSweep(0)
        ElseIf WaveFile > 0 Then
            PlayWave(SelectWaveFile(WaveFile), 0)
        Else
            WaitForTimer(Duration)
        End If
        WavSaveAndClose()
        If System.IO.File.Exists(CapturedWave_FileName) Then
            ' Skips a 44-byte header: a 1 s capture at 8000 Hz is 32044 bytes long and yields
            ' 32000 data bytes. An empty array is returned when no file was saved.
            ReadBytesFromFile(CapturedWave_FileName, Samples, CInt(FileLen(CapturedWave_FileName)) - 44, 44)
        End If
        Return Samples
    End Function

    ''' <summary>
    ''' Colours and sizes a level meter. Levels are scaled by 5, so the meter is full at 0.2. The
    ''' colour is pink at or above the window top, green inside the window, yellow down to a quarter
    ''' of its bottom, and grey below that. With the default window (0.199 to 0.79 after scaling), a
    ''' level of 0.1 shows green and 0.03 shows yellow. The text box shows the unscaled level in dB.
    ''' </summary>
    Friend Sub DisplaySoundLevel(ByVal SignalLevel As Double, ByVal Low As Double, ByVal High As Double, _
                                 ByVal VUmeterObject As Object, ByVal VUtext As TextBox)
        Dim ColorPass As Color
        Dim ActualSignalLevel As Double = SignalLevel
        Dim Location As Point
        SignalLevel *= 5
        Low *= 5
        High *= 5
        If SignalLevel > 1 Then SignalLevel = 1
        If SignalLevel >= High Then
            ColorPass = Color.Pink
        ElseIf SignalLevel >= Low And SignalLevel < High Then
            ColorPass = Color.LightGreen
        ElseIf SignalLevel < Low And SignalLevel >= (Low / 4) Then
            ColorPass = Color.Yellow
        Else
            ColorPass = Color.LightGray
        End If

        If VUtext IsNot Nothing Then
            VUtext.Text = FilterDesign_c.MyFormat(SIG.LinearToDB(ActualSignalLevel))
            VUtext.BackColor = ColorPass
        End If

        If VUmeterObject IsNot Nothing Then
            ' A control named LevelMeter is treated as a bar 305 pixels tall at full scale with
            ' its bottom at 307, so a scaled level of 0.5 gives a height of about 152 and a top
            ' near 155. Any other object is treated as having Value and Maximum.
            If VUmeterObject.Name = "LevelMeter" Then
                VUmeterObject.BackColor = ColorPass
                Location = VUmeterObject.Location
                VUmeterObject.Height = SignalLevel * 305
                Location.Y = (307 - VUmeterObject.Height)
                VUmeterObject.Location = Location
                VUmeterObject.Update()
            Else
                ' The unscaled level is scaled by 5 again here, because SignalLevel was already
                ' clipped above.
                ActualSignalLevel *= 5
                If ActualSignalLevel > 1 Then ActualSignalLevel = 1
                VUmeterObject.Value = ActualSignalLevel * VUmeterObject.Maximum
            End If

        End If
    End Sub

    ''' <summary>
    ''' Two one-pole low-pass stages with the same pole, their states held in Z.real and Z.imag.
    ''' Scaling by (1 − Alfa)² gives unit gain at DC. With Alfa 0.5 and a constant input of 1, the
    ''' outputs run 0.25, 0.5, 0.69 and approach 1 as the states settle at 2 and 4.
    ''' </summary>
    Friend Function Filter2RealPoles(ByVal In_Signal As Double, ByVal Alfa As Double, ByRef Z As Complex_t) As Double
        Dim G As Double = 1 - Alfa
        Dim Tmp As Double = In_Signal + Alfa * Z.real
        Z.real = Tmp
        Tmp += Alfa * Z.imag
        Z.imag = Tmp
        Return (G * G * Tmp)
    End Function

    ''' <summary>
    ''' Clamps Value to the range; if the limits are reversed, the upper test wins.
    ''' </summary>
    Friend Function Limiter(ByVal Value As Double, ByVal UpperLimit As Double, ByVal LowerLimit As Double) As Double
        Limiter = Value
        If Limiter > UpperLimit Then Limiter = UpperLimit : Exit Function
        If Limiter < LowerLimit Then Limiter = LowerLimit : Exit Function
    End Function

    Friend Function LimitUp(ByVal Value As Double, ByVal Limit As Double) As Double
        LimitUp = Value
        If LimitUp > Limit Then LimitUp = Limit
    End Function

    Friend Function LimitDown(ByVal Value As Double, ByVal Limit As Double) As Double
        LimitDown = Value
        If LimitDown < Limit Then LimitDown = Limit
    End Function

    Friend Function Shortest(ByVal N1 As Integer, ByVal N2 As Integer) As Integer
        Shortest = N1
        If N2 < Shortest Then Shortest = N2
    End Function

    ''' <summary>
    ''' Collects characters up to the first zero byte. Callers pass zero-cleared buffers filled by
    ''' MCI, so the reply is terminated. Bytes map to characters through Chr's ANSI code page.
    ''' </summary>
    Friend Function ConvertToString(ByVal Buffer As Byte()) As String
        Dim Temp As Integer = 0
        ConvertToString = ""
        While Buffer(Temp) <> 0 And Temp < Buffer.Length
            ConvertToString &= Chr(Buffer(Temp))
            Temp += 1
        End While
    End Function

    ''' <summary>
    ''' Shows status text; with TextOnOff off nothing happens. AttachYesNo appends, otherwise the
    ''' text is replaced, and an empty replacement clears the panel. Update repaints at once, so
    ''' progress appears during long loops.
    ''' </summary>
    Friend Sub PlaceMessage(ByVal Msg As String, ByVal AttachYesNo As Boolean)
        If TextOnOff Then
            If MessageText IsNot Nothing Then
                If AttachYesNo Then
                    MessageText &= Msg
                Else
                    MessageText = Msg
                End If
            End If
            If DSPform.MessagePanel IsNot Nothing Then
                If AttachYesNo Then
                    DSPform.MessagePanel.Text &= Msg
                ElseIf Msg.Length = 0 Then
                    DSPform.MessagePanel.Clear()
                Else
                    DSPform.MessagePanel.Text = Msg
                End If
                DSPform.MessagePanel.Update()
            End If
        End If
    End Sub

    Friend Sub PlaceMessage(ByVal Msg As String)
        PlaceMessage(Msg, False)
    End Sub

    ''' <summary>
    ''' Writes an array as text: "% key=value" header lines, then "% [DATA]", then one "x,real,imag"
    ''' row per sample. The x value is the time 1/Fs·i for time signals, Fbin·i for FFT types, row 2
    ''' for frequency types, and the index otherwise; at 8000 Hz the second time row starts at
    ''' 0.000125. LoadArrayFromText reads this format back. Returns the number of rows, or -1 for an
    ''' empty array or any I/O error.
    ''' </summary>
    Friend Function ExportArray(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Fname As String, ByVal FileDelay As Boolean) As Integer
        Dim Value As Integer = -1
        Dim FileNumber As Integer = 0
        If Array1.Samples > 0 Then
            On Error GoTo CloseFile
            ' FreeFile gives an unused file number, so the close at CloseFile only runs for a file
            ' actually opened.
            FileNumber = FreeFile()
            If FileNumber > 0 Then
                Dim I As Integer
                Dim Tstep As Double
                FileOpen(FileNumber, Fname, OpenMode.Output)
                PrintLine(FileNumber, "% Name=" & Array1.Name)
                PrintLine(FileNumber, "% Type=" & Array1.Type & "    <" & SIG.GetArrayTypeName(Array1.Type) & ">")
                PrintLine(FileNumber, "% Fs=" & Array1.Fs)
                PrintLine(FileNumber, "% Samples=" & Array1.Samples)
                PrintLine(FileNumber, "% Fbin=" & Array1.Fbin)
                PrintLine(FileNumber, "% Flags=" & Array1.Flags)
                PrintLine(FileNumber, "% Scale=" & Array1.Scale)
                ' The delay line is written for calibration references, so LoadArrayFromText can
                ' restore RMCparameters.SystemDelay when the file is loaded.
                If FileDelay Then PrintLine(FileNumber, "% SystemDelay=" & RMCparameters.SystemDelay)
                PrintLine(FileNumber, "% -------------------------------")
                If Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time Then
                    PrintLine(FileNumber, "% Time Real Imaginary")
                ElseIf Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Frequency Then
                    PrintLine(FileNumber, "% Frequency Real Imaginary")
                ElseIf Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT Then
                    PrintLine(FileNumber, "% Frequency Real Imaginary (FFT)")
                ElseIf Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Frequency_Polar Then
                    PrintLine(FileNumber, "% Frequency Magnitude Phase-Deg")
                ElseIf Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT_Polar Then
                    PrintLine(FileNumber, "% Frequency Magnitude Phase-Deg (FFT)")
                Else
                    PrintLine(FileNumber, "% Uknown data type")
                End If
                PrintLine(FileNumber, "% -------------------------------")
                PrintLine(FileNumber, "% [DATA]")

                If Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time Then
                    Tstep = (1 / Array1.Fs)
                ElseIf Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT Or Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT_Polar Then
                    Tstep = Array1.Fbin
                ElseIf Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Frequency Or Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Frequency_Polar Then
                    For I = 0 To Array1.Samples - 1
                        PrintLine(FileNumber, Array1.Signal(2, I) & "," & Array1.Signal(0, I) & "," & Array1.Signal(1, I))
                    Next
                    Tstep = 0
                Else
                    Tstep = 1
                End If
                If Tstep > 0 Then
                    For I = 0 To Array1.Samples - 1
                        PrintLine(FileNumber, (Tstep * I) & "," & Array1.Signal(0, I) & "," & Array1.Signal(1, I))
                    Next
                End If
                Value = Array1.Samples
            End If
        End If
' Reached on success and on error, so the file is always closed.
CloseFile: If FileNumber > 0 Then FileClose(FileNumber)
        Return Value
    End Function

    ''' <summary>
    ''' Writes row 0 as a 16-bit stereo PCM file with the same sample on both channels, scaled by
    ''' 32767·Scale. For 16384 samples the data chunk is 65536 bytes, ChunkSize is 65572 and the
    ''' whole file is 65580 bytes. Any error returns False.
    ''' </summary>
    Friend Function ExportWaveSignalArray(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Scale As Double, ByVal Fname As String) As Boolean
        Dim A As Integer
        Dim Index As Integer
        Dim Wh As New WaveFileHeader_t
        On Error GoTo Failed
        Wh.NumberOfChannels = 2
        Wh.BitsPerSample = 16
        Wh.SamplingFreq = CInt(CUInt(Array1.Fs))
        Wh.RIFFString = "RIFF"
        Wh.WaveString = "WAVE"
        Wh.FmtString = "fmt "
        Wh.DataString = "data"
        Wh.SubChunk1Size = 16
        Wh.AudioFormat = 1

        ' Bytes per second is Fs × 4 for 16-bit stereo, which is 32000 at 8000 Hz.
        Wh.ByteRate = CInt(CUInt(Wh.SamplingFreq * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.BlockAlign = CUShort((Wh.NumberOfChannels * Wh.BitsPerSample) / 8)
        Wh.SubChunk2Size = CInt(CUInt(Array1.Samples * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.ChunkSize = CInt(CUInt(36 + Wh.SubChunk2Size))

        ' An upper bound of 7 + ChunkSize means 8 + 36 + data bytes, exactly the 44-byte header
        ' plus the samples.
        Dim Buffer(7 + Wh.ChunkSize) As Byte
        ExtractWaveHeader(Wh, Buffer)
        Index = 44
        For Sample_Index As Integer = 0 To Array1.Samples - 1
            ' The conversion to Integer rounds half to even: 0.5 gives 16383.5, which rounds to
            ' 16384.
            A = ((Array1.Signal(0, Sample_Index) * 32767) * Scale)
            Buffer(Index) = CByte(A And &HFF)
            ' Shift binds tighter than And, so this takes bits 8–15. With the arithmetic shift, a
            ' negative sample keeps its two's-complement bytes, -1 giving FF FF. Only the low 16
            ' bits are stored, so samples should stay within ±1.
            Buffer(Index + 1) = CByte(A >> 8 And &HFF)
            Buffer(Index + 2) = CByte(A And &HFF)
            Buffer(Index + 3) = CByte(A >> 8 And &HFF)
            Index += 4
        Next
        System.IO.File.WriteAllBytes(Fname, Buffer)
        Return True
Failed: Return False
    End Function

    ''' <summary>
    ''' Writes a double array as 16-bit stereo PCM, the first channel carrying the signal times
    ''' Polarity_M and the second the signal times Polarity_S. Returns False on any error.
    ''' </summary>
    Friend Function ExportWaveArray(ByRef Array1() As Double, ByVal Fs As Double, ByVal Fname As String, ByVal PolarityFlags As UInt32) As Boolean
        Dim Number As Integer
        Dim Index As Integer
        Dim Wh As New WaveFileHeader_t
        On Error GoTo Failed
        Wh.NumberOfChannels = 2
        Wh.BitsPerSample = 16
        Wh.SamplingFreq = CInt(CUInt(Fs))
        Wh.RIFFString = "RIFF"
        Wh.WaveString = "WAVE"
        Wh.FmtString = "fmt "
        Wh.DataString = "data"
        Wh.SubChunk1Size = 16
        Wh.AudioFormat = 1

        Wh.ByteRate = CInt(CUInt(Wh.SamplingFreq * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.BlockAlign = CUShort((Wh.NumberOfChannels * Wh.BitsPerSample) / 8)
        Wh.SubChunk2Size = CInt(CUInt(Array1.Length * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.ChunkSize = CInt(CUInt(36 + Wh.SubChunk2Size))

        Dim Buffer(7 + Wh.ChunkSize) As Byte
        ExtractWaveHeader(Wh, Buffer)
        Index = 44
        Dim Polarity_M As Integer = 1
        Dim Polarity_S As Integer = 1
        ' Without InvertPolarity both multipliers stay 1. With it, the first channel becomes 0
        ' unless InvertMono is set, and -1 only when SwapChannels is also set; the second channel
        ' follows InvertSub and SwapSub the same way. Example: InvertPolarity, InvertMono and
        ' SwapChannels without InvertSub turn a 0.5 sample into -16384 on the first channel and 0
        ' on the second.
        If (PolarityFlags And RoomParameters.InvertPolarity) <> 0 Then
            If (PolarityFlags And RoomParameters.InvertMono) <> 0 Then
                If (PolarityFlags And RoomParameters.SwapChannels) <> 0 Then
                    Polarity_M = -1
                End If
            Else
                Polarity_M = 0
            End If
            If (PolarityFlags And RoomParameters.InvertSub) <> 0 Then
                If (PolarityFlags And RoomParameters.SwapSub) <> 0 Then
                    Polarity_S = -1
                End If
            Else
                Polarity_S = 0
            End If
        End If
        For Sample_Index As Integer = 0 To Array1.Length - 1
            ' Only the low 16 bits are kept, so values must stay within ±1.
            Number = CInt(Array1(Sample_Index) * 32767)
            Dim Number_S As Integer = Number * Polarity_S
            Number *= Polarity_M
            Buffer(Index) = CByte(Number And &HFF)
            Buffer(Index + 1) = CByte(Number >> 8 And &HFF)
            Buffer(Index + 2) = CByte(Number_S And &HFF)       'sub
            Buffer(Index + 3) = CByte(Number_S >> 8 And &HFF)
            Index += 4
        Next
        System.IO.File.WriteAllBytes(Fname, Buffer)
        Return True
Failed: Return False
    End Function

    ''' <summary>
    ''' Same file layout as ExportWaveArray, with the sample copied to both channels and no polarity
    ''' handling.
    ''' </summary>
    Friend Function ExportWaveArray_old(ByRef Array1() As Double, ByVal Fs As Double, ByVal Fname As String) As Boolean
        Dim Number As Integer
        Dim Index As Integer
        Dim Wh As New WaveFileHeader_t
        On Error GoTo Failed
        Wh.NumberOfChannels = 2
        Wh.BitsPerSample = 16
        Wh.SamplingFreq = CInt(CUInt(Fs))
        Wh.RIFFString = "RIFF"
        Wh.WaveString = "WAVE"
        Wh.FmtString = "fmt "
        Wh.DataString = "data"
        Wh.SubChunk1Size = 16
        Wh.AudioFormat = 1

        Wh.ByteRate = CInt(CUInt(Wh.SamplingFreq * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.BlockAlign = CUShort((Wh.NumberOfChannels * Wh.BitsPerSample) / 8)
        Wh.SubChunk2Size = CInt(CUInt(Array1.Length * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.ChunkSize = CInt(CUInt(36 + Wh.SubChunk2Size))

        Dim Buffer(7 + Wh.ChunkSize) As Byte
        ExtractWaveHeader(Wh, Buffer)
        Index = 44
        For Sample_Index As Integer = 0 To Array1.Length - 1
            Number = CInt(Array1(Sample_Index) * 32767)
            Buffer(Index) = CByte(Number And &HFF)
            Buffer(Index + 1) = CByte(Number >> 8 And &HFF)
            Buffer(Index + 2) = CByte(Number And &HFF)
            Buffer(Index + 3) = CByte(Number >> 8 And &HFF)
            Index += 4
        Next
        System.IO.File.WriteAllBytes(Fname, Buffer)
        Return True
Failed: Return False
    End Function

    ''' <summary>
    ''' Despite the name, this serialises the header into the first 44 bytes of Buffer in the
    ''' canonical little-endian PCM layout. A buffer shorter than 44 bytes is replaced by a new
    ''' 44-byte one. Example: SamplingFreq 8000 (0x1F40) lands as 40 1F 00 00 at offsets 24–27.
    ''' </summary>
    Friend Sub ExtractWaveHeader(ByRef WH As WaveFileHeader_t, ByRef Buffer() As Byte)
        Dim A As Int32
        If Buffer.Length < 44 Then ReDim Buffer(43)
        For A = 0 To 3
            ' Each tag string must hold at least four characters.
            Buffer(A) = Asc(WH.RIFFString(A))
        Next
        Buffer(4) = CByte(WH.ChunkSize And &HFF)
        Buffer(5) = CByte(WH.ChunkSize >> 8 And &HFF)
        Buffer(6) = CByte(WH.ChunkSize >> 16 And &HFF)
        Buffer(7) = CByte(WH.ChunkSize >> 24 And &HFF)
        For A = 0 To 3
            Buffer(A + 8) = Asc(WH.WaveString(A))
        Next
        For A = 0 To 3
            Buffer(A + 12) = Asc(WH.FmtString(A))
        Next
        Buffer(16) = CByte(WH.SubChunk1Size And &HFF)
        Buffer(17) = CByte(WH.SubChunk1Size >> 8 And &HFF)
        Buffer(18) = CByte(WH.SubChunk1Size >> 16 And &HFF)
        Buffer(19) = CByte(WH.SubChunk1Size >> 24 And &HFF)
        Buffer(20) = CByte(WH.AudioFormat And &HFF)
        Buffer(21) = CByte(WH.AudioFormat >> 8 And &HFF)
        Buffer(22) = CByte(WH.NumberOfChannels And &HFF)
        Buffer(23) = CByte(WH.NumberOfChannels >> 8 And &HFF)
        Buffer(24) = CByte(WH.SamplingFreq And &HFF)
        Buffer(25) = CByte(WH.SamplingFreq >> 8 And &HFF)
        Buffer(26) = CByte(WH.SamplingFreq >> 16 And &HFF)
        Buffer(27) = CByte(WH.SamplingFreq >> 24 And &HFF)
        Buffer(28) = CByte(WH.ByteRate And &HFF)
        Buffer(29) = CByte(WH.ByteRate >> 8 And &HFF)
        Buffer(30) = CByte(WH.ByteRate >> 16 And &HFF)
        Buffer(31) = CByte(WH.ByteRate >> 24 And &HFF)
        Buffer(32) = CByte(WH.BlockAlign And &HFF)
        Buffer(33) = CByte(WH.BlockAlign >> 8 And &HFF)
        Buffer(34) = CByte(WH.BitsPerSample And &HFF)
        Buffer(35) = CByte(WH.BitsPerSample >> 8 And &HFF)

        For A = 0 To 3
            Buffer(A + 36) = Asc(WH.DataString(A))
        Next

        Buffer(40) = CByte(WH.SubChunk2Size And &HFF)
        Buffer(41) = CByte(WH.SubChunk2Size >> 8 And &HFF)
        Buffer(42) = CByte(WH.SubChunk2Size >> 16 And &HFF)
        Buffer(43) = CByte(WH.SubChunk2Size >> 24 And &HFF)
    End Sub

    ''' <summary>
    ''' Reads and checks a file's 44-byte header and returns the number of sample frames: 65536 data
    ''' bytes with a block align of 4 give 16384. Returns 0 for a short file or for a header that
    ''' CheckWaveHeader rejects.
    ''' </summary>
    Friend Function ReadWaveHeaderFromFile(ByRef Fname As String, ByRef WH As WaveFileHeader_t) As Integer
        Dim Results As Integer
        Dim Buff(43) As Byte
        Results = ReadBytesFromFile(Fname, Buff, 44, 0)
        If Results <> 44 Then
            Results = 0
        Else
            Results = BuildWaveHeader(WH, Buff)
            If Not CheckWaveHeader(WH) Then
                Results = 0
            Else
                Results = CInt(Results / WH.BlockAlign)
            End If
        End If
        Return Results
    End Function

    Friend Function ReadBytesFromFile(ByRef Buffer() As Byte, ByVal NumberOfBytes As Integer) As Integer

    End Function

    ''' <summary>
    ''' Skips SkipBytes, then reads exactly NumberOfBytes into a freshly sized Buffer and returns
    ''' that count. A missing file or a NumberOfBytes of 0 or less returns 0. So does a file too
    ''' short for the request, since ReadByte throws at the end of the stream, though Buffer has
    ''' been resized by then.
    ''' </summary>
    Friend Function ReadBytesFromFile(ByVal Fname As String, ByRef Buffer() As Byte, ByVal NumberOfBytes As Integer, ByVal SkipBytes As Integer) As Integer
        Dim I As Integer
        Dim FSSw As System.IO.BinaryReader = Nothing
        Dim FSr As System.IO.FileStream = Nothing
        Dim Number_of_bytes As Integer
        Number_of_bytes = 0
        If NumberOfBytes > 0 And System.IO.File.Exists(Fname) Then
            Try
                FSr = New System.IO.FileStream(Fname, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                FSSw = New System.IO.BinaryReader(FSr)
                ' Skipping goes byte by byte through the reader, so large offsets cost one call
                ' per byte.
                If SkipBytes > 0 Then
                    For I = 0 To SkipBytes - 1
                        FSSw.ReadByte()
                    Next
                End If
                ReDim Buffer(NumberOfBytes - 1)
                For I = 0 To NumberOfBytes - 1
                    Buffer(I) = FSSw.ReadByte()
                Next
                Number_of_bytes = I
                FSSw.Close()
                FSr.Close()
            Catch ex As Exception
                Number_of_bytes = 0
                If FSSw IsNot Nothing Then FSSw.Close()
                If FSr IsNot Nothing Then FSr.Close()
            End Try
        End If
        Return Number_of_bytes
    End Function

    ''' <summary>
    ''' Accepts only 16-bit mono or stereo with a "RIFF" tag in any case and a positive block align
    ''' and rate. The WAVE, fmt and data tags and AudioFormat are not checked.
    ''' </summary>
    Friend Function CheckWaveHeader(ByRef WH As WaveFileHeader_t) As Boolean
        If WH.RIFFString.ToUpper <> "RIFF" Or
        WH.NumberOfChannels > 2 Or
        WH.NumberOfChannels <= 0 Or
        WH.BlockAlign <= 0 Or
        WH.SamplingFreq <= 0 Or
        WH.BitsPerSample <> 16 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Parses a 44-byte header into RH and returns the data chunk size. When CheckWaveHeader
    ''' rejects the header, the tags and sizes are blanked and 0 is returned, though the format
    ''' fields keep their parsed values. The data tag is read at offset 36, so the canonical 44-byte
    ''' layout is assumed.
    ''' </summary>
    Friend Function BuildWaveHeader(ByRef RH As WaveFileHeader_t, ByRef RHbuffer() As Byte) As Integer
        Dim A As Integer
        RH.RIFFString = ""
        RH.WaveString = ""
        RH.FmtString = ""
        RH.DataString = ""
        RH.ChunkSize = 0
        RH.SubChunk1Size = 0
        RH.SubChunk2Size = 0
        RH.SamplingFreq = 0
        RH.ByteRate = 0
        For A = 0 To 3
            RH.RIFFString &= ChrW(CInt(RHbuffer(A)))
        Next
        ' Little-endian fields are rebuilt from the top byte down: bytes 40 1F 00 00 give ((0·256
        ' + 0)·256 + 0x1F)·256 + 0x40 = 8000.
        For A = 7 To 4 Step -1
            RH.ChunkSize = (RH.ChunkSize * 256) + RHbuffer(A)
        Next
        For A = 8 To 11
            RH.WaveString &= ChrW(CInt(RHbuffer(A)))
        Next
        For A = 12 To 15
            RH.FmtString &= ChrW(CInt(RHbuffer(A)))
        Next
        For A = 19 To 16 Step -1
            RH.SubChunk1Size = (RH.SubChunk1Size * 256) + RHbuffer(A)
        Next
        RH.AudioFormat = CUShort(RHbuffer(21) * 256 + RHbuffer(20))
        RH.NumberOfChannels = CUShort(RHbuffer(23) * 256 + RHbuffer(22))
        For A = 27 To 24 Step -1
            RH.SamplingFreq = (RH.SamplingFreq * 256) + RHbuffer(A)
        Next
        For A = 31 To 28 Step -1
            RH.ByteRate = (RH.ByteRate * 256) + RHbuffer(A)
        Next
        RH.BlockAlign = CUShort(RHbuffer(33) * 256 + RHbuffer(32))
        RH.BitsPerSample = CUShort(RHbuffer(35) * 256 + RHbuffer(34))

        For A = 36 To 39
            RH.DataString &= ChrW(CInt(RHbuffer(A)))
        Next

        For A = 43 To 40 Step -1
            RH.SubChunk2Size = (RH.SubChunk2Size * 256) + RHbuffer(A)
        Next
        If Not CheckWaveHeader(RH) Then
            RH.RIFFString = ""
            RH.WaveString = ""
            RH.FmtString = ""
            RH.DataString = ""
            RH.ChunkSize = 0
            RH.SubChunk1Size = 0
            RH.SubChunk2Size = 0
            RH.SamplingFreq = 0
            RH.ByteRate = 0
            Return 0
        Else
            Return RH.SubChunk2Size
        End If
    End Function

    '-------------------------------------------------------------

    Friend Function ExtractWaveData(ByRef Buffer() As Byte, ByVal DataOffset As Integer, _
                                        ByRef Array1(,) As Double, ByVal OV_CheckIndex As Integer) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        ' Unpacks raw interleaved 16-bit stereo bytes with no header, 4 bytes per frame, until the
        ' buffer or the array's columns run out. Both channels are stored raw and their peaks
        ' after OV_CheckIndex are tracked; then a single row 0 signal scaled to ±1 is built from
        ' them. Result.Count is the frame count and Result.Value the larger peak over 32768. Bit 0
        ' of Result.Index is set when either peak reaches 32767.
        Dim LSB0, MSB0, Left, LSB1, MSB1, Right As Short
        Dim MaxLeft, MaxRight As Short
        Dim DataIndex, Coloumn As Integer
        Dim Number_Of_Columns As Integer
        Dim Result As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        SIG.ZeroValueIndex(Result)
        MaxLeft = 0
        DataIndex = 0
        Coloumn = 0
        Number_Of_Columns = 2
        Dim Columns As Integer = Array1.GetLength(1)
        While DataIndex < Buffer.Length And Coloumn < Columns

            LSB0 = Buffer(DataIndex + DataOffset + 1)
            MSB0 = Buffer(DataIndex + DataOffset)
            ' The odd-offset byte is shifted up and the even one ORed in, so each pair reads
            ' little-endian. Short shifts discard overflow, so bytes 00 80 give -32768.
            Left = (LSB0 << 8 Or MSB0)
            Array1(0, Coloumn) = Left

            LSB1 = Buffer(DataIndex + DataOffset + Number_Of_Columns + 1)
            MSB1 = Buffer(DataIndex + DataOffset + Number_Of_Columns)
            Right = (LSB1 << 8 Or MSB1)
            Array1(1, Coloumn) = Right

            ' Math.Abs of -32768 would overflow a Short, so that value is moved to -32767 first;
            ' only the stored raw value keeps -32768.
            If Left = &H8000S Then Left = &H8001S
            If Right = &H8000S Then Right = &H8001S
            Left = Math.Abs(Left)
            Right = Math.Abs(Right)
            ' Frames before OV_CheckIndex are stored but not counted in the peaks. ReadWaveFile
            ' passes 5 ms, which is 40 frames at 8000 Hz.
            If Coloumn >= OV_CheckIndex Then
                If Left > MaxLeft Then MaxLeft = Left
                If Right > MaxRight Then MaxRight = Right
                If (MaxLeft > 32766S) Or (MaxRight > 32766S) Then Result.Index = Result.Index Or 1
            End If
            DataIndex += 4
            Coloumn += 1
        End While
        Result.Count = Coloumn
        ' Channels within 3 dB of each other (ratio above 0.707) are combined; otherwise only the
        ' louder one is kept. For example, peaks of 20000 and 15000 combine (ratio 0.75), while
        ' 20000 and 10000 keep the first channel (ratio 0.5). Two silent channels count as equal
        ' and are combined with a Value of 0.
        If MaxLeft = MaxRight Then
            AddCh0AndCh1(Array1, MaxLeft, MaxRight)
            Result.Value = MaxLeft / 32768
        Else
            If MaxLeft > MaxRight Then
                If (MaxRight / MaxLeft) > 0.707 Then
                    AddCh0AndCh1(Array1, MaxLeft, MaxRight)
                    Result.Value = MaxLeft / 32768
                Else
                    ZeroCh1(Array1)
                    Result.Value = MaxLeft / 32768
                End If
            Else
                ' A silent first channel gives a ratio of 0, so the second channel is copied. A
                ' silent second channel reaches ZeroCh1 through the branch above.
                If (MaxLeft / MaxRight) > 0.707 Then
                    AddCh0AndCh1(Array1, MaxLeft, MaxRight)
                    Result.Value = MaxRight / 32768
                Else
                    CopyCh1ToCh0(Array1)
                    Result.Value = MaxRight / 32768
                End If
            End If
        End If
        Return Result
    End Function

    '   Returns the absolute maximum level and checks for overflow
    Friend Function ExtractWaveData(ByRef WH As WaveFileHeader_t, ByRef Buffer() As Byte, ByVal DataOffset As Integer, _
                                        ByRef Array1(,) As Double, ByVal OV_CheckIndex As Integer) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t

        ' Same unpacking as the header-less overload, but driven by the header. Frames are
        ' BlockAlign bytes apart, and the loop stops at the data size or the array's capacity. A
        ' header that fails CheckWaveHeader yields a zeroed result with Count 0.
        Dim Result As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim LSB0, MSB0, Left, LSB1, MSB1, Right As Short
        Dim MaxLeft, MaxRight As Short
        SIG.ZeroValueIndex(Result)
        If CheckWaveHeader(WH) Then
            Dim DataIndex, Coloumn As Integer
            Dim Number_Of_Columns As Integer
            MaxLeft = 0
            DataIndex = 0
            Coloumn = 0
            ' Byte offset of the second sample in a frame: 4 × 2 / 4 = 2 for stereo. For mono, 2 ×
            ' 1 / 4 = 0.5 rounds to 0, so both reads take the same sample.
            Number_Of_Columns = CInt((WH.BlockAlign * WH.NumberOfChannels) / 4)
            Dim Columns As Integer = Array1.GetLength(1)
            While DataIndex < CInt(WH.SubChunk2Size) And Coloumn < Columns

                LSB0 = Buffer(DataIndex + DataOffset + 1)
                MSB0 = Buffer(DataIndex + DataOffset)
                Left = (LSB0 << 8 Or MSB0)
                Array1(0, Coloumn) = Left
                LSB1 = Buffer(DataIndex + DataOffset + Number_Of_Columns + 1)
                MSB1 = Buffer(DataIndex + DataOffset + Number_Of_Columns)
                Right = (LSB1 << 8 Or MSB1)
                Array1(1, Coloumn) = Right

                If Left = &H8000S Then Left = &H8001S
                If Right = &H8000S Then Right = &H8001S
                Left = Math.Abs(Left)
                Right = Math.Abs(Right)
                If Coloumn >= OV_CheckIndex Then

                    If Left > MaxLeft Then MaxLeft = Left
                    If Right > MaxRight Then MaxRight = Right
                    If (MaxLeft > 32766S) Or (MaxRight > 32766S) Then Result.Index = Result.Index Or 1
                End If
                DataIndex += WH.BlockAlign
                Coloumn += 1
            End While
            Result.Count = Coloumn
            If MaxLeft = MaxRight Then
                AddCh0AndCh1(Array1, MaxLeft, MaxRight)
                Result.Value = MaxLeft / 32768
            Else
                If MaxLeft > MaxRight Then
                    If (MaxRight / MaxLeft) > 0.707 Then
                        AddCh0AndCh1(Array1, MaxLeft, MaxRight)
                        Result.Value = MaxLeft / 32768
                    Else
                        ZeroCh1(Array1)
                        Result.Value = MaxLeft / 32768
                    End If
                Else
                    If (MaxLeft / MaxRight) > 0.707 Then
                        AddCh0AndCh1(Array1, MaxLeft, MaxRight)
                        Result.Value = MaxRight / 32768
                    Else
                        CopyCh1ToCh0(Array1)
                        Result.Value = MaxRight / 32768
                    End If
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Builds row 0 as the channel average scaled to ±1, (L + R)/65536. If the result's peak is
    ''' under 0.707 of the average of the two channel peaks, the channels are taken as largely
    ''' cancelling and the difference is used instead. Example: L = 10000 and R = -10000 sum to 0,
    ''' below 0.216, so the difference gives 0.305. Row 1 is then cleared. All columns are
    ''' processed, not only the loaded ones.
    ''' </summary>
    Private Sub AddCh0AndCh1(ByRef Array1(,) As Double, ByVal Max0 As Short, ByVal Max1 As Short)
        Dim I As Integer
        Dim Max As Double = 0
        For I = 0 To Array1.GetLength(1) - 1
            Array1(0, I) = ((Array1(0, I) + Array1(1, I)) / 65536)
            If Math.Abs(Array1(0, I)) > Max Then Max = Math.Abs(Array1(0, I))
        Next
        If Max < (0.707 * ((CDbl(Max0) + CDbl(Max1)) / 65536)) Then
            For I = 0 To Array1.GetLength(1) - 1
                ' Row 0 holds the sum by now, so the difference is the sum less twice row 1.
                Array1(0, I) = Array1(0, I) - 2 * Array1(1, I) / 65536
                If Math.Abs(Array1(0, I)) > Max Then Max = Math.Abs(Array1(0, I))
            Next
        End If
        For I = 0 To Array1.GetLength(1) - 1
            Array1(1, I) = 0
        Next
    End Sub

    ''' <summary>
    ''' Plain average of the two rows scaled to ±1, with no cancellation check.
    ''' </summary>
    Private Sub AddCh0AndCh1(ByRef Array1(,) As Double)
        Dim I As Integer
        For I = 0 To Array1.GetLength(1) - 1
            Array1(0, I) = ((Array1(0, I) + Array1(1, I)) / 65536)
            Array1(1, I) = 0
        Next
    End Sub

    ''' <summary>
    ''' Keeps only the second channel, scaled to ±1.
    ''' </summary>
    Private Sub CopyCh1ToCh0(ByRef Array1(,) As Double)
        Dim I As Integer
        For I = 0 To Array1.GetLength(1) - 1
            Array1(0, I) = Array1(1, I) / 32768
            Array1(1, I) = 0
        Next
    End Sub

    ''' <summary>
    ''' Keeps only the first channel, scaled to ±1.
    ''' </summary>
    Private Sub ZeroCh1(ByRef Array1(,) As Double)
        Dim I As Integer
        For I = 0 To Array1.GetLength(1) - 1
            Array1(0, I) = Array1(0, I) / 32768
            Array1(1, I) = 0
        Next
    End Sub
    '-------------------------------------------------------------

    Friend Function LoadWaveFile(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal buffer As Byte()) As Integer
        ' Loads header-less sample bytes. Samples is cleared first, so a failed load leaves an
        ' empty array.
        Dim Number_Of_Samples As Integer = 0
        Array1.Samples = 0
        Number_Of_Samples = LoadWaveSignal(Array1, buffer)
        Return Number_Of_Samples
    End Function
    '-------------------------------------------------------------

    Friend Function LoadWaveFile(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Fname As String) As Integer
        ' Loads a wave file's samples into the array. The header-derived count is only tested for
        ' being positive before LoadWaveSignal reads the data. A missing file returns 0 and sets
        ' MessageText.
        Dim Number_Of_Samples As Integer = 0
        Dim WH As New WaveFileHeader_t
        Number_Of_Samples = 0
        Array1.Samples = 0
        If System.IO.File.Exists(Fname) Then
            Number_Of_Samples = CInt(ReadWaveHeaderFromFile(Fname, WH) / WH.BlockAlign)
            If Number_Of_Samples > 0 Then
                Number_Of_Samples = LoadWaveSignal(Fname, WH, Array1)
            End If
        Else
            MessageText = "Wave File not found"
        End If
        Return Number_Of_Samples
    End Function

    ''' <summary>
    ''' Raw bytes carry no rate, so the array is stamped 8000 Hz whatever rate the capture used, and
    ''' it is marked as an unscaled time signal.
    ''' </summary>
    Friend Function LoadWaveSignal(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal buffer As Byte()) As Integer
        Dim Number_Of_Samples As Integer = ReadWaveFile(Array1, buffer).Count
        Array1.Samples = Number_Of_Samples
        Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
        Array1.Flags = 0
        Array1.Scale = 1
        Array1.Fs = 8000
        Return Number_Of_Samples
    End Function

    Friend Function LoadWaveSignal(ByRef Fname As String, ByRef WH As WaveFileHeader_t, ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t) As Integer
        Dim Number_Of_Samples As Integer = ReadWaveFile(Fname, WH, Array1.Signal).Count
        Array1.Samples = Number_Of_Samples
        Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
        Array1.Flags = 0
        Array1.Scale = 1
        ' The previous Fs is kept when nothing was read.
        If Number_Of_Samples > 0 Then Array1.Fs = WH.SamplingFreq
        Return Number_Of_Samples
    End Function

    ''' <summary>
    ''' Returns the peak of both channels of a wave file as a fraction of full scale (Value) and the
    ''' data size in bytes (Count). Count is 0 when the header or data cannot be read. AdjustLevel
    ''' uses this on each capture.
    ''' </summary>
    Friend Function GetWaveFileLevel(ByVal Fname As String, ByVal SamplesOffset As Integer) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Buff(43) As Byte
        Dim Result As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Wh As New WaveFileHeader_t
        SIG.ZeroValueIndex(Result)
        Result.Count = ReadBytesFromFile(Fname, Buff, 44, 0)
        If Result.Count = 44 Then
            Result.Count = BuildWaveHeader(Wh, Buff)
            ' This read resizes Buff to hold the whole data chunk after the 44-byte header.
            Result.Count = ReadBytesFromFile(Fname, Buff, Result.Count, 44)

            If Result.Count > 0 Then
                Dim LSB0, MSB0, Left, LSB1, MSB1, Right As Short
                Dim MaxLeft As Short
                Dim DataIndex As Integer
                MaxLeft = 0
                DataIndex = 0
                Dim Number_Of_Columns As Integer = CInt((Wh.BlockAlign * Wh.NumberOfChannels) / 4)
                While DataIndex < Wh.SubChunk2Size
                    ' SamplesOffset is compared with a byte offset, so a value of 400 skips the
                    ' first 100 stereo frames.
                    If DataIndex >= SamplesOffset Then
                        LSB0 = Buff(DataIndex + 0 + 1)
                        MSB0 = Buff(DataIndex + 0)
                        Left = (LSB0 << 8 Or MSB0)

                        LSB1 = Buff(DataIndex + 0 + Number_Of_Columns + 1)
                        MSB1 = Buff(DataIndex + 0 + Number_Of_Columns)
                        Right = (LSB1 << 8 Or MSB1)

                        If Left = &H8000S Then Left = &H8001S
                        If Right = &H8000S Then Right = &H8001S
                        Left = Math.Abs(Left)
                        Right = Math.Abs(Right)
                        If Left > MaxLeft Then MaxLeft = Left
                        ' Both channels feed one running peak.
                        If Right > MaxLeft Then MaxLeft = Right
                    End If
                    DataIndex += Wh.BlockAlign
                End While
                Result.Count = Wh.SubChunk2Size
                Result.Value = CDbl(MaxLeft / 32768)
            End If
        Else
            Result.Count = 0
        End If
        Return Result

    End Function

    '   Returns the absolute maximum level and checks for overflow
    Friend Function ReadWaveFile(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal buffer As Byte()) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        ' An empty buffer returns Count 0. Otherwise the samples are unpacked with a 5 ms guard
        ' before peaks are taken, 40 frames at 8000 Hz.
        Dim Result As New CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Result.Count = buffer.Length
        If Result.Count > 0 Then
            Result = ExtractWaveData(buffer, 0, Array1.Signal, CInt(0.005 * RMCparameters.Fs))
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Reads a file's header into WH, then reads at most as much data as the array holds and
    ''' unpacks it. Count is 0 for a short header, an invalid header or unreadable data.
    ''' </summary>
    Friend Function ReadWaveFile(ByVal Fname As String, ByRef WH As WaveFileHeader_t, ByRef Array1(,) As Double) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Buff(43) As Byte
        Dim Result As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        SIG.ZeroValueIndex(Result)
        Result.Count = ReadBytesFromFile(Fname, Buff, 44, 0)
        If Result.Count < 44 Then Result.Count = 0      'BAD file header
        If Result.Count <> 0 Then
            Result.Count = BuildWaveHeader(WH, Buff)   'Find wave header and check if ok
            Dim MaxSize As Integer = Array1.GetLength(1) * WH.BlockAlign
            If Result.Count <> 0 Then
                ' Capacity in bytes is 16384 columns × 4 = 65536, so a file with 100000 data bytes
                ' is cut to 65536.
                If Result.Count > MaxSize Then Result.Count = MaxSize
                ReDim Buff(Result.Count - 1)
                Result.Count = ReadBytesFromFile(Fname, Buff, Result.Count, 44)              'Look for the wave data
                If Result.Count > 0 Then                                            'got data from file
                    Result = ExtractWaveData(WH, Buff, 0, Array1, CInt(0.005 * RMCparameters.Fs))
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Reads a file written by ExportArray. Each header keyword found sets one bit of C (Type 1, Fs
    ''' 2, Fbin 4, Flags 8, Scale 16, [DATA] 32). Data rows are taken only once all six bits are set
    ''' (63), so a file missing any header line loads no data. With LoadAll False it returns after
    ''' the header with 0 samples, giving only the metadata. Returns the rows read, or 0 for a
    ''' missing file or any read error.
    ''' </summary>
    Friend Function LoadArrayFromText(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef Fname As String, ByVal LoadAll As Boolean) As Integer
        Dim C, Number_Of_Samples As Integer
        Dim STR As String
        Number_Of_Samples = 0
        C = 0
        ' Fs is zeroed first, so a missing file reports Fs 0, which WaveCaptureForRMC treats as
        ' unusable.
        SIG.ClearSignalArray(Array1)
        Array1.Fs = 0
        Array1.Samples = 0
        If System.IO.File.Exists(Fname) Then
            Dim Buffer_Size As Integer = Array1.Signal.GetLength(1)
            Dim Index1, Index2 As Integer
            Try
                Using Reader As New System.IO.StreamReader(Fname)
                    Do
                        STR = Reader.ReadLine()
                        ' At end of file ReadLine returns Nothing and InStr on it returns 0, so
                        ' the loop ends through its Loop While test.
                        If LoadAll And InStr(1, STR, ",", CompareMethod.Text) > 0 And C = 63 Then
                            If Number_Of_Samples < Buffer_Size Then
                                ' For "0.125,0.3,-0.1" the indices are 7 and 11, so the three Val
                                ' calls read 0.125, 0.3 and -0.1 into rows 2, 0 and 1.
                                Index1 = (InStr(1, STR, ",", CompareMethod.Text) + 1)
                                Index2 = (InStr(Index1, STR, ",", CompareMethod.Text) + 1)
                                Array1.Signal(2, Number_Of_Samples) = Val(STR)
                                Array1.Signal(0, Number_Of_Samples) = Val(Mid(STR, Index1))
                                Array1.Signal(1, Number_Of_Samples) = Val(Mid(STR, Index2))
                                Number_Of_Samples += 1
                            Else
                                ' Rows beyond the array's capacity end the read; the count so far
                                ' is kept.
                                Array1.Samples = Number_Of_Samples
                                Exit Do
                            End If
                        Else
                            ' Keywords are matched anywhere in the line, without regard to case.
                            If InStr(1, STR, "Type", CompareMethod.Text) > 0 Then
                                Array1.Type = CInt(Val(Mid(STR, InStr(1, STR, "=", CompareMethod.Text) + 1)))
                                C = C Or 1
                            End If
                            If InStr(1, STR, "Fs", CompareMethod.Text) > 0 Then
                                Array1.Fs = Val(Mid(STR, InStr(1, STR, "=", CompareMethod.Text) + 1))
                                C = C Or 2
                            End If
                            If InStr(1, STR, "Fbin", CompareMethod.Text) > 0 Then
                                Array1.Fbin = Val(Mid(STR, InStr(1, STR, "=", CompareMethod.Text) + 1))
                                C = C Or 4
                            End If
                            If InStr(1, STR, "Flags", CompareMethod.Text) > 0 Then
                                Array1.Flags = CInt(Val(Mid(STR, InStr(1, STR, "=", CompareMethod.Text) + 1)))
                                C = C Or 8
                            End If
                            If InStr(1, STR, "Scale", CompareMethod.Text) > 0 Then
                                Array1.Scale = Val(Mid(STR, InStr(1, STR, "=", CompareMethod.Text) + 1))
                                C = C Or 16
                            End If

                            If InStr(1, STR, "SystemDelay", CompareMethod.Text) > 0 Then
                                ' A SystemDelay line updates the global delay as a side effect of
                                ' loading.
                                RMCparameters.SystemDelay = Val(Mid(STR, InStr(1, STR, "=", CompareMethod.Text) + 1))
                            End If

                            If InStr(1, STR, "[DATA]", CompareMethod.Text) > 0 Then C = C Or &H20
                            If Not LoadAll And C = 63 Then Exit Do
                        End If
                    Loop While STR IsNot Nothing
                    Reader.Close()
                End Using
                Array1.Samples = Number_Of_Samples
            Catch ex As Exception
                ' Rows already stored stay in the array even though 0 is returned.
                Number_Of_Samples = 0
            End Try
        End If
        Return Number_Of_Samples
    End Function

    ''' <summary>
    ''' Finds the sample index for a frequency. FFT types use round(Value / Fbin), so 1000 Hz at
    ''' 8000/16384 = 0.488 Hz per bin gives 2048. Other types scan row 2 for the first entry above
    ''' Value and return the index before it, or 0 if no entry is above. The result never exceeds
    ''' Samples, and an empty array gives 0.
    ''' </summary>
    Friend Function Get_Index(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Value As Double) As Integer
        Get_Index = 0
        If Array1.Samples > 0 Then
            If Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT Or Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT_Polar Then
                If Array1.Fbin > 0 Then Get_Index = CInt(Value / Array1.Fbin) Else Get_Index = 0
            Else
                For I As Integer = 1 To Array1.Samples - 1
                    If Array1.Signal(2, I) > Value Then Return I - 1
                    Get_Index = 0
                Next
            End If
        End If
        If Get_Index > Array1.Samples Then Get_Index = Array1.Samples
    End Function

    ''' <summary>
    ''' Makes sure the reference files exist, in a fixed order: tones, noise, sweep, sweep spectrum,
    ''' flipped spectrum and parameters, then checks for the calibration reference. All_Or_Missing
    ''' forces regeneration of the tones, sweep, spectra and parameters; noise is only made when
    ''' missing. The first failure stops the sequence with its code (-21 to -28) and reports it, and
    ''' 0 means everything is present. On every exit the message gate is restored and MyRMC's arrays
    ''' are cleared.
    ''' </summary>
    Friend Function CreateRMCFiles(ByVal MsgOnOff As Boolean, ByVal All_Or_Missing As Boolean) As Integer
        Dim NewTextOnOff As Boolean = TextOnOff
        TextOnOff = MsgOnOff
        Dim Result As Integer = 0
        If All_Or_Missing Or Not System.IO.File.Exists(ToneWaveFileName) Then
            If Not GenerateToneWave(RMCparameters.ToneAmplitude, ToneWaveFileName, 250) Then
                Result = -21
                GoTo ReportError
            End If
            ' The second tone is fixed at 80 Hz rather than ToneFrequency.
            If Not GenerateToneWave(RMCparameters.ToneAmplitude, ToneWaveFileName2, 250, 80) Then
                Result = -21
                GoTo ReportError
            End If
        End If
        PlaceMessage(". Tone File Ok", True)
        If Not System.IO.File.Exists(NoiseSignal_FileName) Then
            If Not GenerateNoiseSignal() Then
                Result = -27
                GoTo ReportError
            End If
        End If
        PlaceMessage(". White Noise File Ok", True)
        If All_Or_Missing Or Not System.IO.File.Exists(SweepFileName) Then
            If Not GenerateSweepWave(False) Then
                Result = -22
                GoTo ReportError
            End If
        End If
        PlaceMessage(". Sweep File Ok", True)
        ' The sweep is read back so the spectra below are taken from the file actually played.
        If FilterDesign_c.Wav.LoadWaveFile(FilterDesign_c.Wav.Tarray, SweepFileName) <= 0 Then
            Result = -28
            GoTo ReportError
        End If
        If All_Or_Missing Or Not System.IO.File.Exists(SweepFFT_FileName) Then
            ' The spectrum is taken over the full 16384 columns at the current rate, whatever
            ' length was loaded.
            Tarray.Samples = Tarray.Signal.GetLength(1)
            Tarray.Fs = RMCparameters.Fs
            If MakeSignalFFT_Files(Tarray, SweepFFT_FileName) = 0 Then
                Result = -23
                GoTo ReportError
            End If
        End If
        PlaceMessage(". Sweep FFT File Ok", True)
        If All_Or_Missing Or Not System.IO.File.Exists(FlipFFTrefFileName) Then
            Tarray.Samples = Tarray.Signal.GetLength(1)
            Tarray.Fs = RMCparameters.Fs
            If MakeFlippedFFT_File(Tarray) = 0 Then
                Result = -24
                GoTo ReportError
            End If
        End If
        PlaceMessage(". Flipped Ref FFT File Ok", True)
        If All_Or_Missing Or Not System.IO.File.Exists(RMC_Parameters_FileName) Then
            Tarray.Samples = Tarray.Signal.GetLength(1)
            Tarray.Fs = RMCparameters.Fs
            If Not FilterDesign_c.MyRMC.SaveRMCparameters(RMC_Parameters_FileName) Then
                Result = -26
                GoTo ReportError
            End If
        End If
        PlaceMessage(". RMC Parameters file Ok", True)
        ' -25 alone means the calibration reference is missing; StartRMC tolerates it when sweep
        ' calibration is not required.
        If Not System.IO.File.Exists(CalibRef_FileName) Then
            Result = -25   'CalibRef_FileName file not found
            GoTo ReportError
        End If
        PlaceMessage(". Calibrated Ref FFT File Ok", True)
ReportError: If Result < 0 Then PlaceMessage(FilterDesign_c.MyRMC.GetRMCerrorString(Result), True)
        TextOnOff = NewTextOnOff
        FilterDesign_c.MyRMC.ClearAllArrays()
        Return Result
    End Function

    ''' <summary>
    ''' Loop-back calibration. A 0.9 tone first sets the volume so the capture peaks at the middle
    ''' of the loop-back window. A sweep is then captured and analysed, with the loop-back limits
    ''' used as the acceptable level window. The resulting spectrum is normalised so its 700–1800 Hz
    ''' mean magnitude is 0.5 and saved as the calibration reference, with the delay measured on
    ''' this path as SystemDelay. The wave-out volumes are restored on both outcomes. Returns 0 or a
    ''' negative error code.
    ''' </summary>
    Friend Function Loop_Back_Test(ByVal MessagesOnOff As Boolean) As Integer
        Dim RetVal As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Result As Integer
        Dim TextOnOff_BU As Boolean = TextOnOff
        Dim SaveSweepLowHz As Double
        Dim SaveSweepHighHz As Double
        TextOnOff = MessagesOnOff
        PlaceMessage(". Adjusting level", True)
        Dim VolumesStore As Define.LeftRight_t = FilterDesign_c.Wav.GetWaveOutVolumes()
        ' With the defaults of -14 and -20 dB, the target is about (0.200 + 0.100)/2 = 0.150 as an
        ' amplitude ratio.
        RetVal = FilterDesign_c.Wav.AdjustLevel(0.9, (SIG.DBToLinear(RMCparameters.LoopBackHigh) _
                             + SIG.DBToLinear(RMCparameters.LoopBackLow)) / 2, 250)   ' this function for both loopback and calibration in the sweep
        Result = RetVal.Count
        If Result < 0 Then
            FilterDesign_c.Wav.SetWaveOutVolumes(VolumesStore)
            PlaceMessage(". Error: " & FilterDesign_c.MyRMC.GetRMCerrorString(Result), True)
        Else
            PlaceMessage(" average= " & FilterDesign_c.MyFormat(SIG.LinearToDB(RetVal.Value)) & "db", True)
            SaveSweepLowHz = RMCparameters.LowSignalLevel
            SaveSweepHighHz = RMCparameters.HighSignalLevel
            ' The level fields are borrowed for the loop-back limits during the analysis and
            ' restored right after.
            RMCparameters.LowSignalLevel = RMCparameters.LoopBackLow
            RMCparameters.HighSignalLevel = RMCparameters.LoopBackHigh
            Result = GetRoomFFT(CaptureWave(1, 0), "", False, False)
            RMCparameters.LowSignalLevel = SaveSweepLowHz
            RMCparameters.HighSignalLevel = SaveSweepHighHz
            If Result >= 0 Then
                Farray.Flags = ArrayFlags.PLOT_SCALE Or ArrayFlags.FULL_RANGE_FFT
                ' A mean magnitude of 0.25 is multiplied by 2, bringing it to 0.5.
                SIG.MultSignalArrayByK(Farray, 0.5 / AverageOnMagFromTo(Farray))
                Farray.Scale = 0.5
                ' StartRMC later subtracts this from each measured delay to get FlyTime.
                RMCparameters.SystemDelay = RMCparameters.MeasuredDelay
                If Result = 0 Then
                    If ExportArray(Farray, CalibRef_FileName, True) <= 0 Then Result = -13
                End If
            End If
            TextOnOff = TextOnOff_BU
            FilterDesign_c.Wav.SetWaveOutVolumes(VolumesStore)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Same analysis as Loop_Back_Test, on capture bytes supplied by the caller, without the level
    ''' adjustment or volume changes. Exceptions are shown in a message box and the result reached
    ''' so far is returned.
    ''' </summary>
    Friend Function LoopBackTest(ByVal byteArray As Byte(), ByVal MessagesOnOff As Boolean) As Integer
        Dim Result As Integer
        Dim SaveSweepLowHz As Double
        Dim SaveSweepHighHz As Double
        Try
            Dim TextOnOff_BU As Boolean = TextOnOff
            TextOnOff = MessagesOnOff
            PlaceMessage(FilterDesign_c.MyRMC.GetRMCerrorString(Result), True)
            SaveSweepLowHz = RMCparameters.LowSignalLevel
            SaveSweepHighHz = RMCparameters.HighSignalLevel
            RMCparameters.LowSignalLevel = RMCparameters.LoopBackLow
            RMCparameters.HighSignalLevel = RMCparameters.LoopBackHigh
            Result = GetRoomFFT(byteArray, "", False, False)
            RMCparameters.LowSignalLevel = SaveSweepLowHz
            RMCparameters.HighSignalLevel = SaveSweepHighHz
            If Result >= 0 Then
                Farray.Flags = ArrayFlags.PLOT_SCALE Or ArrayFlags.FULL_RANGE_FFT
                SIG.MultSignalArrayByK(Farray, 0.5 / AverageOnMagFromTo(Farray))
                Farray.Scale = 0.5
                RMCparameters.SystemDelay = RMCparameters.MeasuredDelay
                If Result >= 0 Then
                    If ExportArray(Farray, CalibRef_FileName, True) <= 0 Then Result = -13
                End If
            End If
            TextOnOff = TextOnOff_BU
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        Return Result
    End Function

    Friend Function TestLinearity() As Integer
        Return Linearity_Test(RMCparameters.LinearityDeviation).Count
    End Function

    ''' <summary>
    ''' Checks the playback chain's linearity. A silent 250 ms capture must be quieter than
    ''' AmbientNoise, otherwise -2 is returned. The volume is then set so a 0.9 tone peaks at 0.5,
    ''' and 1 s tones at 0.9, 0.5 and 0.1 are captured. The line through the 0.9 and 0.1 levels
    ''' predicts the 0.5 level, and the deviation in dB is stored as MeasuredLinearity. Example:
    ''' levels 0.45, 0.25 and 0.05 give a slope of 0.5 and 0 dB; a middle level of 0.22 gives about
    ''' 1.1 dB. Volumes are always restored.
    ''' </summary>
    Friend Function Linearity_Test(ByVal Linearity_in_DB As Double) As CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim Slope As Double
        Dim Result As New CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim ResultAtMax As New CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim ResultAtMin As New CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim ResultAtHalf As New CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim Volumes As Define.LeftRight_t = GetWaveOutVolumes()
        ' Code 0 plays nothing, and the silent capture is analysed in dB, so Min is the average
        ' level in dB.
        ResultAtMin = ListenTheRoom(CaptureWave(0, 250), Tarray, 0, True, 0)
        If ResultAtMin.Min > RMCparameters.AmbientNoise Then
            Result.Count = -2
        Else
            ' The 250 ms tone written by AdjustLevel is replaced below by 1000 ms tones in the
            ' same file.
            Result.Count = AdjustLevel(0.9, 0.5, 250).Count
            If Result.Count = 0 Then
                If Not GenerateToneWave(0.9, SelectWaveFile(5), 1000) Then
                    Result.Count = FilterDesign_c.MRS.UNABLE_TO_WRITE_TO_HD
                    GoTo RestoreVolumes
                End If
                ResultAtMax = ListenTheRoom(CaptureWave(5, 0), Tarray, 5, False, 0)
                If Not GenerateToneWave(0.5, SelectWaveFile(5), 1000) Then
                    Result.Count = FilterDesign_c.MRS.UNABLE_TO_WRITE_TO_HD
                    GoTo RestoreVolumes
                End If
                ResultAtHalf = ListenTheRoom(CaptureWave(5, 0), Tarray, 5, False, 0)
                If Not GenerateToneWave(0.1, SelectWaveFile(5), 1000) Then
                    Result.Count = FilterDesign_c.MRS.UNABLE_TO_WRITE_TO_HD
                    GoTo RestoreVolumes
                End If
                ResultAtMin = ListenTheRoom(CaptureWave(5, 0), Tarray, 5, False, 0)
                Slope = (ResultAtMax.Min - ResultAtMin.Min) / 0.8
                ' Slope·0.5 is the level the straight line predicts at half amplitude.
                RMCparameters.MeasuredLinearity = Math.Abs(SIG.LinearToDB(ResultAtHalf.Min / (Slope * 0.5)))
                If RMCparameters.MeasuredLinearity > Math.Abs(Linearity_in_DB) Then
                    Result.Count = FilterDesign_c.MRS.LINEARITY_IS_TOO_LOW
                Else
                    Result.Count = 0
                End If

                Result.Max = ResultAtMax.Min
                Result.Min = ResultAtMin.Min
            End If
        End If
' Reached on every path, including write failures.
RestoreVolumes: SetWaveOutVolumes(Volumes)
        Return Result
    End Function

    ''' <summary>
    ''' Writes a tone of WaveLevel for TimeDuration ms, then raises the wave-out volume from -96 dB
    ''' in steps of 1.414 (3 dB), capturing while the tone plays, until the capture's peak reaches
    ''' AverageLevel. Success returns Count and Index 0 with the peak reached in Value, and leaves
    ''' the volume there for the caller to restore. If the volume reaches 1 first, Noise_is_too_High
    ''' is returned; starting from 1.6e-5 that takes 32 captures.
    ''' </summary>
    Friend Function AdjustLevel(ByVal WaveLevel As Double, ByVal AverageLevel As Double, ByVal TimeDuration As Integer) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Result As New CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Level As Double
        If Not GenerateToneWave(WaveLevel, SelectWaveFile(5), CUInt(TimeDuration)) Then
            Result.Count = FilterDesign_c.MRS.UNABLE_TO_WRITE_TO_HD
        Else
            Level = SIG.DBToLinear(-96)
            While Level < 1
                SetWaveOutVolume(Level)
                CaptureWave(5, 0)
                ' CaptureWave saved the recording under CapturedWave_FileName, which this reads
                ' back.
                Result = GetWaveFileLevel(CapturedWave_FileName, 0)
                If Result.Value >= AverageLevel Then
                    Result.Count = 0
                    Result.Index = 0
                    GoTo Done
                End If
                Level *= 1.414
            End While
            Result.Count = FilterDesign_c.MRS.Noise_is_too_High
            Result.Index = FilterDesign_c.MRS.Noise_is_too_High
        End If
Done: Return Result
    End Function

    ''' <summary>
    ''' Runs the full measurement with method 0 on three supplied captures.
    ''' </summary>
    Friend Function StartRMC(ByVal byteArray1 As Byte(), ByVal byteArray2 As Byte(), ByVal byteArray3 As Byte()) As Integer
        Dim Results As Integer = StartRMC(byteArray1, byteArray2, byteArray3, 0)
        Return Results
    End Function

    ''' <summary>
    ''' Stores the ambient level in dB from the capture bytes. It is only judged when the Use_Paused
    ''' flag is set: -2 when louder than AmbientNoise, else 0. Without the flag, 0 is returned.
    ''' </summary>
    Friend Function ListenToTheRoom(ByVal buffer As Byte()) As Integer
        RMCparameters.MeasuredAmbient = FilterDesign_c.Wav.ListenTheRoom(buffer, FilterDesign_c.Wav.Tarray, 0, True, RMCparameters.AmbientNoise - 3).Min
        If FilterDesign_c.Get_RMC_Flag(RMCflags.Use_Paused) Then
            If RMCparameters.MeasuredAmbient > RMCparameters.AmbientNoise Then
                Return -2
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' With Use_Capture set, one sweep is recorded and the same bytes serve all three passes.
    ''' Otherwise empty arrays are passed and the capture is read from a file.
    ''' </summary>
    Friend Function StartRMC(ByVal RMC_Method As Integer) As Integer
        Dim Capture() As Byte = New Byte() {}
        If Get_RMC_Flag(RMCflags.Use_Capture) Then Capture = CaptureWave(1, 0)
        Dim Results As Integer = StartRMC(Capture, Capture, Capture, RMC_Method)
        Return Results
    End Function

    ''' <summary>
    ''' Full correction run. Old filters are deleted and the reference files ensured. A reference
    ''' spectrum is then chosen: the calibration file with Use_PreCalibrate, the raw sweep spectrum
    ''' otherwise, and none without sweep calibration. The room spectrum is measured against it,
    ''' smoothed and cut at RMChighHz, and resonances are found. Filter slots are flattened, and new
    ''' filters are calculated, optionally optimised, and written. Returns the resonance count, 0
    ''' for none, or a negative code.
    ''' </summary>
    Friend Function StartRMC(ByVal byteArray1 As Byte(), ByVal byteArray2 As Byte(), ByVal byteArray3 As Byte(), ByVal RMC_Method As Integer) As Integer
        Dim Result As Integer
        Dim Ref_FFT_File_Name As String
        Dim FFT_RESULTS(2, 19) As Double
        Dim NumberOfFilters As Integer
        ' Deleting first means a failed run leaves no stale filter file behind.
        System.IO.File.Delete(RMC_Filters_FileName)
        Result = CreateRMCFiles(False, False)
        If Result < 0 Then
            ' Only a missing calibration reference allows the run to continue, and only when that
            ' reference is not required.
            If Result = -25 Then
                If FilterDesign_c.Get_RMC_Flag(RMCflags.Use_Sweep_Calibration) Then
                    If FilterDesign_c.Get_RMC_Flag(RMCflags.Use_PreCalibrate) Then
                        Result = -13
                        GoTo Done
                    Else
                        Ref_FFT_File_Name = SweepFFT_FileName
                        GoTo ResetArrays
                    End If
                Else
                    Ref_FFT_File_Name = ""
                    GoTo ResetArrays
                End If
            Else
                Result = -1
                GoTo Done
            End If
        End If
        If FilterDesign_c.Get_RMC_Flag(RMCflags.Use_Sweep_Calibration) Then
            If Not FilterDesign_c.Get_RMC_Flag(RMCflags.Use_PreCalibrate) Then
                Ref_FFT_File_Name = SweepFFT_FileName
            Else
                Ref_FFT_File_Name = CalibRef_FileName
            End If
        Else
            Ref_FFT_File_Name = ""
        End If
ResetArrays: ResetSignalArrays()
        ' The equaliser is flattened before measuring, so existing corrections do not shape the
        ' new capture.
        DSPform.Send_RMC_EQ_Flat()
        Result = GetRoomFFT(Ref_FFT_File_Name, _
                                True, _
                                RMCparameters.FFT_Averages, _
                                True, _
                                byteArray1, _
                                byteArray2, _
                                byteArray3)
        FilterDesign_c.IncrementFileTag = ""
        If Result < 0 Then
            PlaceMessage(". Error: Code= " & Result, True)
            GoTo Done
        End If
        ' Example: a measured delay of 12.5 ms and a system delay of 2.0 ms give a flight time of
        ' 10.5 ms.
        RMCparameters.FlyTime = RMCparameters.MeasuredDelay - _
                                RMCparameters.SystemDelay
        PlaceMessage(". Apply window", True)
        ' After this, row 0 holds the raw magnitude and row 1 the smoothed magnitude, which
        ' resonance finding reads.
        SmoothFFT(Farray)
        ' Bins above RMChighHz are dropped before the peak search.
        Farray.Samples = FilterDesign_c.Wav.Get_Index(Farray, RMCparameters.RMChighHz)
        PlaceMessage(". Find Resonances", True)
        Farray.Flags = 0
        Result = FindResonances(FFT_RESULTS, Farray)
        Farray.Flags = ArrayFlags.PLOT_SCALE
        If FilterDesign_c.Get_RMC_Flag(RMCflags.CreateFiles) Then
            FileRoomFFT(Farray, 0, RMC_FFT_FileName)
            FileRoomFFT(Farray, 1, RoomWindowedFFT_FileName)
        End If
        ' All slots this method uses are flattened first, so any slot not refilled below stays
        ' flat.
        FlattenRMCFilters(RMC_Method)
        If Result > 0 Then

            PlaceMessage("=" & Result & ". Calculating filters", True)
            NumberOfFilters = CalculateRMCFilters(FFT_RESULTS, Result, RMC_Method)

            If NumberOfFilters < 0 Then
                PlaceMessage(". Error: Filter " & Math.Abs(NumberOfFilters), True)
                Result = -9
            Else
                If FilterDesign_c.Get_RMC_Flag(RMCflags.Optimize_Filters) Then
                    PlaceMessage(". Optimizing filters", True)
                    Select Case (RMC_Method)
                        Case 0, 4 'RMCmode.Full_Combi
                            FilterDesign_c.MyRMC.OptimizeFilters(False)
                            FilterDesign_c.MyRMC.OptimizeFilters(True)
                        Case 1 'RMCmode.Linear_phase
                            FilterDesign_c.MyRMC.OptimizeFilters(False)
                        Case 2 'RMCmode.Min_phase
                            FilterDesign_c.MyRMC.OptimizeFilters(True)
                        Case Else
                    End Select
                End If
                If Not DSPform.MakeFilterFile(FilterDesign_c.Wav.RMC_Filters_FileName) Then
                    PlaceMessage(". Error: Writing filter file", True)
                    Result = -10
                Else
                    PlaceMessage(". Finished", True)
                End If
            End If
        Else
            PlaceMessage(", non found", True)
        End If

        ' Tarray is cleared only on this path. Error exits through Done leave it as it was.
        FilterDesign_c.MyRMC.Clear_Array(FilterDesign_c.Wav.Tarray)
Done: Return Result
    End Function

    ' BELOW ARE FUNCTIONS RELEVANT TO RMC
    Friend Function GetRoomFFT(ByVal Ref_FFT_File_Name As String, _
                               ByVal Scale_FFT As Boolean, _
                               ByVal NumberOfFFTs As Integer, _
                               ByVal RMCorLoopBack As Boolean, _
                               ByVal byteArray1 As Byte(), _
                               ByVal byteArray2 As Byte(), _
                               ByVal byteArray3 As Byte()) As Integer
        ' Averages the magnitude spectra of up to 32 captures into Farray. Each pass loads a
        ' capture into Tarray, analyses and aligns it, divides by the reference spectrum when one
        ' is named, converts to magnitude and adds it to the sum. Only RMC or loop-back runs that
        ' record new captures average more than once. The mean ends as an FFT_Polar array,
        ' optionally scaled by FFTscale, and 0 is returned. Any failure clears Farray and returns
        ' a negative code.
        Dim Result As Integer
        Dim Number As Integer
        Dim FirstTime As Boolean = True
        If NumberOfFFTs <= 0 Then NumberOfFFTs = 1
        If NumberOfFFTs > 32 Then NumberOfFFTs = 32
        If Get_RMC_Flag(RMCflags.Use_Capture) Then
            PlaceMessage(". New", True)
        Else
            PlaceMessage(". Use existing capture", True)
            NumberOfFFTs = 1
        End If
        If Not RMCorLoopBack Then NumberOfFFTs = 1
        Number = NumberOfFFTs
        Dim FFTsum() As Double
        Dim Index As Integer
        ' One element more than the array's capacity, since the averaging loop below runs up to
        ' Samples inclusive.
        ReDim FFTsum(Farray.Signal.GetLength(1))
        Array.Clear(FFTsum, 0, FFTsum.Length)
        System.IO.File.Delete(RoomFFT_FileName)
        Dim S As Integer = 1
        While NumberOfFFTs > 0
            NumberOfFFTs -= 1
            PlaceMessage(" Capture Signal [" & Number - NumberOfFFTs & "]", True)
            ' Passes 1 and 2 use the first two arrays; the third and every later pass use
            ' byteArray3.
            If S = 1 Then
                Result = WaveCaptureForRMC(byteArray1, Tarray, S)
            ElseIf S = 2 Then
                Result = WaveCaptureForRMC(byteArray2, Tarray, S)
            Else
                Result = WaveCaptureForRMC(byteArray3, Tarray, S)
            End If
            If Result <= 0 Then
                If Result = 0 Then PlaceMessage(". Error: Reading captured file", True) _
                Else PlaceMessage(". Error: Fs of captured file", True)
                Result = CInt(MRS.Cannot_erase_old_capture)
                GoTo ClearFarray
            End If
            PlaceMessage(". FFT & Analyse", True)
            ' AnalyseTimeSignal returns flags, AnalyseErrorCode turns the first matching flag into
            ' a negative code, and ActionOnError may clear that code when the matching ignore flag
            ' is set. FirstTime is passed as FileResults, so only the first pass writes debug
            ' files.
            Result = ActionOnError(AnalyseErrorCode(AnalyseTimeSignal(Tarray, Farray, True, RMCorLoopBack, FirstTime)))
            If Result < 0 Then
                PlaceMessage(FilterDesign_c.MyRMC.GetRMCerrorString(Result), True)
                GoTo ClearFarray
            End If
            If Ref_FFT_File_Name.Length > 0 Then
                ' Tarray's time data is no longer needed, so it is reused to hold the reference
                ' spectrum.
                If FilterDesign_c.Wav.LoadArrayFromText(Tarray, Ref_FFT_File_Name, True) > 0 Then


                    If SIG.DivSignalArrays(Farray, Tarray) = 0 Then
                        PlaceMessage(". Error: FFT division", True)
                        Result = CInt(MRS.UNABLE_TO_SAVE_DATA_FILE)
                        GoTo ClearFarray
                    End If

                Else
                    PlaceMessage(". Error: Ref-FFT not found", True)
                    Result = CInt(MRS.FFT_File_Not_Found)
                    GoTo ClearFarray
                End If
            End If
            If RMCorLoopBack Then
                ' The spectrum is cut at the sweep's top: 2000 Hz at 0.488 Hz per bin keeps 4096
                ' bins.
                Farray.Samples = FilterDesign_c.Wav.Get_Index(Farray, RMCparameters.SweepHighHz)
                SIG.CartesianToPolarSignal(Farray, 0)
                For Index = 0 To Farray.Samples - 1
                    FFTsum(Index) += Farray.Signal(0, Index)
                Next
            End If
            FirstTime = False
            PlaceMessage("")
            S += 1
        End While
        If RMCorLoopBack Then
            ' Runs up to Samples inclusive, one bin past the cut, which FFTsum's extra element
            ' covers.
            For Index = 0 To Farray.Samples
                Farray.Signal(0, Index) = FFTsum(Index) / Number
                Farray.Signal(1, Index) = 0
            Next
            Farray.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT_Polar
        End If

        If Scale_FFT Then
            SIG.MultSignalArrayByK(Farray, RMCparameters.FFTscale)
        End If

        Result = 0
        If FilterDesign_c.Get_RMC_Flag(RMCflags.CreateFiles) Then
            ExportArray(Farray, RoomFFT_FileName, False)
        End If
        GoTo Done
ClearFarray: SIG.ClearSignalArray(Farray)

Done: Return Result

    End Function

    Friend Function GetRoomFFT(ByVal byteArray As Byte(), ByVal Ref_FFT_File_Name As String, _
                               ByVal Scale_FFT As Boolean, ByVal RMCorLoopBack As Boolean) As Integer
        ' Single-capture variant with no averaging and no magnitude conversion, so Farray stays a
        ' complex FFT. It is divided by the reference when one is named and optionally scaled.
        ' Returns 0 or a negative code, and does not clear Farray on failure.
        Dim Result As Integer

        If Get_RMC_Flag(RMCflags.Use_Capture) Then
            PlaceMessage(". Capture Signal", True)
        Else
            PlaceMessage(". Use existing capture", True)
        End If
        System.IO.File.Delete(RoomFFT_FileName)
        ' Index 0 means the capture always comes from byteArray.
        Result = WaveCaptureForRMC(byteArray, Tarray, 0)
        If Result <= 0 Then
            If Result = 0 Then PlaceMessage(". Error: Reading captured file", True) _
            Else PlaceMessage(". Error: Fs of captured file", True)
            Result = CInt(MRS.READING_FILES)
            GoTo Done
        End If
        PlaceMessage(". FFT & Analyse", True)
        Result = ActionOnError(AnalyseErrorCode(AnalyseTimeSignal(Tarray, Farray, True, RMCorLoopBack)))
        If Result < 0 Then
            GoTo Done
        End If
        If Ref_FFT_File_Name.Length > 0 Then
            If FilterDesign_c.Wav.LoadArrayFromText(Tarray, Ref_FFT_File_Name, True) > 0 Then
                PlaceMessage(". Divide Ref-FFT", True)
                If SIG.DivSignalArrays(Farray, Tarray) = 0 Then
                    PlaceMessage(". Error: FFT division", True)
                    Result = CInt(MRS.UNABLE_TO_SAVE_DATA_FILE)
                    GoTo Done
                End If
            Else
                PlaceMessage(". Error: Ref-FFT not found", True)
                Result = CInt(MRS.FFT_File_Not_Found)
                GoTo Done
            End If
        End If
        If Scale_FFT Then
            SIG.MultSignalArrayByK(Farray, RMCparameters.FFTscale)
        End If

        If Result >= 0 Then
            Result = 0
            If FilterDesign_c.Get_RMC_Flag(RMCflags.CreateFiles) Then
                ExportArray(Farray, RoomFFT_FileName, False)
            End If
        End If
Done: Return Result

    End Function

    ''' <summary>
    ''' Maps AnalyseTimeSignal's flags to one code, checking them in a fixed priority: no signal,
    ''' low signal, high signal, noisy, missing reference. Only the first match is reported. Low
    ''' signal shares the no-signal code, and a high signal returns the clipping code.
    ''' </summary>
    Friend Function AnalyseErrorCode(ByVal ErrorCode As Integer) As Integer
        If ErrorCode = 0 Then
            Return 0
        ElseIf (ErrorCode And RMCharacteristics.No_Signal_at_fs4) <> 0 Then
            PlaceMessage(". Error: No Signal", True)
            Return CInt(MRS.No_Signal_Found)
        ElseIf (ErrorCode And RMCharacteristics.Low_Signal) <> 0 Then
            PlaceMessage(". Warning: Low Signal", True)
            Return CInt(MRS.No_Signal_Found)
        ElseIf (ErrorCode And RMCharacteristics.High_Signal) <> 0 Then
            PlaceMessage(". Warning: High Signal", True)
            Return CInt(MRS.CLIPPING_OF_DATA)
        ElseIf (ErrorCode And RMCharacteristics.Large_Noisy_Signal) <> 0 Then
            PlaceMessage(". Warning: Noisy Signal", True)
            Return -6
        ElseIf (ErrorCode And RMCharacteristics.IIFT_Ref_Not_found) <> 0 Then
            PlaceMessage(". Error: Ref IFFT File not found", True)
            Return -11
        Else
            PlaceMessage(". Error: Not resolved", True)
            Return -19
        End If
    End Function

    ''' <summary>
    ''' Turns a code into 0 when the matching ignore flag is set: -6 with Ignore_Noisy_Data,
    ''' No_Signal_Found with Ignore_No_Data (which therefore also covers low signals), and
    ''' CLIPPING_OF_DATA with Ignore_Overflow. Every other code passes through unchanged.
    ''' </summary>
    Friend Function ActionOnError(ByVal ErrorCode As Integer) As Integer
        Dim Result As Integer = ErrorCode
        Select Case ErrorCode
            Case -6
                If Not Get_RMC_Flag(RMCflags.Ignore_Noisy_Data) Then
                Else
                    Result = 0
                End If
            Case MRS.No_Signal_Found
                If Not Get_RMC_Flag(RMCflags.Ignore_No_Data) Then
                Else
                    Result = 0
                End If
            Case MRS.CLIPPING_OF_DATA
                If Not Get_RMC_Flag(RMCflags.Ignore_Overflow) Then
                Else
                    Result = 0
                End If
            Case Else
        End Select
        Return Result
    End Function

    '---------------------------------

    Friend Function FileRoomFFT(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Column As Integer, ByVal FileName As String) As Boolean
        ' Exports one row of a spectrum with a frequency axis rebuilt as Fbin·i, so the file shows
        ' frequency against that row's value. Returns True when at least one row was written.
        Dim I As Integer
        Dim Destination As New CM_SIGNAL_MATHS_1.SignalArray_t(Array1.Samples, "Frequency Data")
        For I = 0 To Array1.Samples - 1
            Destination.Signal(0, I) = Array1.Signal(Column, I)
            Destination.Signal(1, I) = 0
            Destination.Signal(2, I) = Array1.Fbin * I
        Next
        Destination.Samples = Array1.Samples
        Destination.Fs = Array1.Fs
        Destination.Fbin = Array1.Fbin
        Destination.Type = Array1.Type
        Destination.Flags = Array1.Flags
        Destination.Scale = Array1.Scale
        FileRoomFFT = ExportArray(Destination, FileName, False) > 0
    End Function

    Friend Function FileSingleArrayData(ByRef DataArray() As Double, ByVal Header As CM_SIGNAL_MATHS_1.Define.ArrayHeader_t, _
                                        ByVal FileName As String) As Boolean
        ' Same as FileRoomFFT for a plain array, with rate, bin width, type, flags and scale taken
        ' from Header.
        Dim I As Integer
        Dim Destination As New CM_SIGNAL_MATHS_1.SignalArray_t(DataArray.Length, "Frequency Data")
        For I = 0 To DataArray.Length - 1
            Destination.Signal(0, I) = DataArray(I)
            Destination.Signal(1, I) = 0
            Destination.Signal(2, I) = Header.Fbin * I
        Next
        Destination.Samples = DataArray.Length
        Destination.Fs = Header.Fs
        Destination.Fbin = Header.Fbin
        Destination.Type = Header.Type
        Destination.Flags = Header.Flags
        Destination.Scale = Header.Scale
        FileSingleArrayData = ExportArray(Destination, FileName, False) > 0
    End Function

    ''' <summary>
    ''' Codes shared by CaptureWave, ListenTheRoom and the level tests: 1 sweep, 2 tone, 3 noise, 4
    ''' last capture, 5 test wave. Other codes give an empty name, which PlayWave treats as a pause.
    ''' </summary>
    Friend Function SelectWaveFile(ByVal WaveFile As Integer) As String
        Select Case WaveFile
            Case 1
                Return SweepFileName
            Case 2
                Return ToneWaveFileName
            Case 3
                Return NoiseSignal_FileName
            Case 4
                Return CapturedWave_FileName
            Case 5
                Return TestWave_FileName
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Starts sound 1, 2 or 3 through MyRMC's Play_Test_Sweep, Play_Test_Tone or Play_Noise.
    ''' Returns False only for other codes, not for a failed playback.
    ''' </summary>
    Friend Function PlaySelectedWave(ByVal WaveFile As Integer) As Boolean
        Dim Success As Boolean = True
        Select Case WaveFile
            Case 1
                MyRMC.Play_Test_Sweep(True)
            Case 2
                MyRMC.Play_Test_Tone(True)
            Case 3
                MyRMC.Play_Noise(True)
            Case Else
                Success = False
        End Select
        Return Success
    End Function

    ''' <summary>
    ''' Loads the capture bytes into Array1, removes DC and measures the middle 90%. Min is the mean
    ''' absolute level and Max the largest magnitude in the same range; both are converted to dB
    ''' when LinLog is set. For 16000 samples the range is 800 to 15200. Array1's Scale is set to
    ''' the mean, and an empty capture gives zeros.
    ''' </summary>
    Friend Function ListenTheRoom(ByVal buffer As Byte(), ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, _
                                  ByVal UseSoundWave As UInt32, ByVal LinLog As Boolean, _
                                  ByVal TrimThreshold As Double) As CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim Success As CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim Temp As CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim RMS As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim SoundWave As String = SelectWaveFile(CInt(UseSoundWave))
        Success.Count = PlaySoundAndCapture(buffer, SoundWave, Array1)
        If Success.Count > 0 Then
            SIG.SignalRemoveDC(Array1)

            RMS.Value = SIG.AbsAverageOfSignalArray(Array1, CInt(Array1.Samples / 20), Array1.Samples - CInt(Array1.Samples / 20)).real
            RMS.Index = CInt(Array1.Samples / 20)
            RMS.Count = Array1.Samples - CInt(Array1.Samples / 20)


            Success.Min = RMS.Value
            Success.IndexMin = RMS.Index
            Success.IndexMax = RMS.Count
            Array1.Scale = Success.Min
            Temp = SIG.SignalArrayMinMax(Array1, 0, RMS.Index, RMS.Count)
            Success.Max = SIG.AbsMinMax(Temp).Value

        Else
            SIG.ZeroMinMax(Success)
            Array1.Scale = 0
        End If
        If LinLog Then
            Success.Min = SIG.LinearToDB(Success.Min)
            Success.Max = SIG.LinearToDB(Success.Max)
        End If
        Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
        Array1.Flags = 0
        Return Success
    End Function

    ''' <summary>
    ''' 0.25 s chirp from 30 to 1000 Hz at SignalScale, written to CalibrateFileName. At 8000 Hz the
    ''' array bound of 1999 gives 2000 samples.
    ''' </summary>
    Private Function GenerateTestSweep() As Boolean
        Dim Results As Boolean = True
        Dim Data(CInt(0.25 * RMCparameters.Fs - 1)) As Double
        Dim GA As New Define.GenWave_t
        GA.Samples = Data.Length
        GA.StartFreq = 30
        GA.EndFreq = 1000
        GA.Fs = RMCparameters.Fs
        GA.Amplitude = SignalScale

        GenerateSignal(Data, GA)
        Results = ExportWaveArray(Data, GA.Fs, CalibrateFileName, RMCparameters.PolarityFlags)
        Return Results
    End Function

    ''' <summary>
    ''' Writes the RMC sweep: RMCparameters.Samples samples from SweepLowHz to SweepHighHz, which is
    ''' 2.048 s for 16384 samples at 8000 Hz. Direction True time-reverses it, so it falls in
    ''' frequency. Exceptions are shown in a message box and the result stays False.
    ''' </summary>
    Friend Function GenerateSweepWave(ByVal Direction As Boolean) As Boolean
        Try

            Dim Data() As Double
            Dim GA As New Define.GenWave_t
            ReDim Data(RMCparameters.Samples - 1)
            GA.Samples = RMCparameters.Samples
            GA.StartFreq = RMCparameters.SweepLowHz
            GA.EndFreq = RMCparameters.SweepHighHz
            GA.Fs = RMCparameters.Fs
            GA.Amplitude = SignalScale

            GenerateSignal(Data, GA)
            If Direction = True Then
                SIG.FlipSingleArray(Data)
            End If
            GenerateSweepWave = ExportWaveArray(Data, GA.Fs, SweepFileName, RMCparameters.PolarityFlags)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Function

    Private Function GenerateNoiseSignal() As Boolean
        ' Uniform white noise at the sweep's scale, as long as the sweep.
        Dim Data(RMCparameters.Samples - 1) As Double
        ' Random is seeded from the clock, so each regeneration writes different noise.
        Dim Noise As New Random()
        For I As Integer = 0 To Data.Length - 1
            Data(I) = SignalScale * (2 * Noise.NextDouble() - 1)
        Next
        Return ExportWaveArray(Data, RMCparameters.Fs, NoiseSignal_FileName, RMCparameters.PolarityFlags)
    End Function

    ''' <summary>
    ''' Writes a steady tone at ToneFrequency. Duration sets the length, capped at 16384 samples
    ''' (2.048 s at 8000 Hz); 250 ms gives 2000 samples. Amplitude is clamped to 0..1 and scaled by
    ''' SignalScaleLoopBack. Exceptions show a message box and return False.
    ''' </summary>
    Friend Function GenerateToneWave(ByVal Amplitude As Double, ByVal FileName As String,
                                     ByVal Duration_msec As UInt32) As Boolean
        Try
            Dim Data() As Double
            Dim GA As New Define.GenWave_t
            Dim NumberSamples As Integer = CInt((Duration_msec * RMCparameters.Fs) / 1000)
            If NumberSamples > 16384 Then NumberSamples = 16384
            ReDim Data(NumberSamples - 1)
            If Amplitude < 0 Then
                Amplitude = 0
            ElseIf Amplitude > 1 Then
                Amplitude = 1
            End If
            GA.Samples = Data.Length
            GA.StartFreq = RMCparameters.ToneFrequency
            GA.EndFreq = RMCparameters.ToneFrequency
            GA.Fs = RMCparameters.Fs
            GA.Amplitude = Amplitude * SignalScaleLoopBack

            GenerateSignal(Data, GA)
            GenerateToneWave = ExportWaveArray(Data, GA.Fs, FileName, RMCparameters.PolarityFlags)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, with the frequency given explicitly; CreateRMCFiles uses it for
    ''' the 80 Hz tone.
    ''' </summary>
    Friend Function GenerateToneWave(ByVal Amplitude As Double, ByVal FileName As String, _
                                     ByVal Duration_msec As UInt32, ByVal frequency As Double) As Boolean
        Try
            Dim Data() As Double
            Dim GA As New Define.GenWave_t
            Dim NumberSamples As Integer = CInt((Duration_msec * RMCparameters.Fs) / 1000)
            If NumberSamples > 16384 Then NumberSamples = 16384
            ReDim Data(NumberSamples - 1)
            If Amplitude < 0 Then
                Amplitude = 0
            ElseIf Amplitude > 1 Then
                Amplitude = 1
            End If
            GA.Samples = Data.Length
            GA.StartFreq = frequency
            GA.EndFreq = frequency
            GA.Fs = RMCparameters.Fs
            GA.Amplitude = Amplitude * SignalScaleLoopBack

            GenerateSignal(Data, GA)
            GenerateToneWave = ExportWaveArray(Data, GA.Fs, FileName, RMCparameters.PolarityFlags)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes a whole number of cycles of a sine; 10 cycles of 1000 Hz at 8000 Hz is 80 samples.
    ''' The rate must exceed 2.2 times the frequency, otherwise False is returned. Amplitude is
    ''' capped at 1 and not scaled.
    ''' </summary>
    Friend Function ExportSineWave(ByVal Frequency As Double, ByVal Fs As Double, ByVal Amplitude As Double, ByVal NumberOfCycles As Double, ByVal FileName As String) As Boolean
        If Fs > (2.2 * Frequency) Then
            Dim Data() As Double
            Dim GA As New Define.GenWave_t
            ReDim Data(CInt(((Fs * NumberOfCycles) / Frequency)) - 1)
            If Amplitude > 1 Then Amplitude = 1
            GA.Samples = Data.Length
            GA.StartFreq = Frequency
            GA.EndFreq = Frequency
            GA.Fs = Fs
            GA.Amplitude = Amplitude
            GenerateSignal(Data, GA)
            Return ExportWaveArray(Data, GA.Fs, FileName, RMCparameters.PolarityFlags)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Resets the filter slots a method will fill: 1 up to MaxResonances (at most 5) for linear
    ''' phase, and 8 up to 7 + MaxResonances (at most 12) for minimum phase. With MaxResonances 3,
    ''' the combined method flattens 1–3 and 8–10. Methods 1 and 2 start one slot higher, and
    ''' unknown methods flatten only slots 1 and 8.
    ''' </summary>
    Friend Sub FlattenRMCFilters(ByVal RMC_Method As Integer)
        Dim I As Integer
        Dim Number As Integer
        Select Case RMC_Method
            Case 0, 4 ' RMCmode.Full_Combi:
                Number = 1 + RMCparameters.MaxResonances - 1
                If Number > 5 Then Number = 5
                For I = 1 To Number
                    DSPform.FlatFilter(I)
                Next
                Number = 8 + RMCparameters.MaxResonances - 1
                If Number > 12 Then Number = 12
                For I = 8 To Number
                    DSPform.FlatFilter(I)
                Next
            Case 1 'RMCmode.Linear_phase
                Number = 1 + RMCparameters.MaxResonances - 1
                If Number > 5 Then Number = 5
                For I = 2 To Number
                    DSPform.FlatFilter(I)
                Next
            Case 2 'RMCmode.Min_phase
                Number = 8 + RMCparameters.MaxResonances - 1
                If Number > 12 Then Number = 12
                For I = 9 To Number
                    DSPform.FlatFilter(I)
                Next
            Case Else
                DSPform.FlatFilter(1)
                DSPform.FlatFilter(8)
        End Select
    End Sub

    ''' <summary>
    ''' Turns found resonances into PEAK filters stored through DSPform, each cutting by its
    ''' measured boost. In Results, row 0 holds the frequency, row 1 the Q and row 2 the boost in
    ''' dB. How many resonances are used, and which slots they go to, depends on the method. Returns
    ''' the number of filters attempted; if storing one fails, the count is negated so its magnitude
    ''' names the failing filter.
    ''' </summary>
    Friend Function CalculateRMCFilters(ByRef Results(,) As Double, ByVal NumberOfResonances As Integer, ByVal RMC_Method As Integer) As Integer
        Dim I As Integer
        Dim Settings As New CM_IIR_1.Define.Filter_Spec
        Dim N_L, N_S As Integer
        Dim A As Integer
        Select Case RMC_Method 'N_L sets Linear Phase number, N_S set Min Phase number
            Case 0, 4 'RMCmode.Full_Combi:
                N_L = 1
                N_S = 8
                I = 5
            Case 1 'RMCmode.Linear_phase
                N_L = 2
                N_S = 0
                I = 4
            Case 2 'RMCmode.Min_phase
                N_L = 0
                N_S = 9
                I = 4
            Case 3
                N_L = 1
                N_S = 8
                I = 1
        End Select
        ' Example: the combined method finding 3 resonances uses all 3; finding 9, it uses the
        ' first 5.
        If I > NumberOfResonances Then I = NumberOfResonances
        Dim ResonanceFilters(I) As Integer
        A = 0
        For I = 0 To I - 1
            If Results(0, I) >= RMCparameters.RMClowHz And Results(0, I) <= RMCparameters.RMChighHz Then
                With Settings
                    .Type = CM_IIR_1.Define.SetFilterType.PEAK
                    .Fo = Results(0, I)
                    .Q = Results(1, I)
                    ' Negating the boost turns a 6 dB peak into a -6 dB filter.
                    .Boost = -Results(2, I)
                    .Gain = 0
                End With
                Select Case RMC_Method
                    Case 0, 4 'RMCmode.Full_Combi:
                        A += 1
                        If Not DSPform.Calculate_StoreFilter(N_L, Settings) Then
                            A = -A
                            GoTo Done
                        End If
                        ' The combined method stores the same filter in linear slot n and minimum
                        ' slot n+7: 1 and 8, 2 and 9, and so on.
                        DSPform.CopyFilterToFilter(N_L, N_S)
                        ResonanceFilters(I) = N_L
                        N_L += 1
                        N_S += 1
                    Case 1 'RMCmode.Linear_Phase:
                        ' Methods 1 and 2 skip resonances below SubFrequency.
                        If Results(0, I) < RMCparameters.SubFrequency Then Continue For
                        A += 1
                        If Not DSPform.Calculate_StoreFilter(N_L, Settings) Then
                            A = -A
                            GoTo Done
                        End If
                        ResonanceFilters(I) = N_L
                        N_L += 1
                    Case 2 'RMCmode.Min_Phase
                        If Results(0, I) < RMCparameters.SubFrequency Then Continue For
                        A += 1
                        If Not DSPform.Calculate_StoreFilter(N_S, Settings) Then
                            A = -A
                            GoTo Done
                        End If
                        ResonanceFilters(I) = N_S
                        N_S += 1
                    Case Else
                        ' Method 3 instead takes only a resonance below SubFrequency, storing it
                        ' in slot 1 and copying it to slot 8.
                        If Results(0, I) < RMCparameters.SubFrequency Then
                            A += 1
                            If Not DSPform.Calculate_StoreFilter(N_L, Settings) Then
                                A = -A
                                GoTo Done
                            End If
                            DSPform.CopyFilterToFilter(N_L, N_S)
                            ResonanceFilters(I) = N_L
                        End If
                End Select
            End If
        Next
        If Get_RMC_Flag(RMCflags.Plot_Filters) Then
            DSPform.PlotFilterCombination(ResonanceFilters)
        End If
Done: Return A
    End Function

    ''' <summary>
    ''' Gets a capture into Array1 and returns its sample count. When capturing, the supplied bytes
    ''' are used. Otherwise the file named by MyRMC.GetWaveFileName is loaded, but only when its
    ''' rate equals the Fs recorded in the reference spectrum file; an unreadable rate or a mismatch
    ''' gives -1.
    ''' </summary>
    Friend Function WaveCaptureForRMC(ByVal buffer As Byte(), ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Index As Integer) As Integer
        If Get_RMC_Flag(RMCflags.Use_Capture) Then
            Return PlaySoundAndCapture(buffer, SweepFileName, Array1, True, Index)
        Else
            Dim Ref_FFT_File_Name As String
            If Get_RMC_Flag(RMCflags.Use_PreCalibrate) Then
                Ref_FFT_File_Name = CalibRef_FileName
            Else
                Ref_FFT_File_Name = SweepFFT_FileName
            End If
            Dim CapturedWave As String = MyRMC.GetWaveFileName()
            Dim Original_FS As Double = GetFFT_FS_FromFile(Ref_FFT_File_Name)
            Dim Capture_FS As Double = GetWave_FS_FromFile(CapturedWave)
            If (Original_FS <= 0) Or (Capture_FS <= 0) Or (Original_FS <> Capture_FS) Then
                Return -1
            End If
            Return LoadWaveFile(Array1, CapturedWave)
        End If
        WaveCaptureForRMC = 0
    End Function

    ''' <summary>
    ''' Loads the supplied bytes and returns LoadWaveFile's sample count.
    ''' </summary>
    Friend Function PlaySoundAndCapture(ByVal buffer As Byte(), ByVal SoundFileName As String, ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t) As Integer
        Dim Results As Integer = 0
        If Results = 0 Then
            Results = LoadWaveFile(Array1, buffer)
        Else
            Results = -Results
        End If
        Return Results
    End Function

    ''' <summary>
    ''' Loads the supplied bytes into Array1 and returns the sample count; exceptions are shown in a
    ''' message box and 0 is returned.
    ''' </summary>
    Friend Function PlaySoundAndCapture(ByVal buffer As Byte(), ByVal SoundFileName As String, _
                                        ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, _
                                        ByVal ToneOnOff As Boolean, ByVal index As Integer) As Integer
        Dim RetVal As Integer = 0
        Try
            RetVal = 0
            If RetVal = 0 Then
                If index = 0 Then
                    RetVal = LoadWaveFile(Array1, buffer)
                Else
                    Dim S As String = WorkDirectory & "CAPTURED_WAVE_" & CStr(index) & ".wav"
                    RetVal = LoadWaveFile(Array1, buffer)
                End If
            Else
                RetVal = -RetVal
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        Return RetVal
    End Function
    '----------------------------------------------------------------------
    Friend Sub Sound_Tone(ByVal WaitTime As Integer)
        ' Rewrites the tone file on every call, plays it with flag 0 (which returns when the sound
        ' ends), then waits WaitTime ms more.
        StopPlayWave()
        GenerateToneWave(0.9, ToneWaveFileName, 250)
        PlayTestTone(0)
        WaitForTimer(WaitTime)
    End Sub
    '----------------------------------------------------------------
    Friend Sub WaitForTimer(ByVal TimeValue As Integer)
        ' Waits by pumping messages until the Tick handler sets the flag, so the UI keeps
        ' responding and other events can run during the wait. Zero or negative times return at
        ' once.
        If TimeValue > 0 Then
            Timer1Ellapsed = False
            Timer1.Interval = TimeValue
            Timer1.Enabled = True
            Timer1.Start()
            While (Not Timer1Ellapsed)
                Application.DoEvents()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Stopping in the handler makes each wait a single tick.
    ''' </summary>
    Friend Sub Timer1Event(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        Timer1.Stop()
        Timer1Ellapsed = True
    End Sub

    ''' <summary>
    ''' A separate timer and flag, so a pause here does not disturb a WaitForTimer wait already in
    ''' progress.
    ''' </summary>
    Friend Sub WaitForTimer2(ByVal TimeValue As Integer)
        If TimeValue > 0 Then
            Timer2Ellapsed = False
            Timer2.Interval = TimeValue
            Timer2.Enabled = True
            Timer2.Start()
            While (Not Timer2Ellapsed)
                Application.DoEvents()
            End While
        End If
    End Sub

    Friend Sub Timer2Event(ByVal myObject As Object, ByVal myEventArgs As EventArgs)
        Timer2.Stop()
        Timer2Ellapsed = True
    End Sub

    '----------------------------------------------------------------

    Private Function GetWave_FS_FromFile(ByVal Fname As String) As Double   'un_tested
        ' Sampling rate from a wave file's header, or 0 when the header cannot be read or is
        ' rejected.
        Dim Wh As New WaveFileHeader_t
        If ReadWaveHeaderFromFile(Fname, Wh) > 0 Then
            Return Wh.SamplingFreq
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The Fs recorded in a text spectrum file, or 0 when the file is missing; only that header
    ''' value is used from the loaded array.
    ''' </summary>
    Private Function GetFFT_FS_FromFile(ByVal Fname As String) As Double   'tested
        Dim Temp As New CM_SIGNAL_MATHS_1.SignalArray_t(1, "T")
        LoadArrayFromText(Temp, Fname, True)
        Return Temp.Fs
    End Function

    ''' <summary>
    ''' Checks a capture's level, takes its FFT and measures the delay by correlation, returning
    ''' flags. The average is compared with the Low and High signal levels, and outside RMC and
    ''' loop-back runs a level flag ends the analysis at once. Otherwise the delay is found. An
    ''' implausible result flags a noisy signal; if not, the time signal is shifted left by the
    ''' delay and transformed again, so the spectrum starts at the sound's arrival. FileResults
    ''' clears the debug files, which are rewritten when CreateFiles is also set.
    ''' </summary>
    Friend Function AnalyseTimeSignal(ByRef Time_Array As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef FFT_Array As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Align As Boolean, _
                                  ByVal RMCorLoopBack As Boolean, ByVal FileResults As Boolean) As Integer
        If FileResults Then
            System.IO.File.Delete(RoomTime_FileName)
            System.IO.File.Delete(RoomRawFFT_FileName)
            System.IO.File.Delete(Correlation_FileName)
        End If
        RMCoptions.DisplayMeasurements(True)
        If Time_Array.Samples > 0 Then
            Dim C As New CM_SIGNAL_MATHS_1.Define.ValueIndex_t
            C.Count = -1
            C.Index = -1
            C.Value = -100
            Dim Correlation_Array As CM_SIGNAL_MATHS_1.SignalArray_t
            AnalyseTimeSignal = 0
            SIG.SignalRemoveDC(Time_Array)
            RMCparameters.MeasuredAverage = _
                SIG.LinearToDB(SIG.AbsAverageOfSignalArray(Time_Array).real)
            RMCparameters.MeasuredPeak = _
                SIG.LinearToDB(SIG.AbsMinMax(SIG.SignalArrayMinMax(Time_Array, 0)).Value)

            If RMCparameters.MeasuredAverage < RMCparameters.LowSignalLevel Then
                AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.Low_Signal
            ElseIf RMCparameters.MeasuredAverage > RMCparameters.HighSignalLevel Then
                AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.High_Signal
            End If
            ' This early exit leaves the array types and flags as they were.
            If (Not RMCorLoopBack) And (AnalyseTimeSignal > 0) Then GoTo Done

            'FFT
            TakeFFT(Time_Array, FFT_Array, Get_RMC_Flag(RMCflags.UseRemoveDC), False)
            If Get_RMC_Flag(RMCflags.CreateFiles) And FileResults Then
                ExportWaveSignalArray(Time_Array, 1, RoomTime_FileName)
                ExportArray(FFT_Array, RoomRawFFT_FileName, False)
            End If


            Correlation_Array = New CM_SIGNAL_MATHS_1.SignalArray_t(16384, "Corr")
            ' Correlate reads the flipped reference file, so CreateRMCFiles must have produced it.
            ' Without that file, Count stays -1 and the reference-not-found flag is set.
            C = Correlate(FFT_Array, Correlation_Array)

            RMCparameters.MeasuredDelayIndex = C.Count
            ' Delay in ms from the peak index and the reference file's rate: index 80 at 8000 Hz
            ' is 10 ms.
            RMCparameters.MeasuredDelay = C.Index * 1000 / Correlation_Array.Fs
            RMCparameters.MeasuredCorrelationQ = C.Value

            If C.Count <= 0 Then
                AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.IIFT_Ref_Not_found
            Else
                ' With the defaults, a delay of more than 100 ms or a quality below -30 dB counts
                ' as noisy, and alignment is skipped.
                If C.Index < 0 Or _
                   (RMCparameters.MeasuredDelay > RMCparameters.MaxFlyTime) Or _
                   (C.Value < RMCparameters.CorrelationQuality) Then
                    Align = False
                    AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.Large_Noisy_Signal
                End If
                If Align Then
                    SIG.ShiftLeftSignalArray(Time_Array, C.Index)
                    TakeFFT(Time_Array, FFT_Array, Get_RMC_Flag(RMCflags.UseRemoveDC), False)
                End If
            End If
            If Get_RMC_Flag(RMCflags.CreateFiles) And FileResults Then
                ExportArray(Correlation_Array, Correlation_FileName, False)
            End If
        Else
            AnalyseTimeSignal = RMCharacteristics.No_Signal_at_fs4
        End If
        Time_Array.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
        Time_Array.Flags = 0
        FFT_Array.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT
        FFT_Array.Flags = ArrayFlags.FULL_RANGE_FFT
Done:
    End Function

    ''' <summary>
    ''' Same analysis without the FileResults choice. The debug files are deleted on every call that
    ''' gets past the early exit, and rewritten when CreateFiles is set. The correlation array is
    ''' sized to the capture.
    ''' </summary>
    Friend Function AnalyseTimeSignal(ByRef Time_Array As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef FFT_Array As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Align As Boolean, _
                                      ByVal RMCorLoopBack As Boolean) As Integer
        Dim Correlation_Array As New CM_SIGNAL_MATHS_1.SignalArray_t(Time_Array.Samples, "Corr")
        RMCoptions.DisplayMeasurements(True)
        Dim C As New CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        C.Count = -1
        C.Index = -1
        C.Value = -100
        If Time_Array.Samples > 0 Then
            AnalyseTimeSignal = 0
            SIG.SignalRemoveDC(Time_Array)
            RMCparameters.MeasuredAverage = _
                SIG.LinearToDB(SIG.AbsAverageOfSignalArray(Time_Array).real)
            RMCparameters.MeasuredPeak = _
                SIG.LinearToDB(SIG.AbsMinMax(SIG.SignalArrayMinMax(Time_Array, 0)).Value)
            If RMCparameters.MeasuredAverage < RMCparameters.LowSignalLevel Then
                AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.Low_Signal
            ElseIf RMCparameters.MeasuredAverage > RMCparameters.HighSignalLevel Then
                AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.High_Signal
            End If

            If (Not RMCorLoopBack) And (AnalyseTimeSignal > 0) Then GoTo Done
            'FFT
            TakeFFT(Time_Array, FFT_Array, Get_RMC_Flag(RMCflags.UseRemoveDC), False)

            C = Correlate(FFT_Array, Correlation_Array)

            RMCparameters.MeasuredDelayIndex = C.Count
            RMCparameters.MeasuredDelay = C.Index * 1000 / Correlation_Array.Fs
            RMCparameters.MeasuredCorrelationQ = C.Value
            If C.Count <= 0 Then
                AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.IIFT_Ref_Not_found
            Else
                If C.Index < 0 Or _
                   (RMCparameters.MeasuredDelay > RMCparameters.MaxFlyTime) Or _
                   (C.Value < RMCparameters.CorrelationQuality) Then
                    Align = False
                    AnalyseTimeSignal = AnalyseTimeSignal Or RMCharacteristics.Large_Noisy_Signal
                End If
                If Align Then
                    SIG.ShiftLeftSignalArray(Time_Array, C.Index)
                    TakeFFT(Time_Array, FFT_Array, Get_RMC_Flag(RMCflags.UseRemoveDC), False)
                End If
            End If
        Else
            AnalyseTimeSignal = RMCharacteristics.No_Signal_at_fs4
        End If
        Time_Array.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
        Time_Array.Flags = 0
        FFT_Array.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT
        FFT_Array.Flags = ArrayFlags.FULL_RANGE_FFT
        System.IO.File.Delete(RoomTime_FileName)
        System.IO.File.Delete(RoomRawFFT_FileName)
        System.IO.File.Delete(Correlation_FileName)
        If Get_RMC_Flag(RMCflags.CreateFiles) Then
            ExportWaveSignalArray(Time_Array, RoomTime_FileName)
            ExportArray(FFT_Array, RoomRawFFT_FileName, False)
            ExportArray(Correlation_Array, Correlation_FileName, False)
        End If
Done:
    End Function

    ''' <summary>
    ''' Writes row 0 at unit scale as 16-bit stereo PCM with both channels equal, in the same layout
    ''' as the scaled overload.
    ''' </summary>
    Friend Function ExportWaveSignalArray(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Fname As String) As Boolean
        Dim A As Integer
        Dim Index As Integer
        Dim Wh As New WaveFileHeader_t
        On Error GoTo Failed
        Wh.NumberOfChannels = 2
        Wh.BitsPerSample = 16
        Wh.SamplingFreq = CInt(CUInt(Array1.Fs))
        Wh.RIFFString = "RIFF"
        Wh.WaveString = "WAVE"
        Wh.FmtString = "fmt "
        Wh.DataString = "data"
        Wh.SubChunk1Size = 16
        Wh.AudioFormat = 1

        Wh.ByteRate = CInt(CUInt(Wh.SamplingFreq * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.BlockAlign = CUShort((Wh.NumberOfChannels * Wh.BitsPerSample) / 8)
        Wh.SubChunk2Size = CInt(CUInt(Array1.Samples * Wh.NumberOfChannels * Wh.BitsPerSample / 8))
        Wh.ChunkSize = CInt(CUInt(36 + Wh.SubChunk2Size))

        Dim Buffer(7 + Wh.ChunkSize) As Byte
        ExtractWaveHeader(Wh, Buffer)
        Index = 44
        For Sample_Index As Integer = 0 To Array1.Samples - 1
            A = Array1.Signal(0, Sample_Index) * 32767
            Buffer(Index) = CByte(A And &HFF)
            Buffer(Index + 1) = CByte(A >> 8 And &HFF)
            Buffer(Index + 2) = CByte(A And &HFF)
            Buffer(Index + 3) = CByte(A >> 8 And &HFF)
            Index += 4
        Next
        System.IO.File.WriteAllBytes(Fname, Buffer)
        Return True
Failed: Return False
    End Function

    ''' <summary>
    ''' Multiplies the flipped reference spectrum by the capture's spectrum and transforms the
    ''' product back, giving the correlation with the sweep. The peak index in the first half is the
    ''' delay. The quality is the share of energy within ±10 ms of the peak, in dB.
    ''' </summary>
    Friend Function Correlate_new(ByRef FFTarray As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef Corr As CM_SIGNAL_MATHS_1.SignalArray_t) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Result As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Result.Count = -1
        Result.Index = -1
        Result.Value = -100
        Corr.Samples = 0
        If FFTarray.Samples > 0 Then
            If System.IO.File.Exists(FlipFFTrefFileName) Then  'used to have to check for .bin now checks for text file
                FilterDesign_c.Wav.LoadArrayFromText(Corr, FlipFFTrefFileName, True)
                If Corr.Samples > 0 Then
                    ' Transform order from the capture length: 16384 samples give 14.
                    Dim P As Integer = CInt(Math.Floor(Math.Log(FFTarray.Samples) / Math.Log(2)))
                    Dim M As CM_SIGNAL_MATHS_1.Define.MinMax_t
                    Dim Sum As Double
                    Dim ArraySamples As Integer
                    Dim Temp As Integer
                    SIG.MultSignalArrays(Corr, FFTarray)
                    ArraySamples = Fourier.F_F_T(Corr.Signal, -P)
                    Corr.Samples = ArraySamples
                    SIG.CleanSignalArray(Corr)
                    Corr.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
                    Corr.Flags = 0
                    Corr.Scale = 1
                    Corr.Fbin = Corr.Fs / ArraySamples
                    Result = SIG.CartesianToPolarSignal(Corr, 16384)
                    SIG.ShiftRightSignalArray(Corr, 1)
                    ' The ±10 ms window is 80 bins at 8000 Hz.
                    Temp = CInt(0.01 * Corr.Fs)
                    Corr.Samples = CInt(Corr.Samples / 2)
                    M = SIG.SignalArrayMinMax(Corr, 0)
                    Sum = SIG.SumSignalArray(Corr, M.IndexMax - Temp, M.IndexMax + Temp).real
                    Result.Index = M.IndexMax
                    Result.Count = Corr.Samples
                    Result.Value = SIG.LinearToDB(Sum / SIG.SumSignalArray(Corr).real)
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Delay measurement used by AnalyseTimeSignal. Count and Index come from
    ''' CartesianToPolarSignal and are read there as the length and the peak index. The quality in
    ''' Value is 16 dB plus the inverse of the correlation's total, in dB. Returns Count -1 when the
    ''' capture is empty or the reference file is missing or empty.
    ''' </summary>
    Friend Function Correlate(ByRef FFTarray As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef Corr As CM_SIGNAL_MATHS_1.SignalArray_t) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        'this finds the delay in milli seconds
        Dim Result As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Result.Count = -1
        Result.Index = -1
        Result.Value = -100
        Corr.Samples = 0
        If FFTarray.Samples > 0 Then
            If System.IO.File.Exists(FlipFFTrefFileName) Then  'used to have to check for .bin now checks for text file
                FilterDesign_c.Wav.LoadArrayFromText(Corr, FlipFFTrefFileName, True)
                Dim P As Integer = Corr.Samples
                If P > 0 Then
                    SIG.CleanSignalArray(FFTarray)
                    P = CInt(Math.Floor(Math.Log(P) / Math.Log(2)))
                    ' Both arrays are cut to the largest power of two within the reference length:
                    ' 16384 stays 16384, and 10000 becomes 8192.
                    Corr.Samples = CInt(2 ^ P) : FFTarray.Samples = Corr.Samples
                    Corr.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT
                    ' The spectrum of the time-reversed sweep times the capture's spectrum; once
                    ' transformed back, it correlates the capture with the sweep.
                    SIG.MultSignalArrays(Corr, FFTarray)
                    Fourier.F_F_T(Corr.Signal, -P)
                    Corr.Samples = CInt(Corr.Samples / 2)      'Remove the imaginary values
                    'Find Delay
                    Result = SIG.CartesianToPolarSignal(Corr, 16384)
                    SIG.ShiftRightSignalArray(Corr, 1)
                    Result.Value = SIG.LinearToDB(1 / SIG.SumSignalArray(Corr).real) + 16
                    Corr.Type = CM_SIGNAL_MATHS_1.Define.SignalType.Time
                    Corr.Flags = 0
                    Corr.Scale = 1
                Else
                    Corr.Samples = 0
                End If
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Trims trailing samples that fall below a level set in dB relative to the peak; -40 dB with a
    ''' peak of 0.5 gives 0.005. The scan from the end stops at the first sample whose signed value
    ''' exceeds this level, and Samples becomes that index. Result holds the peak, and Count is the
    ''' new length. An empty array returns Index equal to Samples and Value 0.
    ''' </summary>
    Friend Function RemoveTrailingSamples(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal NoiseLevel As Double) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim I As Integer
        Dim Result As New CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Result.Value = 0
        Result.Index = Array1.Samples
        If Array1.Samples <= 0 Then Return Result
        Result = SIG.AbsMinMax(SIG.SignalArrayMinMax(Array1, 0))
        ' Converts dB to an amplitude ratio, 10^(dB/20).
        NoiseLevel = 10 ^ (NoiseLevel / 20)
        NoiseLevel *= Result.Value
        I = Array1.Samples
        While I > 0
            I -= 1
            If Array1.Signal(0, I) > NoiseLevel Then Exit While
        End While
        Array1.Samples = I
        SIG.CleanSignalArray(Array1)
        Result.Count = Array1.Samples
        Return Result
    End Function

    ''' <summary>
    ''' Positive shifts go right; zero or negative ones go to ShiftLeftSignalArray with the value as
    ''' given. Empty arrays return 0.
    ''' </summary>
    Friend Function ShiftSignalArray(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Shift As Integer) As Integer
        If Array1.Samples > 0 Then
            If Shift > 0 Then
                Return SIG.ShiftRightSignalArray(Array1, Shift)
            Else
                Return SIG.ShiftLeftSignalArray(Array1, Shift)
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Prepares the spectrum for peak finding. Stale output files are deleted, bins above the
    ''' sweep's top are dropped, the data is converted to polar form with the magnitude in row 0,
    ''' and a windowed average is written to row 1. Samples becomes the smoothed length.
    ''' </summary>
    Friend Sub SmoothFFT(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t)
        System.IO.File.Delete(RoomWindowedFFT_FileName)
        System.IO.File.Delete(RMC_FFT_FileName)
        If Array1.Samples > 0 Then
            Array1.Samples = FilterDesign_c.Wav.Get_Index(Array1, RMCparameters.SweepHighHz)
            SIG.CartesianToPolarSignal(Array1, 0)
            Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT_Polar
            Dim I As Integer
            Dim RetVal As New CM_SIGNAL_MATHS_1.Define.ValueIndex_t
            Dim Temp As New CM_SIGNAL_MATHS_1.SignalArray_t(16384, "Temp")
            ' The average reads row 0 and is copied into row 1 below, so the raw magnitude stays
            ' in row 0.
            RetVal = WindowedAverage(Array1, Temp, 0)
            For I = 0 To Temp.Samples - 1
                Array1.Signal(1, I) = Temp.Signal(0, I)
            Next
            Array1.Samples = Temp.Samples

            SIG.CleanSignalArray(Array1)
        End If
    End Sub

    ''' <summary>
    ''' Slides a window of Window_Bins over one row and writes the normalised weighted sum to
    ''' Destination. The result is then shifted right by half the window, so each value lines up
    ''' with its centre; 31 bins shift by 16. In variable mode, the window's beta varies linearly
    ''' from Beta_1 at Beta_F1 Hz to Beta_2 at Beta_F2 Hz, holding its last value outside that band.
    ''' With the defaults it falls from 8 at 100 Hz to 5 at 300 Hz and 2 at 500 Hz. Result.Count is
    ''' the shift.
    ''' </summary>
    Friend Function WindowedAverage(ByRef Source As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef Destination As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Coloumn As Integer) As CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        Dim Result As New CM_SIGNAL_MATHS_1.Define.ValueIndex_t
        If Source.Samples <= 0 Then Return Result
        Dim ShiftLeft As Integer
        Dim I, J, K As Integer
        Dim WindowFactor, Factor As Double
        Dim Window_Bins As Integer
        Dim WindowArray(RMCparameters.Window_Bins - 1) As Double
        Window_Bins = WindowArray.Length
        ' The output covers Samples + Window_Bins points and reads the source up to about Samples
        ' + 2·Window_Bins, which must stay within the array's 16384 columns.
        K = Source.Samples + Window_Bins
        ' With BetaFixVariable set, the window is built once with Beta_1.
        If Get_RMC_Flag(RMCflags.BetaFixVariable) Then
            WindowFactor = 1 / Fourier.Window(CShort(RMCparameters.WinType), WindowArray, _
                                              RMCparameters.Beta_1)
            For I = 0 To K - 1
                Destination.Signal(Coloumn, I) = 0
                For J = 0 To Window_Bins - 1
                    With Destination
                        .Signal(Coloumn, I) = .Signal(Coloumn, I) + Source.Signal(Coloumn, J + I) * WindowArray(J)
                    End With
                Next
                With Destination
                    .Signal(Coloumn, I) = .Signal(Coloumn, I) * WindowFactor
                End With
            Next
        Else
            Dim Dbeta_F, DBetaOverF, Beta_V, Beta_F As Double
            Dbeta_F = RMCparameters.Beta_F2 - RMCparameters.Beta_F1
            DBetaOverF = (RMCparameters.Beta_2 - RMCparameters.Beta_1) / Dbeta_F
            Beta_V = RMCparameters.Beta_1 - DBetaOverF * RMCparameters.Beta_F1
            Beta_F = RMCparameters.Beta_1

            Beta_F = RMCparameters.Beta_1
            For I = 0 To K - 1
                Factor = I * Source.Fbin
                If Factor >= RMCparameters.Beta_F1 And Factor <= RMCparameters.Beta_F2 Then
                    Beta_F = DBetaOverF * Factor + Beta_V
                End If
                ' In variable mode the window is rebuilt for every output bin.
                WindowFactor = 1 / Fourier.Window(CShort(RMCparameters.WinType), WindowArray, Beta_F)
                Destination.Signal(Coloumn, I) = 0
                For J = 0 To Window_Bins - 1
                    With Destination
                        .Signal(Coloumn, I) = .Signal(Coloumn, I) + Source.Signal(Coloumn, J + I) * WindowArray(J)
                    End With
                Next
                With Destination
                    .Signal(Coloumn, I) = .Signal(Coloumn, I) * WindowFactor
                End With
            Next
        End If
        Destination.Samples = K
        ShiftLeft = CInt(Window_Bins / 2)
        SIG.ShiftRightSignalArray(Destination, ShiftLeft)
        Result.Count = ShiftLeft
        Return Result
    End Function

    ''' <summary>
    ''' Differentiates the smoothed magnitude in row 1, normalises the derivative, and passes both
    ''' to AnalyseDeltaFFT, which fills Results and returns the resonance count. The derivative is
    ''' also written to a file when CreateFiles is set.
    ''' </summary>
    Private Function FindResonances(ByRef Results(,) As Double, ByRef Darray As CM_SIGNAL_MATHS_1.SignalArray_t) As Integer
        If Darray.Samples <= 0 Then Return 0
        Dim Derivative(Darray.Samples - 1) As Double
        ArrayDiff(Darray, Derivative, 1, 1)
        SIG.NormSingleArray(Derivative)
        Dim RetVal As Integer = AnalyseDeltaFFT(Results, Darray, Derivative)
        System.IO.File.Delete(RoomDeltaFFT_FileName)
        If Get_RMC_Flag(RMCflags.CreateFiles) Then
            Dim H As New CM_SIGNAL_MATHS_1.Define.ArrayHeader_t
            H.Fbin = Darray.Fbin
            H.Fs = Darray.Fs
            H.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT_Polar
            H.Flags = ArrayFlags.IGNORE_DB
            H.Scale = 1
            H.Name = "Delta FFT"
            FileSingleArrayData(Derivative, H, RoomDeltaFFT_FileName)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Accepts a peak when its row value exceeds Threshold, it lies above RMClowHz, and it is
    ''' outside the ignore band. The band's ends are excluded: with 45–55 Hz, 50 Hz is rejected and
    ''' 55 Hz is kept. Equal ignore limits mean there is no band.
    ''' </summary>
    Private Function CheckResonance(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Threshold As Double, ByVal Findex As Integer, ByVal Column As Integer) As Boolean
        'is the peak high enough compared to the median and not in the exclusion zone
        Dim TEST As Boolean
        Dim FreqH As Double
        Dim FreqL As Double
        Dim F As Double
        If RMCparameters.IgnoreFreqH > RMCparameters.IgnoreFreqL Then
            FreqH = RMCparameters.IgnoreFreqH
            FreqL = RMCparameters.IgnoreFreqL
        Else
            FreqH = RMCparameters.IgnoreFreqL
            FreqL = RMCparameters.IgnoreFreqH
        End If
        F = Array1.Fbin * Findex
        If (Array1.Signal(Column, Findex) > Threshold) And (F > RMCparameters.RMClowHz) Then
            TEST = True
            If FreqH <> FreqL Then
                If F < FreqH And F > FreqL Then TEST = False
            End If
        Else
            TEST = False
        End If
        Return TEST
    End Function

    ''' <summary>
    ''' Measures how sharp a peak is. From the peak it walks left to the nearest local maximum of
    ''' the derivative and right to the nearest local minimum, and returns the drop between them
    ''' times their distance in Hz. Example: 0.6 to -0.5 over 6 bins of 0.488 Hz gives 1.1 × 6 ×
    ''' 0.488 ≈ 3.2, above the default DeltaSlope of 2. A side without a turning point contributes
    ''' 0.
    ''' </summary>
    Private Function DeltaSlopePeak(ByRef Derivative() As Double, ByVal Findex As Integer, ByVal Fbin As Double) As Double
        Dim Lleg, Hleg As Double
        Dim I As Integer
        Dim L, H As Integer
        I = Findex - 1
        L = I
        H = I
        While I > 0
            If Derivative(I) < Derivative(I + 1) Then
                Lleg = Derivative(I + 1)
                L = I + 1
                Exit While
            End If
            I -= 1
        End While
        I = Findex + 1
        While I < Derivative.Length
            If Derivative(I) > Derivative(I - 1) Then
                Hleg = Derivative(I - 1)
                H = I - 1
                Exit While
            End If
            I += 1
        End While
        Return ((Lleg - Hleg) * (H - L) * Fbin)
    End Function

    ''' <summary>
    ''' Refines a peak position. From the starting bin it looks for the nearest bin on each side
    ''' whose outer neighbour is lower than the starting value, and returns whichever of the two has
    ''' the higher value.
    ''' </summary>
    Private Function FineTune(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Findex As Integer, ByVal Column As Integer) As Integer
        Dim I As Integer
        Dim L, H As Integer
        Dim V As Double
        V = Array1.Signal(Column, Findex)
        For I = Findex To Get_Index(Array1, RMCparameters.RMClowHz) Step -1
            If Array1.Signal(Column, I - 1) < V Then
                L = I
                Exit For
            End If
        Next
        For I = Findex To Get_Index(Array1, RMCparameters.RMChighHz)
            If Array1.Signal(Column, I + 1) < V Then
                H = I
                Exit For
            End If
        Next
        If Array1.Signal(Column, L) > Array1.Signal(Column, H) Then
            Return L
        Else
            Return H
        End If
    End Function

    ''' <summary>
    ''' Estimates a peak's shape from its -3 dB points, searched within the RMC range. Min is the
    ''' asymmetry, the larger side width over the smaller. Max is the Q, centre bin over bandwidth
    ''' in bins, which equals centre frequency over bandwidth. Example: a centre of 100 with points
    ''' at 97 and 104 gives an asymmetry of 4/3 and a Q of 100/7 ≈ 14.3. Count 1 flags asymmetry
    ''' above Qskew, and Count 2 a Q above MaxQ.
    ''' </summary>
    Private Function Estimate_Q(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Findex As Integer, ByVal Column As Integer) As CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim I As Integer
        Dim Result As New CM_SIGNAL_MATHS_1.Define.MinMax_t
        Dim V As Double
        V = Array1.Signal(Column, Findex) / Math.Sqrt(2)
        For I = Findex To Get_Index(Array1, RMCparameters.RMChighHz)
            If Array1.Signal(Column, I) <= V Then
                Exit For
            End If
        Next
        Result.IndexMax = I
        For I = Findex To Get_Index(Array1, RMCparameters.RMClowHz) Step -1
            If Array1.Signal(Column, I) <= V Then
                Exit For
            End If
        Next
        Result.IndexMin = I
        Result.Min = CDbl(Findex - Result.IndexMin) / CDbl(Result.IndexMax - Findex)
        ' Ratios below 1 are inverted, so the asymmetry is always 1 or more.
        If Result.Min < 1 And Result.Min > 0 Then Result.Min = 1 / Result.Min
        Result.Max = CDbl(Findex) / CDbl(Result.IndexMax - Result.IndexMin)
        Result.Count = 0
        If Result.Min > RMCparameters.Qskew Then
            Result.Count = 1
        ElseIf Result.Max > RMCparameters.MaxQ Then
            Result.Count = 2
        End If
        Return Result
    End Function

    ''' <summary>
    ''' First-difference filter on one row. With no feedback, each output is Gain·Fs·(x[n] −
    ''' x[n−1]), so inputs 0.1 then 0.2 with gain 1 at 8000 Hz give 800. Returns the last input.
    ''' </summary>
    Friend Function SignalArrayDiff(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Zstate As Double, ByVal Gain As Double, ByVal Coloumn As Integer) As Double
        Dim AB(4) As Double
        AB(0) = 0.0
        AB(1) = 0.0
        AB(2) = Gain * Array1.Fs
        AB(3) = -Gain * Array1.Fs
        AB(4) = AB(0)
        Return SignalArrayIIR1(Array1, 0, AB, Coloumn)
    End Function

    ''' <summary>
    ''' Same difference, after which the bins up to RMClowHz are zeroed so the low end yields no
    ''' peaks.
    ''' </summary>
    Friend Function SignalArrayDiff(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Gain As Double, ByVal Coloumn As Integer) As Double
        Dim I As Integer
        Dim R As Double
        R = SignalArrayDiff(Array1, 0, Gain, Coloumn)
        For I = 0 To Get_Index(Array1, RMCparameters.RMClowHz)
            Array1.Signal(Coloumn, I) = 0
        Next
        Return R
    End Function

    ''' <summary>
    ''' Generic first-order section: v = x + AB(0)·z, y = AB(2)·v + AB(3)·z, z = v. Returns the
    ''' final state for chaining.
    ''' </summary>
    Friend Function SignalArrayIIR1(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal Zstate As Double, ByVal AB() As Double, ByVal Coloumn As Integer) As Double
        Dim I As Integer
        Dim V, X As Double
        X = Zstate
        If Array1.Samples > 0 Then
            For I = 0 To Array1.Samples - 1
                V = Array1.Signal(Coloumn, I) + X * AB(0)
                Array1.Signal(Coloumn, I) = (V * AB(2)) + (X * AB(3))
                X = V
            Next
        End If
        Return X
    End Function

    ''' <summary>
    ''' Same section, applied to a plain array.
    ''' </summary>
    Friend Function ArrayIIR1(ByRef Derivative() As Double, ByVal Zstate As Double, ByVal AB() As Double) As Double
        Dim I As Integer
        Dim V, X As Double
        X = Zstate
        For I = 0 To Derivative.Length - 1
            V = Derivative(I) + X * AB(0)
            Derivative(I) = (V * AB(2)) + (X * AB(3))
            X = V
        Next
        Return X
    End Function

    ''' <summary>
    ''' Copies one row, differentiates it with the first-difference filter, and zeroes the bins up
    ''' to RMClowHz and the top 20%. Example: with 4096 samples, bins 3276 to 4095 are cleared.
    ''' Returns the filter's final state.
    ''' </summary>
    Friend Function ArrayDiff(ByRef Darray As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef Derivative() As Double, ByVal Gain As Double, ByVal Column As Integer) As Double
        Dim I As Integer
        Dim AB(4) As Double
        Array.Clear(Derivative, 0, Derivative.Length)
        Dim B As Double
        Dim Last As Integer = FilterDesign_c.SIG.Shortest(Darray.Samples, Darray.Samples) - 1
        For I = 0 To Last
            Derivative(I) = Darray.Signal(Column, I)
        Next
        AB(0) = 0.0
        AB(1) = 0.0
        AB(2) = Gain * Darray.Fs
        AB(3) = -Gain * Darray.Fs
        AB(4) = AB(0)
        B = ArrayIIR1(Derivative, 0, AB)
        For I = 0 To Get_Index(Darray, RMCparameters.RMClowHz)
            Derivative(I) = 0
        Next
        For I = CInt(Last * 0.8) To Last
            Derivative(I) = 0
        Next
        Return B
    End Function

    Private Function AnalyseDeltaFFT(ByRef Results(,) As Double, ByRef Darray As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef Derivative() As Double) As Integer
        Array.Clear(Results, 0, Results.Length)
        AnalyseDeltaFFT = 0
        If Darray.Samples <= 0 Then Exit Function
        Dim MedianArray(1) As Double
        Dim Leland As Boolean = True
        Dim File_No As Integer = 0
        Dim Index As Integer = 0
        Dim Resonance, Index1, Index2 As Integer
        Dim Derr1, Derr2 As Double
        Dim Delta_Slope As Double
        Dim Boost As Double
        Dim Threshold As Double
        Dim QS As String = ""
        Dim Z As Integer = 1
        Dim C As CM_SIGNAL_MATHS_1.Define.Complex_t
        Dim Q As CM_SIGNAL_MATHS_1.Define.MinMax_t
        C = AverageFromTo(Darray)
        MedianArray(0) = C.real
        MedianArray(1) = C.imag
        Darray.Flags = Darray.Flags Or ArrayFlags.PLOT_SCALE
        RMCparameters.MeasuredMedian = SIG.LinearToDB(MedianArray(1))
        If (Get_RMC_Flag(RMCflags.Use_Anther_Measured_Median)) And _
           (RMCparameters.UsedRMCMedian > -100) Then
            MedianArray(1) = SIG.DBToLinear(RMCparameters.UsedRMCMedian)
        Else
            RMCparameters.UsedRMCMedian = RMCparameters.MeasuredMedian
        End If
        Darray.Scale = MedianArray(1)
        Threshold = MedianArray(1) * (SIG.DBToLinear(RMCparameters.Threshold))

        Index1 = Get_Index(Darray, RMCparameters.RMClowHz)
        Index2 = Get_Index(Darray, RMCparameters.RMChighHz)
        If Index2 > Derivative.Length - 1 Then Index2 = Derivative.Length - 1
        If Get_RMC_Flag(RMCflags.CreateFiles) Then
            File_No = FreeFile()
            If File_No > 0 Then
                FileOpen(File_No, FilterDesign_c.Wav.RMC_Resonances_FileName, OpenMode.Output)
                PrintLine(File_No, "Date: " & DateString & ". Time: " & TimeString)
                PrintLine(File_No, "---------------------------------------------- ")
                PrintLine(File_No, "From Freq = " & RMCparameters.RMClowHz & "Hz. To Freq= " & RMCparameters.RMChighHz & "Hz")
                PrintLine(File_No, "Max Resonances = " & RMCparameters.MaxResonances)
                PrintLine(File_No, "Q Skew =" & RMCparameters.Qskew)
                PrintLine(File_No, "Measured Median = " & FilterDesign_c.MyFormat(RMCparameters.MeasuredMedian) & "db")
                PrintLine(File_No, "Median level used = " & FilterDesign_c.MyFormat(RMCparameters.UsedRMCMedian) & _
                          "db. Threshold= " & FilterDesign_c.MyFormat(SIG.LinearToDB(Threshold)) & "db")
                PrintLine(File_No, "---------------------------------------------- ")
            End If
        End If
        For Index = Index1 + 1 To Index2 - 2 Step 2
            Derr1 = Math.Sign(Derivative(Index - 1))
            Derr2 = Math.Sign(Derivative(Index + 1))

            If (Derr1 > Derr2) Then
                Resonance = FineTune(Darray, Index, 1)
                Leland = CheckResonance(Darray, Threshold, Resonance, 1)
                Delta_Slope = DeltaSlopePeak(Derivative, Resonance, Darray.Fbin)
                Q = Estimate_Q(Darray, Resonance, 1)
                Boost = SIG.LinearToDB(Darray.Signal(1, Resonance) / MedianArray(1))
                If ((Q.Count > 0) Or (Delta_Slope < RMCparameters.DeltaSlope)) Then Leland = False
                If AnalyseDeltaFFT < Results.GetLength(1) Then
                    If Leland Then
                        Results(1, AnalyseDeltaFFT) = Q.Max
                        Results(0, AnalyseDeltaFFT) = Resonance * Darray.Fbin
                        Results(2, AnalyseDeltaFFT) = Boost
                        AnalyseDeltaFFT += 1
                    End If
                Else
                    If File_No > 0 Then
                        PrintLine(File_No, "------------------------------------")
                        PrintLine(File_No, "-     Exit: Too many resonances    -")
                        PrintLine(File_No, "------------------------------------")
                    End If
                    GoTo CloseFile
                End If
                If File_No > 0 Then
                    If Delta_Slope > (RMCparameters.DeltaSlope * 0.5) Then
                        If Q.Count = 2 Then
                            QS = "High"
                        ElseIf Q.Count = 1 Then
                            QS = "Asymetric"
                        Else
                            QS = FilterDesign_c.MyFormat(Q.Max)
                        End If
                        PrintLine(File_No, "Resonamce_" & FilterDesign_c.MyFormat(Z) & " = " & FilterDesign_c.MyFormat(Resonance * Darray.Fbin) & _
                        "Hz. Checked=" & Leland)
                        PrintLine(File_No, "Q=" & QS & ". Delta_F=" & FilterDesign_c.MyFormat((Q.IndexMax - Q.IndexMin) * Darray.Fbin) & _
                                  "Hz. Asymetry=" & FilterDesign_c.MyFormat(Q.Min))
                        PrintLine(File_No, "Boost=" & FilterDesign_c.MyFormat(Boost) & "db")
                        PrintLine(File_No, "DeltaSlope=" & FilterDesign_c.MyFormat(Delta_Slope))
                        PrintLine(File_No, "---------------------------------------------- ")
                        Z += 1
                    End If
                End If
            End If
        Next
CloseFile: If File_No > 0 Then
            PrintLine(File_No, "Total Valid Resonances=" & AnalyseDeltaFFT)
            FileClose(File_No)
        End If
    End Function

    Friend Function AverageFromTo(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t) As CM_SIGNAL_MATHS_1.Define.Complex_t
        Dim Index1, Index2 As Integer
        'Select MedianLimitHz range
        If RMCparameters.MedianEndHz = RMCparameters.MedianStartHz Then
            Index1 = Get_Index(Array1, RMCparameters.RMClowHz)
            Index2 = Get_Index(Array1, RMCparameters.RMChighHz)
        Else
            Index1 = Get_Index(Array1, RMCparameters.MedianStartHz)
            Index2 = Get_Index(Array1, RMCparameters.MedianEndHz)
        End If
        Return SIG.AverageOfSignalArray(Array1, Index1, Index2)
    End Function

    Friend Function AverageOnMagFromTo(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t) As Double
        Dim Index1, Index2 As Integer
        'Select MedianLimitHz range
        Index1 = Get_Index(Array1, 700)  'was RMCparameters.MedianStartHz  16April2012
        Index2 = Get_Index(Array1, 1800)  ' was RMCparameters.MedianEndHz  16April2012
        Return SIG.AverageMagOfArray(Array1.Signal, Index1, Index2)
    End Function

    Friend Sub TakeFFT(ByRef Time_Array As CM_SIGNAL_MATHS_1.SignalArray_t, ByRef FFT_Array As CM_SIGNAL_MATHS_1.SignalArray_t, _
                       ByVal RemoveDC As Boolean, ByVal UseWindow As Boolean)
        SIG.ClearSignalArray(FFT_Array)
        If Time_Array.Samples > 0 Then
            SIG.CopySignalArrayWithAttributes(Time_Array, FFT_Array)
            TakeFFT(FFT_Array, RemoveDC, UseWindow)
        End If
    End Sub

    Friend Sub TakeFFT(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal RemoveDC As Boolean, ByVal UseWindow As Boolean)
        If Array1.Samples <= 0 Then GoTo ClearArray
        Dim Temp As CM_SIGNAL_MATHS_1.Define.Power_Of_2 = SIG.PWRof2(CInt(Array1.Samples))
        Dim I As Integer
        Array1.Samples = Temp.Raised
        SIG.CleanSignalArray(Array1)
        If Not RMCparameters.SpectralWindow = 0 And UseWindow Then
            Dim Factor As Double
            Dim Coefficients() As Double
            ReDim Coefficients(Array1.Samples - 1)
            Factor = 1 / (Fourier.Window(CShort(RMCparameters.SpectralWindow), Coefficients, RMCparameters.SpectralBeta))
            Factor *= Temp.Raised
            For I = 0 To Array1.Samples - 1
                Array1.Signal(0, I) = Array1.Signal(0, I) * Coefficients(I) * Factor
            Next
        End If
        Fourier.WFFT(Array1.Signal, Temp.Power, 1 / Temp.Raised)
        If RemoveDC Then
            Array1.Signal(0, 0) = 0
            Array1.Signal(1, 0) = 0
        End If
        Array1.Type = CM_SIGNAL_MATHS_1.Define.SignalType.FFT     'swapped April 13,2010 from FFTpolar
        Array1.Fbin = Array1.Fs / Array1.Samples
        Array1.Flags = Array1.Flags Or ArrayFlags.FULL_RANGE_FFT
        Exit Sub
ClearArray: SIG.ClearSignalArray(Array1)
    End Sub

    Friend Function MakeSignalFFT_Files(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t, ByVal FileName As String) As Integer
        Dim RetVal As Integer
        Try
            RetVal = 0
            If Array1.Samples > 0 Then
                SIG.CopySignalArray(Array1, Farray)
                TakeFFT(Farray, True, False)
                SIG.MultSignalArrayByK(Farray, 0.5 / AverageOnMagFromTo(Farray))
                Farray.Scale = 0.5
                FilterDesign_c.Wav.Farray.Flags = ArrayFlags.PLOT_SCALE Or ArrayFlags.FULL_RANGE_FFT
                RetVal = ExportArray(FilterDesign_c.Wav.Farray, FileName, False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        Return RetVal
    End Function

    Friend Function MakeFlippedFFT_File(ByRef Array1 As CM_SIGNAL_MATHS_1.SignalArray_t) As Integer
        Dim RetVal As Integer = 0
        If Array1.Samples > 0 Then
            SIG.CopySignalArray(Array1, Farray)
            SIG.FlipSignal(Farray)
            TakeFFT(Farray, True, False)
            SIG.MultSignalArrayByK(Farray, 0.5 / AverageOnMagFromTo(Farray))
            Farray.Scale = 0.5
            Farray.Flags = ArrayFlags.PLOT_SCALE Or ArrayFlags.FULL_RANGE_FFT
            RetVal = ExportArray(FilterDesign_c.Wav.Farray, FlipFFTrefFileName, False)
        End If
        Return RetVal
    End Function

    Friend Function GetBalance(ByVal BalanceMode As Boolean) As Define.Triplet_t
        FilterDesign_c.Wav.ResetBalanceGains()
        MyVolume.UpdateBalanceDisplay()
        DSPform.Send_Volumes()
        If BalanceMode Then
            GetBalance.CH1 = GetBalanceLevel(0)
            GetBalance.CH2 = GetBalanceLevel(1)
            GetBalance.CH3 = GetBalanceLevel(2)
            BalanceGains(GetBalance.CH1, GetBalance.CH2, GetBalance.CH3)
        Else
            GetBalance.CH1 = GetBalanceLevel(0)
            GetBalance.CH2 = GetBalanceLevel(1)
            BalanceGains(GetBalance.CH1, GetBalance.CH2)
        End If
        MyVolume.UpdateBalanceDisplay()
        DSPform.Send_Volumes()
        Return GetBalance
    End Function

    Friend Function GetBalanceLevel(ByVal Channel As Integer) As Double
        SoundFromChannel(Channel)
        GetBalanceLevel = GetBalanceLevel()
        StopPlayWave()
        DeMuteAll()
    End Function

    Friend Function GetBalanceLevel() As Double
        'No gains and no mute
        PlayWhiteNoise(PlaySoundFlags.SND_LOOP + PlaySoundFlags.SND_ASYNC)
        System.Threading.Thread.Sleep(10)
        GetBalanceLevel = ListenTheRoom(CaptureWave(0, 200), Tarray, 0, True, 0).Min
        StopPlayWave()
        Return GetBalanceLevel
    End Function

    Private Sub SoundFromChannel(ByVal VolumeChannel As Integer)
        DSPform.SendVolume(0, 0)
        DSPform.SendVolume(1, 0)
        DSPform.SendVolume(2, 0)
        DSPform.SendVolume(VolumeChannel)
    End Sub

    Private Sub DeMuteAll()
        DSPform.Send_Volumes()
    End Sub

    Friend Function BalanceGains(ByVal LeftLevel As Double, ByVal RightLevel As Double, ByVal SubLevel As Double) As Define.Triplet_t
        Dim Ref As Double = LeftLevel
        If RightLevel < Ref Then Ref = RightLevel
        If SubLevel < Ref Then Ref = SubLevel
        BalanceGains.CH1 = CDbl(CInt((Ref - LeftLevel) * 100) / 100)
        BalanceGains.CH2 = CDbl(CInt((Ref - RightLevel) * 100) / 100)
        BalanceGains.CH3 = CDbl(CInt((Ref - SubLevel) * 100) / 100)
        StoreBalanceGains(BalanceGains.CH1, BalanceGains.CH2, BalanceGains.CH3)
    End Function

    Friend Function BalanceGains(ByVal LeftLevel As Double, ByVal RightLevel As Double) As Define.Triplet_t
        Dim Ref As Double = LeftLevel
        If RightLevel < Ref Then Ref = RightLevel
        BalanceGains.CH1 = CDbl(CInt((Ref - LeftLevel) * 100) / 100)
        BalanceGains.CH2 = CDbl(CInt((Ref - RightLevel) * 100) / 100)
        BalanceGains.CH3 = 0

        StoreBalanceGains(BalanceGains.CH1, BalanceGains.CH2, BalanceGains.CH3)
    End Function

    Friend Sub StoreBalanceGains(ByVal LeftGain As Double, ByVal RightGain As Double, ByVal SubGain As Double)
        RMCparameters.Balance_Left = LeftGain
        RMCparameters.Balance_Right = RightGain
        RMCparameters.Balance_Sub = SubGain
        If RMCparameters.Balance_Left < -6 Then RMCparameters.Balance_Left = -6
        If RMCparameters.Balance_Right < -6 Then RMCparameters.Balance_Right = -6
        If RMCparameters.Balance_Sub < -6 Then RMCparameters.Balance_Sub = -6
    End Sub

    Friend Sub ResetBalanceGains()
        RMCparameters.Balance_Left = 0
        RMCparameters.Balance_Right = 0
        RMCparameters.Balance_Sub = 0
    End Sub

    Friend Function GetWaveOutVolumes() As Define.LeftRight_t
        Dim dwVolume As UInt64
        WaveOutGetVolume(0, dwVolume)
        GetWaveOutVolumes.Left = CDbl(dwVolume And &HFFFF&) / (&H10000)
        GetWaveOutVolumes.Right = CDbl((dwVolume >> 16) And &HFFFF&) / (&H10000)
    End Function

    Friend Function GetWaveLeftOutVolume() As Double
        Return GetWaveOutVolumes.Left
    End Function

    Friend Function GetWaveRightOutVolume() As Double
        Return GetWaveOutVolumes.Right
    End Function

    Friend Sub SetWaveOutVolume(ByVal Volume As Double)
        SetWaveOutVolumes(Volume, Volume)
    End Sub

    Friend Sub SetWaveOutVolumes(ByVal Volumes As Define.LeftRight_t)
        SetWaveOutVolumes(Volumes.Left, Volumes.Right)
    End Sub

    Friend Sub SetWaveOutVolumes(ByVal LeftVolume As Double, ByVal RightVolume As Double)
        Dim GainL, GainR As UInt32
        If LeftVolume < 0 Then
            GainL = 0
        ElseIf LeftVolume >= 1 Then
            GainL = 65535UI
        Else
            LeftVolume *= 65536
            If LeftVolume > 65535 Then
                GainL = 65535UI
            Else
                GainL = CUInt(LeftVolume)
            End If
        End If

        If RightVolume < 0 Then
            GainR = 0
        ElseIf RightVolume >= 1 Then
            GainR = 65535UI
        Else
            RightVolume *= 65536
            If RightVolume > 65535 Then
                GainR = 65535UI
            Else
                GainR = CUInt(RightVolume)
            End If
        End If

        Dim dwVolume As UInt32 = GainR << 16 Or GainL
        WaveOutSetVolume(0, dwVolume)
    End Sub
#End Region

End Class
