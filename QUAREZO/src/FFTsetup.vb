''' <summary>
''' Loads the shared FFT settings in DSPSIM.RMCparameters into the form and writes them back on OK.
''' The beta box and its label are shown, and beta is saved, only while window index 3 is selected.
''' </summary>
Public Class FFTsetup

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DSPSIM.RMCparameters.FFTscale = Val(FFTscaling.Text)
        ' If no window is selected (index -1), the first one is used, because CUInt of a negative
        ' index would throw.
        If (SpectralWindowSelect.SelectedIndex < 0) Then SpectralWindowSelect.SelectedIndex = 0
        DSPSIM.RMCparameters.SpectralWindow = CUInt(SpectralWindowSelect.SelectedIndex)
        ' A negative entry is stored as its magnitude, so "-8" becomes 8.
        If (DSPSIM.RMCparameters.SpectralWindow = 3) Then DSPSIM.RMCparameters.SpectralBeta = Math.Abs(Val(WindowBeta.Text))
    End Sub

    Private Sub FFTsetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FFTscaling.Text = FilterDesign_c.MyFormat(DSPSIM.RMCparameters.FFTscale)
        WindowBeta.Text = FilterDesign_c.MyFormat(DSPSIM.RMCparameters.SpectralBeta)
        SpectralWindowSelect.SelectedIndex = DSPSIM.RMCparameters.SpectralWindow
        ' This call syncs the beta box with the loaded window even if setting the index raised no
        ' change event.
        SetBetaBox()
    End Sub

    Private Sub SpectralWindowSelect_SelectedItemChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpectralWindowSelect.SelectedItemChanged

        SetBetaBox()
    End Sub

    Private Sub SetBetaBox()
        If SpectralWindowSelect.SelectedIndex = 3 Then
            WindowBeta.Visible = True
            Label3.Visible = True
        Else
            WindowBeta.Visible = False
            Label3.Visible = False
        End If
    End Sub
End Class
