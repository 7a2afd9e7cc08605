''' <summary>
''' Left, right and sub volumes (D_S_P.Volumes) and the balance gains in dB.
''' </summary>
Public Class Volume_c

    ''' <summary>
    ''' On load, entries 0, 1 and 2 of D_S_P.Volumes (left, right and sub) fill the three volume
    ''' boxes, and then the balance boxes are filled.
    ''' </summary>
    Private Sub Volume_c_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LeftVolume.Value = CDec(DSPSIM.DSPform.D_S_P.Volumes(0))
        RightVolume.Value = CDec(DSPSIM.DSPform.D_S_P.Volumes(1))
        SubVolume.Value = CDec(DSPSIM.DSPform.D_S_P.Volumes(2))
        UpdateBalanceDisplay()
    End Sub

    ''' <summary>
    ''' Shows the balance gains as RMCparameters holds them, formatted by MyFormat. It runs on load
    ''' and after each apply.
    ''' </summary>
    Friend Sub UpdateBalanceDisplay()
        BalanceLeft.Text = FilterDesign_c.MyFormat(RMCparameters.Balance_Left)
        BalanceRight.Text = FilterDesign_c.MyFormat(RMCparameters.Balance_Right)
        BalanceSub.Text = FilterDesign_c.MyFormat(RMCparameters.Balance_Sub)
    End Sub

    Private Sub ApplyVolumes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyVolumes.Click
        DSPSIM.DSPform.D_S_P.Volumes(0) = LeftVolume.Value
        DSPSIM.DSPform.D_S_P.Volumes(1) = RightVolume.Value
        DSPSIM.DSPform.D_S_P.Volumes(2) = SubVolume.Value
        ' Val gives 0 for text that does not start with a number. The boxes are refilled from the
        ' stored gains before the volumes are sent.
        FilterDesign_c.Wav.StoreBalanceGains(Val(BalanceLeft.Text), Val(BalanceRight.Text), Val(BalanceSub.Text))
        UpdateBalanceDisplay()
        DSPSIM.DSPform.Send_Volumes()
    End Sub
End Class
