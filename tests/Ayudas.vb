Imports System.IO

''' <summary>
''' What the tests share: a scenario folder of their own with the host's templates in
''' Application.StartupPath, files written with CR LF, and answers to the modal dialogs.
''' </summary>
Public MustInherit Class Ayudas
    Protected ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "gdd" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(Carpeta)
    End Sub

    ''' <summary>Copies the templates once for the whole run.</summary>
    Shared Sub New()
        If Path.GetFullPath(AppDomain.CurrentDomain.BaseDirectory).TrimEnd(Path.DirectorySeparatorChar) <> Application.StartupPath Then
            For Each plantilla In {"bdAQT.0", "gdgescal0.mdb", "gdgescal0.xls"}
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, plantilla), Path.Combine(Application.StartupPath, plantilla), True)
            Next
        End If
    End Sub

    ''' <summary>Writes the lines with CR LF into the scenario folder; the path is joined with "\", as the host's are.</summary>
    Protected Function Archivo(ByVal nombre As String, ByVal ParamArray lineas() As String) As String
        File.WriteAllText(Path.Combine(Carpeta, nombre), String.Join(vbCrLf, lineas) & vbCrLf)
        Return Carpeta & "\" & nombre
    End Function

    ''' <summary>
    ''' Runs the job, answering each modal form that it opens with the next answer (Cancel once
    ''' they run out). Returns the title and texts of the forms seen.
    ''' </summary>
    Protected Shared Function Responder(ByVal trabajo As Action, ByVal ParamArray respuestas() As Action(Of Form)) As List(Of String)
        Dim vistos As New List(Of String)
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick,
            Sub()
                For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                    vistos.Add(f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                    If vistos.Count <= respuestas.Length Then respuestas(vistos.Count - 1)(f) Else f.DialogResult = DialogResult.Cancel
                Next
            End Sub
        reloj.Start()
        Try
            trabajo()
        Finally
            reloj.Dispose()
        End Try
        Return vistos
    End Function

    Protected Shared ReadOnly Aceptar As Action(Of Form) = Sub(f) f.DialogResult = DialogResult.OK

    Protected Shared Function Escribir(ByVal texto As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of TextBox)().First().Text = texto
                   f.DialogResult = DialogResult.OK
               End Sub
    End Function

    ''' <summary>Ticks or clicks the named controls of the form, in order.</summary>
    Protected Shared Function Pulsar(ByVal ParamArray nombres() As String) As Action(Of Form)
        Return Sub(f)
                   For Each nombre In nombres
                       Dim control As Control = f.Controls.Find(nombre, True)(0)
                       If TypeOf control Is Button Then CType(control, Button).PerformClick() Else CType(control, Object).Checked = Not CType(control, Object).Checked
                   Next
               End Sub
    End Function

    Protected Shared Function Etiqueta(ByVal nombre As String, ByVal ParamArray lineas() As String) As String
        Return "<" & nombre & ">" & vbCrLf & String.Join(vbCrLf, lineas) & vbCrLf & "</" & nombre & ">"
    End Function
End Class
