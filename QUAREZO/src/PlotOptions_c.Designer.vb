<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotOptions_c
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlotOptions_c))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PlotF2 = New System.Windows.Forms.TextBox()
        Me.PlotF1 = New System.Windows.Forms.TextBox()
        Me.Xscale = New System.Windows.Forms.CheckBox()
        Me.PlotWithScaling = New System.Windows.Forms.CheckBox()
        Me.PLotNorm = New System.Windows.Forms.CheckBox()
        Me.MinLabel = New System.Windows.Forms.Label()
        Me.MinPlotValue = New System.Windows.Forms.TextBox()
        Me.Yscale = New System.Windows.Forms.CheckBox()
        Me.SetDefaults = New System.Windows.Forms.Button()
        Me.Y_axis = New System.Windows.Forms.GroupBox()
        Me.SwapOnOff = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.YminBox = New System.Windows.Forms.TextBox()
        Me.YmaxBox = New System.Windows.Forms.TextBox()
        Me.AutoScaleOn = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.Y_axis.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PlotF2)
        Me.GroupBox1.Controls.Add(Me.PlotF1)
        Me.GroupBox1.Controls.Add(Me.Xscale)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(142, 91)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Frequency Axis"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(64, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "End Freq"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(65, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Start Freq"
        '
        'PlotF2
        '
        Me.PlotF2.Location = New System.Drawing.Point(6, 65)
        Me.PlotF2.Name = "PlotF2"
        Me.PlotF2.Size = New System.Drawing.Size(53, 20)
        Me.PlotF2.TabIndex = 5
        '
        'PlotF1
        '
        Me.PlotF1.AcceptsReturn = True
        Me.PlotF1.Location = New System.Drawing.Point(6, 42)
        Me.PlotF1.Name = "PlotF1"
        Me.PlotF1.Size = New System.Drawing.Size(53, 20)
        Me.PlotF1.TabIndex = 4
        '
        'Xscale
        '
        Me.Xscale.AutoSize = True
        Me.Xscale.Location = New System.Drawing.Point(6, 19)
        Me.Xscale.Name = "Xscale"
        Me.Xscale.Size = New System.Drawing.Size(74, 17)
        Me.Xscale.TabIndex = 1
        Me.Xscale.Text = "Log Scale"
        Me.Xscale.UseVisualStyleBackColor = True
        '
        'PlotWithScaling
        '
        Me.PlotWithScaling.AutoSize = True
        Me.PlotWithScaling.Location = New System.Drawing.Point(6, 54)
        Me.PlotWithScaling.Name = "PlotWithScaling"
        Me.PlotWithScaling.Size = New System.Drawing.Size(101, 17)
        Me.PlotWithScaling.TabIndex = 9
        Me.PlotWithScaling.Text = "Filters B-Scaling"
        Me.PlotWithScaling.UseVisualStyleBackColor = True
        '
        'PLotNorm
        '
        Me.PLotNorm.AutoSize = True
        Me.PLotNorm.Location = New System.Drawing.Point(6, 37)
        Me.PLotNorm.Name = "PLotNorm"
        Me.PLotNorm.Size = New System.Drawing.Size(72, 17)
        Me.PLotNorm.TabIndex = 8
        Me.PLotNorm.Text = "Normalize"
        Me.PLotNorm.UseVisualStyleBackColor = True
        '
        'MinLabel
        '
        Me.MinLabel.AutoSize = True
        Me.MinLabel.Location = New System.Drawing.Point(65, 115)
        Me.MinLabel.Name = "MinLabel"
        Me.MinLabel.Size = New System.Drawing.Size(47, 13)
        Me.MinLabel.TabIndex = 3
        Me.MinLabel.Text = "db Span"
        '
        'MinPlotValue
        '
        Me.MinPlotValue.Location = New System.Drawing.Point(6, 111)
        Me.MinPlotValue.Name = "MinPlotValue"
        Me.MinPlotValue.Size = New System.Drawing.Size(53, 20)
        Me.MinPlotValue.TabIndex = 2
        '
        'Yscale
        '
        Me.Yscale.AutoSize = True
        Me.Yscale.Location = New System.Drawing.Point(6, 20)
        Me.Yscale.Name = "Yscale"
        Me.Yscale.Size = New System.Drawing.Size(67, 17)
        Me.Yscale.TabIndex = 0
        Me.Yscale.Text = "Decibels"
        Me.Yscale.UseVisualStyleBackColor = True
        '
        'SetDefaults
        '
        Me.SetDefaults.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SetDefaults.Location = New System.Drawing.Point(2, 294)
        Me.SetDefaults.Name = "SetDefaults"
        Me.SetDefaults.Size = New System.Drawing.Size(133, 23)
        Me.SetDefaults.TabIndex = 1
        Me.SetDefaults.Text = "Restore Defaults"
        Me.SetDefaults.UseVisualStyleBackColor = False
        '
        'Y_axis
        '
        Me.Y_axis.Controls.Add(Me.SwapOnOff)
        Me.Y_axis.Controls.Add(Me.Label3)
        Me.Y_axis.Controls.Add(Me.Label4)
        Me.Y_axis.Controls.Add(Me.YminBox)
        Me.Y_axis.Controls.Add(Me.YmaxBox)
        Me.Y_axis.Controls.Add(Me.AutoScaleOn)
        Me.Y_axis.Controls.Add(Me.PlotWithScaling)
        Me.Y_axis.Controls.Add(Me.Yscale)
        Me.Y_axis.Controls.Add(Me.PLotNorm)
        Me.Y_axis.Controls.Add(Me.MinPlotValue)
        Me.Y_axis.Controls.Add(Me.MinLabel)
        Me.Y_axis.Location = New System.Drawing.Point(4, 103)
        Me.Y_axis.Name = "Y_axis"
        Me.Y_axis.Size = New System.Drawing.Size(140, 185)
        Me.Y_axis.TabIndex = 2
        Me.Y_axis.TabStop = False
        Me.Y_axis.Text = "Y axis"
        '
        'SwapOnOff
        '
        Me.SwapOnOff.AutoSize = True
        Me.SwapOnOff.Location = New System.Drawing.Point(6, 88)
        Me.SwapOnOff.Name = "SwapOnOff"
        Me.SwapOnOff.Size = New System.Drawing.Size(116, 17)
        Me.SwapOnOff.TabIndex = 15
        Me.SwapOnOff.Text = "Swap R - I or M - P"
        Me.SwapOnOff.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(65, 163)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Y min"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(65, 139)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Y max"
        '
        'YminBox
        '
        Me.YminBox.Location = New System.Drawing.Point(6, 159)
        Me.YminBox.Name = "YminBox"
        Me.YminBox.Size = New System.Drawing.Size(53, 20)
        Me.YminBox.TabIndex = 12
        '
        'YmaxBox
        '
        Me.YmaxBox.AcceptsReturn = True
        Me.YmaxBox.Location = New System.Drawing.Point(6, 135)
        Me.YmaxBox.Name = "YmaxBox"
        Me.YmaxBox.Size = New System.Drawing.Size(53, 20)
        Me.YmaxBox.TabIndex = 11
        '
        'AutoScaleOn
        '
        Me.AutoScaleOn.AutoSize = True
        Me.AutoScaleOn.Checked = True
        Me.AutoScaleOn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoScaleOn.Location = New System.Drawing.Point(6, 71)
        Me.AutoScaleOn.Name = "AutoScaleOn"
        Me.AutoScaleOn.Size = New System.Drawing.Size(78, 17)
        Me.AutoScaleOn.TabIndex = 10
        Me.AutoScaleOn.Text = "Auto Scale"
        Me.AutoScaleOn.UseVisualStyleBackColor = True
        '
        'PlotOptions_c
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(152, 320)
        Me.Controls.Add(Me.Y_axis)
        Me.Controls.Add(Me.SetDefaults)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PlotOptions_c"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plot Options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Y_axis.ResumeLayout(False)
        Me.Y_axis.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Yscale As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PlotF2 As System.Windows.Forms.TextBox
    Friend WithEvents PlotF1 As System.Windows.Forms.TextBox
    Friend WithEvents MinLabel As System.Windows.Forms.Label
    Friend WithEvents MinPlotValue As System.Windows.Forms.TextBox
    Friend WithEvents Xscale As System.Windows.Forms.CheckBox
    Friend WithEvents PLotNorm As System.Windows.Forms.CheckBox
    Friend WithEvents SetDefaults As System.Windows.Forms.Button
    Friend WithEvents PlotWithScaling As System.Windows.Forms.CheckBox
    Friend WithEvents Y_axis As System.Windows.Forms.GroupBox
    Friend WithEvents AutoScaleOn As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents YminBox As System.Windows.Forms.TextBox
    Friend WithEvents YmaxBox As System.Windows.Forms.TextBox
    Friend WithEvents SwapOnOff As System.Windows.Forms.CheckBox

End Class
