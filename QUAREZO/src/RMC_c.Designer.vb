<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RMC_c
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RMCgraph = New AxiPlotLibrary.AxiPlotX()
        Me.RMCmessages = New System.Windows.Forms.TextBox()
        Me.PlayTone = New System.Windows.Forms.Button()
        Me.PlayNoise = New System.Windows.Forms.Button()
        Me.PlaySweep = New System.Windows.Forms.Button()
        Me.StopSound = New System.Windows.Forms.Button()
        Me.RunRMC = New System.Windows.Forms.Button()
        Me.Optimize = New System.Windows.Forms.Button()
        Me.FFTsetupButton = New System.Windows.Forms.Button()
        Me.SaveParameters = New System.Windows.Forms.Button()
        Me.LoadParameters = New System.Windows.Forms.Button()
        Me.CalibGroup = New System.Windows.Forms.GroupBox()
        Me.VuMeterPanel = New System.Windows.Forms.Panel()
        Me.LevelMeter = New System.Windows.Forms.Panel()
        Me.LevelText = New System.Windows.Forms.TextBox()
        Me.VolumeTrack = New System.Windows.Forms.TrackBar()
        Me.VolumeText = New System.Windows.Forms.TextBox()
        Me.Calibrate = New System.Windows.Forms.Button()
        Me.AutoCalibrate = New System.Windows.Forms.Button()
        Me.StopCalibrate = New System.Windows.Forms.Button()
        CType(Me.RMCgraph, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VolumeTrack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CalibGroup.SuspendLayout()
        Me.VuMeterPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'RMCgraph
        '
        Me.RMCgraph.Location = New System.Drawing.Point(4, 4)
        Me.RMCgraph.Name = "RMCgraph"
        Me.RMCgraph.Size = New System.Drawing.Size(480, 250)
        Me.RMCgraph.TabIndex = 0
        '
        'RMCmessages
        '
        Me.RMCmessages.Location = New System.Drawing.Point(4, 260)
        Me.RMCmessages.Multiline = True
        Me.RMCmessages.Name = "RMCmessages"
        Me.RMCmessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.RMCmessages.Size = New System.Drawing.Size(480, 96)
        Me.RMCmessages.TabIndex = 1
        '
        'PlayTone
        '
        Me.PlayTone.Location = New System.Drawing.Point(490, 4)
        Me.PlayTone.Name = "PlayTone"
        Me.PlayTone.Size = New System.Drawing.Size(100, 26)
        Me.PlayTone.TabIndex = 2
        Me.PlayTone.Text = "Play Tone"
        '
        'PlayNoise
        '
        Me.PlayNoise.Location = New System.Drawing.Point(490, 34)
        Me.PlayNoise.Name = "PlayNoise"
        Me.PlayNoise.Size = New System.Drawing.Size(100, 26)
        Me.PlayNoise.TabIndex = 3
        Me.PlayNoise.Text = "Play Noise"
        '
        'PlaySweep
        '
        Me.PlaySweep.Location = New System.Drawing.Point(490, 64)
        Me.PlaySweep.Name = "PlaySweep"
        Me.PlaySweep.Size = New System.Drawing.Size(100, 26)
        Me.PlaySweep.TabIndex = 4
        Me.PlaySweep.Text = "Play Sweep"
        '
        'StopSound
        '
        Me.StopSound.Location = New System.Drawing.Point(490, 94)
        Me.StopSound.Name = "StopSound"
        Me.StopSound.Size = New System.Drawing.Size(100, 26)
        Me.StopSound.TabIndex = 5
        Me.StopSound.Text = "Stop Sound"
        '
        'RunRMC
        '
        Me.RunRMC.Location = New System.Drawing.Point(490, 134)
        Me.RunRMC.Name = "RunRMC"
        Me.RunRMC.Size = New System.Drawing.Size(100, 26)
        Me.RunRMC.TabIndex = 6
        Me.RunRMC.Text = "Run RMC"
        '
        'Optimize
        '
        Me.Optimize.Location = New System.Drawing.Point(490, 164)
        Me.Optimize.Name = "Optimize"
        Me.Optimize.Size = New System.Drawing.Size(100, 26)
        Me.Optimize.TabIndex = 7
        Me.Optimize.Text = "Optimize"
        '
        'FFTsetupButton
        '
        Me.FFTsetupButton.Location = New System.Drawing.Point(490, 194)
        Me.FFTsetupButton.Name = "FFTsetupButton"
        Me.FFTsetupButton.Size = New System.Drawing.Size(100, 26)
        Me.FFTsetupButton.TabIndex = 8
        Me.FFTsetupButton.Text = "FFT Setup"
        '
        'SaveParameters
        '
        Me.SaveParameters.Location = New System.Drawing.Point(490, 234)
        Me.SaveParameters.Name = "SaveParameters"
        Me.SaveParameters.Size = New System.Drawing.Size(100, 26)
        Me.SaveParameters.TabIndex = 9
        Me.SaveParameters.Text = "Save Parameters"
        '
        'LoadParameters
        '
        Me.LoadParameters.Location = New System.Drawing.Point(490, 264)
        Me.LoadParameters.Name = "LoadParameters"
        Me.LoadParameters.Size = New System.Drawing.Size(100, 26)
        Me.LoadParameters.TabIndex = 10
        Me.LoadParameters.Text = "Load Parameters"
        '
        'CalibGroup
        '
        Me.CalibGroup.Controls.Add(Me.VuMeterPanel)
        Me.CalibGroup.Controls.Add(Me.LevelText)
        Me.CalibGroup.Controls.Add(Me.VolumeTrack)
        Me.CalibGroup.Controls.Add(Me.VolumeText)
        Me.CalibGroup.Controls.Add(Me.Calibrate)
        Me.CalibGroup.Controls.Add(Me.AutoCalibrate)
        Me.CalibGroup.Controls.Add(Me.StopCalibrate)
        Me.CalibGroup.Location = New System.Drawing.Point(600, 4)
        Me.CalibGroup.Name = "CalibGroup"
        Me.CalibGroup.Size = New System.Drawing.Size(150, 420)
        Me.CalibGroup.TabIndex = 11
        Me.CalibGroup.TabStop = False
        Me.CalibGroup.Text = "Calibration"
        '
        'VuMeterPanel
        '
        Me.VuMeterPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.VuMeterPanel.Controls.Add(Me.LevelMeter)
        Me.VuMeterPanel.Location = New System.Drawing.Point(10, 20)
        Me.VuMeterPanel.Name = "VuMeterPanel"
        Me.VuMeterPanel.Size = New System.Drawing.Size(30, 310)
        Me.VuMeterPanel.TabIndex = 0
        '
        'LevelMeter
        '
        Me.LevelMeter.BackColor = System.Drawing.Color.LightGray
        Me.LevelMeter.Location = New System.Drawing.Point(2, 307)
        Me.LevelMeter.Name = "LevelMeter"
        Me.LevelMeter.Size = New System.Drawing.Size(24, 0)
        Me.LevelMeter.TabIndex = 0
        '
        'LevelText
        '
        Me.LevelText.Location = New System.Drawing.Point(6, 336)
        Me.LevelText.Name = "LevelText"
        Me.LevelText.ReadOnly = True
        Me.LevelText.Size = New System.Drawing.Size(50, 20)
        Me.LevelText.TabIndex = 1
        '
        'VolumeTrack
        '
        Me.VolumeTrack.Location = New System.Drawing.Point(60, 20)
        Me.VolumeTrack.Maximum = 100
        Me.VolumeTrack.Name = "VolumeTrack"
        Me.VolumeTrack.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.VolumeTrack.Size = New System.Drawing.Size(45, 310)
        Me.VolumeTrack.TabIndex = 2
        Me.VolumeTrack.TickFrequency = 10
        '
        'VolumeText
        '
        Me.VolumeText.Location = New System.Drawing.Point(60, 336)
        Me.VolumeText.Name = "VolumeText"
        Me.VolumeText.ReadOnly = True
        Me.VolumeText.Size = New System.Drawing.Size(50, 20)
        Me.VolumeText.TabIndex = 3
        '
        'Calibrate
        '
        Me.Calibrate.Location = New System.Drawing.Point(6, 362)
        Me.Calibrate.Name = "Calibrate"
        Me.Calibrate.Size = New System.Drawing.Size(66, 24)
        Me.Calibrate.TabIndex = 4
        Me.Calibrate.Text = "Calibrate"
        '
        'AutoCalibrate
        '
        Me.AutoCalibrate.Location = New System.Drawing.Point(76, 362)
        Me.AutoCalibrate.Name = "AutoCalibrate"
        Me.AutoCalibrate.Size = New System.Drawing.Size(66, 24)
        Me.AutoCalibrate.TabIndex = 5
        Me.AutoCalibrate.Text = "Auto"
        '
        'StopCalibrate
        '
        Me.StopCalibrate.Location = New System.Drawing.Point(6, 390)
        Me.StopCalibrate.Name = "StopCalibrate"
        Me.StopCalibrate.Size = New System.Drawing.Size(136, 24)
        Me.StopCalibrate.TabIndex = 6
        Me.StopCalibrate.Text = "Stop"
        '
        'RMC_c
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(596, 362)
        Me.Controls.Add(Me.RMCgraph)
        Me.Controls.Add(Me.RMCmessages)
        Me.Controls.Add(Me.PlayTone)
        Me.Controls.Add(Me.PlayNoise)
        Me.Controls.Add(Me.PlaySweep)
        Me.Controls.Add(Me.StopSound)
        Me.Controls.Add(Me.RunRMC)
        Me.Controls.Add(Me.Optimize)
        Me.Controls.Add(Me.FFTsetupButton)
        Me.Controls.Add(Me.SaveParameters)
        Me.Controls.Add(Me.LoadParameters)
        Me.Controls.Add(Me.CalibGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "RMC_c"
        Me.Text = "Room Measurement and Correction"
        CType(Me.RMCgraph, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VolumeTrack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VuMeterPanel.ResumeLayout(False)
        Me.CalibGroup.ResumeLayout(False)
        Me.CalibGroup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RMCgraph As AxiPlotLibrary.AxiPlotX
    Friend WithEvents RMCmessages As System.Windows.Forms.TextBox
    Friend WithEvents PlayTone As System.Windows.Forms.Button
    Friend WithEvents PlayNoise As System.Windows.Forms.Button
    Friend WithEvents PlaySweep As System.Windows.Forms.Button
    Friend WithEvents StopSound As System.Windows.Forms.Button
    Friend WithEvents RunRMC As System.Windows.Forms.Button
    Friend WithEvents Optimize As System.Windows.Forms.Button
    Friend WithEvents FFTsetupButton As System.Windows.Forms.Button
    Friend WithEvents SaveParameters As System.Windows.Forms.Button
    Friend WithEvents LoadParameters As System.Windows.Forms.Button
    Friend WithEvents CalibGroup As System.Windows.Forms.GroupBox
    Friend WithEvents VuMeterPanel As System.Windows.Forms.Panel
    Friend WithEvents LevelMeter As System.Windows.Forms.Panel
    Friend WithEvents LevelText As System.Windows.Forms.TextBox
    Friend WithEvents VolumeTrack As System.Windows.Forms.TrackBar
    Friend WithEvents VolumeText As System.Windows.Forms.TextBox
    Friend WithEvents Calibrate As System.Windows.Forms.Button
    Friend WithEvents AutoCalibrate As System.Windows.Forms.Button
    Friend WithEvents StopCalibrate As System.Windows.Forms.Button
End Class
