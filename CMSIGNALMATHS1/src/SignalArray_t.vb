' Holds one named signal as header fields plus a Double table of three rows by SignalSize columns,
' zeroed on construction, with SignalSize raised to at least 1.
Imports System.Array

Public Class SignalArray_t

  Public Name As String
  Public Samples As Integer
  Public Type As Integer
  Public Flags As Integer

  Public Fs As Double
  Public Fbin As Double
  Public Scale As Double

  Public Signal As System.Array

  Public Sub New(ByVal SignalSize As Integer, ByVal ArrayName As String)

    '---CHECK FOR < 1 SAMPLES ---
    If SignalSize < 1 Then
      SignalSize = 1
    End If

    '----SET HEADER-----
    Name = ArrayName
    ' Rows follow Define.REAL (0), IMAG (1) and FREQ/TIME (2).
    Signal = System.Array.CreateInstance(GetType(System.Double), 3, SignalSize)
    System.Array.Clear(Signal, 0, Signal.Length)
  End Sub

End Class
