<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToneControl_c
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
        Me.BassLabel = New System.Windows.Forms.Label()
        Me.BassGain = New System.Windows.Forms.NumericUpDown()
        Me.BassFreqLabel = New System.Windows.Forms.Label()
        Me.BassFreq = New System.Windows.Forms.TextBox()
        Me.TrebleLabel = New System.Windows.Forms.Label()
        Me.TrebleGain = New System.Windows.Forms.NumericUpDown()
        Me.TrebleFreqLabel = New System.Windows.Forms.Label()
        Me.TrebleFreq = New System.Windows.Forms.TextBox()
        Me.SubLabel = New System.Windows.Forms.Label()
        Me.SubXoverFo = New System.Windows.Forms.TextBox()
        Me.SubXoverQ = New System.Windows.Forms.TextBox()
        Me.HighPassLabel = New System.Windows.Forms.Label()
        Me.HighPassFo = New System.Windows.Forms.TextBox()
        Me.HighPassQ = New System.Windows.Forms.TextBox()
        Me.ApplyTone = New System.Windows.Forms.Button()
        Me.ResetTone = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BassLabel
        '
        Me.BassLabel.Location = New System.Drawing.Point(10, 12)
        Me.BassLabel.Name = "BassLabel"
        Me.BassLabel.Size = New System.Drawing.Size(70, 20)
        Me.BassLabel.TabIndex = 0
        Me.BassLabel.Text = "Bass db"
        '
        'BassGain
        '
        Me.BassGain.Minimum = New Decimal(New Integer() {12, 0, 0, -2147483648})
        Me.BassGain.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.BassGain.Location = New System.Drawing.Point(85, 10)
        Me.BassGain.Name = "BassGain"
        Me.BassGain.Size = New System.Drawing.Size(60, 20)
        Me.BassGain.TabIndex = 1
        '
        'BassFreqLabel
        '
        Me.BassFreqLabel.Location = New System.Drawing.Point(155, 12)
        Me.BassFreqLabel.Name = "BassFreqLabel"
        Me.BassFreqLabel.Size = New System.Drawing.Size(40, 20)
        Me.BassFreqLabel.TabIndex = 2
        Me.BassFreqLabel.Text = "Hz"
        '
        'BassFreq
        '
        Me.BassFreq.Location = New System.Drawing.Point(195, 10)
        Me.BassFreq.Name = "BassFreq"
        Me.BassFreq.Size = New System.Drawing.Size(60, 20)
        Me.BassFreq.TabIndex = 3
        '
        'TrebleLabel
        '
        Me.TrebleLabel.Location = New System.Drawing.Point(10, 40)
        Me.TrebleLabel.Name = "TrebleLabel"
        Me.TrebleLabel.Size = New System.Drawing.Size(70, 20)
        Me.TrebleLabel.TabIndex = 4
        Me.TrebleLabel.Text = "Treble db"
        '
        'TrebleGain
        '
        Me.TrebleGain.Minimum = New Decimal(New Integer() {12, 0, 0, -2147483648})
        Me.TrebleGain.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.TrebleGain.Location = New System.Drawing.Point(85, 38)
        Me.TrebleGain.Name = "TrebleGain"
        Me.TrebleGain.Size = New System.Drawing.Size(60, 20)
        Me.TrebleGain.TabIndex = 5
        '
        'TrebleFreqLabel
        '
        Me.TrebleFreqLabel.Location = New System.Drawing.Point(155, 40)
        Me.TrebleFreqLabel.Name = "TrebleFreqLabel"
        Me.TrebleFreqLabel.Size = New System.Drawing.Size(40, 20)
        Me.TrebleFreqLabel.TabIndex = 6
        Me.TrebleFreqLabel.Text = "Hz"
        '
        'TrebleFreq
        '
        Me.TrebleFreq.Location = New System.Drawing.Point(195, 38)
        Me.TrebleFreq.Name = "TrebleFreq"
        Me.TrebleFreq.Size = New System.Drawing.Size(60, 20)
        Me.TrebleFreq.TabIndex = 7
        '
        'SubLabel
        '
        Me.SubLabel.Location = New System.Drawing.Point(10, 72)
        Me.SubLabel.Name = "SubLabel"
        Me.SubLabel.Size = New System.Drawing.Size(130, 20)
        Me.SubLabel.TabIndex = 8
        Me.SubLabel.Text = "Sub Xover Hz, Q"
        '
        'SubXoverFo
        '
        Me.SubXoverFo.Location = New System.Drawing.Point(145, 70)
        Me.SubXoverFo.Name = "SubXoverFo"
        Me.SubXoverFo.Size = New System.Drawing.Size(55, 20)
        Me.SubXoverFo.TabIndex = 9
        '
        'SubXoverQ
        '
        Me.SubXoverQ.Location = New System.Drawing.Point(205, 70)
        Me.SubXoverQ.Name = "SubXoverQ"
        Me.SubXoverQ.Size = New System.Drawing.Size(50, 20)
        Me.SubXoverQ.TabIndex = 10
        '
        'HighPassLabel
        '
        Me.HighPassLabel.Location = New System.Drawing.Point(10, 98)
        Me.HighPassLabel.Name = "HighPassLabel"
        Me.HighPassLabel.Size = New System.Drawing.Size(130, 20)
        Me.HighPassLabel.TabIndex = 11
        Me.HighPassLabel.Text = "High Pass Hz, Q"
        '
        'HighPassFo
        '
        Me.HighPassFo.Location = New System.Drawing.Point(145, 96)
        Me.HighPassFo.Name = "HighPassFo"
        Me.HighPassFo.Size = New System.Drawing.Size(55, 20)
        Me.HighPassFo.TabIndex = 12
        '
        'HighPassQ
        '
        Me.HighPassQ.Location = New System.Drawing.Point(205, 96)
        Me.HighPassQ.Name = "HighPassQ"
        Me.HighPassQ.Size = New System.Drawing.Size(50, 20)
        Me.HighPassQ.TabIndex = 13
        '
        'ApplyTone
        '
        Me.ApplyTone.Location = New System.Drawing.Point(10, 128)
        Me.ApplyTone.Name = "ApplyTone"
        Me.ApplyTone.Size = New System.Drawing.Size(120, 26)
        Me.ApplyTone.TabIndex = 14
        Me.ApplyTone.Text = "Apply"
        '
        'ResetTone
        '
        Me.ResetTone.Location = New System.Drawing.Point(135, 128)
        Me.ResetTone.Name = "ResetTone"
        Me.ResetTone.Size = New System.Drawing.Size(120, 26)
        Me.ResetTone.TabIndex = 15
        Me.ResetTone.Text = "Reset DSP"
        '
        'ToneControl_c
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(265, 164)
        Me.Controls.Add(Me.BassLabel)
        Me.Controls.Add(Me.BassGain)
        Me.Controls.Add(Me.BassFreqLabel)
        Me.Controls.Add(Me.BassFreq)
        Me.Controls.Add(Me.TrebleLabel)
        Me.Controls.Add(Me.TrebleGain)
        Me.Controls.Add(Me.TrebleFreqLabel)
        Me.Controls.Add(Me.TrebleFreq)
        Me.Controls.Add(Me.SubLabel)
        Me.Controls.Add(Me.SubXoverFo)
        Me.Controls.Add(Me.SubXoverQ)
        Me.Controls.Add(Me.HighPassLabel)
        Me.Controls.Add(Me.HighPassFo)
        Me.Controls.Add(Me.HighPassQ)
        Me.Controls.Add(Me.ApplyTone)
        Me.Controls.Add(Me.ResetTone)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "ToneControl_c"
        Me.Text = "Tone Control"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BassLabel As System.Windows.Forms.Label
    Friend WithEvents BassGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents BassFreqLabel As System.Windows.Forms.Label
    Friend WithEvents BassFreq As System.Windows.Forms.TextBox
    Friend WithEvents TrebleLabel As System.Windows.Forms.Label
    Friend WithEvents TrebleGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents TrebleFreqLabel As System.Windows.Forms.Label
    Friend WithEvents TrebleFreq As System.Windows.Forms.TextBox
    Friend WithEvents SubLabel As System.Windows.Forms.Label
    Friend WithEvents SubXoverFo As System.Windows.Forms.TextBox
    Friend WithEvents SubXoverQ As System.Windows.Forms.TextBox
    Friend WithEvents HighPassLabel As System.Windows.Forms.Label
    Friend WithEvents HighPassFo As System.Windows.Forms.TextBox
    Friend WithEvents HighPassQ As System.Windows.Forms.TextBox
    Friend WithEvents ApplyTone As System.Windows.Forms.Button
    Friend WithEvents ResetTone As System.Windows.Forms.Button
End Class
