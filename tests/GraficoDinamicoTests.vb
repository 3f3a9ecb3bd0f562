Imports System.IO
Imports Xunit

''' <summary>
''' Runs GenerarGD against the scenario folder's calidad.csv and an observed file named by the user,
''' then checks the Calidad table of gdgescal.mdb and the files left behind.
''' </summary>
Public Class GraficoDinamicoTests
    Inherits Ayudas

    Private ReadOnly Datos As New ControlDatosLib

    Public Sub New()
        Datos.rutaEscenario = Carpeta
        ' The file is semicolon-separated with a header line. The first row is quoted and the
        ' second is not, and both use '.' for decimals.
        Archivo("calidad.csv", "Contaminante;Fecha;Elemento;Valor", """DBO5"";""01/10/2000"";""E1"";3.5", "Nitratos;01/11/2000;E1;12")
        ' The user's own separators: "," decimals under es-ES.
        Archivo("observado.csv", "Contaminante;Fecha;Elemento;Valor;Tipo", "DBO5;01/10/2000;E1;" & (2.25).ToString(New Globalization.CultureInfo(Globalization.CultureInfo.CurrentCulture.Name)) & ";Observado")
    End Sub

    ''' <summary>The rows of Calidad, each as its fields joined by spaces.</summary>
    Private Function Calidad() As IEnumerable(Of String)
        ' Rows are ordered by Tipo, then Contaminante, and the date is printed as yyyy-MM-dd so
        ' the check does not depend on the culture.
        Return New EditorBDA(Path.Combine(Carpeta, "gdgescal.mdb"), 1).dtsetConsultaBD("SELECT * FROM Calidad ORDER BY Tipo, Contaminante", "C").Tables("C").Rows.Cast(Of DataRow).
            Select(Function(r) String.Join(" ", r(0), CDate(r(1)).ToString("yyyy-MM-dd"), r(2), r(3), r(4)))
    End Function

    <Fact>
    Public Sub CreaYActualizaElGraficoDinamico()
        ' The first answer labels the simulated rows, and the second names the observed file,
        ' whose rows are tagged Observado.
        Responder(Sub() Datos.GenerarGD(), Escribir("Escenario A"), Escribir("observado.csv"))

        Assert.Equal({"DBO5 2000-10-01 E1 3.5 Escenario A", "Nitratos 2000-11-01 E1 12 Escenario A", "DBO5 2000-10-01 E1 2.25 Observado"}, Calidad())
        ' The workbook is created in the scenario folder, while the intermediate CSV and
        ' schema.ini are removed.
        Assert.True(File.Exists(Path.Combine(Carpeta, "gdgescal.xls")))
        Assert.False(File.Exists(Path.Combine(Carpeta, "calidad_GD.csv")))
        Assert.False(File.Exists(Path.Combine(Carpeta, "schema.ini")))

        Archivo("calidad.csv", "Contaminante;Fecha;Elemento;Valor", "Fosfatos;01/12/2000;E2;0.5")
        Dim avisos = Responder(Sub() Datos.GenerarGD(), Sub(f) f.DialogResult = DialogResult.No, Escribir("Escenario A"), Aceptar)
        Assert.Equal(3, avisos.Count)
        ' The rows labelled Escenario A are replaced by the new file's single row, and the
        ' Observado row stays.
        Assert.Equal({"Fosfatos 2000-12-01 E2 0.5 Escenario A", "DBO5 2000-10-01 E1 2.25 Observado"}, Calidad())

        ' A Calidad of another column count fails the update with a message and no table left behind.
        Dim bd As New EditorBDA(Path.Combine(Carpeta, "gdgescal.mdb"), 1)
        bd.InserSQL("ALTER TABLE Calidad ADD COLUMN Extra TEXT")
        bd.CerrarBDA()
        Assert.Equal(3, Responder(Sub() Datos.GenerarGD(), Sub(f) f.DialogResult = DialogResult.No, Escribir("Escenario A"), Aceptar).Count)
        ' The failed update leaves no import table beside Calidad.
        Assert.Equal({"Calidad"}, bd.DameTablasBD().Rows.Cast(Of DataRow).Select(Function(r) r("TABLE_NAME")))
    End Sub

    <Fact>
    Public Sub SinEtiquetaOSinObservadosSeDetiene()
        ' An empty label stops the run before any row is written.
        Responder(Sub() Datos.GenerarGD(), Escribir(""))
        Assert.Empty(Calidad())

        ' The message that the file is missing is the third form.
        Assert.Equal(3, Responder(Sub() Datos.GenerarGD(), Escribir("Simulado"), Escribir("falta.csv"), Aceptar).Count)
        ' A missing observed file stops the run before the workbook is made.
        Assert.False(File.Exists(Path.Combine(Carpeta, "gdgescal.xls")))
    End Sub
End Class
