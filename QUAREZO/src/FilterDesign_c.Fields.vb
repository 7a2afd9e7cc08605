' Holds the fields and disposal logic of a Windows Forms dialog that works with filters, plots,
' tone controls, an equaliser and DSP parameters. Some objects are Shared, so every instance of
' the form sees the same one. The Dispose override releases the designer's component container
' before the base form releases its own resources.
Option Explicit On
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.FileIO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FilterDesign_c
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only when Dispose is called explicitly and the designer
        ' actually created one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs on every path, so the base form always frees its resources even when there is
        ' no container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ReadOnly fixes only the array reference after construction, so code can still change the
    ''' array elements.
    ''' </summary>
    Friend ReadOnly VariousNames As String()  'Various Strings
    Friend ReadOnly FilterNames As String()  'Parameters Strings
    Friend ReadOnly PathNames As String()  'Full Paths Strings
    Friend ReadOnly DataSize As UShort()  'Size in Bytes
    Friend ReadOnly KeyStrings As String()

    Private Const PlotPoints As Integer = 1000

    Private ReadOnly FilterStrings As String()
    Private ReadOnly FilterSpecNames As String()
    Friend ReadOnly CommandStrings As String()
    Friend ReadOnly CommandHelp As String()

    Friend IIRcalc As CM_IIR_1.IIR
    Friend IIRfreq As CM_IIR_1.FreqResp
    Friend MyPlot As Plot1_c  'glavne komande za iscrtavanje
    ''' <summary>
    ''' Shared fields such as this belong to the class, so all instances of the form read and
    ''' replace the same object.
    ''' </summary>
    Friend Shared GraphLUT As PlotLUT_c

    Friend TC1 As Define.ToneControl_t
    Friend SUB1, HiPass1 As Define.XoverFilter_t
    Friend Shared MyTC As ToneControl_c 'object to control Tone parameters

    Friend Xovers_OnOff As Boolean
    Friend RMCEQ_OnOff As Boolean
    Friend Shared MyRMC As RMC_c
    Friend PlotOptionsPanel As PlotOptions_c
    Friend Shared Wav As Wave_c
    Friend Shared RMCoptions As RMCoptions_c


    Private InOutdllExist As Boolean

    Friend MessagePanel As TextBox
    Friend LastMessagePanel As TextBox

    Private LastParametersFile As String
    Private LastFiltersFile As String

    Private Selected_Plot As Integer
    Private Selected_Fs As Double
    Private SelectedFsIndex As Integer
    Private SelectedFilterType As Integer
    Private Delimiter As String
    Private FreqResponseScaling As Boolean
    Private EnableEvents As Boolean

    Friend HelpIsOn As Boolean
    Friend SelectedFilterNumber As Integer
    Friend Fblock As FilterBlock_t
    Friend Fbank As FilterData_t
    Friend FDPflags As UInteger
    Friend LUTgain As LUTgain_t
    Friend D_S_P As DSP_t ' picture of DSP parameters in RAM of PC
    Friend P_array As Double(,)

    Private Timer3Ellapsed As Boolean
    Friend LPTportStatus As Boolean
    Friend PortData As Byte
    Friend SPIR1 As UShort
    Friend SPIR2 As UShort
    ''' <summary>
    ''' These pairs give the Boolean arguments names: read, enable and mute are True, and their
    ''' opposites are False.
    ''' </summary>
    Friend Const READ_SPI As Boolean = True
    Friend Const WRITE_SPI As Boolean = False
    Friend Const SPI_ENABLE As Boolean = True
    Friend Const SPI_DISABLE As Boolean = False
    Friend Const MUTE_DSP As Boolean = True
    Friend Const DE_MUTE_DSP As Boolean = False
End Class
