Partial Class RMCoptions_c
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RMCoptions_c))
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.MedianEnd = New System.Windows.Forms.TextBox
        Me.MedianStart = New System.Windows.Forms.TextBox
        Me.MaxRMCfreq = New System.Windows.Forms.TextBox
        Me.RMC_Sweep = New System.Windows.Forms.CheckBox
        Me.MA_Bins = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.RMC_Max_Q = New System.Windows.Forms.TextBox
        Me.MaxFilters = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.QskewBox = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TestSound = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.FixBeta = New System.Windows.Forms.CheckBox
        Me.BetaLabel = New System.Windows.Forms.Label
        Me.F1_F2 = New System.Windows.Forms.TextBox
        Me.B1_B2 = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.WinSizeLabel = New System.Windows.Forms.Label
        Me.FFTScale = New System.Windows.Forms.TextBox
        Me.DivLoopBackFFT = New System.Windows.Forms.CheckBox
        Me.DivRefFFT = New System.Windows.Forms.CheckBox
        Me.DisplayFFT = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.MinRMCfreq = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.ToneFreq = New System.Windows.Forms.TextBox
        Me.FileRMCresults = New System.Windows.Forms.CheckBox
        Me.FFTdc = New System.Windows.Forms.CheckBox
        Me.CheckSignal = New System.Windows.Forms.CheckBox
        Me.AmbientCheck = New System.Windows.Forms.CheckBox
        Me.StartSweep = New System.Windows.Forms.TextBox
        Me.EndSWeep = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.SetAudioLevel = New System.Windows.Forms.TextBox
        Me.UseBalance = New System.Windows.Forms.CheckBox
        Me.UseLastMedian = New System.Windows.Forms.CheckBox
        Me.LoadDSP = New System.Windows.Forms.CheckBox
        Me.RMCmethod = New System.Windows.Forms.DomainUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Diff_A1 = New System.Windows.Forms.TextBox
        Me.DeltaSlope = New System.Windows.Forms.TextBox
        Me.IgnoreFreqH = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.PlotOnOff = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.IgnoreFreq = New System.Windows.Forms.TextBox
        Me.ThresholdBox = New System.Windows.Forms.TextBox
        Me.Defaults = New System.Windows.Forms.Button
        Me.EnterValues = New System.Windows.Forms.Button
        Me.NoiseFloor = New System.Windows.Forms.TextBox
        Me.PoorLevel = New System.Windows.Forms.TextBox
        Me.GoodLevel = New System.Windows.Forms.TextBox
        Me.Ambient = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.CreateFiles = New System.Windows.Forms.Button
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.SweepSamples = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.LoopHigh = New System.Windows.Forms.TextBox
        Me.LoopLow = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.SubFreq = New System.Windows.Forms.TextBox
        Me.CalibHigh = New System.Windows.Forms.TextBox
        Me.CalibLow = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.ZeroDC = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.CorrQ = New System.Windows.Forms.TextBox
        Me.MaxFlyTime = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.CheckSignalHigh = New System.Windows.Forms.CheckBox
        Me.CheckSignalLow = New System.Windows.Forms.CheckBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.FlyDelay = New System.Windows.Forms.TextBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.LinearityBox = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.MeasDelay = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.SysDelay = New System.Windows.Forms.TextBox
        Me.LevelLabel = New System.Windows.Forms.Label
        Me.MedianLevel = New System.Windows.Forms.TextBox
        Me.ClearMdisplay = New System.Windows.Forms.Button
        Me.MambientLabel = New System.Windows.Forms.Label
        Me.Mambient = New System.Windows.Forms.TextBox
        Me.UpdateMDisplay = New System.Windows.Forms.Button
        Me.Label26 = New System.Windows.Forms.Label
        Me.PeakLevel = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.MeanLevel = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.CorrQValue = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.FilterOptimizer = New System.Windows.Forms.CheckBox
        Me.CheckLEQ2 = New System.Windows.Forms.CheckBox
        Me.CheckREQ5 = New System.Windows.Forms.CheckBox
        Me.CheckREQ4 = New System.Windows.Forms.CheckBox
        Me.CheckREQ3 = New System.Windows.Forms.CheckBox
        Me.CheckREQ2 = New System.Windows.Forms.CheckBox
        Me.CheckREQ1 = New System.Windows.Forms.CheckBox
        Me.RightFilters = New System.Windows.Forms.RadioButton
        Me.LeftFilters = New System.Windows.Forms.RadioButton
        Me.CheckLEQ5 = New System.Windows.Forms.CheckBox
        Me.CheckLEQ4 = New System.Windows.Forms.CheckBox
        Me.CheckLEQ3 = New System.Windows.Forms.CheckBox
        Me.CheckLEQ1 = New System.Windows.Forms.CheckBox
        Me.PID_Values = New System.Windows.Forms.TextBox
        Me.PID_Label = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(59, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "End Freq Hz"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(59, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Start Freq Hz"
        '
        'MedianEnd
        '
        Me.MedianEnd.Location = New System.Drawing.Point(6, 39)
        Me.MedianEnd.Name = "MedianEnd"
        Me.MedianEnd.Size = New System.Drawing.Size(50, 20)
        Me.MedianEnd.TabIndex = 16
        '
        'MedianStart
        '
        Me.MedianStart.Location = New System.Drawing.Point(6, 19)
        Me.MedianStart.Name = "MedianStart"
        Me.MedianStart.Size = New System.Drawing.Size(50, 20)
        Me.MedianStart.TabIndex = 15
        '
        'MaxRMCfreq
        '
        Me.MaxRMCfreq.Location = New System.Drawing.Point(6, 36)
        Me.MaxRMCfreq.Name = "MaxRMCfreq"
        Me.MaxRMCfreq.Size = New System.Drawing.Size(50, 20)
        Me.MaxRMCfreq.TabIndex = 13
        '
        'RMC_Sweep
        '
        Me.RMC_Sweep.AutoSize = True
        Me.RMC_Sweep.Checked = True
        Me.RMC_Sweep.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RMC_Sweep.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RMC_Sweep.Location = New System.Drawing.Point(6, 145)
        Me.RMC_Sweep.Name = "RMC_Sweep"
        Me.RMC_Sweep.Size = New System.Drawing.Size(84, 17)
        Me.RMC_Sweep.TabIndex = 20
        Me.RMC_Sweep.Text = "New Sweep"
        Me.RMC_Sweep.UseVisualStyleBackColor = True
        '
        'MA_Bins
        '
        Me.MA_Bins.Location = New System.Drawing.Point(5, 79)
        Me.MA_Bins.Name = "MA_Bins"
        Me.MA_Bins.Size = New System.Drawing.Size(30, 20)
        Me.MA_Bins.TabIndex = 25
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label3.Location = New System.Drawing.Point(4, 63)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "Window"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(58, 59)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Max Q"
        '
        'RMC_Max_Q
        '
        Me.RMC_Max_Q.Location = New System.Drawing.Point(8, 56)
        Me.RMC_Max_Q.Name = "RMC_Max_Q"
        Me.RMC_Max_Q.Size = New System.Drawing.Size(50, 20)
        Me.RMC_Max_Q.TabIndex = 27
        '
        'MaxFilters
        '
        Me.MaxFilters.AcceptsTab = True
        Me.MaxFilters.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MaxFilters.Location = New System.Drawing.Point(8, 160)
        Me.MaxFilters.Name = "MaxFilters"
        Me.MaxFilters.ReadOnly = True
        Me.MaxFilters.Size = New System.Drawing.Size(24, 20)
        Me.MaxFilters.TabIndex = 29
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(35, 164)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 13)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "Max Resonances"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(58, 79)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 13)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "Max Skew"
        '
        'QskewBox
        '
        Me.QskewBox.Location = New System.Drawing.Point(8, 76)
        Me.QskewBox.Name = "QskewBox"
        Me.QskewBox.Size = New System.Drawing.Size(50, 20)
        Me.QskewBox.TabIndex = 31
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TestSound)
        Me.GroupBox1.Controls.Add(Me.MedianEnd)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.MedianStart)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 332)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(146, 78)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Audio Level Range"
        '
        'TestSound
        '
        Me.TestSound.AutoSize = True
        Me.TestSound.Cursor = System.Windows.Forms.Cursors.Hand
        Me.TestSound.Location = New System.Drawing.Point(7, 61)
        Me.TestSound.Name = "TestSound"
        Me.TestSound.Size = New System.Drawing.Size(111, 17)
        Me.TestSound.TabIndex = 58
        Me.TestSound.Text = "Test Sound Noise"
        Me.TestSound.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FixBeta)
        Me.GroupBox2.Controls.Add(Me.BetaLabel)
        Me.GroupBox2.Controls.Add(Me.F1_F2)
        Me.GroupBox2.Controls.Add(Me.B1_B2)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.WinSizeLabel)
        Me.GroupBox2.Controls.Add(Me.FFTScale)
        Me.GroupBox2.Controls.Add(Me.DivLoopBackFFT)
        Me.GroupBox2.Controls.Add(Me.DivRefFFT)
        Me.GroupBox2.Controls.Add(Me.MaxRMCfreq)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.DisplayFFT)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.RMC_Sweep)
        Me.GroupBox2.Controls.Add(Me.MinRMCfreq)
        Me.GroupBox2.Controls.Add(Me.MA_Bins)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(146, 216)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Frequency  Analysis"
        '
        'FixBeta
        '
        Me.FixBeta.AutoSize = True
        Me.FixBeta.Cursor = System.Windows.Forms.Cursors.Hand
        Me.FixBeta.Location = New System.Drawing.Point(73, 61)
        Me.FixBeta.Name = "FixBeta"
        Me.FixBeta.Size = New System.Drawing.Size(64, 17)
        Me.FixBeta.TabIndex = 68
        Me.FixBeta.Text = "Fix Beta"
        Me.FixBeta.UseVisualStyleBackColor = True
        '
        'BetaLabel
        '
        Me.BetaLabel.AutoSize = True
        Me.BetaLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BetaLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.BetaLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BetaLabel.Location = New System.Drawing.Point(41, 101)
        Me.BetaLabel.Name = "BetaLabel"
        Me.BetaLabel.Size = New System.Drawing.Size(101, 15)
        Me.BetaLabel.TabIndex = 67
        Me.BetaLabel.Text = "B1 , B2        F1 , F2"
        '
        'F1_F2
        '
        Me.F1_F2.Location = New System.Drawing.Point(92, 79)
        Me.F1_F2.Name = "F1_F2"
        Me.F1_F2.Size = New System.Drawing.Size(50, 20)
        Me.F1_F2.TabIndex = 66
        '
        'B1_B2
        '
        Me.B1_B2.Location = New System.Drawing.Point(41, 79)
        Me.B1_B2.Name = "B1_B2"
        Me.B1_B2.Size = New System.Drawing.Size(50, 20)
        Me.B1_B2.TabIndex = 65
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(59, 123)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(56, 13)
        Me.Label30.TabIndex = 59
        Me.Label30.Text = "FFT Scale"
        '
        'WinSizeLabel
        '
        Me.WinSizeLabel.AutoSize = True
        Me.WinSizeLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.WinSizeLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.WinSizeLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.WinSizeLabel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.WinSizeLabel.Location = New System.Drawing.Point(6, 101)
        Me.WinSizeLabel.Name = "WinSizeLabel"
        Me.WinSizeLabel.Size = New System.Drawing.Size(29, 15)
        Me.WinSizeLabel.TabIndex = 57
        Me.WinSizeLabel.Text = "Size"
        '
        'FFTScale
        '
        Me.FFTScale.Location = New System.Drawing.Point(6, 119)
        Me.FFTScale.Name = "FFTScale"
        Me.FFTScale.Size = New System.Drawing.Size(50, 20)
        Me.FFTScale.TabIndex = 58
        '
        'DivLoopBackFFT
        '
        Me.DivLoopBackFFT.AutoSize = True
        Me.DivLoopBackFFT.Checked = True
        Me.DivLoopBackFFT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DivLoopBackFFT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DivLoopBackFFT.Location = New System.Drawing.Point(6, 196)
        Me.DivLoopBackFFT.Name = "DivLoopBackFFT"
        Me.DivLoopBackFFT.Size = New System.Drawing.Size(119, 17)
        Me.DivLoopBackFFT.TabIndex = 55
        Me.DivLoopBackFFT.Text = "Use LoopBack FFT"
        Me.DivLoopBackFFT.UseVisualStyleBackColor = True
        '
        'DivRefFFT
        '
        Me.DivRefFFT.AutoSize = True
        Me.DivRefFFT.Checked = True
        Me.DivRefFFT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DivRefFFT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DivRefFFT.Location = New System.Drawing.Point(6, 179)
        Me.DivRefFFT.Name = "DivRefFFT"
        Me.DivRefFFT.Size = New System.Drawing.Size(102, 17)
        Me.DivRefFFT.TabIndex = 54
        Me.DivRefFFT.Text = "Div By Ref  FFT"
        Me.DivRefFFT.UseVisualStyleBackColor = True
        '
        'DisplayFFT
        '
        Me.DisplayFFT.AutoSize = True
        Me.DisplayFFT.Checked = True
        Me.DisplayFFT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DisplayFFT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DisplayFFT.Location = New System.Drawing.Point(6, 162)
        Me.DisplayFFT.Name = "DisplayFFT"
        Me.DisplayFFT.Size = New System.Drawing.Size(111, 17)
        Me.DisplayFFT.TabIndex = 31
        Me.DisplayFFT.Text = "Display Response"
        Me.DisplayFFT.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(59, 40)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(66, 13)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "End Freq Hz"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(59, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Start Freq Hz"
        '
        'MinRMCfreq
        '
        Me.MinRMCfreq.Location = New System.Drawing.Point(6, 16)
        Me.MinRMCfreq.Name = "MinRMCfreq"
        Me.MinRMCfreq.Size = New System.Drawing.Size(50, 20)
        Me.MinRMCfreq.TabIndex = 26
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(59, 82)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(72, 13)
        Me.Label17.TabIndex = 41
        Me.Label17.Text = "Tone Freq Hz"
        '
        'ToneFreq
        '
        Me.ToneFreq.Location = New System.Drawing.Point(6, 78)
        Me.ToneFreq.Name = "ToneFreq"
        Me.ToneFreq.Size = New System.Drawing.Size(50, 20)
        Me.ToneFreq.TabIndex = 17
        '
        'FileRMCresults
        '
        Me.FileRMCresults.AutoSize = True
        Me.FileRMCresults.Checked = True
        Me.FileRMCresults.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FileRMCresults.Cursor = System.Windows.Forms.Cursors.Hand
        Me.FileRMCresults.Location = New System.Drawing.Point(6, 83)
        Me.FileRMCresults.Name = "FileRMCresults"
        Me.FileRMCresults.Size = New System.Drawing.Size(107, 17)
        Me.FileRMCresults.TabIndex = 32
        Me.FileRMCresults.Text = "File RMC Results"
        Me.FileRMCresults.UseVisualStyleBackColor = True
        '
        'FFTdc
        '
        Me.FFTdc.AllowDrop = True
        Me.FFTdc.AutoSize = True
        Me.FFTdc.Checked = True
        Me.FFTdc.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FFTdc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.FFTdc.Location = New System.Drawing.Point(6, 36)
        Me.FFTdc.Name = "FFTdc"
        Me.FFTdc.Size = New System.Drawing.Size(106, 17)
        Me.FFTdc.TabIndex = 55
        Me.FFTdc.Text = "Remove FFT DC"
        Me.FFTdc.UseVisualStyleBackColor = True
        '
        'CheckSignal
        '
        Me.CheckSignal.AutoSize = True
        Me.CheckSignal.Checked = True
        Me.CheckSignal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSignal.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckSignal.Location = New System.Drawing.Point(6, 32)
        Me.CheckSignal.Name = "CheckSignal"
        Me.CheckSignal.Size = New System.Drawing.Size(124, 17)
        Me.CheckSignal.TabIndex = 53
        Me.CheckSignal.Text = "Check Signal Quality"
        Me.CheckSignal.UseVisualStyleBackColor = True
        '
        'AmbientCheck
        '
        Me.AmbientCheck.AutoSize = True
        Me.AmbientCheck.Checked = True
        Me.AmbientCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AmbientCheck.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AmbientCheck.Location = New System.Drawing.Point(6, 15)
        Me.AmbientCheck.Name = "AmbientCheck"
        Me.AmbientCheck.Size = New System.Drawing.Size(98, 17)
        Me.AmbientCheck.TabIndex = 52
        Me.AmbientCheck.Text = "Check Ambient"
        Me.AmbientCheck.UseVisualStyleBackColor = True
        '
        'StartSweep
        '
        Me.StartSweep.Location = New System.Drawing.Point(6, 18)
        Me.StartSweep.Name = "StartSweep"
        Me.StartSweep.Size = New System.Drawing.Size(50, 20)
        Me.StartSweep.TabIndex = 28
        '
        'EndSWeep
        '
        Me.EndSWeep.AcceptsTab = True
        Me.EndSWeep.Location = New System.Drawing.Point(6, 38)
        Me.EndSWeep.Name = "EndSWeep"
        Me.EndSWeep.Size = New System.Drawing.Size(50, 20)
        Me.EndSWeep.TabIndex = 27
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label35)
        Me.GroupBox4.Controls.Add(Me.SetAudioLevel)
        Me.GroupBox4.Controls.Add(Me.UseBalance)
        Me.GroupBox4.Controls.Add(Me.UseLastMedian)
        Me.GroupBox4.Controls.Add(Me.LoadDSP)
        Me.GroupBox4.Controls.Add(Me.RMCmethod)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.Diff_A1)
        Me.GroupBox4.Controls.Add(Me.DeltaSlope)
        Me.GroupBox4.Controls.Add(Me.IgnoreFreqH)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.PlotOnOff)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.IgnoreFreq)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.MaxFilters)
        Me.GroupBox4.Controls.Add(Me.ThresholdBox)
        Me.GroupBox4.Controls.Add(Me.RMC_Max_Q)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.QskewBox)
        Me.GroupBox4.Location = New System.Drawing.Point(304, 4)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(146, 266)
        Me.GroupBox4.TabIndex = 36
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Resonances Search"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(58, 120)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(78, 13)
        Me.Label35.TabIndex = 70
        Me.Label35.Text = "Audio Level db"
        '
        'SetAudioLevel
        '
        Me.SetAudioLevel.AcceptsTab = True
        Me.SetAudioLevel.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.SetAudioLevel.BackColor = System.Drawing.Color.White
        Me.SetAudioLevel.Location = New System.Drawing.Point(8, 116)
        Me.SetAudioLevel.Name = "SetAudioLevel"
        Me.SetAudioLevel.Size = New System.Drawing.Size(50, 20)
        Me.SetAudioLevel.TabIndex = 70
        '
        'UseBalance
        '
        Me.UseBalance.AutoSize = True
        Me.UseBalance.Cursor = System.Windows.Forms.Cursors.Hand
        Me.UseBalance.Location = New System.Drawing.Point(6, 220)
        Me.UseBalance.Name = "UseBalance"
        Me.UseBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UseBalance.Size = New System.Drawing.Size(117, 17)
        Me.UseBalance.TabIndex = 68
        Me.UseBalance.Text = "Use Balance Gains"
        Me.UseBalance.UseVisualStyleBackColor = True
        '
        'UseLastMedian
        '
        Me.UseLastMedian.AutoSize = True
        Me.UseLastMedian.Cursor = System.Windows.Forms.Cursors.Hand
        Me.UseLastMedian.Location = New System.Drawing.Point(6, 203)
        Me.UseLastMedian.Name = "UseLastMedian"
        Me.UseLastMedian.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UseLastMedian.Size = New System.Drawing.Size(127, 17)
        Me.UseLastMedian.TabIndex = 67
        Me.UseLastMedian.Text = "Use Last Audio Level"
        Me.UseLastMedian.UseVisualStyleBackColor = True
        '
        'LoadDSP
        '
        Me.LoadDSP.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.LoadDSP.AutoSize = True
        Me.LoadDSP.Checked = True
        Me.LoadDSP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LoadDSP.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LoadDSP.Location = New System.Drawing.Point(6, 186)
        Me.LoadDSP.Name = "LoadDSP"
        Me.LoadDSP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LoadDSP.Size = New System.Drawing.Size(75, 17)
        Me.LoadDSP.TabIndex = 65
        Me.LoadDSP.Text = "Load DSP"
        Me.LoadDSP.UseVisualStyleBackColor = True
        '
        'RMCmethod
        '
        Me.RMCmethod.Items.Add("All Channels")
        Me.RMCmethod.Items.Add("Only Left")
        Me.RMCmethod.Items.Add("Only Right")
        Me.RMCmethod.Items.Add("Only Sub")
        Me.RMCmethod.Items.Add("Left & Right")
        Me.RMCmethod.Location = New System.Drawing.Point(6, 240)
        Me.RMCmethod.Name = "RMCmethod"
        Me.RMCmethod.Size = New System.Drawing.Size(134, 20)
        Me.RMCmethod.TabIndex = 64
        Me.RMCmethod.Text = "Select RMC Method"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(58, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "Differentiator A"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(58, 39)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(62, 13)
        Me.Label31.TabIndex = 61
        Me.Label31.Text = "Delta Slope"
        '
        'Diff_A1
        '
        Me.Diff_A1.AllowDrop = True
        Me.Diff_A1.Location = New System.Drawing.Point(8, 16)
        Me.Diff_A1.Name = "Diff_A1"
        Me.Diff_A1.Size = New System.Drawing.Size(50, 20)
        Me.Diff_A1.TabIndex = 62
        '
        'DeltaSlope
        '
        Me.DeltaSlope.AllowDrop = True
        Me.DeltaSlope.Location = New System.Drawing.Point(8, 36)
        Me.DeltaSlope.Name = "DeltaSlope"
        Me.DeltaSlope.Size = New System.Drawing.Size(50, 20)
        Me.DeltaSlope.TabIndex = 60
        '
        'IgnoreFreqH
        '
        Me.IgnoreFreqH.AcceptsTab = True
        Me.IgnoreFreqH.Location = New System.Drawing.Point(34, 141)
        Me.IgnoreFreqH.Name = "IgnoreFreqH"
        Me.IgnoreFreqH.Size = New System.Drawing.Size(24, 20)
        Me.IgnoreFreqH.TabIndex = 35
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(58, 145)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 13)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Ignore Frq Band"
        '
        'PlotOnOff
        '
        Me.PlotOnOff.AutoSize = True
        Me.PlotOnOff.Checked = True
        Me.PlotOnOff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PlotOnOff.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PlotOnOff.Location = New System.Drawing.Point(94, 186)
        Me.PlotOnOff.Name = "PlotOnOff"
        Me.PlotOnOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PlotOnOff.Size = New System.Drawing.Size(44, 17)
        Me.PlotOnOff.TabIndex = 26
        Me.PlotOnOff.Text = "Plot"
        Me.PlotOnOff.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(58, 99)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Threshold db"
        '
        'IgnoreFreq
        '
        Me.IgnoreFreq.Location = New System.Drawing.Point(8, 141)
        Me.IgnoreFreq.Name = "IgnoreFreq"
        Me.IgnoreFreq.Size = New System.Drawing.Size(24, 20)
        Me.IgnoreFreq.TabIndex = 28
        '
        'ThresholdBox
        '
        Me.ThresholdBox.Location = New System.Drawing.Point(8, 96)
        Me.ThresholdBox.Name = "ThresholdBox"
        Me.ThresholdBox.Size = New System.Drawing.Size(50, 20)
        Me.ThresholdBox.TabIndex = 33
        '
        'Defaults
        '
        Me.Defaults.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Defaults.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Defaults.Location = New System.Drawing.Point(304, 493)
        Me.Defaults.Name = "Defaults"
        Me.Defaults.Size = New System.Drawing.Size(74, 23)
        Me.Defaults.TabIndex = 38
        Me.Defaults.Text = "Defaults"
        Me.Defaults.UseVisualStyleBackColor = False
        '
        'EnterValues
        '
        Me.EnterValues.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.EnterValues.Cursor = System.Windows.Forms.Cursors.Hand
        Me.EnterValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnterValues.Location = New System.Drawing.Point(304, 463)
        Me.EnterValues.Name = "EnterValues"
        Me.EnterValues.Size = New System.Drawing.Size(149, 23)
        Me.EnterValues.TabIndex = 39
        Me.EnterValues.Text = "Apply Values"
        Me.EnterValues.UseVisualStyleBackColor = False
        '
        'NoiseFloor
        '
        Me.NoiseFloor.Location = New System.Drawing.Point(6, 159)
        Me.NoiseFloor.Name = "NoiseFloor"
        Me.NoiseFloor.Size = New System.Drawing.Size(35, 20)
        Me.NoiseFloor.TabIndex = 45
        '
        'PoorLevel
        '
        Me.PoorLevel.Location = New System.Drawing.Point(6, 139)
        Me.PoorLevel.Name = "PoorLevel"
        Me.PoorLevel.Size = New System.Drawing.Size(35, 20)
        Me.PoorLevel.TabIndex = 43
        '
        'GoodLevel
        '
        Me.GoodLevel.Location = New System.Drawing.Point(6, 119)
        Me.GoodLevel.Name = "GoodLevel"
        Me.GoodLevel.Size = New System.Drawing.Size(35, 20)
        Me.GoodLevel.TabIndex = 18
        '
        'Ambient
        '
        Me.Ambient.Location = New System.Drawing.Point(6, 99)
        Me.Ambient.Name = "Ambient"
        Me.Ambient.Size = New System.Drawing.Size(35, 20)
        Me.Ambient.TabIndex = 17
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(42, 163)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(75, 13)
        Me.Label16.TabIndex = 46
        Me.Label16.Text = "Noise Floor db"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(42, 143)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(74, 13)
        Me.Label15.TabIndex = 44
        Me.Label15.Text = "Low Signal db"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(42, 103)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(90, 13)
        Me.Label13.TabIndex = 41
        Me.Label13.Text = "Ambient Noise db"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(42, 123)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 13)
        Me.Label14.TabIndex = 42
        Me.Label14.Text = "High Signal db"
        '
        'CreateFiles
        '
        Me.CreateFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.CreateFiles.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CreateFiles.Location = New System.Drawing.Point(379, 493)
        Me.CreateFiles.Name = "CreateFiles"
        Me.CreateFiles.Size = New System.Drawing.Size(74, 23)
        Me.CreateFiles.TabIndex = 42
        Me.CreateFiles.Text = "Make Files"
        Me.CreateFiles.UseVisualStyleBackColor = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label20)
        Me.GroupBox6.Controls.Add(Me.SweepSamples)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Controls.Add(Me.ToneFreq)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Controls.Add(Me.StartSweep)
        Me.GroupBox6.Controls.Add(Me.EndSWeep)
        Me.GroupBox6.Location = New System.Drawing.Point(5, 226)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(146, 102)
        Me.GroupBox6.TabIndex = 43
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Sweep Signal"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(59, 62)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(47, 13)
        Me.Label20.TabIndex = 20
        Me.Label20.Text = "Samples"
        '
        'SweepSamples
        '
        Me.SweepSamples.Location = New System.Drawing.Point(6, 58)
        Me.SweepSamples.Name = "SweepSamples"
        Me.SweepSamples.Size = New System.Drawing.Size(50, 20)
        Me.SweepSamples.TabIndex = 19
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(59, 22)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(69, 13)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "Start Freq Hz"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(59, 42)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(66, 13)
        Me.Label19.TabIndex = 18
        Me.Label19.Text = "End Freq Hz"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.LoopHigh)
        Me.GroupBox7.Controls.Add(Me.LoopLow)
        Me.GroupBox7.Controls.Add(Me.Label2)
        Me.GroupBox7.Controls.Add(Me.Label33)
        Me.GroupBox7.Controls.Add(Me.FFTdc)
        Me.GroupBox7.Controls.Add(Me.Label29)
        Me.GroupBox7.Controls.Add(Me.SubFreq)
        Me.GroupBox7.Controls.Add(Me.CalibHigh)
        Me.GroupBox7.Controls.Add(Me.CalibLow)
        Me.GroupBox7.Controls.Add(Me.Label27)
        Me.GroupBox7.Controls.Add(Me.NoiseFloor)
        Me.GroupBox7.Controls.Add(Me.Label28)
        Me.GroupBox7.Controls.Add(Me.ZeroDC)
        Me.GroupBox7.Controls.Add(Me.PoorLevel)
        Me.GroupBox7.Controls.Add(Me.Label23)
        Me.GroupBox7.Controls.Add(Me.GoodLevel)
        Me.GroupBox7.Controls.Add(Me.CorrQ)
        Me.GroupBox7.Controls.Add(Me.Ambient)
        Me.GroupBox7.Controls.Add(Me.Label16)
        Me.GroupBox7.Controls.Add(Me.Label15)
        Me.GroupBox7.Controls.Add(Me.MaxFlyTime)
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Controls.Add(Me.Label14)
        Me.GroupBox7.Controls.Add(Me.Label22)
        Me.GroupBox7.Location = New System.Drawing.Point(155, 6)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(146, 284)
        Me.GroupBox7.TabIndex = 44
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Capture Signal"
        '
        'LoopHigh
        '
        Me.LoopHigh.AllowDrop = True
        Me.LoopHigh.Location = New System.Drawing.Point(6, 219)
        Me.LoopHigh.Name = "LoopHigh"
        Me.LoopHigh.Size = New System.Drawing.Size(35, 20)
        Me.LoopHigh.TabIndex = 60
        '
        'LoopLow
        '
        Me.LoopLow.Location = New System.Drawing.Point(6, 239)
        Me.LoopLow.Name = "LoopLow"
        Me.LoopLow.Size = New System.Drawing.Size(35, 20)
        Me.LoopLow.TabIndex = 58
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(42, 223)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 61
        Me.Label2.Text = "Loopback High db"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(42, 243)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(93, 13)
        Me.Label33.TabIndex = 59
        Me.Label33.Text = "Loopback Low db"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(42, 263)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(66, 13)
        Me.Label29.TabIndex = 57
        Me.Label29.Text = "Sub Freq Hz"
        '
        'SubFreq
        '
        Me.SubFreq.AllowDrop = True
        Me.SubFreq.Location = New System.Drawing.Point(6, 259)
        Me.SubFreq.Name = "SubFreq"
        Me.SubFreq.Size = New System.Drawing.Size(35, 20)
        Me.SubFreq.TabIndex = 56
        '
        'CalibHigh
        '
        Me.CalibHigh.AllowDrop = True
        Me.CalibHigh.Location = New System.Drawing.Point(6, 179)
        Me.CalibHigh.Name = "CalibHigh"
        Me.CalibHigh.Size = New System.Drawing.Size(35, 20)
        Me.CalibHigh.TabIndex = 54
        '
        'CalibLow
        '
        Me.CalibLow.Location = New System.Drawing.Point(6, 199)
        Me.CalibLow.Name = "CalibLow"
        Me.CalibLow.Size = New System.Drawing.Size(35, 20)
        Me.CalibLow.TabIndex = 52
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(42, 183)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(90, 13)
        Me.Label27.TabIndex = 55
        Me.Label27.Text = "Mic Calib High db"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(42, 203)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 13)
        Me.Label28.TabIndex = 53
        Me.Label28.Text = "Mic Calib Low db"
        '
        'ZeroDC
        '
        Me.ZeroDC.AutoSize = True
        Me.ZeroDC.Checked = True
        Me.ZeroDC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ZeroDC.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ZeroDC.Location = New System.Drawing.Point(6, 19)
        Me.ZeroDC.Name = "ZeroDC"
        Me.ZeroDC.Size = New System.Drawing.Size(116, 17)
        Me.ZeroDC.TabIndex = 46
        Me.ZeroDC.Text = "Remove Signal DC"
        Me.ZeroDC.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(42, 83)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(83, 13)
        Me.Label23.TabIndex = 51
        Me.Label23.Text = "Correlation Q db"
        '
        'CorrQ
        '
        Me.CorrQ.AcceptsTab = True
        Me.CorrQ.BackColor = System.Drawing.Color.White
        Me.CorrQ.Location = New System.Drawing.Point(6, 79)
        Me.CorrQ.Name = "CorrQ"
        Me.CorrQ.Size = New System.Drawing.Size(35, 20)
        Me.CorrQ.TabIndex = 50
        '
        'MaxFlyTime
        '
        Me.MaxFlyTime.AcceptsTab = True
        Me.MaxFlyTime.BackColor = System.Drawing.Color.White
        Me.MaxFlyTime.Location = New System.Drawing.Point(6, 59)
        Me.MaxFlyTime.Name = "MaxFlyTime"
        Me.MaxFlyTime.Size = New System.Drawing.Size(35, 20)
        Me.MaxFlyTime.TabIndex = 48
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(42, 63)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(57, 13)
        Me.Label22.TabIndex = 49
        Me.Label22.Text = "Max Delay"
        '
        'CheckSignalHigh
        '
        Me.CheckSignalHigh.AutoSize = True
        Me.CheckSignalHigh.Checked = True
        Me.CheckSignalHigh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSignalHigh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckSignalHigh.Location = New System.Drawing.Point(6, 66)
        Me.CheckSignalHigh.Name = "CheckSignalHigh"
        Me.CheckSignalHigh.Size = New System.Drawing.Size(114, 17)
        Me.CheckSignalHigh.TabIndex = 59
        Me.CheckSignalHigh.Text = "Check Signal High"
        Me.CheckSignalHigh.UseVisualStyleBackColor = True
        '
        'CheckSignalLow
        '
        Me.CheckSignalLow.AutoSize = True
        Me.CheckSignalLow.Checked = True
        Me.CheckSignalLow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckSignalLow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckSignalLow.Location = New System.Drawing.Point(6, 49)
        Me.CheckSignalLow.Name = "CheckSignalLow"
        Me.CheckSignalLow.Size = New System.Drawing.Size(112, 17)
        Me.CheckSignalLow.TabIndex = 58
        Me.CheckSignalLow.Text = "Check Signal Low"
        Me.CheckSignalLow.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(43, 42)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(74, 13)
        Me.Label21.TabIndex = 47
        Me.Label21.Text = "Fly Time msec"
        '
        'FlyDelay
        '
        Me.FlyDelay.AcceptsTab = True
        Me.FlyDelay.BackColor = System.Drawing.Color.White
        Me.FlyDelay.Location = New System.Drawing.Point(7, 39)
        Me.FlyDelay.Name = "FlyDelay"
        Me.FlyDelay.ReadOnly = True
        Me.FlyDelay.Size = New System.Drawing.Size(35, 20)
        Me.FlyDelay.TabIndex = 42
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label36)
        Me.GroupBox8.Controls.Add(Me.LinearityBox)
        Me.GroupBox8.Controls.Add(Me.Label34)
        Me.GroupBox8.Controls.Add(Me.MeasDelay)
        Me.GroupBox8.Controls.Add(Me.Label32)
        Me.GroupBox8.Controls.Add(Me.SysDelay)
        Me.GroupBox8.Controls.Add(Me.LevelLabel)
        Me.GroupBox8.Controls.Add(Me.MedianLevel)
        Me.GroupBox8.Controls.Add(Me.ClearMdisplay)
        Me.GroupBox8.Controls.Add(Me.MambientLabel)
        Me.GroupBox8.Controls.Add(Me.Mambient)
        Me.GroupBox8.Controls.Add(Me.UpdateMDisplay)
        Me.GroupBox8.Controls.Add(Me.Label26)
        Me.GroupBox8.Controls.Add(Me.PeakLevel)
        Me.GroupBox8.Controls.Add(Me.Label25)
        Me.GroupBox8.Controls.Add(Me.MeanLevel)
        Me.GroupBox8.Controls.Add(Me.Label24)
        Me.GroupBox8.Controls.Add(Me.CorrQValue)
        Me.GroupBox8.Controls.Add(Me.Label21)
        Me.GroupBox8.Controls.Add(Me.FlyDelay)
        Me.GroupBox8.Location = New System.Drawing.Point(155, 291)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(146, 229)
        Me.GroupBox8.TabIndex = 45
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Measurements"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(43, 183)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(61, 13)
        Me.Label36.TabIndex = 69
        Me.Label36.Text = "Linearity db"
        '
        'LinearityBox
        '
        Me.LinearityBox.AcceptsTab = True
        Me.LinearityBox.BackColor = System.Drawing.Color.White
        Me.LinearityBox.Location = New System.Drawing.Point(7, 179)
        Me.LinearityBox.Name = "LinearityBox"
        Me.LinearityBox.ReadOnly = True
        Me.LinearityBox.Size = New System.Drawing.Size(35, 20)
        Me.LinearityBox.TabIndex = 68
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(43, 22)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(34, 13)
        Me.Label34.TabIndex = 67
        Me.Label34.Text = "Delay"
        '
        'MeasDelay
        '
        Me.MeasDelay.AcceptsTab = True
        Me.MeasDelay.BackColor = System.Drawing.Color.White
        Me.MeasDelay.Location = New System.Drawing.Point(7, 19)
        Me.MeasDelay.Name = "MeasDelay"
        Me.MeasDelay.ReadOnly = True
        Me.MeasDelay.Size = New System.Drawing.Size(35, 20)
        Me.MeasDelay.TabIndex = 66
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(43, 62)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(82, 13)
        Me.Label32.TabIndex = 65
        Me.Label32.Text = "Sys Delay msec"
        '
        'SysDelay
        '
        Me.SysDelay.AcceptsTab = True
        Me.SysDelay.BackColor = System.Drawing.Color.White
        Me.SysDelay.Location = New System.Drawing.Point(7, 59)
        Me.SysDelay.Name = "SysDelay"
        Me.SysDelay.Size = New System.Drawing.Size(35, 20)
        Me.SysDelay.TabIndex = 64
        '
        'LevelLabel
        '
        Me.LevelLabel.AutoSize = True
        Me.LevelLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LevelLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LevelLabel.Location = New System.Drawing.Point(43, 163)
        Me.LevelLabel.Name = "LevelLabel"
        Me.LevelLabel.Size = New System.Drawing.Size(74, 13)
        Me.LevelLabel.TabIndex = 63
        Me.LevelLabel.Text = "Audio level db"
        '
        'MedianLevel
        '
        Me.MedianLevel.AcceptsTab = True
        Me.MedianLevel.BackColor = System.Drawing.Color.White
        Me.MedianLevel.Location = New System.Drawing.Point(7, 159)
        Me.MedianLevel.Name = "MedianLevel"
        Me.MedianLevel.ReadOnly = True
        Me.MedianLevel.Size = New System.Drawing.Size(35, 20)
        Me.MedianLevel.TabIndex = 62
        '
        'ClearMdisplay
        '
        Me.ClearMdisplay.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClearMdisplay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ClearMdisplay.Location = New System.Drawing.Point(7, 202)
        Me.ClearMdisplay.Name = "ClearMdisplay"
        Me.ClearMdisplay.Size = New System.Drawing.Size(55, 21)
        Me.ClearMdisplay.TabIndex = 58
        Me.ClearMdisplay.Text = "Clear"
        Me.ClearMdisplay.UseVisualStyleBackColor = False
        '
        'MambientLabel
        '
        Me.MambientLabel.AutoSize = True
        Me.MambientLabel.Location = New System.Drawing.Point(43, 142)
        Me.MambientLabel.Name = "MambientLabel"
        Me.MambientLabel.Size = New System.Drawing.Size(85, 13)
        Me.MambientLabel.TabIndex = 61
        Me.MambientLabel.Text = "Ambient level db"
        '
        'Mambient
        '
        Me.Mambient.AcceptsTab = True
        Me.Mambient.BackColor = System.Drawing.Color.White
        Me.Mambient.Location = New System.Drawing.Point(7, 139)
        Me.Mambient.Name = "Mambient"
        Me.Mambient.ReadOnly = True
        Me.Mambient.Size = New System.Drawing.Size(35, 20)
        Me.Mambient.TabIndex = 60
        '
        'UpdateMDisplay
        '
        Me.UpdateMDisplay.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.UpdateMDisplay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.UpdateMDisplay.Location = New System.Drawing.Point(74, 202)
        Me.UpdateMDisplay.Name = "UpdateMDisplay"
        Me.UpdateMDisplay.Size = New System.Drawing.Size(55, 21)
        Me.UpdateMDisplay.TabIndex = 59
        Me.UpdateMDisplay.Text = "Update"
        Me.UpdateMDisplay.UseVisualStyleBackColor = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(43, 102)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(76, 13)
        Me.Label26.TabIndex = 57
        Me.Label26.Text = "Peak Level db"
        '
        'PeakLevel
        '
        Me.PeakLevel.AcceptsTab = True
        Me.PeakLevel.BackColor = System.Drawing.Color.White
        Me.PeakLevel.Location = New System.Drawing.Point(7, 99)
        Me.PeakLevel.Name = "PeakLevel"
        Me.PeakLevel.ReadOnly = True
        Me.PeakLevel.Size = New System.Drawing.Size(35, 20)
        Me.PeakLevel.TabIndex = 56
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(43, 82)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(91, 13)
        Me.Label25.TabIndex = 55
        Me.Label25.Text = "Average Level db"
        '
        'MeanLevel
        '
        Me.MeanLevel.AcceptsTab = True
        Me.MeanLevel.BackColor = System.Drawing.Color.White
        Me.MeanLevel.Location = New System.Drawing.Point(7, 79)
        Me.MeanLevel.Name = "MeanLevel"
        Me.MeanLevel.ReadOnly = True
        Me.MeanLevel.Size = New System.Drawing.Size(35, 20)
        Me.MeanLevel.TabIndex = 54
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(43, 122)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(83, 13)
        Me.Label24.TabIndex = 53
        Me.Label24.Text = "Correlation Q db"
        '
        'CorrQValue
        '
        Me.CorrQValue.AcceptsTab = True
        Me.CorrQValue.BackColor = System.Drawing.Color.White
        Me.CorrQValue.Location = New System.Drawing.Point(7, 119)
        Me.CorrQValue.Name = "CorrQValue"
        Me.CorrQValue.ReadOnly = True
        Me.CorrQValue.Size = New System.Drawing.Size(35, 20)
        Me.CorrQValue.TabIndex = 52
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.AmbientCheck)
        Me.GroupBox3.Controls.Add(Me.CheckSignalHigh)
        Me.GroupBox3.Controls.Add(Me.CheckSignal)
        Me.GroupBox3.Controls.Add(Me.CheckSignalLow)
        Me.GroupBox3.Controls.Add(Me.FileRMCresults)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 414)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(146, 106)
        Me.GroupBox3.TabIndex = 46
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Enable RMC Checks"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.FilterOptimizer)
        Me.GroupBox5.Controls.Add(Me.CheckLEQ2)
        Me.GroupBox5.Controls.Add(Me.CheckREQ5)
        Me.GroupBox5.Controls.Add(Me.CheckREQ4)
        Me.GroupBox5.Controls.Add(Me.CheckREQ3)
        Me.GroupBox5.Controls.Add(Me.CheckREQ2)
        Me.GroupBox5.Controls.Add(Me.CheckREQ1)
        Me.GroupBox5.Controls.Add(Me.RightFilters)
        Me.GroupBox5.Controls.Add(Me.LeftFilters)
        Me.GroupBox5.Controls.Add(Me.CheckLEQ5)
        Me.GroupBox5.Controls.Add(Me.CheckLEQ4)
        Me.GroupBox5.Controls.Add(Me.CheckLEQ3)
        Me.GroupBox5.Controls.Add(Me.CheckLEQ1)
        Me.GroupBox5.Location = New System.Drawing.Point(304, 271)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(146, 139)
        Me.GroupBox5.TabIndex = 47
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select RMC Filters"
        '
        'FilterOptimizer
        '
        Me.FilterOptimizer.AutoSize = True
        Me.FilterOptimizer.Checked = True
        Me.FilterOptimizer.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterOptimizer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.FilterOptimizer.Location = New System.Drawing.Point(3, 122)
        Me.FilterOptimizer.Name = "FilterOptimizer"
        Me.FilterOptimizer.Size = New System.Drawing.Size(143, 17)
        Me.FilterOptimizer.TabIndex = 15
        Me.FilterOptimizer.Text = "Use RMC Filter Optimizer"
        Me.FilterOptimizer.UseVisualStyleBackColor = True
        '
        'CheckLEQ2
        '
        Me.CheckLEQ2.AutoSize = True
        Me.CheckLEQ2.Checked = True
        Me.CheckLEQ2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckLEQ2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckLEQ2.Location = New System.Drawing.Point(26, 36)
        Me.CheckLEQ2.Name = "CheckLEQ2"
        Me.CheckLEQ2.Size = New System.Drawing.Size(60, 17)
        Me.CheckLEQ2.TabIndex = 14
        Me.CheckLEQ2.Text = "  Filter2"
        Me.CheckLEQ2.UseVisualStyleBackColor = True
        '
        'CheckREQ5
        '
        Me.CheckREQ5.AutoSize = True
        Me.CheckREQ5.Checked = True
        Me.CheckREQ5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckREQ5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckREQ5.Location = New System.Drawing.Point(92, 88)
        Me.CheckREQ5.Name = "CheckREQ5"
        Me.CheckREQ5.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckREQ5.Size = New System.Drawing.Size(15, 14)
        Me.CheckREQ5.TabIndex = 13
        Me.CheckREQ5.UseVisualStyleBackColor = True
        '
        'CheckREQ4
        '
        Me.CheckREQ4.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.CheckREQ4.AutoSize = True
        Me.CheckREQ4.Checked = True
        Me.CheckREQ4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckREQ4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckREQ4.Location = New System.Drawing.Point(92, 71)
        Me.CheckREQ4.Name = "CheckREQ4"
        Me.CheckREQ4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckREQ4.Size = New System.Drawing.Size(15, 14)
        Me.CheckREQ4.TabIndex = 12
        Me.CheckREQ4.UseVisualStyleBackColor = True
        '
        'CheckREQ3
        '
        Me.CheckREQ3.AutoSize = True
        Me.CheckREQ3.Checked = True
        Me.CheckREQ3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckREQ3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckREQ3.Location = New System.Drawing.Point(92, 54)
        Me.CheckREQ3.Name = "CheckREQ3"
        Me.CheckREQ3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckREQ3.Size = New System.Drawing.Size(15, 14)
        Me.CheckREQ3.TabIndex = 11
        Me.CheckREQ3.UseVisualStyleBackColor = True
        '
        'CheckREQ2
        '
        Me.CheckREQ2.AutoSize = True
        Me.CheckREQ2.Checked = True
        Me.CheckREQ2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckREQ2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckREQ2.Location = New System.Drawing.Point(92, 37)
        Me.CheckREQ2.Name = "CheckREQ2"
        Me.CheckREQ2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckREQ2.Size = New System.Drawing.Size(15, 14)
        Me.CheckREQ2.TabIndex = 10
        Me.CheckREQ2.UseVisualStyleBackColor = True
        '
        'CheckREQ1
        '
        Me.CheckREQ1.AutoSize = True
        Me.CheckREQ1.Checked = True
        Me.CheckREQ1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckREQ1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckREQ1.Location = New System.Drawing.Point(92, 20)
        Me.CheckREQ1.Name = "CheckREQ1"
        Me.CheckREQ1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.CheckREQ1.Size = New System.Drawing.Size(15, 14)
        Me.CheckREQ1.TabIndex = 9
        Me.CheckREQ1.UseVisualStyleBackColor = True
        '
        'RightFilters
        '
        Me.RightFilters.AutoSize = True
        Me.RightFilters.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RightFilters.Location = New System.Drawing.Point(73, 104)
        Me.RightFilters.Name = "RightFilters"
        Me.RightFilters.Size = New System.Drawing.Size(68, 17)
        Me.RightFilters.TabIndex = 8
        Me.RightFilters.Text = "Right EQ"
        Me.RightFilters.UseVisualStyleBackColor = True
        '
        'LeftFilters
        '
        Me.LeftFilters.AutoSize = True
        Me.LeftFilters.Checked = True
        Me.LeftFilters.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LeftFilters.Location = New System.Drawing.Point(3, 104)
        Me.LeftFilters.Name = "LeftFilters"
        Me.LeftFilters.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LeftFilters.Size = New System.Drawing.Size(61, 17)
        Me.LeftFilters.TabIndex = 7
        Me.LeftFilters.TabStop = True
        Me.LeftFilters.Text = "Left EQ"
        Me.LeftFilters.UseVisualStyleBackColor = True
        '
        'CheckLEQ5
        '
        Me.CheckLEQ5.AutoSize = True
        Me.CheckLEQ5.Checked = True
        Me.CheckLEQ5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckLEQ5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckLEQ5.Location = New System.Drawing.Point(26, 87)
        Me.CheckLEQ5.Name = "CheckLEQ5"
        Me.CheckLEQ5.Size = New System.Drawing.Size(60, 17)
        Me.CheckLEQ5.TabIndex = 4
        Me.CheckLEQ5.Text = "  Filter5"
        Me.CheckLEQ5.UseVisualStyleBackColor = True
        '
        'CheckLEQ4
        '
        Me.CheckLEQ4.AutoSize = True
        Me.CheckLEQ4.Checked = True
        Me.CheckLEQ4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckLEQ4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckLEQ4.Location = New System.Drawing.Point(26, 70)
        Me.CheckLEQ4.Name = "CheckLEQ4"
        Me.CheckLEQ4.Size = New System.Drawing.Size(60, 17)
        Me.CheckLEQ4.TabIndex = 3
        Me.CheckLEQ4.Text = "  Filter4"
        Me.CheckLEQ4.UseVisualStyleBackColor = True
        '
        'CheckLEQ3
        '
        Me.CheckLEQ3.AutoSize = True
        Me.CheckLEQ3.Checked = True
        Me.CheckLEQ3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckLEQ3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckLEQ3.Location = New System.Drawing.Point(26, 53)
        Me.CheckLEQ3.Name = "CheckLEQ3"
        Me.CheckLEQ3.Size = New System.Drawing.Size(60, 17)
        Me.CheckLEQ3.TabIndex = 2
        Me.CheckLEQ3.Text = "  Filter3"
        Me.CheckLEQ3.UseVisualStyleBackColor = True
        '
        'CheckLEQ1
        '
        Me.CheckLEQ1.AutoSize = True
        Me.CheckLEQ1.Checked = True
        Me.CheckLEQ1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckLEQ1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckLEQ1.Location = New System.Drawing.Point(26, 19)
        Me.CheckLEQ1.Name = "CheckLEQ1"
        Me.CheckLEQ1.Size = New System.Drawing.Size(60, 17)
        Me.CheckLEQ1.TabIndex = 0
        Me.CheckLEQ1.Text = "  Filter1"
        Me.CheckLEQ1.UseVisualStyleBackColor = True
        '
        'PID_Values
        '
        Me.PID_Values.AcceptsTab = True
        Me.PID_Values.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.PID_Values.BackColor = System.Drawing.Color.White
        Me.PID_Values.Location = New System.Drawing.Point(304, 420)
        Me.PID_Values.Name = "PID_Values"
        Me.PID_Values.Size = New System.Drawing.Size(149, 20)
        Me.PID_Values.TabIndex = 71
        '
        'PID_Label
        '
        Me.PID_Label.AutoSize = True
        Me.PID_Label.Location = New System.Drawing.Point(309, 443)
        Me.PID_Label.Name = "PID_Label"
        Me.PID_Label.Size = New System.Drawing.Size(106, 13)
        Me.PID_Label.TabIndex = 68
        Me.PID_Label.Text = "P,  I,  D,  Stop Loops"
        '
        'RMCoptions_c
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 525)
        Me.Controls.Add(Me.PID_Label)
        Me.Controls.Add(Me.PID_Values)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.CreateFiles)
        Me.Controls.Add(Me.EnterValues)
        Me.Controls.Add(Me.Defaults)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "RMCoptions_c"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "RMC Parameters"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
