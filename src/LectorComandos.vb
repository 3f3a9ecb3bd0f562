Imports System.Text.RegularExpressions

''' <summary>
''' Reads a text of tagged elements, &lt;NAME&gt;content&lt;/NAME&gt;, nested or not, and gives
''' the exact content of each element by name and order.
''' </summary>
Public Class LectorComandos
    Private ReadOnly nombres As New List(Of String)
    Private ReadOnly contenidos As New List(Of String)

    ''' <summary>
    ''' False when a closing tag does not match the last open one, when a tag is left open or when
    ''' there is no element.
    ''' </summary>
    Public Function Lee(ByVal texto As String) As Boolean
        nombres.Clear() : contenidos.Clear()
        Dim abiertas As New Stack(Of Match)
        Dim posiciones As New Stack(Of Integer)
        For Each etiqueta As Match In Regex.Matches(texto, "<(/?)([^<>/]+)>")
            If etiqueta.Groups(1).Value = "" Then
                abiertas.Push(etiqueta) : posiciones.Push(nombres.Count)
                nombres.Add(etiqueta.Groups(2).Value) : contenidos.Add(Nothing)
            Else
                If abiertas.Count = 0 OrElse abiertas.Peek().Groups(2).Value <> etiqueta.Groups(2).Value Then Return False
                Dim apertura As Match = abiertas.Pop()
                Dim inicio As Integer = apertura.Index + apertura.Length
                contenidos(posiciones.Pop()) = texto.Substring(inicio, etiqueta.Index - inicio)
            End If
        Next
        Return abiertas.Count = 0 And nombres.Count > 0
    End Function

    ''' <summary>
    ''' The content of the indice-th (0-based) element called nombre, or "False" when there is none.
    ''' </summary>
    Public Function DameValor(ByVal nombre As String, ByVal indice As Integer) As String
        For i = 0 To nombres.Count - 1
            If nombres(i) = nombre Then
                If indice = 0 Then Return contenidos(i)
                indice -= 1
            End If
        Next
        Return "False"
    End Function
End Class
