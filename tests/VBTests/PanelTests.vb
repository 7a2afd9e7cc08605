Imports QUAREZO

''' <summary>
''' The filter-design panel as its user works it: the menus that open the other panels and the
''' DSP output buttons, which reach the board through the parallel port.
''' </summary>
Public Class PanelTests

    ''' <summary>
    ''' Each menu item is clicked in turn, and the panel it opens is checked for visibility and for
    ''' one field filled from the simulator's current parameters: plot start "20", RMC top frequency
    ''' "1000", sweep checked, left volume 1. The RMC options, RMC control and tone control panels
    ''' are reached through shared members of FilterDesign_c, and the volume panel through DSPSIM,
    ''' not through the Panel instance.
    ''' </summary>
    <Fact>
    Public Sub MenusOpenThePanelsFilledFromTheParameters()
        Dim DSP As DSPSIM = NewSim()
        ' The panel is displayed first and only then read from the shared DSPSIM.DSPform field.
        ' The same pattern opens every test in this class that uses the panel.
        DSP.DisplayFilterDesignPanel(True)
        Dim Panel As FilterDesign_c = DSPSIM.DSPform
        Try
            Panel.PlotOptionsToolStripMenuItem.PerformClick()
            Assert.True(Panel.PlotOptionsPanel.Visible)
            Assert.Equal("20", Panel.PlotOptionsPanel.PlotF1.Text)
            Panel.RMCOptionsToolStripMenuItem.PerformClick()
            Assert.True(FilterDesign_c.RMCoptions.Visible)
            Assert.Equal("1000", FilterDesign_c.RMCoptions.MaxRMCfreq.Text)
            Assert.True(FilterDesign_c.RMCoptions.RMC_Sweep.Checked)
            Panel.RMCControlToolStripMenuItem.PerformClick()
            Assert.True(FilterDesign_c.MyRMC.Visible)
            Panel.ToneControlToolStripMenuItem.PerformClick()
            Assert.True(FilterDesign_c.MyTC.Visible)
            Panel.VolumeToolStripMenuItem.PerformClick()
            Assert.True(DSPSIM.MyVolume.Visible)
            Assert.Equal(1D, DSPSIM.MyVolume.LeftVolume.Value)
            Panel.PlotButton.PerformClick()
            Assert.True(Panel.MyPlot.Visible)
        Finally
            ' Running this in Finally passes False even when an assertion above fails, so the
            ' shared form is taken down before the next test reads it.
            DSP.DisplayFilterDesignPanel(False)
        End Try
    End Sub

    <Fact>
    Public Sub CommandBoxReportsTheCorrelationPeak()
        Dim DSP As DSPSIM = NewSim()
        DSP.DisplayFilterDesignPanel(True)
        Dim Panel As FilterDesign_c = DSPSIM.DSPform
        Try
            ' The file has "%" header lines up to "% [DATA]", then one "time,value,0" row per
            ' sample. Time is I/8000 to match Fs=8000, so row 63 sits at 7.875 msec.
            Dim Lines As New List(Of String) From {"% Type=1", "% Fs=8000", "% Fbin=0", "% Flags=0", "% Scale=1", "% [DATA]"}
            ' The fixed seed 5 makes the 64 values in -0.5..0.5 the same on every run.
            Dim Random As New Random(5)
            For I As Integer = 0 To 63
                Lines.Add(I / 8000 & "," & (Random.NextDouble() - 0.5) & ",0")
            Next
            IO.File.WriteAllLines(Folder & "signal.txt", Lines)
            ' The same file fills both TARRAY and FARRAY, so CORRELATE works on the signal against
            ' itself; Command returns True when a load succeeds.
            Assert.True(DSP.Command("LOAD TARRAY " & Folder & "signal.txt"))
            Assert.True(DSP.Command("LOAD FARRAY " & Folder & "signal.txt"))
            ' Clearing the message string leaves only the correlation report in GetMessages.
            DSP.SetMessageString("")
            ' Typing into MessageBoard and clicking CMD_OK runs the text as a command, the same
            ' way DSP.Command does.
            Panel.MessageBoard.Text = "CORRELATE"
            Panel.CMD_OK.PerformClick()
            ' A signal with itself peaks at zero lag, index 63: 7.875 msec at 8000 Hz.
            Assert.Contains("Correlation Peak at:7.875msec", DSP.GetMessages())
        Finally
            DSP.DisplayFilterDesignPanel(False)
        End Try
    End Sub

    ''' <summary>
    ''' Each expected string holds four flags in the order Fo, Q, Boost, Gain. For example, type 1
    ''' (Low Pass) gives "1101": Boost is disabled, while the other three stay enabled.
    ''' </summary>
    <Fact>
    Public Sub FilterTypesEnableTheParametersTheirDesignReads()
        Dim DSP As DSPSIM = NewSim()
        DSP.DisplayFilterDesignPanel(True)
        Dim Panel As FilterDesign_c = DSPSIM.DSPform
        Try
            ' Fo, Q, Boost and Gain boxes for Flat, Low Pass, High Pass, Peaking, Resonator, All pass,
            ' Shelving and Coefficients.
            Dim Expected() As String = {"0001", "1101", "1101", "1111", "1101", "1101", "1111", "0000"}
            For Type As Integer = 0 To 7
                ' Only setting SelectedIndex changes the enabled boxes; the loop clicks nothing.
                Panel.Ftype.SelectedIndex = Type
                Assert.Equal(Expected(Type), String.Concat({Panel.BoxFo, Panel.BoxQ, Panel.BoostBox, Panel.GainBox}.Select(Function(Box) If(Box.Enabled, "1", "0"))))
            Next
        Finally
            DSP.DisplayFilterDesignPanel(False)
        End Try
    End Sub

    ''' <summary>
    ''' The options form is shown on its own, without the design panel, and is read from the shared
    ''' FilterDesign_c.RMCoptions.
    ''' </summary>
    <Fact>
    Public Sub RMCOptionsApplyTheirValuesAndFlags()
        Dim DSP As DSPSIM = NewSim()
        DSP.DisplayRMCparameters(True)
        Dim Options As RMCoptions_c = FilterDesign_c.RMCoptions
        Options.MaxRMCfreq.Text = "900"
        Options.RMC_Max_Q.Text = "200"
        ' Text boxes take effect only on EnterValues: 900 reaches RMChighHz, and the out-of-range
        ' Max Q of 200 is written back as "80".
        Options.EnterValues.PerformClick()
        Assert.Equal(900.0, DSP.Get_RMC_Parameters(Nothing).RMChighHz)
        ' Values out of range come back corrected.
        Assert.Equal("80", Options.RMC_Max_Q.Text)
        ' Check boxes apply at once, with no EnterValues click. Unchecking CheckSignalHigh sets
        ' Ignore_Overflow, the inverse of the box.
        Options.FixBeta.Checked = True
        Assert.True(DSP.GetRMCFlag(RMCflags.BetaFixVariable))
        Options.CheckSignalHigh.Checked = False
        Assert.True(DSP.GetRMCFlag(RMCflags.Ignore_Overflow))
        Options.RightFilters.Checked = True
        Assert.True(Options.GetCheckedFilter(15))
        Options.CheckLEQ2.Checked = False
        Assert.False(Options.GetCheckedFilter(2))
        ' Defaults rewrites the boxes, bringing the top frequency back from 900 to "1000".
        Options.Defaults.PerformClick()
        Assert.Equal("1000", Options.MaxRMCfreq.Text)
        DSP.DisplayRMCparameters(False)
    End Sub

    <Fact>
    Public Sub InitializesThePortAndSendsThroughIt()
        Dim DSP As DSPSIM = NewSim()
        DSP.DisplayFilterDesignPanel(True)
        Dim Panel As FilterDesign_c = DSPSIM.DSPform
        Try
            ' The send buttons stay disabled until DSP_Initialize opens the port.
            Assert.False(Panel.SendFilter.Enabled)
            DSP.DSP_Initialize(1)
            Assert.True(Panel.SendFilter.Enabled And Panel.SendAll.Enabled And Panel.SendRMC.Enabled)
            ' The port is simulated: a byte written through OutToPort reads back unchanged from
            ' InLPT_Data.
            DSP.OutToPort(&H5A)
            Assert.Equal(&H5A, Panel.InLPT_Data())
            ' Bit 4 (mask 16) carries the latch. Passing True drives it to 0 and passing False to
            ' 16.
            DSP.SPI_CLATCH(True)
            Assert.Equal(0, Panel.InLPT_Data() And 16)
            DSP.SPI_CLATCH(False)
            Assert.Equal(16, Panel.InLPT_Data() And 16)
            DSP.SPIsendByte(&HFF)
            ' After an SPI byte, the data lines read back as Panel.PortData, which therefore
            ' tracks the last value written.
            Assert.Equal(Panel.PortData, Panel.InLPT_Data())
            ' Filter 3 is stored as Spec(type 3, Fo 500, Q 2, Boost 6, Gain 0), then selected in
            ' Fnumber so that SendFilter sends it.
            DSP.CalculateAndStoreFilter(3, Spec(3, 500, 2, 6, 0))
            Panel.Fnumber.Value = 3
            Panel.SendFilter.PerformClick()
            Assert.Equal("Filter 3 sent to DSP", Panel.MessageBoard.Text)
            Assert.True(Panel.LPTportStatus)
            Assert.Equal(Panel.PortData, Panel.InLPT_Data())
            Panel.SendAll.PerformClick()
            Assert.Equal("All Filters, Gains and Volumes sent to DSP", Panel.MessageBoard.Text)
            Panel.SendRMC.PerformClick()
            Assert.Equal("RMC Filters sent to DSP", Panel.MessageBoard.Text)
            ' Filter 6 is stored with Boost 6, so the Boost of 0.0 after DSP_Reset shows that the
            ' reset cleared the stored spec while the port stayed open.
            DSP.CalculateAndStoreFilter(6, Spec(6, 100, 0.7, 6, 0))
            Panel.DSP_Reset.PerformClick()
            Assert.Equal("DSP device is reset", Panel.MessageBoard.Text)
            Assert.Equal(0.0, DSP.GetFilterSpec(6).Boost)
            Assert.True(Panel.LPTportStatus)
            ' Passing -1 releases the port, and LPTportStatus drops to False.
            DSP.DSP_Initialize(-1)
            Assert.False(Panel.LPTportStatus)
        Finally
            DSP.DisplayFilterDesignPanel(False)
        End Try
    End Sub

    <Fact>
    Public Sub StoreMovesToTheNextFilter()
        Dim DSP As DSPSIM = NewSim()
        DSP.DisplayFilterDesignPanel(True)
        Dim Panel As FilterDesign_c = DSPSIM.DSPform
        Try
            DSP.DSP_Initialize(1)
            ' Both flags are ORed and set in one call. IncrementEnabled1 makes Store advance
            ' Fnumber, and AutoSend needs the port that DSP_Initialize(1) opened.
            DSP.SetOptionFlag(FilterDesignFlags.IncrementEnabled1 Or FilterDesignFlags.AutoSend, True)
            Panel.Fnumber.Value = 4
            Panel.Ftype.SelectedIndex = 3
            ' Index 3 is Peaking, so all four boxes are enabled and read.
            Panel.BoxFo.Text = "700" : Panel.BoxQ.Text = "2" : Panel.BoostBox.Text = "4" : Panel.GainBox.Text = "0"
            Panel.CalcButton.PerformClick()
            Panel.Store.PerformClick()
            ' The spec lands under 4, the number before the increment, and the panel then shows 5
            ' with its name "Left EQ 5".
            Assert.Equal(700.0, DSP.GetFilterSpec(4).Fo)
            Assert.Equal(5D, Panel.Fnumber.Value)
            Assert.Equal("Left EQ 5", Panel.FilterName.Text)
        Finally
            DSP.DisplayFilterDesignPanel(False)
        End Try
    End Sub
End Class
