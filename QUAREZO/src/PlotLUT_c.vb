''' <summary>
''' Plots a 33-point compressor look-up table on the AxiPlotX2 chart, either as gain in dB or as
''' output level in dBFS, both against input level. The Load handler takes the main table and its
''' post gain, sets LUTenabled and draws. Every later handler redraws through GraphLUTs using the
''' shared LUT, PostGain and DisplayMode fields. The selector swaps between the main and sub tables
''' with their matching post gains, the button flips DisplayMode, and the checkbox folds PostGain
''' into the scale.
''' </summary>
Public Class PlotLUT_c
    Dim DisplayMode As Boolean = False
    Dim LUT() As Double
    ''' <summary>
    ''' Stays False until Load has assigned LUT, so handlers raised during start-up exit before
    ''' GraphLUTs could index an unset array.
    ''' </summary>
    Dim LUTenabled As Boolean = False
    Dim PostGain As Double
 
    '**************************************************************************************************
    'Graph output
    '************************************************************************************************** 

    Friend Sub GraphLUTs(ByVal Mode As Boolean)
        Dim xGain As Double
        Dim Index As Integer
        ' Points are 3 dB apart from -96 up to 0: Index 0 gives x = -3 * 32 = -96 and Index 32
        ' gives 0, so LUT needs at least 33 entries.
        Dim Steps As Integer = 32                            'Number of bins -1

        ' Clear
        AxiPlotX2.Channel(0).Clear()
        AxiPlotX2.Channel(0).Color = &HFF0000
 
        Dim FullScale As Double = 1                         'Scale to 0dBFS  
        ' PostGain is a linear factor multiplied into each table value before the dB conversion,
        ' and a product of zero makes Log10 return negative infinity.
        If AddPostGain.Checked Then FullScale = PostGain    'Scale to 0 dBFS and post gain

        If Mode = False Then
            AxiPlotX2.YAxis(0).Title = "Gain db"
            Me.Text = "Compressor LUT Gains"
            ' The button text names the view that the next click switches to.
            DisplayButton.Text = "Output Signal"
            For Index = 0 To Steps
                AxiPlotX2.Channel(0).AddXY(-3 * (Steps - Index) _
                    , 20 * Math.Log10(LUT(Index) * FullScale))
            Next
            AxiPlotX2.YAxis(0).Min = -40
            AxiPlotX2.YAxis(0).Span = 50
        Else
            AxiPlotX2.YAxis(0).Title = "Output Signal dbFS"
            Me.Text = "Compressor Output Signal"
            DisplayButton.Text = "LUT Gain"
            For Index = 0 To Steps
                ' Output level is input level plus gain in dB; for example, a table value of 0.5
                ' at x = -30 gives about -6.02 dB of gain and an output of about -36.02 dBFS.
                xGain = -3 * (Steps - Index)
                AxiPlotX2.Channel(0).AddXY(xGain _
                            , xGain + 20 * Math.Log10(LUT(Index) * FullScale))
            Next
            AxiPlotX2.YAxis(0).Min = -100
            AxiPlotX2.YAxis(0).Span = 120
        End If
    End Sub

    '**************************************************************************************************
    'Initialise
    '**************************************************************************************************

    Private Sub PlotLUT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DisplayButton.Text = "Output Signal"
        AxiPlotX2.YAxis(0).Title = "Gain db"
        ' Setting this raises SelectedItemChanged while LUTenabled is still False, so that handler
        ' returns and the main table is loaded on the next lines instead.
        LUTselect.SelectedIndex = 0
        LUT = DSPSIM.DSPform.D_S_P.MainLUT
        PostGain = DSPSIM.DSPform.D_S_P.Various(eVA.PostGain)
        LUTenabled = True
        GraphLUTs(DisplayMode)
    End Sub


    '**************************************************************************************************
    'Button changes from raw LUT gains to  
    '**************************************************************************************************

    'Draw gains from look up table
    Private Sub DisplayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayButton.Click
        If LUTenabled = False Then Exit Sub
        DisplayMode = Not DisplayMode
        GraphLUTs(DisplayMode)
    End Sub

    '**************************************************************************************************
    'Select main or Sub LUT, labelled  Main Comp or Sub Comp. The compression look up tables can slightly 
    'differe, e.g. due to incomplete implemantaation of Main compression when oversampling of FFT
    '**************************************************************************************************

    Private Sub LUTselect_SelectedItemChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LUTselect.SelectedItemChanged
        If LUTenabled = False Then Exit Sub
        ' Index 0 takes the main table with its post gain, and any other index takes the sub table
        ' with the mixer post gain.
        If LUTselect.SelectedIndex = 0 Then
            LUT = DSPSIM.DSPform.D_S_P.MainLUT
            PostGain = DSPSIM.DSPform.D_S_P.Various(eVA.PostGain)
        Else
            LUT = DSPSIM.DSPform.D_S_P.SubLUT
            PostGain = DSPSIM.DSPform.D_S_P.Various(eVA.PostGainMixer)
        End If

        GraphLUTs(DisplayMode)
    End Sub

    '**************************************************************************************************
    'Refresh graph
    '**************************************************************************************************

    Private Sub GraphRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphRefresh.Click
        ' Redraws from the LUT and PostGain already held here; it does not read them again from
        ' D_S_P.
        If LUTenabled = False Then Exit Sub
        GraphLUTs(DisplayMode)
    End Sub

    '**************************************************************************************************
    'Turn Full scale display on and off
    '**************************************************************************************************

    Private Sub AddPostGain_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPostGain.CheckedChanged
        ' A redraw is enough because GraphLUTs reads AddPostGain.Checked itself each time it runs.
        If LUTenabled = False Then Exit Sub
        GraphLUTs(DisplayMode)
    End Sub
End Class
