Imports QUAREZO

''' <summary>
''' Starts the simulator as a host does, working in a fresh folder of its own.
''' </summary>
Module TestHost
    Friend Folder As String

    Friend Function NewSim() As DSPSIM
        Dim DSP As New DSPSIM(48000, 8000)
        Folder = IO.Path.Combine(IO.Path.GetTempPath(), "quarezo-" & Guid.NewGuid().ToString("N")) & "/"
        DSP.SetRootDirectory(Folder)
        Return DSP
    End Function

    Friend Function Spec(ByVal Type As Integer, ByVal Fo As Double, ByVal Q As Double, ByVal Boost As Double, ByVal Gain As Double) As CM_IIR_1.Define.Filter_Spec
        Return New CM_IIR_1.Define.Filter_Spec With {.Type = Type, .Fo = Fo, .Q = Q, .Boost = Boost, .Gain = Gain}
    End Function

    ''' <summary>
    ''' A 3-row frequency array on a log grid.
    ''' </summary>
    Friend Function LogGrid(ByVal DSP As DSPSIM, ByVal Points As Integer) As Double(,)
        Dim Farray(2, Points - 1) As Double
        DSP.LoadLog10Freq(20, 20000, Farray)
        Return Farray
    End Function

    ''' <summary>
    ''' Magnitude in dB of a Cartesian response at column I.
    ''' </summary>
    Friend Function DB(ByVal Farray(,) As Double, ByVal I As Integer) As Double
        Return 20 * Math.Log10(Math.Sqrt(Farray(0, I) ^ 2 + Farray(1, I) ^ 2))
    End Function

    Friend Function Column(ByVal Farray(,) As Double, ByVal Hz As Double) As Integer
        For Column = 0 To Farray.GetLength(1) - 2
            If Farray(2, Column + 1) > Hz Then Exit For
        Next
    End Function

    Friend Function PlotPoints(ByVal Plot As AxiPlotLibrary.AxiPlotX, ByVal Channel As Integer) As List(Of Drawing.PointF)
        Return Plot.Channel(Channel).Points
    End Function
End Module
