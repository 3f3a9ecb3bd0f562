Imports System.IO
Imports System.Windows.Forms
Imports GestorDeDatos

''' <summary>
''' Plays the host program: Ejemplo resultados [observados]. Reads the files, prints what they
''' hold, then exports them and builds the pivot-chart workbook, with their dialogs.
''' </summary>
Module Ejemplo
    <STAThread()>
    Sub Main(ByVal args() As String)
        Dim datos As New ControlDatosLib
        datos.rutaEscenario = Path.GetDirectoryName(Path.GetFullPath(args(0)))
        ' The host's project database, standing in with a copy of the results template.
        datos.rutaBDAQT = Path.Combine(datos.rutaEscenario, "proyecto.mdb")
        If Not File.Exists(datos.rutaBDAQT) Then File.Copy(Path.Combine(Application.StartupPath, "bdAQT.0"), datos.rutaBDAQT)

        datos.RutaArchivResult(0) = args(0)
        If args.Length > 1 Then datos.RutaArchivResult(1) = args(1)
        Console.WriteLine("LecturaCorrecta: " & datos.LecturaCorrecta)
        If Not datos.LecturaCorrecta Then Return
        Console.WriteLine("Título: " & datos.DameTituloVentana)
        Console.WriteLine(String.Join(vbTab, datos.DameEtiquetasDespleg))
        For Each fila As DataRow In datos.DameContenidoDespleg.Rows
            Console.WriteLine(String.Join(vbTab, fila.ItemArray))
        Next
        Dim series As Integer = datos.DameContenidoDespleg.Rows.Count + datos.DameContenidoDespleg_obs.Rows.Count
        For i = 0 To series - 1
            If i = 0 Or i = datos.DameContenidoDespleg.Rows.Count Then
                Console.WriteLine(datos.DameTituloEjeX & ":" & vbTab & String.Join(vbTab, CType(datos.DameLeyendaX(i), Array).Cast(Of Object).Select(Function(x) If(TypeOf x Is Date, CDate(x).ToShortDateString(), x))))
            End If
            Console.WriteLine("Serie " & (i + 1) & ":" & vbTab & String.Join(vbTab, datos(i)))
        Next

        datos.ExportarResultsToBD()
        datos.GenerarGD()
        datos.Close()
    End Sub
End Module
