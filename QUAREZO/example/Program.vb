''' <summary>
''' The host's part: make the simulator (DSP at 48 kHz, room measurement at 8 kHz), show its
''' filter-design panel and run the message loop until the panel is hidden or closed, with the
''' test signals at half scale. Arguments: a configuration file and one command line.
''' </summary>
Module Program
    Sub Main(ByVal Args() As String)
        Dim DSP As New QUAREZO.DSPSIM(48000, 8000)
        DSP.setSignalScalingLevel(0.5, 0.5)
        If Args.Length > 0 Then Console.WriteLine("Configuration loaded: " & DSP.LoadConfigurationFile(Args(0)))
        If Args.Length > 1 Then Console.WriteLine("Command executed: " & DSP.Command(Args(1)))
        Console.WriteLine(DSP.GetStatus())
        Dim Panel As Form = DSP.GetFilterObject()
        AddHandler Panel.VisibleChanged, Sub(sender, e) If Not Panel.Visible Then Application.ExitThread()
        DSP.DisplayFilterDesignPanel(True)
        Application.Run()
    End Sub
End Module
