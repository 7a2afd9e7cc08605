<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Volume_c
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
        Me.LeftLabel = New System.Windows.Forms.Label()
        Me.LeftVolume = New System.Windows.Forms.NumericUpDown()
        Me.RightLabel = New System.Windows.Forms.Label()
        Me.RightVolume = New System.Windows.Forms.NumericUpDown()
        Me.SubLabel = New System.Windows.Forms.Label()
        Me.SubVolume = New System.Windows.Forms.NumericUpDown()
        Me.BalanceLabel = New System.Windows.Forms.Label()
        Me.BalanceLeft = New System.Windows.Forms.TextBox()
        Me.BalanceRight = New System.Windows.Forms.TextBox()
        Me.BalanceSub = New System.Windows.Forms.TextBox()
        Me.ApplyVolumes = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LeftLabel
        '
        Me.LeftLabel.Location = New System.Drawing.Point(10, 12)
        Me.LeftLabel.Name = "LeftLabel"
        Me.LeftLabel.Size = New System.Drawing.Size(80, 20)
        Me.LeftLabel.TabIndex = 0
        Me.LeftLabel.Text = "Left Volume"
        '
        'LeftVolume
        '
        Me.LeftVolume.DecimalPlaces = 3
        Me.LeftVolume.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.LeftVolume.Minimum = New Decimal(New Integer() {1999999, 0, 0, -2147090432})
        Me.LeftVolume.Maximum = New Decimal(New Integer() {1999999, 0, 0, 393216})
        Me.LeftVolume.Location = New System.Drawing.Point(95, 10)
        Me.LeftVolume.Name = "LeftVolume"
        Me.LeftVolume.Size = New System.Drawing.Size(70, 20)
        Me.LeftVolume.TabIndex = 1
        '
        'RightLabel
        '
        Me.RightLabel.Location = New System.Drawing.Point(10, 38)
        Me.RightLabel.Name = "RightLabel"
        Me.RightLabel.Size = New System.Drawing.Size(80, 20)
        Me.RightLabel.TabIndex = 2
        Me.RightLabel.Text = "Right Volume"
        '
        'RightVolume
        '
        Me.RightVolume.DecimalPlaces = 3
        Me.RightVolume.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.RightVolume.Minimum = New Decimal(New Integer() {1999999, 0, 0, -2147090432})
        Me.RightVolume.Maximum = New Decimal(New Integer() {1999999, 0, 0, 393216})
        Me.RightVolume.Location = New System.Drawing.Point(95, 36)
        Me.RightVolume.Name = "RightVolume"
        Me.RightVolume.Size = New System.Drawing.Size(70, 20)
        Me.RightVolume.TabIndex = 3
        '
        'SubLabel
        '
        Me.SubLabel.Location = New System.Drawing.Point(10, 64)
        Me.SubLabel.Name = "SubLabel"
        Me.SubLabel.Size = New System.Drawing.Size(80, 20)
        Me.SubLabel.TabIndex = 4
        Me.SubLabel.Text = "Sub Volume"
        '
        'SubVolume
        '
        Me.SubVolume.DecimalPlaces = 3
        Me.SubVolume.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.SubVolume.Minimum = New Decimal(New Integer() {1999999, 0, 0, -2147090432})
        Me.SubVolume.Maximum = New Decimal(New Integer() {1999999, 0, 0, 393216})
        Me.SubVolume.Location = New System.Drawing.Point(95, 62)
        Me.SubVolume.Name = "SubVolume"
        Me.SubVolume.Size = New System.Drawing.Size(70, 20)
        Me.SubVolume.TabIndex = 5
        '
        'BalanceLabel
        '
        Me.BalanceLabel.Location = New System.Drawing.Point(10, 94)
        Me.BalanceLabel.Name = "BalanceLabel"
        Me.BalanceLabel.Size = New System.Drawing.Size(160, 20)
        Me.BalanceLabel.TabIndex = 6
        Me.BalanceLabel.Text = "Balance db: Left, Right, Sub"
        '
        'BalanceLeft
        '
        Me.BalanceLeft.Location = New System.Drawing.Point(10, 116)
        Me.BalanceLeft.Name = "BalanceLeft"
        Me.BalanceLeft.Size = New System.Drawing.Size(50, 20)
        Me.BalanceLeft.TabIndex = 7
        '
        'BalanceRight
        '
        Me.BalanceRight.Location = New System.Drawing.Point(65, 116)
        Me.BalanceRight.Name = "BalanceRight"
        Me.BalanceRight.Size = New System.Drawing.Size(50, 20)
        Me.BalanceRight.TabIndex = 8
        '
        'BalanceSub
        '
        Me.BalanceSub.Location = New System.Drawing.Point(120, 116)
        Me.BalanceSub.Name = "BalanceSub"
        Me.BalanceSub.Size = New System.Drawing.Size(50, 20)
        Me.BalanceSub.TabIndex = 9
        '
        'ApplyVolumes
        '
        Me.ApplyVolumes.Location = New System.Drawing.Point(10, 146)
        Me.ApplyVolumes.Name = "ApplyVolumes"
        Me.ApplyVolumes.Size = New System.Drawing.Size(160, 26)
        Me.ApplyVolumes.TabIndex = 10
        Me.ApplyVolumes.Text = "Apply"
        '
        'Volume_c
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(180, 182)
        Me.Controls.Add(Me.LeftLabel)
        Me.Controls.Add(Me.LeftVolume)
        Me.Controls.Add(Me.RightLabel)
        Me.Controls.Add(Me.RightVolume)
        Me.Controls.Add(Me.SubLabel)
        Me.Controls.Add(Me.SubVolume)
        Me.Controls.Add(Me.BalanceLabel)
        Me.Controls.Add(Me.BalanceLeft)
        Me.Controls.Add(Me.BalanceRight)
        Me.Controls.Add(Me.BalanceSub)
        Me.Controls.Add(Me.ApplyVolumes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Volume_c"
        Me.Text = "Volume"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LeftLabel As System.Windows.Forms.Label
    Friend WithEvents LeftVolume As System.Windows.Forms.NumericUpDown
    Friend WithEvents RightLabel As System.Windows.Forms.Label
    Friend WithEvents RightVolume As System.Windows.Forms.NumericUpDown
    Friend WithEvents SubLabel As System.Windows.Forms.Label
    Friend WithEvents SubVolume As System.Windows.Forms.NumericUpDown
    Friend WithEvents BalanceLabel As System.Windows.Forms.Label
    Friend WithEvents BalanceLeft As System.Windows.Forms.TextBox
    Friend WithEvents BalanceRight As System.Windows.Forms.TextBox
    Friend WithEvents BalanceSub As System.Windows.Forms.TextBox
    Friend WithEvents ApplyVolumes As System.Windows.Forms.Button
End Class
