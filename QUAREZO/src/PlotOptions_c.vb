''' <summary>
''' A settings form that shows the fields of the shared PlotOptions object in check boxes and text
''' boxes, and writes each edit straight back into PlotOptions. On load, IniOptions copies the
''' current values into the controls while the MyEnable guard is off. That way, the change events
''' raised by this filling do not write reformatted or half-loaded values back. After that, each
''' CheckedChanged or TextChanged handler converts its control's value and stores it at once. On
''' closing, the start and stop frequencies are put in ascending order.
''' </summary>
Public Class PlotOptions_c
    ''' <summary>
    ''' Gate checked by every change handler; it stays False until the first load has filled the
    ''' controls.
    ''' </summary>
    Dim MyEnable As Boolean = False
    Private Sub PlotOptions_c_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Get beginning and end frequency--------------------------------------------
        If PlotOptions.StartFreq > PlotOptions.StopFreq Then
            ' Swap so StartFreq is never above StopFreq, for example typed 500 and 100 end as
            ' StartFreq 100 and StopFreq 500.
            Dim OldStartFreq As Double
            OldStartFreq = PlotOptions.StartFreq
            PlotOptions.StartFreq = PlotOptions.StopFreq
            PlotOptions.StopFreq = OldStartFreq
        End If
    End Sub

    Private Sub PlotOptions_c_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        IniOptions()
        ' Turned on only after IniOptions, so filling the controls raises no writes.
        MyEnable = True
    End Sub

    Private Sub Yscale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yscale.CheckedChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.YaxisDB = Yscale.Checked
    End Sub
    ''' <summary>
    ''' Saves and restores MyEnable, so a refresh works both before the first load and afterwards
    ''' without the controls echoing values back.
    ''' </summary>
    Friend Sub IniOptions()
        Dim EnableSave As Boolean
        EnableSave = MyEnable
        MyEnable = False
        'Get Y axis Scale Options---------------------------------------------------
        Yscale.Checked = PlotOptions.YaxisDB
        Xscale.Checked = PlotOptions.XaxisLog
        'Get Normalization Bit-----------------------------------------------------
        PLotNorm.Checked = PlotOptions.Norm
        'Get Swap BIt--------------------------------------------------------------
        SwapOnOff.Checked = PlotOptions.Swap
        'Get Scaling Bit----------------------------------------------------------
        PlotWithScaling.Checked = PlotOptions.Scaling
        'Get Scale Options--------------------------------------------------------
        AutoScaleOn.Checked = PlotOptions.AutoScale
        YmaxBox.Text = PlotOptions.Ymax
        YminBox.Text = PlotOptions.Ymin
        ' Rounds to two decimals for display, so 12.345 shows as 12.35.
        MinPlotValue.Text = Format(PlotOptions.SpanDB, "##.##")
        'Get beginning and end frequency--------------------------------------------
        PlotF1.Text = Format(PlotOptions.StartFreq, "##.##")
        PlotF2.Text = Format(PlotOptions.StopFreq, "##.##")
        MyEnable = EnableSave
    End Sub

    Private Sub Xscale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Xscale.CheckedChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.XaxisLog = Xscale.Checked
    End Sub

    Private Sub PLotNorm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PLotNorm.CheckedChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.Norm = PLotNorm.Checked
    End Sub

    Private Sub MinPlotValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinPlotValue.TextChanged
        If MyEnable = False Then Exit Sub
        ' SpanDB is always stored as zero or negative: "20" and "-20" both give -20, and text Val
        ' cannot read gives 0.
        PlotOptions.SpanDB = -Math.Abs(Val(MinPlotValue.Text))
    End Sub

    Private Sub PlotF1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotF1.TextChanged
        If MyEnable = False Then Exit Sub
        ' Negative text is stored as a positive frequency; start and stop order is only corrected
        ' when the form closes.
        PlotOptions.StartFreq = Math.Abs(Val(PlotF1.Text))
    End Sub

    Private Sub PlotF2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotF2.TextChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.StopFreq = Math.Abs(Val(PlotF2.Text))
    End Sub

    Private Sub SetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetDefaults.Click
        Default_Plot_Options()
    End Sub

    Private Sub PlotWithScaling_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlotWithScaling.CheckedChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.Scaling = PlotWithScaling.Checked
    End Sub

    Private Sub AutoScaleOn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoScaleOn.CheckedChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.AutoScale = AutoScaleOn.Checked
    End Sub

    Private Sub YmaxBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YmaxBox.TextChanged
        If MyEnable = False Then Exit Sub
        ' Unlike the frequencies, the sign is kept here; only the leading number in the text is
        ' read.
        PlotOptions.Ymax = Val(YmaxBox.Text)
    End Sub

    Private Sub YminBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YminBox.TextChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.Ymin = Val(YminBox.Text)
    End Sub

    Private Sub SwapOnOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SwapOnOff.CheckedChanged
        If MyEnable = False Then Exit Sub
        PlotOptions.Swap = SwapOnOff.Checked
    End Sub
End Class
