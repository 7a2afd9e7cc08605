<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotLUT_c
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlotLUT_c))
        Me.AxiPlotX2 = New AxiPlotLibrary.AxiPlotX
        Me.DisplayButton = New System.Windows.Forms.Button
        Me.AddPostGain = New System.Windows.Forms.CheckBox
        Me.GraphRefresh = New System.Windows.Forms.Button
        Me.LUTselect = New System.Windows.Forms.DomainUpDown
        CType(Me.AxiPlotX2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AxiPlotX2
        '
        Me.AxiPlotX2.Enabled = True
        Me.AxiPlotX2.Location = New System.Drawing.Point(1, 34)
        Me.AxiPlotX2.Name = "AxiPlotX2"
        Me.AxiPlotX2.OcxState = CType(resources.GetObject("AxiPlotX2.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxiPlotX2.Size = New System.Drawing.Size(350, 350)
        Me.AxiPlotX2.TabIndex = 0
        '
        'DisplayButton
        '
        Me.DisplayButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DisplayButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DisplayButton.Location = New System.Drawing.Point(267, 5)
        Me.DisplayButton.Name = "DisplayButton"
        Me.DisplayButton.Size = New System.Drawing.Size(80, 23)
        Me.DisplayButton.TabIndex = 1
        Me.DisplayButton.Text = "Output Signal"
        Me.DisplayButton.UseVisualStyleBackColor = False
        '
        'AddPostGain
        '
        Me.AddPostGain.AutoSize = True
        Me.AddPostGain.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.AddPostGain.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AddPostGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddPostGain.Location = New System.Drawing.Point(5, 8)
        Me.AddPostGain.Name = "AddPostGain"
        Me.AddPostGain.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.AddPostGain.Size = New System.Drawing.Size(113, 17)
        Me.AddPostGain.TabIndex = 2
        Me.AddPostGain.Text = "Include  Post Gain"
        Me.AddPostGain.UseVisualStyleBackColor = False
        '
        'GraphRefresh
        '
        Me.GraphRefresh.AllowDrop = True
        Me.GraphRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GraphRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.GraphRefresh.Location = New System.Drawing.Point(207, 5)
        Me.GraphRefresh.Name = "GraphRefresh"
        Me.GraphRefresh.Size = New System.Drawing.Size(54, 23)
        Me.GraphRefresh.TabIndex = 4
        Me.GraphRefresh.Text = "Refresh"
        Me.GraphRefresh.UseVisualStyleBackColor = False
        '
        'LUTselect
        '
        Me.LUTselect.Items.Add("Main Comp")
        Me.LUTselect.Items.Add("Sub Compr")
        Me.LUTselect.Location = New System.Drawing.Point(124, 6)
        Me.LUTselect.Name = "LUTselect"
        Me.LUTselect.Size = New System.Drawing.Size(77, 20)
        Me.LUTselect.TabIndex = 5
        Me.LUTselect.Text = "Compressor"
        '
        'PlotLUT_c
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(353, 384)
        Me.Controls.Add(Me.LUTselect)
        Me.Controls.Add(Me.GraphRefresh)
        Me.Controls.Add(Me.AddPostGain)
        Me.Controls.Add(Me.DisplayButton)
        Me.Controls.Add(Me.AxiPlotX2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PlotLUT_c"
        Me.Text = "Compressor LUT Gains"
        CType(Me.AxiPlotX2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AxiPlotX2 As AxiPlotLibrary.AxiPlotX
    Friend WithEvents DisplayButton As System.Windows.Forms.Button
    Friend WithEvents AddPostGain As System.Windows.Forms.CheckBox
    Friend WithEvents GraphRefresh As System.Windows.Forms.Button
    Friend WithEvents LUTselect As System.Windows.Forms.DomainUpDown
End Class
