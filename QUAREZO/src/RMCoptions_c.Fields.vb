' The designer-generated half of a Windows Forms options dialog. It declares every control on the
' form as a field and releases the form's component container when the form is disposed. The
' controls are plain text boxes, check boxes, buttons, labels, group boxes, two radio buttons and
' one DomainUpDown, and all of them are exposed with Friend access. Each control field is declared
' WithEvents, so any handler tied to it with a Handles clause is wired when the field is assigned.
' A single private Boolean flag is the only non-control state the class holds.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RMCoptions_c
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning Dispose was called
        ' explicitly rather than from the finalizer, where other managed objects may already be
        ' gone. The IsNot Nothing test covers the case where the container was never created,
        ' which would otherwise throw a NullReferenceException here.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on every path, whether or not disposing is True, so the form's window
        ' handle and its child controls are always released; leaving it out would leak them.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' All control fields are WithEvents, so assigning a new control instance to one moves any
    ''' Handles-bound event handlers from the old instance to the new one. Friend access lets other
    ''' code in the same assembly read or set these controls directly, for example a text box's Text
    ''' or a check box's Checked.
    ''' </summary>
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Text boxes hold their values as strings in Text, so any numeric use must parse them and deal
    ''' with empty or non-numeric input at that point.
    ''' </summary>
    Friend WithEvents MedianEnd As System.Windows.Forms.TextBox
    Friend WithEvents MedianStart As System.Windows.Forms.TextBox
    Friend WithEvents MaxRMCfreq As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Check boxes expose their state through Checked, which is False unless it is set otherwise or
    ''' changed by the user.
    ''' </summary>
    Friend WithEvents RMC_Sweep As System.Windows.Forms.CheckBox
    Friend WithEvents MA_Bins As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RMC_Max_Q As System.Windows.Forms.TextBox
    Friend WithEvents MaxFilters As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents QskewBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Group boxes act as parent containers. They matter for the radio buttons below, because radio
    ''' buttons are mutually exclusive only among siblings that share the same parent.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ThresholdBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Buttons raise Click. With WithEvents, a handler with a matching Handles clause runs on each
    ''' click.
    ''' </summary>
    Friend WithEvents Defaults As System.Windows.Forms.Button
    Friend WithEvents PlotOnOff As System.Windows.Forms.CheckBox
    Friend WithEvents MinRMCfreq As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents IgnoreFreq As System.Windows.Forms.TextBox
    Friend WithEvents IgnoreFreqH As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents StartSweep As System.Windows.Forms.TextBox
    Friend WithEvents EndSWeep As System.Windows.Forms.TextBox
    Friend WithEvents EnterValues As System.Windows.Forms.Button
    Friend WithEvents PoorLevel As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GoodLevel As System.Windows.Forms.TextBox
    Friend WithEvents Ambient As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents DisplayFFT As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ToneFreq As System.Windows.Forms.TextBox
    Friend WithEvents CreateFiles As System.Windows.Forms.Button
    Friend WithEvents FileRMCresults As System.Windows.Forms.CheckBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents NoiseFloor As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents SweepSamples As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents FlyDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents MaxFlyTime As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents CorrQ As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents CorrQValue As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents MeanLevel As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents PeakLevel As System.Windows.Forms.TextBox
    Friend WithEvents ClearMdisplay As System.Windows.Forms.Button
    Friend WithEvents UpdateMDisplay As System.Windows.Forms.Button
    Friend WithEvents CheckSignal As System.Windows.Forms.CheckBox
    Friend WithEvents AmbientCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DivRefFFT As System.Windows.Forms.CheckBox
    Friend WithEvents MambientLabel As System.Windows.Forms.Label
    Friend WithEvents Mambient As System.Windows.Forms.TextBox
    Friend WithEvents ZeroDC As System.Windows.Forms.CheckBox
    Friend WithEvents FFTdc As System.Windows.Forms.CheckBox
    Friend WithEvents CalibHigh As System.Windows.Forms.TextBox
    Friend WithEvents CalibLow As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents SubFreq As System.Windows.Forms.TextBox
    Friend WithEvents CheckSignalHigh As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSignalLow As System.Windows.Forms.CheckBox
    Friend WithEvents LevelLabel As System.Windows.Forms.Label
    Friend WithEvents MedianLevel As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents DeltaSlope As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Diff_A1 As System.Windows.Forms.TextBox
    Friend WithEvents DivLoopBackFFT As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' A DomainUpDown steps through the entries in its Items collection. The current choice is read
    ''' from Text or SelectedItem, and SelectedIndex is -1 when nothing is selected.
    ''' </summary>
    Friend WithEvents RMCmethod As System.Windows.Forms.DomainUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents WinSizeLabel As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents SysDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents MeasDelay As System.Windows.Forms.TextBox
    Friend WithEvents TestSound As System.Windows.Forms.CheckBox
    Friend WithEvents UseLastMedian As System.Windows.Forms.CheckBox
    Friend WithEvents UseBalance As System.Windows.Forms.CheckBox
    Friend WithEvents LoadDSP As System.Windows.Forms.CheckBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents FFTScale As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents SetAudioLevel As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These two RadioButton fields are the form's only radio buttons. When they sit in the same
    ''' container, checking one automatically unchecks the other, so at most one of them is Checked
    ''' at a time.
    ''' </summary>
    Friend WithEvents RightFilters As System.Windows.Forms.RadioButton
    Friend WithEvents LeftFilters As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' These ten check boxes form two sets of five, and each set follows its own numbering pattern.
    ''' Each box is independent, so any combination can be checked at once.
    ''' </summary>
    Friend WithEvents CheckLEQ5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLEQ4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLEQ3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLEQ1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckREQ5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckREQ4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckREQ3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckREQ2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckREQ1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLEQ2 As System.Windows.Forms.CheckBox
    Friend WithEvents FilterOptimizer As System.Windows.Forms.CheckBox
    Friend WithEvents BetaLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Like the other text boxes, this one holds raw text. Any values stored together in its Text
    ''' have to be split and parsed by the code that reads it.
    ''' </summary>
    Friend WithEvents F1_F2 As System.Windows.Forms.TextBox
    Friend WithEvents B1_B2 As System.Windows.Forms.TextBox
    Friend WithEvents FixBeta As System.Windows.Forms.CheckBox
    Friend WithEvents LoopHigh As System.Windows.Forms.TextBox
    Friend WithEvents LoopLow As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents PID_Values As System.Windows.Forms.TextBox
    Friend WithEvents PID_Label As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents LinearityBox As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Private, so only code inside this class can read or change it. Like any Boolean field it
    ''' starts as False until something assigns it.
    ''' </summary>
    Private EnableEvents As Boolean

End Class
