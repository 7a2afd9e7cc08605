Public Class Smoke
    <Fact>
    Public Sub Constructs()
        Dim DSP As New QUAREZO.DSPSIM(48000, 48000)
        Assert.Contains("Enabled", DSP.GetStatus())
        Dim Spec As New CM_IIR_1.Define.Filter_Spec With {.Type = 3, .Fo = 1000, .Q = 2, .Boost = 6}
        Dim C(4) As Double
        Assert.True(DSP.CalculateFilter(Spec, C))
        Assert.NotEqual(0.0, C(0))
    End Sub
End Class
