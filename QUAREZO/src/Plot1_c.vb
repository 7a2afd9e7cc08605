' Draws signal arrays on a plot form. PlotResponse picks a frequency or time path by array type.
' Each path copies and scales the samples, fills one or two plot channels, and passes the computed
' axis limits to SetPlotLimits. Both paths read the shared PlotOptions settings, and CheckMinMax
' widens a narrow Y range before the axes are set. PlotFrequencyArray also writes back to
' PlotOptions: it reorders the start and stop frequencies and stores the absolute dB span. The
' data cursor and axis mode follow two check boxes, whose handlers do nothing until the form's
' Load has applied their first state.
Imports CM_SIGNAL_MATHS_1
Public Class Plot1_c
    Friend GraphObject As AxiPlotLibrary.AxiPlotX
    Friend OpenRMCGraph As Boolean
    ''' <summary>
    ''' Axis unit labels that PlotResponse picks for the type being plotted and then uses to build
    ''' the window title.
    ''' </summary>
    Private XLabel As String = "", YLabel As String = ""
    ''' <summary>
    ''' Index returned by AddDataCursor; MyCursor is the cursor fetched at that index.
    ''' </summary>
    Private Cursor1 As Integer
    Private MyCursor As iPlotLibrary.iPlotDataCursorX = New iPlotLibrary.iPlotDataCursorXClass
    ''' <summary>
    ''' Stays False until Plot1_Load finishes, so check box events raised before then do nothing.
    ''' </summary>
    Private MyEnable As Boolean = False
    ''' <summary>
    ''' Axis limits held as a start and a span rather than a start and an end. Xtype and Ytype go
    ''' straight to the axes' ScaleType, with Xtype 1 when PlotOptions.XaxisLog is set and 0
    ''' otherwise.
    ''' </summary>
    Friend Structure PlotAxes_t
        Dim Xstart As Double
        Dim Xspan As Double
        Dim Ystart As Double
        Dim Yspan As Double
        Dim Xtype As Integer
        Dim Ytype As Integer
    End Structure
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        GraphObject = AxiPlotX1
        OpenRMCGraph = True
        ' The cursor starts enabled and visible, but Plot1_Load then resets both to match
        ' CheckBox1.
        Cursor1 = GraphObject.AddDataCursor()
        MyCursor = GraphObject.DataCursor(Cursor1)
        MyCursor.Enabled = True
        MyCursor.Visible = True
    End Sub
    ''' <summary>
    ''' Returns the number of points plotted, or 0 when the array has fewer than two samples or its
    ''' type has no plot path. With an empty Legend the window title is left as it was, except in
    ''' the fewer-than-two-samples case, which overwrites it with the array name.
    ''' </summary>
    Friend Function PlotResponse(ByRef Array1 As SignalArray_t, ByVal Trace As Integer, ByVal Legend As String) As Integer
        Dim Samples As Integer = 0
        If Array1.Samples < 2 Then
            GraphObject.Parent.Text = Array1.Name & ". There is no data to plot"
            Return 0
        End If
        Select Case Array1.Type
            Case ArrayType.FREQ, ArrayType.MAG, ArrayType.FFT, ArrayType.MAG_FFT, ArrayType.FREQ_DATA
                Samples = PlotFrequencyArray(Array1, Trace)
                ' With Swap the labels call the plotted row Phase; otherwise it is labelled dB
                ' only when dB is selected and the array lacks IGNORE_DB.
                If PlotOptions.Swap = False Then
                    If PlotOptions.YaxisDB And (Array1.Flags And ArrayFlags.IGNORE_DB) = 0 Then YLabel = "db" Else YLabel = "Linear"
                Else
                    YLabel = "Phase"
                End If
                XLabel = "Hz"
            Case ArrayType.TIME
                Samples = PlotTimeArray(Array1, Trace)
                XLabel = "msec"
                YLabel = " % "
            Case ArrayType.ANY
                Samples = PlotTimeArray(Array1, Trace)
                XLabel = "Sample"
                YLabel = "Linear"
            Case ArrayType.POLAR, ArrayType.MAG_MAG
                ' POLAR, MAG_MAG and unknown types return 0 without touching the channels or the
                ' title.
                Exit Function
            Case Else
                Exit Function
        End Select
        ' For a normalized array sampled at 48000 the title ends with "   Normalized
        ' Fs=48000Hz".
        If Legend.Length > 0 Then
            Dim Info As String
            If PlotOptions.Norm Then Info = "   Normalized" Else Info = ""
            Info = Info & "   Fs=" & Array1.Fs & "Hz"
            GraphObject.Parent.Text = Legend & "    Xaxis=" & XLabel & "    Yaxis=" & YLabel & Info
        End If
        Return Samples
    End Function
    ''' <summary>
    ''' Builds a two-row working copy of Signal, then scales, normalizes and converts it, draws row
    ''' 0 against frequency and returns the number of points drawn. The X range comes from
    ''' PlotOptions clipped to the data, and the Y range from the data between those frequencies.
    ''' </summary>
    Friend Function PlotFrequencyArray(ByRef Array1 As SignalArray_t, ByVal Trace As Integer) As Integer
        Dim P1 As Integer, P2 As Integer, ndx As Integer, db As Boolean, Xstart As Double
        Dim Xstop As Double, Plotlimits As PlotAxes_t
        Dim MinMax As Define.MinMax_t, Y1Data(,) As Double
        If Array1.Samples < 2 Then Return 0
        Dim YLevel As Double = Array1.Scale, Ysamples As Integer = Array1.Samples
        ' IGNORE_DB forces a linear axis even when dB is selected. The title label in
        ' PlotResponse uses the same test.
        db = (PlotOptions.YaxisDB And 64) <> 0 And (Array1.Flags And ArrayFlags.IGNORE_DB) = 0
        ' PLOT_SCALE also draws YLevel, derived from Array1.Scale, as a flat reference line and
        ' widens the Y range to include it.
        Dim ScaleToPlot As Boolean = CBool(Array1.Flags And ArrayFlags.PLOT_SCALE)
        ' A zero Scale is treated as 1 so the normalization divide below stays finite.
        If YLevel = 0 Then YLevel = 1
        If (Array1.Type = ArrayType.FFT Or Array1.Type = ArrayType.MAG_FFT) And (Array1.Flags And ArrayFlags.FULL_RANGE_FFT) Then
            ' FULL_RANGE_FFT on the FFT types plots only the first half of Signal. The Double quotient
            ' is rounded to even, so 1025 samples give 512.
            Ysamples = Ysamples / 2 : ReDim Y1Data(1, Ysamples - 1)
        Else
            ReDim Y1Data(1, Ysamples - 1)
        End If
        '------------------Copy amp array -------------------------------------------
        Dim Xdb As Double, ndx1 As Integer
        If Array1.Type = ArrayType.FREQ Or Array1.Type = ArrayType.MAG Then       ' RFR array
            For ndx = 0 To Ysamples - 1
                Y1Data(0, ndx) = Array1.Signal(0, ndx)
                Y1Data(1, ndx) = Array1.Signal(1, ndx)
            Next
        Else    ' copy magnatude of FFT arrays to x data array
            ' FFT magnitudes are scaled by 1 in dB mode and by 100 otherwise. ndx is still 0 here,
            ' so the first bin keeps that factor while every later bin, and YLevel, get twice it.
            ' In linear mode a bin-0 value of 0.01 becomes 1 and a bin-5 value of 0.01 becomes 2.
            If db Then Xdb = 1.0 Else Xdb = 100.0

            Y1Data(0, 0) = Array1.Signal(0, ndx) * Xdb
            Y1Data(1, 0) = Array1.Signal(1, ndx) * Xdb
            Xdb = Xdb * 2.0 : YLevel = YLevel * Xdb
            For ndx = 1 To Ysamples - 1
                Y1Data(0, ndx) = Array1.Signal(0, ndx) * Xdb
                Y1Data(1, ndx) = Array1.Signal(1, ndx) * Xdb
            Next
        End If
        '-----------------------------------------------------------------------------
        If PlotOptions.Norm = True AndAlso (YLevel > 0) Then      ' Normalise to 1
            ' After this the data is relative to the reference, and the reference itself becomes
            ' exactly 1.
            FilterDesign_c.SIG.MultArrayByK(Y1Data, 1.0 / YLevel) : YLevel = 1.0
        End If
        If Array1.Type = ArrayType.FREQ Or Array1.Type = ArrayType.FFT Then FilterDesign_c.SIG.CartesianToPolarArray(Y1Data, 0)
        If db Then
            FilterDesign_c.SIG.ArrayLinearToDB(Y1Data, False)
            ' A non-positive reference has no logarithm, so it is pinned at -96.
            If YLevel > 0 Then YLevel = FilterDesign_c.SIG.LinearToDB(YLevel) Else YLevel = -96.0
        End If
        If PlotOptions.Swap = True Then FilterDesign_c.SIG.SwapRealImagArray(Y1Data)
        ' The swapped values are written back into PlotOptions, so the corrected order persists
        ' for later plots.
        If PlotOptions.StartFreq > PlotOptions.StopFreq Then  ' restore correct order
            Xdb = PlotOptions.StopFreq
            PlotOptions.StopFreq = PlotOptions.StartFreq
            PlotOptions.StartFreq = Xdb
        End If
        Xstop = PlotOptions.StopFreq : Xstart = PlotOptions.StartFreq
        If (Array1.Type = ArrayType.FFT Or Array1.Type = ArrayType.MAG_FFT) Then
            ' FFT types are placed at Fbin times the index, so their top is Fbin*Ysamples. The
            ' other types take their frequencies from row 2.
            If Xstop > Array1.Fbin * Ysamples Then Xstop = Array1.Fbin * Ysamples
        Else
            If Xstop > Array1.Signal(2, Ysamples - 1) Then
                Xstop = Array1.Signal(2, Ysamples - 1)
            End If
            If Xstart < Array1.Signal(2, 0) Then
                Xstart = Array1.Signal(2, 0)
            End If
        End If
        ' The floor of 10 is applied after clipping, so X never starts below 10 even when the data
        ' begins lower.
        If Xstart < 10 Then Xstart = 10
        Plotlimits.Xstart = Xstart : Plotlimits.Xspan = Xstop - Plotlimits.Xstart
        ' P1 and P2 are the sample indexes of the visible frequency range; only those samples set
        ' the automatic Y range.
        P1 = FilterDesign_c.Wav.Get_Index(Array1, Xstart)  ' first sample
        P2 = FilterDesign_c.Wav.Get_Index(Array1, Xstop)  ' last sample
        MinMax = FilterDesign_c.SIG.ArrayMinMax(Y1Data, 0, P1, P2)
        If ScaleToPlot Then
            If YLevel > MinMax.Max Then MinMax.Max = YLevel
            If YLevel < MinMax.Min Then MinMax.Min = YLevel
        End If
        MinMax = CheckMinMax(MinMax, db)
        ' Set Y-Axis limtts
        Plotlimits.Ystart = MinMax.Min : Plotlimits.Yspan = MinMax.Max - Plotlimits.Ystart
        Plotlimits.Ytype = 0      ' Linear

        ' SpanDB is stored back as its absolute value. When a dB axis is wider than a positive
        ' SpanDB, the top is kept and the bottom raised: Max 0 and Min -120 with SpanDB 60 give
        ' Ystart -60 and Yspan 60.
        If PlotOptions.Swap = False And (Array1.Flags And ArrayFlags.IGNORE_DB) = 0 Then
            PlotOptions.SpanDB = Math.Abs(PlotOptions.SpanDB)
            If PlotOptions.YaxisDB = True And Plotlimits.Yspan > PlotOptions.SpanDB And PlotOptions.SpanDB > 0 Then
                Plotlimits.Yspan = PlotOptions.SpanDB : Plotlimits.Ystart = MinMax.Max - Plotlimits.Yspan
            End If
        End If
        If PlotOptions.XaxisLog = True Then Plotlimits.Xtype = 1 Else Plotlimits.Xtype = 0      ' Log of normal x-axis
        ' Without PLOT_SCALE only the signal channel is redrawn. With it, trace 2 gets no
        ' reference. Any other trace draws YLevel on channel 1 when Trace is 0, and on channel 0
        ' otherwise.
        If Not ScaleToPlot Then
            If Array1.Type = ArrayType.FFT Or Array1.Type = ArrayType.MAG_FFT Then
                GraphObject.Channel(Trace).Clear()
                For ndx = 0 To Ysamples - 1
                    GraphObject.Channel(Trace).AddXY(Array1.Fbin * ndx, Y1Data(0, ndx))
                Next
            Else
                GraphObject.Channel(Trace).Clear()
                For ndx = 0 To Ysamples - 1
                    GraphObject.Channel(Trace).AddXY(Array1.Signal(2, ndx), Y1Data(0, ndx))
                Next
            End If
        ElseIf Trace = 2 Then
            GraphObject.Channel(Trace).Clear()
            For ndx = 0 To Ysamples - 1
                GraphObject.Channel(Trace).AddXY(If(Array1.Type = ArrayType.FFT Or Array1.Type = ArrayType.MAG_FFT, Array1.Fbin * ndx, Array1.Signal(2, ndx)), Y1Data(0, ndx))
            Next
        Else
            ' Add scale channel
            Select Case Trace
                Case 0
                    ndx1 = 1
                Case Else
                    ndx1 = 0
            End Select
            If Array1.Type = ArrayType.FFT Or Array1.Type = ArrayType.MAG_FFT Then
                GraphObject.Channel(Trace).Clear()
                GraphObject.Channel(ndx1).Clear()
                For ndx = 0 To Ysamples - 1
                    Xdb = Array1.Fbin * ndx
                    GraphObject.Channel(Trace).AddXY(Xdb, Y1Data(0, ndx))
                    ' Every point of the reference channel carries the same YLevel, giving a
                    ' horizontal line across the data's X range.
                    GraphObject.Channel(ndx1).AddXY(Xdb, YLevel)
                Next
            Else
                GraphObject.Channel(Trace).Clear() : GraphObject.Channel(ndx1).Clear()
                For ndx = 0 To Ysamples - 1
                    GraphObject.Channel(Trace).AddXY(Array1.Signal(2, ndx), Y1Data(0, ndx))
                    GraphObject.Channel(ndx1).AddXY(Array1.Signal(2, ndx), YLevel)
                Next
            End If
        End If
        ' Limits are applied after the channels are filled; SetPlotLimits may still replace the Y
        ' range with fixed PlotOptions values.
        SetPlotLimits(Plotlimits)
        Return Ysamples
    End Function
    ''' <summary>
    ''' Draws one row of Signal against time for TIME arrays, or for ANY arrays against row 2, Fbin
    ''' spacing or the index, and returns Samples. Swap selects row 1 instead of row 0.
    ''' </summary>
    Friend Function PlotTimeArray(ByRef Array1 As SignalArray_t, ByVal Trace As Integer) As Integer
        Dim ndx As Integer, P1 As Integer, MinMax As Define.MinMax_t, Plotlimits As PlotAxes_t
        ' Only types ANY and TIME get past this test. A TIME array also needs at least two
        ' samples, while ANY is not checked here.
        If (Array1.Samples < 2 Or Array1.Type <> ArrayType.TIME) And Array1.Type <> ArrayType.ANY Then Return 0
        Dim Dx As Double
        ' Dx is the sample period; without a positive Fs each sample counts as one unit. At an Fs
        ' of 1000 with 501 samples, the TIME X axis spans 0 to 500 msec.
        If Array1.Fs > 0 Then Dx = 1.0 / Array1.Fs Else Dx = 1.0
        If PlotOptions.Swap = True Then P1 = 1 Else P1 = 0  ' get correct signal to plot
        Dim Yresolution As Double, Ygain As Double
        If Array1.Type = ArrayType.TIME Then
            ' Time arrays plot in percentage of full scake amplitude and msec
            Yresolution = 100.0 : Ygain = 1000.0
        Else
            ' Statisticals arrays plot in actual amplitude and sampleperiod
            Yresolution = 1.0 : Ygain = 1.0
        End If
        ' The Y range is taken from the unscaled row P1, then multiplied by the same factor as the
        ' plotted values so the two match.
        MinMax = FilterDesign_c.SIG.SignalArrayMinMax(Array1, P1)
        MinMax.Max = MinMax.Max * Yresolution : MinMax.Min = MinMax.Min * Yresolution
        MinMax = CheckMinMax(MinMax, False)
        Plotlimits.Ystart = MinMax.Min : Plotlimits.Yspan = MinMax.Max - Plotlimits.Ystart
        Plotlimits.Ytype = 0      ' Linear
        Plotlimits.Xtype = 0 ' Log of normal x-axis
        If Array1.Type = ArrayType.TIME Then
            MinMax.Min = 0.0
            MinMax.Max = Dx * (Array1.Samples - 1)
            Plotlimits.Xstart = MinMax.Min * Ygain
            Plotlimits.Xspan = (MinMax.Max * Ygain) - Plotlimits.Xstart
            If Array1.Flags And ArrayFlags.PLOT_SCALE Then
                ' The reference always goes to channel 1, so a Trace of 1 moves the signal to
                ' channel 0 and the two are not drawn on the same channel.
                Dim Trace1 As Integer = Trace, Trace2 As Integer = 1
                If Trace1 = Trace2 Then Trace1 = 0
                GraphObject.Channel(Trace1).Clear() : GraphObject.Channel(Trace2).Clear()
                For ndx = 0 To Array1.Samples - 1
                    GraphObject.Channel(Trace1).AddXY((Dx * ndx) * Ygain, Array1.Signal(P1, ndx) * Yresolution)
                    ' The reference line is Array1.Scale in the same percentage units as the
                    ' signal.
                    GraphObject.Channel(Trace2).AddXY((Dx * ndx) * Ygain, Array1.Scale * Yresolution)
                Next
            Else    ' only plot one Trace to frame
                GraphObject.Channel(Trace).Clear()
                For ndx = 0 To Array1.Samples - 1
                    GraphObject.Channel(Trace).AddXY((Dx * ndx) * Ygain, Array1.Signal(P1, ndx) * Yresolution)
                Next
            End If
        Else
            ' For ANY arrays the X limits span indexes 0 to Samples-1, whatever X values are drawn
            ' below.
            MinMax.Min = 0.0
            MinMax.Max = Array1.Samples - 1
            Plotlimits.Xstart = MinMax.Min * Ygain
            Plotlimits.Xspan = (MinMax.Max * Ygain) - Plotlimits.Xstart
            GraphObject.Channel(Trace).Clear()
            ' Row 2 is used for X only when its first two values increase; otherwise Fbin spacing
            ' is used if Fbin is positive, else the bare index.
            If Array1.Signal(2, 1) - Array1.Signal(2, 0) > 0 Then        ' frequency stat timeseries
                For ndx = 0 To Array1.Samples - 1
                    GraphObject.Channel(Trace).AddXY(Array1.Signal(2, ndx), Array1.Signal(P1, ndx))
                Next
            ElseIf Array1.Fbin > 0 Then
                For ndx = 0 To Array1.Samples - 1
                    GraphObject.Channel(Trace).AddXY(Array1.Fbin * ndx, Array1.Signal(P1, ndx))
                Next
            Else
                For ndx = 0 To Array1.Samples - 1
                    GraphObject.Channel(Trace).AddXY(ndx, Array1.Signal(P1, ndx))
                Next
            End If
        End If
        ' Set X-Axis limtts
        SetPlotLimits(Plotlimits)

        Return Array1.Samples
    End Function
    ''' <summary>
    ''' The X axis always follows Plotlimits. The Y axis uses Plotlimits when AutoScale is on or
    ''' when Ymin equals Ymax, since that manual range would have zero span. Otherwise it takes the
    ''' fixed PlotOptions range, so Ymin -60 and Ymax 0 give Min -60 and Span 60. Only axis 0 on
    ''' each side is set.
    ''' </summary>
    Friend Sub SetPlotLimits(ByVal Plotlimits As PlotAxes_t)
        Const YAxisNo As Integer = 0
        GraphObject.XAxis(0).Min = Plotlimits.Xstart : GraphObject.XAxis(0).Span = Plotlimits.Xspan
        GraphObject.XAxis(0).ScaleType = Plotlimits.Xtype
        GraphObject.YAxis(YAxisNo).ScaleType = Plotlimits.Ytype
        If PlotOptions.AutoScale = True Or PlotOptions.Ymax = PlotOptions.Ymin Then
            GraphObject.YAxis(YAxisNo).Min = Plotlimits.Ystart : GraphObject.YAxis(YAxisNo).Span = Plotlimits.Yspan
        Else
            GraphObject.YAxis(YAxisNo).Min = PlotOptions.Ymin : GraphObject.YAxis(YAxisNo).Span = PlotOptions.Ymax - PlotOptions.Ymin
        End If
    End Sub
    ''' <summary>
    ''' This keeps the Y range from collapsing. Both zero gives ±1 dB or ±0.1 linear. A dB span
    ''' under 3 gets 1.5 added on each side, so -0.5..0.5 becomes -2..2. A linear span under 0.1 is
    ''' widened by a tenth of each end's size, so 0.5..0.55 becomes 0.45..0.605.
    ''' </summary>
    Friend Function CheckMinMax(ByVal MinMax As Define.MinMax_t, ByVal IsDB As Boolean) As Define.MinMax_t
        Dim Dx As Double, Min As Define.MinMax_t
        If IsDB Then      ' in dB format
            If MinMax.Max = 0 And MinMax.Min = 0 Then
                Min.Max = 1.0 : Min.Min = -1.0
            Else
                ' Abs makes the span test work whichever of the two values is larger.
                Dx = Math.Abs(MinMax.Max - MinMax.Min)
                If Dx < 3 Then
                    Min.Max = MinMax.Max + 1.5
                    Min.Min = MinMax.Min - 1.5
                Else
                    Min.Max = MinMax.Max : Min.Min = MinMax.Min
                End If
            End If
        Else
            If MinMax.Max = 0 And MinMax.Min = 0 Then
                Min.Max = 0.100 : Min.Min = -0.1
            Else
                Dx = Math.Abs(MinMax.Max - MinMax.Min)
                If Dx < 0.1 Then
                    ' Each end moves away by a tenth of its own magnitude, so an end at exactly
                    ' zero does not move.
                    Min.Max = MinMax.Max + Math.Abs(MinMax.Max) * 0.1 : Min.Min = MinMax.Min - Math.Abs(MinMax.Min) * 0.1
                Else
                    Min.Max = MinMax.Max : Min.Min = MinMax.Min
                End If
            End If
        End If
        Return Min
    End Function
    ''' <summary>
    ''' Scans row 2 for the first value above Frq and returns the index before it. With row 2 = 0,
    ''' 10, 20 and Frq 15, the scan stops at 2 and returns 1. A Frq below the first value returns
    ''' -1, and a Frq at or above the last value returns the last index.
    ''' </summary>
    Friend Function GetFindex(ByRef Array1(,) As Double, ByVal Frq As Double) As Integer
        Dim ndx As Integer
        For ndx = 0 To Array1.GetLength(1) - 1
            If Array1(2, ndx) > Frq Then Exit For
        Next
        Return ndx - 1
    End Function
    ''' <summary>
    ''' Only axis 0 on each side is changed, which matches the axes that SetPlotLimits sets.
    ''' </summary>
    Friend Sub AxisScrollZoom(ByVal ZoomScroll As Boolean)
        If ZoomScroll = True Then
            GraphObject.XAxis(0).Mode = CType(1, iPlotLibrary.TxiPlotAxisMode)
            GraphObject.YAxis(0).Mode = CType(1, iPlotLibrary.TxiPlotAxisMode)
        Else
            GraphObject.XAxis(0).Mode = CType(0, iPlotLibrary.TxiPlotAxisMode)
            GraphObject.YAxis(0).Mode = CType(0, iPlotLibrary.TxiPlotAxisMode)
        End If
    End Sub
    ''' <summary>
    ''' Enabled and Visible both follow CheckBox1 together.
    ''' </summary>
    Private Sub CursorOnOff()
        MyCursor.Enabled = CheckBox1.Checked
        MyCursor.Visible = CheckBox1.Checked
    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If MyEnable = False Then Exit Sub
        CursorOnOff()
    End Sub
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If MyEnable = False Then Exit Sub
        AxisScrollZoom(CheckBox2.Checked)
    End Sub
    Private Sub Plot1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Applies both check box states once, then sets MyEnable so later changes are handled by
        ' the events.
        CursorOnOff() : AxisScrollZoom(CheckBox2.Checked) : MyEnable = True
    End Sub
    Private Sub Graph_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The plot control is disposed when the form closes; GraphObject must not be used after
        ' that.
        GraphObject.Dispose()
    End Sub
End Class
