Partial Class FilterDesign_c
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterDesign_c))
        Me.ParamGroup = New System.Windows.Forms.GroupBox
        Me.Optimize = New System.Windows.Forms.Button
        Me.ScaleFilter = New System.Windows.Forms.Button
        Me.BoxFo = New System.Windows.Forms.TextBox
        Me.BoxQ = New System.Windows.Forms.TextBox
        Me.FilterNameLabel = New System.Windows.Forms.Label
        Me.FilterName = New System.Windows.Forms.TextBox
        Me.DisplaySpec = New System.Windows.Forms.Button
        Me.Store = New System.Windows.Forms.Button
        Me.FilterNumberLabel = New System.Windows.Forms.Label
        Me.Fnumber = New System.Windows.Forms.NumericUpDown
        Me.Label_G = New System.Windows.Forms.Label
        Me.GainBox = New System.Windows.Forms.TextBox
        Me.Label_Q = New System.Windows.Forms.Label
        Me.Label_Boost = New System.Windows.Forms.Label
        Me.BoostBox = New System.Windows.Forms.TextBox
        Me.Label_Fo = New System.Windows.Forms.Label
        Me.FilterTypeLabel = New System.Windows.Forms.Label
        Me.CalcButton = New System.Windows.Forms.Button
        Me.Ftype = New System.Windows.Forms.DomainUpDown
        Me.SendAll = New System.Windows.Forms.Button
        Me.SendFilter = New System.Windows.Forms.Button
        Me.Label_A1 = New System.Windows.Forms.Label
        Me.CoefA1 = New System.Windows.Forms.TextBox
        Me.Label_A2 = New System.Windows.Forms.Label
        Me.Label_B0 = New System.Windows.Forms.Label
        Me.CoefA2 = New System.Windows.Forms.TextBox
        Me.Label_B2 = New System.Windows.Forms.Label
        Me.Label_B1 = New System.Windows.Forms.Label
        Me.CoefB2 = New System.Windows.Forms.TextBox
        Me.CoefB1 = New System.Windows.Forms.TextBox
        Me.CoefB0 = New System.Windows.Forms.TextBox
        Me.CoeffGroup = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ScaleBox = New System.Windows.Forms.TextBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuSave1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuLoad = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.OnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PlotOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RMCOptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RMCControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToneControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VolumeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MessageBoard = New System.Windows.Forms.TextBox
        Me.CMD_OK = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.HelpUpDown = New System.Windows.Forms.NumericUpDown
        Me.PlotButton = New System.Windows.Forms.Button
        Me.SelectPlot = New System.Windows.Forms.DomainUpDown
        Me.PlotGroup = New System.Windows.Forms.GroupBox
        Me.RMCcheck = New System.Windows.Forms.CheckBox
        Me.GraphGroup = New System.Windows.Forms.GroupBox
        Me.LUTindex = New System.Windows.Forms.NumericUpDown
        Me.LUTlabel = New System.Windows.Forms.Label
        Me.SubGain = New System.Windows.Forms.TextBox
        Me.MainGain = New System.Windows.Forms.TextBox
        Me.GraphComp = New System.Windows.Forms.Button
        Me.DSP_Group = New System.Windows.Forms.GroupBox
        Me.SendRMC = New System.Windows.Forms.Button
        Me.DSP_Reset = New System.Windows.Forms.Button
        Me.ParamGroup.SuspendLayout()
        CType(Me.Fnumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CoeffGroup.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.HelpUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlotGroup.SuspendLayout()
        Me.GraphGroup.SuspendLayout()
        CType(Me.LUTindex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DSP_Group.SuspendLayout()
        Me.SuspendLayout()
        '
        'ParamGroup
        '
        Me.ParamGroup.BackColor = System.Drawing.Color.Transparent
        Me.ParamGroup.Controls.Add(Me.Optimize)
        Me.ParamGroup.Controls.Add(Me.ScaleFilter)
        Me.ParamGroup.Controls.Add(Me.BoxFo)
        Me.ParamGroup.Controls.Add(Me.BoxQ)
        Me.ParamGroup.Controls.Add(Me.FilterNameLabel)
        Me.ParamGroup.Controls.Add(Me.FilterName)
        Me.ParamGroup.Controls.Add(Me.DisplaySpec)
        Me.ParamGroup.Controls.Add(Me.Store)
        Me.ParamGroup.Controls.Add(Me.FilterNumberLabel)
        Me.ParamGroup.Controls.Add(Me.Fnumber)
        Me.ParamGroup.Controls.Add(Me.Label_G)
        Me.ParamGroup.Controls.Add(Me.GainBox)
        Me.ParamGroup.Controls.Add(Me.Label_Q)
        Me.ParamGroup.Controls.Add(Me.Label_Boost)
        Me.ParamGroup.Controls.Add(Me.BoostBox)
        Me.ParamGroup.Controls.Add(Me.Label_Fo)
        Me.ParamGroup.Controls.Add(Me.FilterTypeLabel)
        Me.ParamGroup.Controls.Add(Me.CalcButton)
        Me.ParamGroup.Controls.Add(Me.Ftype)
        Me.ParamGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ParamGroup.Location = New System.Drawing.Point(4, 27)
        Me.ParamGroup.Name = "ParamGroup"
        Me.ParamGroup.Size = New System.Drawing.Size(150, 227)
        Me.ParamGroup.TabIndex = 5
        Me.ParamGroup.TabStop = False
        Me.ParamGroup.Text = "Filter Specification"
        '
        'Optimize
        '
        Me.Optimize.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Optimize.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Optimize.Location = New System.Drawing.Point(6, 154)
        Me.Optimize.Name = "Optimize"
        Me.Optimize.Size = New System.Drawing.Size(140, 23)
        Me.Optimize.TabIndex = 96
        Me.Optimize.Text = "Optimize RMC Filters"
        Me.Optimize.UseVisualStyleBackColor = False
        '
        'ScaleFilter
        '
        Me.ScaleFilter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ScaleFilter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ScaleFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaleFilter.Location = New System.Drawing.Point(77, 177)
        Me.ScaleFilter.Name = "ScaleFilter"
        Me.ScaleFilter.Size = New System.Drawing.Size(69, 23)
        Me.ScaleFilter.TabIndex = 95
        Me.ScaleFilter.Text = "Scale Filter"
        Me.ScaleFilter.UseVisualStyleBackColor = False
        '
        'BoxFo
        '
        Me.BoxFo.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.BoxFo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxFo.Location = New System.Drawing.Point(8, 33)
        Me.BoxFo.Name = "BoxFo"
        Me.BoxFo.Size = New System.Drawing.Size(56, 20)
        Me.BoxFo.TabIndex = 94
        Me.BoxFo.Text = "0"
        '
        'BoxQ
        '
        Me.BoxQ.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.BoxQ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoxQ.Location = New System.Drawing.Point(8, 53)
        Me.BoxQ.Name = "BoxQ"
        Me.BoxQ.Size = New System.Drawing.Size(56, 20)
        Me.BoxQ.TabIndex = 93
        Me.BoxQ.Text = "0"
        '
        'FilterNameLabel
        '
        Me.FilterNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilterNameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterNameLabel.Location = New System.Drawing.Point(78, 133)
        Me.FilterNameLabel.Name = "FilterNameLabel"
        Me.FilterNameLabel.Size = New System.Drawing.Size(66, 18)
        Me.FilterNameLabel.TabIndex = 91
        Me.FilterNameLabel.Text = "Filter Name"
        Me.FilterNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FilterName
        '
        Me.FilterName.BackColor = System.Drawing.Color.White
        Me.FilterName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterName.Location = New System.Drawing.Point(70, 113)
        Me.FilterName.Name = "FilterName"
        Me.FilterName.ReadOnly = True
        Me.FilterName.Size = New System.Drawing.Size(74, 20)
        Me.FilterName.TabIndex = 90
        Me.FilterName.Text = "0"
        '
        'DisplaySpec
        '
        Me.DisplaySpec.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DisplaySpec.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DisplaySpec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DisplaySpec.Location = New System.Drawing.Point(6, 177)
        Me.DisplaySpec.Name = "DisplaySpec"
        Me.DisplaySpec.Size = New System.Drawing.Size(69, 23)
        Me.DisplaySpec.TabIndex = 89
        Me.DisplaySpec.Text = "Filter Spec"
        Me.DisplaySpec.UseVisualStyleBackColor = False
        '
        'Store
        '
        Me.Store.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Store.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Store.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Store.Location = New System.Drawing.Point(77, 200)
        Me.Store.Name = "Store"
        Me.Store.Size = New System.Drawing.Size(69, 23)
        Me.Store.TabIndex = 88
        Me.Store.Text = "Store"
        Me.Store.UseVisualStyleBackColor = False
        '
        'FilterNumberLabel
        '
        Me.FilterNumberLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilterNumberLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterNumberLabel.Location = New System.Drawing.Point(8, 133)
        Me.FilterNumberLabel.Name = "FilterNumberLabel"
        Me.FilterNumberLabel.Size = New System.Drawing.Size(41, 18)
        Me.FilterNumberLabel.TabIndex = 87
        Me.FilterNumberLabel.Text = "Filter #"
        Me.FilterNumberLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Fnumber
        '
        Me.Fnumber.BackColor = System.Drawing.Color.White
        Me.Fnumber.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Fnumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fnumber.Location = New System.Drawing.Point(8, 113)
        Me.Fnumber.Maximum = New Decimal(New Integer() {22, 0, 0, 0})
        Me.Fnumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Fnumber.Name = "Fnumber"
        Me.Fnumber.ReadOnly = True
        Me.Fnumber.Size = New System.Drawing.Size(56, 20)
        Me.Fnumber.TabIndex = 86
        Me.Fnumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label_G
        '
        Me.Label_G.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_G.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_G.Location = New System.Drawing.Point(67, 92)
        Me.Label_G.Name = "Label_G"
        Me.Label_G.Size = New System.Drawing.Size(77, 23)
        Me.Label_G.TabIndex = 23
        Me.Label_G.Text = "[    ]"
        Me.Label_G.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GainBox
        '
        Me.GainBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.GainBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GainBox.Location = New System.Drawing.Point(8, 93)
        Me.GainBox.Name = "GainBox"
        Me.GainBox.Size = New System.Drawing.Size(56, 20)
        Me.GainBox.TabIndex = 22
        Me.GainBox.Text = "0"
        '
        'Label_Q
        '
        Me.Label_Q.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Q.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Q.Location = New System.Drawing.Point(67, 52)
        Me.Label_Q.Name = "Label_Q"
        Me.Label_Q.Size = New System.Drawing.Size(77, 23)
        Me.Label_Q.TabIndex = 7
        Me.Label_Q.Text = "Q"
        Me.Label_Q.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_Boost
        '
        Me.Label_Boost.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Boost.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Boost.Location = New System.Drawing.Point(67, 72)
        Me.Label_Boost.Name = "Label_Boost"
        Me.Label_Boost.Size = New System.Drawing.Size(77, 23)
        Me.Label_Boost.TabIndex = 14
        Me.Label_Boost.Text = "[    ]"
        Me.Label_Boost.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BoostBox
        '
        Me.BoostBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.BoostBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BoostBox.Location = New System.Drawing.Point(8, 73)
        Me.BoostBox.Name = "BoostBox"
        Me.BoostBox.Size = New System.Drawing.Size(56, 20)
        Me.BoostBox.TabIndex = 13
        Me.BoostBox.Text = "0"
        '
        'Label_Fo
        '
        Me.Label_Fo.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Fo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Fo.Location = New System.Drawing.Point(67, 32)
        Me.Label_Fo.Name = "Label_Fo"
        Me.Label_Fo.Size = New System.Drawing.Size(77, 23)
        Me.Label_Fo.TabIndex = 6
        Me.Label_Fo.Text = "Fo Hz"
        Me.Label_Fo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FilterTypeLabel
        '
        Me.FilterTypeLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.FilterTypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FilterTypeLabel.Location = New System.Drawing.Point(91, 15)
        Me.FilterTypeLabel.Name = "FilterTypeLabel"
        Me.FilterTypeLabel.Size = New System.Drawing.Size(53, 17)
        Me.FilterTypeLabel.TabIndex = 5
        Me.FilterTypeLabel.Text = "Filter type"
        Me.FilterTypeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CalcButton
        '
        Me.CalcButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CalcButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CalcButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CalcButton.Location = New System.Drawing.Point(6, 200)
        Me.CalcButton.Name = "CalcButton"
        Me.CalcButton.Size = New System.Drawing.Size(69, 23)
        Me.CalcButton.TabIndex = 4
        Me.CalcButton.Text = "Calculate"
        Me.CalcButton.UseVisualStyleBackColor = False
        '
        'Ftype
        '
        Me.Ftype.BackColor = System.Drawing.Color.White
        Me.Ftype.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Ftype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ftype.Items.Add("Flat")
        Me.Ftype.Items.Add("Low Pass")
        Me.Ftype.Items.Add("High Pass")
        Me.Ftype.Items.Add("Peaking")
        Me.Ftype.Items.Add("Resonator")
        Me.Ftype.Items.Add("All pass")
        Me.Ftype.Items.Add("Shelving")
        Me.Ftype.Items.Add("Coefficients")
        Me.Ftype.Location = New System.Drawing.Point(8, 13)
        Me.Ftype.Name = "Ftype"
        Me.Ftype.ReadOnly = True
        Me.Ftype.Size = New System.Drawing.Size(79, 20)
        Me.Ftype.TabIndex = 1
        Me.Ftype.Text = "Type"
        '
        'SendAll
        '
        Me.SendAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SendAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SendAll.Enabled = False
        Me.SendAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendAll.Location = New System.Drawing.Point(75, 19)
        Me.SendAll.Name = "SendAll"
        Me.SendAll.Size = New System.Drawing.Size(69, 23)
        Me.SendAll.TabIndex = 97
        Me.SendAll.Text = "Send All"
        Me.SendAll.UseVisualStyleBackColor = False
        '
        'SendFilter
        '
        Me.SendFilter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SendFilter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SendFilter.Enabled = False
        Me.SendFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendFilter.Location = New System.Drawing.Point(6, 19)
        Me.SendFilter.Name = "SendFilter"
        Me.SendFilter.Size = New System.Drawing.Size(69, 23)
        Me.SendFilter.TabIndex = 96
        Me.SendFilter.Text = "Send Filter"
        Me.SendFilter.UseVisualStyleBackColor = False
        '
        'Label_A1
        '
        Me.Label_A1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_A1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_A1.Location = New System.Drawing.Point(94, 79)
        Me.Label_A1.Name = "Label_A1"
        Me.Label_A1.Size = New System.Drawing.Size(24, 17)
        Me.Label_A1.TabIndex = 79
        Me.Label_A1.Text = "A1"
        Me.Label_A1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CoefA1
        '
        Me.CoefA1.BackColor = System.Drawing.Color.LightYellow
        Me.CoefA1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoefA1.Location = New System.Drawing.Point(4, 78)
        Me.CoefA1.Name = "CoefA1"
        Me.CoefA1.ReadOnly = True
        Me.CoefA1.Size = New System.Drawing.Size(88, 20)
        Me.CoefA1.TabIndex = 74
        Me.CoefA1.Text = "0"
        '
        'Label_A2
        '
        Me.Label_A2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_A2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_A2.Location = New System.Drawing.Point(94, 99)
        Me.Label_A2.Name = "Label_A2"
        Me.Label_A2.Size = New System.Drawing.Size(24, 17)
        Me.Label_A2.TabIndex = 80
        Me.Label_A2.Text = "A2"
        Me.Label_A2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_B0
        '
        Me.Label_B0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_B0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_B0.Location = New System.Drawing.Point(94, 19)
        Me.Label_B0.Name = "Label_B0"
        Me.Label_B0.Size = New System.Drawing.Size(24, 17)
        Me.Label_B0.TabIndex = 81
        Me.Label_B0.Text = "B0"
        Me.Label_B0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CoefA2
        '
        Me.CoefA2.BackColor = System.Drawing.Color.LightYellow
        Me.CoefA2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoefA2.Location = New System.Drawing.Point(4, 98)
        Me.CoefA2.Name = "CoefA2"
        Me.CoefA2.ReadOnly = True
        Me.CoefA2.Size = New System.Drawing.Size(88, 20)
        Me.CoefA2.TabIndex = 75
        Me.CoefA2.Text = "0"
        '
        'Label_B2
        '
        Me.Label_B2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_B2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_B2.Location = New System.Drawing.Point(94, 57)
        Me.Label_B2.Name = "Label_B2"
        Me.Label_B2.Size = New System.Drawing.Size(24, 20)
        Me.Label_B2.TabIndex = 83
        Me.Label_B2.Text = "B2"
        Me.Label_B2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_B1
        '
        Me.Label_B1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_B1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_B1.Location = New System.Drawing.Point(94, 39)
        Me.Label_B1.Name = "Label_B1"
        Me.Label_B1.Size = New System.Drawing.Size(24, 17)
        Me.Label_B1.TabIndex = 82
        Me.Label_B1.Text = "B1"
        Me.Label_B1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CoefB2
        '
        Me.CoefB2.BackColor = System.Drawing.Color.LightYellow
        Me.CoefB2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoefB2.Location = New System.Drawing.Point(4, 58)
        Me.CoefB2.Name = "CoefB2"
        Me.CoefB2.ReadOnly = True
        Me.CoefB2.Size = New System.Drawing.Size(88, 20)
        Me.CoefB2.TabIndex = 78
        Me.CoefB2.Text = "0"
        '
        'CoefB1
        '
        Me.CoefB1.BackColor = System.Drawing.Color.LightYellow
        Me.CoefB1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoefB1.Location = New System.Drawing.Point(4, 38)
        Me.CoefB1.Name = "CoefB1"
        Me.CoefB1.ReadOnly = True
        Me.CoefB1.Size = New System.Drawing.Size(88, 20)
        Me.CoefB1.TabIndex = 77
        Me.CoefB1.Text = "0"
        '
        'CoefB0
        '
        Me.CoefB0.BackColor = System.Drawing.Color.LightYellow
        Me.CoefB0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CoefB0.Location = New System.Drawing.Point(4, 18)
        Me.CoefB0.Name = "CoefB0"
        Me.CoefB0.ReadOnly = True
        Me.CoefB0.Size = New System.Drawing.Size(88, 20)
        Me.CoefB0.TabIndex = 76
        Me.CoefB0.Text = "1"
        '
        'CoeffGroup
        '
        Me.CoeffGroup.Controls.Add(Me.Label1)
        Me.CoeffGroup.Controls.Add(Me.ScaleBox)
        Me.CoeffGroup.Controls.Add(Me.CoefB0)
        Me.CoeffGroup.Controls.Add(Me.Label_B0)
        Me.CoeffGroup.Controls.Add(Me.CoefA2)
        Me.CoeffGroup.Controls.Add(Me.CoefA1)
        Me.CoeffGroup.Controls.Add(Me.Label_B2)
        Me.CoeffGroup.Controls.Add(Me.Label_A1)
        Me.CoeffGroup.Controls.Add(Me.Label_A2)
        Me.CoeffGroup.Controls.Add(Me.Label_B1)
        Me.CoeffGroup.Controls.Add(Me.CoefB1)
        Me.CoeffGroup.Controls.Add(Me.CoefB2)
        Me.CoeffGroup.Location = New System.Drawing.Point(160, 27)
        Me.CoeffGroup.Name = "CoeffGroup"
        Me.CoeffGroup.Size = New System.Drawing.Size(128, 151)
        Me.CoeffGroup.TabIndex = 85
        Me.CoeffGroup.TabStop = False
        Me.CoeffGroup.Text = "Coefficients"
        '
        'Label1
        '
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(47, 125)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 19)
        Me.Label1.TabIndex = 85
        Me.Label1.Text = "B Scalling"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ScaleBox
        '
        Me.ScaleBox.BackColor = System.Drawing.Color.White
        Me.ScaleBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaleBox.Location = New System.Drawing.Point(4, 124)
        Me.ScaleBox.Name = "ScaleBox"
        Me.ScaleBox.ReadOnly = True
        Me.ScaleBox.Size = New System.Drawing.Size(37, 20)
        Me.ScaleBox.TabIndex = 84
        Me.ScaleBox.Text = "1.0"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.MenuHelp, Me.OptionsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(290, 24)
        Me.MenuStrip1.TabIndex = 87
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuSave1, Me.MenuLoad, Me.LoadConfigurationToolStripMenuItem, Me.EditParametersToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.FileToolStripMenuItem.Text = "[ File ]"
        '
        'MenuSave1
        '
        Me.MenuSave1.Name = "MenuSave1"
        Me.MenuSave1.Size = New System.Drawing.Size(176, 22)
        Me.MenuSave1.Text = "Save Parameters"
        '
        'MenuLoad
        '
        Me.MenuLoad.Name = "MenuLoad"
        Me.MenuLoad.Size = New System.Drawing.Size(176, 22)
        Me.MenuLoad.Text = "Load Parameters"
        '
        'LoadConfigurationToolStripMenuItem
        '
        Me.LoadConfigurationToolStripMenuItem.Name = "LoadConfigurationToolStripMenuItem"
        Me.LoadConfigurationToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.LoadConfigurationToolStripMenuItem.Text = "Load Configuration"
        '
        'EditParametersToolStripMenuItem
        '
        Me.EditParametersToolStripMenuItem.Name = "EditParametersToolStripMenuItem"
        Me.EditParametersToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.EditParametersToolStripMenuItem.Text = "Edit Parameters"
        '
        'MenuHelp
        '
        Me.MenuHelp.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.MenuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OnToolStripMenuItem, Me.OffToolStripMenuItem})
        Me.MenuHelp.Name = "MenuHelp"
        Me.MenuHelp.Size = New System.Drawing.Size(54, 20)
        Me.MenuHelp.Text = "[ Help ]"
        '
        'OnToolStripMenuItem
        '
        Me.OnToolStripMenuItem.Name = "OnToolStripMenuItem"
        Me.OnToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.OnToolStripMenuItem.Text = "On"
        '
        'OffToolStripMenuItem
        '
        Me.OffToolStripMenuItem.Name = "OffToolStripMenuItem"
        Me.OffToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.OffToolStripMenuItem.Text = "Off"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlotOptionsToolStripMenuItem, Me.RMCOptionsToolStripMenuItem, Me.RMCControlToolStripMenuItem, Me.ToneControlToolStripMenuItem, Me.VolumeToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(64, 20)
        Me.OptionsToolStripMenuItem.Text = "[ Panels ]"
        '
        'PlotOptionsToolStripMenuItem
        '
        Me.PlotOptionsToolStripMenuItem.Name = "PlotOptionsToolStripMenuItem"
        Me.PlotOptionsToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.PlotOptionsToolStripMenuItem.Text = "Plot Options"
        '
        'RMCOptionsToolStripMenuItem
        '
        Me.RMCOptionsToolStripMenuItem.Name = "RMCOptionsToolStripMenuItem"
        Me.RMCOptionsToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.RMCOptionsToolStripMenuItem.Text = "RMC Parameters"
        '
        'RMCControlToolStripMenuItem
        '
        Me.RMCControlToolStripMenuItem.Name = "RMCControlToolStripMenuItem"
        Me.RMCControlToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.RMCControlToolStripMenuItem.Text = "RMC Control"
        '
        'ToneControlToolStripMenuItem
        '
        Me.ToneControlToolStripMenuItem.Name = "ToneControlToolStripMenuItem"
        Me.ToneControlToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.ToneControlToolStripMenuItem.Text = "Equalizer Panel"
        '
        'VolumeToolStripMenuItem
        '
        Me.VolumeToolStripMenuItem.Name = "VolumeToolStripMenuItem"
        Me.VolumeToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.VolumeToolStripMenuItem.Text = "Volume Panel"
        '
        'MessageBoard
        '
        Me.MessageBoard.BackColor = System.Drawing.Color.White
        Me.MessageBoard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessageBoard.Location = New System.Drawing.Point(4, 339)
        Me.MessageBoard.Name = "MessageBoard"
        Me.MessageBoard.Size = New System.Drawing.Size(248, 20)
        Me.MessageBoard.TabIndex = 88
        '
        'CMD_OK
        '
        Me.CMD_OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CMD_OK.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CMD_OK.Location = New System.Drawing.Point(254, 339)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(33, 20)
        Me.CMD_OK.TabIndex = 7
        Me.CMD_OK.Text = "OK"
        Me.CMD_OK.UseVisualStyleBackColor = False
        '
        'HelpUpDown
        '
        Me.HelpUpDown.BackColor = System.Drawing.Color.White
        Me.HelpUpDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.HelpUpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpUpDown.Location = New System.Drawing.Point(258, 339)
        Me.HelpUpDown.Maximum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.HelpUpDown.Name = "HelpUpDown"
        Me.HelpUpDown.ReadOnly = True
        Me.HelpUpDown.Size = New System.Drawing.Size(17, 20)
        Me.HelpUpDown.TabIndex = 91
        Me.HelpUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'PlotButton
        '
        Me.PlotButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PlotButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PlotButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlotButton.Location = New System.Drawing.Point(6, 19)
        Me.PlotButton.Name = "PlotButton"
        Me.PlotButton.Size = New System.Drawing.Size(47, 23)
        Me.PlotButton.TabIndex = 92
        Me.PlotButton.Text = "Plot"
        Me.PlotButton.UseVisualStyleBackColor = False
        '
        'SelectPlot
        '
        Me.SelectPlot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SelectPlot.Items.Add("Coefficients")
        Me.SelectPlot.Items.Add("Left EQ")
        Me.SelectPlot.Items.Add("Right EQ")
        Me.SelectPlot.Items.Add("Left Xover")
        Me.SelectPlot.Items.Add("Right Xover")
        Me.SelectPlot.Items.Add("Sub Xover")
        Me.SelectPlot.Items.Add("Left Path")
        Me.SelectPlot.Items.Add("Right Path")
        Me.SelectPlot.Items.Add("Sub Path")
        Me.SelectPlot.Items.Add("Left RMC")
        Me.SelectPlot.Items.Add("Right RMC")
        Me.SelectPlot.Location = New System.Drawing.Point(6, 48)
        Me.SelectPlot.Name = "SelectPlot"
        Me.SelectPlot.Size = New System.Drawing.Size(117, 20)
        Me.SelectPlot.TabIndex = 93
        Me.SelectPlot.Text = "Select Path"
        '
        'PlotGroup
        '
        Me.PlotGroup.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.PlotGroup.Controls.Add(Me.RMCcheck)
        Me.PlotGroup.Controls.Add(Me.PlotButton)
        Me.PlotGroup.Controls.Add(Me.SelectPlot)
        Me.PlotGroup.Location = New System.Drawing.Point(159, 259)
        Me.PlotGroup.Name = "PlotGroup"
        Me.PlotGroup.Size = New System.Drawing.Size(128, 74)
        Me.PlotGroup.TabIndex = 94
        Me.PlotGroup.TabStop = False
        Me.PlotGroup.Text = "Freq Response"
        '
        'RMCcheck
        '
        Me.RMCcheck.AutoSize = True
        Me.RMCcheck.Location = New System.Drawing.Point(58, 22)
        Me.RMCcheck.Name = "RMCcheck"
        Me.RMCcheck.Size = New System.Drawing.Size(64, 17)
        Me.RMCcheck.TabIndex = 94
        Me.RMCcheck.Text = "External"
        Me.RMCcheck.UseVisualStyleBackColor = True
        '
        'GraphGroup
        '
        Me.GraphGroup.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.GraphGroup.Controls.Add(Me.LUTindex)
        Me.GraphGroup.Controls.Add(Me.LUTlabel)
        Me.GraphGroup.Controls.Add(Me.SubGain)
        Me.GraphGroup.Controls.Add(Me.MainGain)
        Me.GraphGroup.Controls.Add(Me.GraphComp)
        Me.GraphGroup.Location = New System.Drawing.Point(160, 181)
        Me.GraphGroup.Name = "GraphGroup"
        Me.GraphGroup.Size = New System.Drawing.Size(128, 73)
        Me.GraphGroup.TabIndex = 95
        Me.GraphGroup.TabStop = False
        Me.GraphGroup.Text = "Compressors"
        '
        'LUTindex
        '
        Me.LUTindex.BackColor = System.Drawing.Color.White
        Me.LUTindex.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LUTindex.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LUTindex.Location = New System.Drawing.Point(5, 49)
        Me.LUTindex.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.LUTindex.Name = "LUTindex"
        Me.LUTindex.ReadOnly = True
        Me.LUTindex.Size = New System.Drawing.Size(45, 20)
        Me.LUTindex.TabIndex = 95
        '
        'LUTlabel
        '
        Me.LUTlabel.AutoSize = True
        Me.LUTlabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LUTlabel.Location = New System.Drawing.Point(52, 48)
        Me.LUTlabel.Name = "LUTlabel"
        Me.LUTlabel.Size = New System.Drawing.Size(67, 13)
        Me.LUTlabel.TabIndex = 97
        Me.LUTlabel.Text = "Main db Sub"
        '
        'SubGain
        '
        Me.SubGain.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.SubGain.BackColor = System.Drawing.Color.White
        Me.SubGain.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.SubGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubGain.Location = New System.Drawing.Point(88, 25)
        Me.SubGain.Name = "SubGain"
        Me.SubGain.Size = New System.Drawing.Size(34, 20)
        Me.SubGain.TabIndex = 96
        Me.SubGain.Text = "0"
        '
        'MainGain
        '
        Me.MainGain.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.MainGain.BackColor = System.Drawing.Color.White
        Me.MainGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainGain.Location = New System.Drawing.Point(51, 25)
        Me.MainGain.Name = "MainGain"
        Me.MainGain.Size = New System.Drawing.Size(35, 20)
        Me.MainGain.TabIndex = 95
        Me.MainGain.Text = "0"
        '
        'GraphComp
        '
        Me.GraphComp.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GraphComp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.GraphComp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GraphComp.Location = New System.Drawing.Point(4, 24)
        Me.GraphComp.Name = "GraphComp"
        Me.GraphComp.Size = New System.Drawing.Size(45, 22)
        Me.GraphComp.TabIndex = 93
        Me.GraphComp.Text = "Graph"
        Me.GraphComp.UseVisualStyleBackColor = False
        '
        'DSP_Group
        '
        Me.DSP_Group.Controls.Add(Me.SendRMC)
        Me.DSP_Group.Controls.Add(Me.DSP_Reset)
        Me.DSP_Group.Controls.Add(Me.SendAll)
        Me.DSP_Group.Controls.Add(Me.SendFilter)
        Me.DSP_Group.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DSP_Group.Location = New System.Drawing.Point(4, 259)
        Me.DSP_Group.Name = "DSP_Group"
        Me.DSP_Group.Size = New System.Drawing.Size(150, 74)
        Me.DSP_Group.TabIndex = 107
        Me.DSP_Group.TabStop = False
        Me.DSP_Group.Text = "DSP Connect via LPT"
        '
        'SendRMC
        '
        Me.SendRMC.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SendRMC.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SendRMC.Enabled = False
        Me.SendRMC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendRMC.Location = New System.Drawing.Point(75, 45)
        Me.SendRMC.Name = "SendRMC"
        Me.SendRMC.Size = New System.Drawing.Size(69, 23)
        Me.SendRMC.TabIndex = 99
        Me.SendRMC.Text = "Send RMC"
        Me.SendRMC.UseVisualStyleBackColor = False
        '
        'DSP_Reset
        '
        Me.DSP_Reset.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DSP_Reset.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DSP_Reset.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DSP_Reset.Location = New System.Drawing.Point(6, 45)
        Me.DSP_Reset.Name = "DSP_Reset"
        Me.DSP_Reset.Size = New System.Drawing.Size(69, 23)
        Me.DSP_Reset.TabIndex = 98
        Me.DSP_Reset.Text = "DSP Reset"
        Me.DSP_Reset.UseVisualStyleBackColor = False
        '
        'FilterDesign_c
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(290, 362)
        Me.Controls.Add(Me.DSP_Group)
        Me.Controls.Add(Me.GraphGroup)
        Me.Controls.Add(Me.PlotGroup)
        Me.Controls.Add(Me.CMD_OK)
        Me.Controls.Add(Me.MessageBoard)
        Me.Controls.Add(Me.CoeffGroup)
        Me.Controls.Add(Me.ParamGroup)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.HelpUpDown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "FilterDesign_c"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Filter Design"
        Me.ParamGroup.ResumeLayout(False)
        Me.ParamGroup.PerformLayout()
        CType(Me.Fnumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CoeffGroup.ResumeLayout(False)
        Me.CoeffGroup.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.HelpUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlotGroup.ResumeLayout(False)
        Me.PlotGroup.PerformLayout()
        Me.GraphGroup.ResumeLayout(False)
        Me.GraphGroup.PerformLayout()
        CType(Me.LUTindex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DSP_Group.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
