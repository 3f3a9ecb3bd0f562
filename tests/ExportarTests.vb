Imports System.IO
Imports Xunit

''' <summary>
''' Exports the results read in the constructor with ExportarResultsToBD, each test in its own
''' scenario folder, then checks the rows left in ResulMensualHistor and the state of the
''' ExportarToBD window.
''' </summary>
Public Class ExportarTests
    Inherits Ayudas

    ''' <summary>
    ''' Scenario code 4 comes back as the second field of every exported row checked below.
    ''' </summary>
    Private ReadOnly Datos As New ControlDatosLib With {.CodEscenario = 4}

    ''' <summary>
    ''' Three series of result types 12, 40 and 30 over two months; CODELEMENTOS gives the result
    ''' type, the element and the data type of each.
    ''' </summary>
    Public Sub New()
        Datos.rutaEscenario = Carpeta
        ' Assigning the path reads the file, and Responder answers any form the read shows with
        ' Cancel. The two SERIES lines are December 2000 and January 2001, with one column per
        ' series.
        Responder(Sub() Datos.RutaArchivResult(0) = Archivo("resultados.txt", "<NUMEROSERIES>3</NUMEROSERIES>",
            Etiqueta("CONFIGTITULOS", "3", """Tipo""", """Elemento""", """Variable"""), "<CONFIGTABLA>-11</CONFIGTABLA>",
            Etiqueta("TITULOS", """Embalses""" & vbTab & """Tomas""" & vbTab & """Demandas""", """E1""" & vbTab & """T1""" & vbTab & """D1""", """V""" & vbTab & """Q""" & vbTab & """S"""),
            Etiqueta("CODELEMENTOS", "12" & vbTab & "40" & vbTab & "30", "1" & vbTab & "7" & vbTab & "5", "3" & vbTab & "9" & vbTab & "4"),
            "<ANIINI>2000</ANIINI>", "<MESINI>12</MESINI>", "<ANIFIN>2001</ANIFIN>", "<MESFIN>1</MESFIN>",
            Etiqueta("SERIES", "1.5" & vbTab & "2" & vbTab & "3", "2.5" & vbTab & "4" & vbTab & "6")))
    End Sub

    ''' <summary>The rows of ResulMensualHistor, each as its fields joined by spaces.</summary>
    Private Shared Function Filas(ByVal bd As EditorBDA) As IEnumerable(Of String)
        Return bd.dtsetConsultaBD("SELECT * FROM ResulMensualHistor ORDER BY CodElemento, Annio, Mes", "R").Tables("R").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray))
    End Function

    <Fact>
    Public Sub ExportaSinVentanaAUnaBaseNueva()
        Responder(Sub() Datos.ExportarResultsToBD(False, New List(Of Integer) From {12, 40}, False))

        Dim bd As New EditorBDA(Path.Combine(Carpeta, "RESULTADOS.mdb"), 4)
        ' Each row holds element, scenario, year, month, value, data type and 0. Type 30 was not
        ' asked for, so element 5 is absent. Type 12 gives element 1 and data type 3, taken from
        ' the second and third CODELEMENTOS rows.
        Assert.Equal({"1 4 2000 12 1.5 3 0", "1 4 2001 1 2.5 3 0", "9 4 2000 12 2 302 0", "9 4 2001 1 4 302 0"}, Filas(bd))
        ' The new database holds nothing but ResulMensualHistor, and the import files written
        ' beside it are gone.
        Assert.Equal({"ResulMensualHistor"}, bd.DameTablasBD().Rows.Cast(Of DataRow).Select(Function(r) r("TABLE_NAME")))
        Assert.False(File.Exists(Path.Combine(Carpeta, "exportar.csv")))
        Assert.False(File.Exists(Path.Combine(Carpeta, "schema.ini")))
    End Sub

    <Fact>
    Public Sub ExportaConVentanaALaBaseDelProyecto()
        Datos.rutaBDAQT = Path.Combine(Carpeta, "proyecto.mdb")
        ' The project database starts from the results template and gets one row of its own, for
        ' element 8.
        File.Copy(Path.Combine(Application.StartupPath, "bdAQT.0"), Datos.rutaBDAQT)
        Dim bd As New EditorBDA(Datos.rutaBDAQT, 4)
        bd.InserSQL("INSERT INTO ResulMensualHistor VALUES (8, 1, 1999, 1, 0.5, 3, 0)")
        bd.CerrarBDA()

        ' Closed without Exportar, then exported with nothing ticked: nothing is written.
        Responder(Sub() Datos.ExportarResultsToBD(), Sub(f) f.Close())
        Assert.Equal({"8 1 1999 1 0.5 3 0"}, Filas(bd))
        ' An empty list shows one form and changes nothing.
        Assert.Single(Responder(Sub() Datos.ExportarResultsToBD(False, New List(Of Integer))))
        Assert.Equal({"8 1 1999 1 0.5 3 0"}, Filas(bd))

        Responder(Sub() Datos.ExportarResultsToBD(True, New List(Of Integer) From {12}), Pulsar("CB_Demandas", "BT_Exportar"))
        ' Ticking CB_Demandas adds type 30 to the preset 12. Element 8's row is gone, so the
        ' export empties the table before it writes.
        Assert.Equal({"1 4 2000 12 1.5 3 0", "1 4 2001 1 2.5 3 0", "5 4 2000 12 3 4 0", "5 4 2001 1 6 4 0"}, Filas(bd))

        ' A table of another column count fails the export; once it is mended, the next goes through.
        bd.InserSQL("ALTER TABLE ResulMensualHistor ADD COLUMN Extra INTEGER")
        bd.CerrarBDA()
        ' The single form is the failure message, and the table keeps its four rows until the
        ' extra column is dropped again.
        Assert.Single(Responder(Sub() Datos.ExportarResultsToBD(False, New List(Of Integer) From {12})))
        bd.InserSQL("ALTER TABLE ResulMensualHistor DROP COLUMN Extra")
        bd.CerrarBDA()
        Responder(Sub() Datos.ExportarResultsToBD(False, New List(Of Integer) From {12}))
        ' The type 30 rows disappear as well, because the table is emptied on each export.
        Assert.Equal({"1 4 2000 12 1.5 3 0", "1 4 2001 1 2.5 3 0"}, Filas(bd))
    End Sub

    <Fact>
    Public Sub ExportaTodasLasSeriesDesdeEvalHid()
        Responder(Sub() Datos.ExportarResultsToBD(False, Nothing, False, True))

        ' With a Nothing list all three types are exported. Here the first field holds the result
        ' type and the sixth holds the second CODELEMENTOS row (1, 5, 7).
        Assert.Equal({"12 4 2000 12 1.5 1 0", "12 4 2001 1 2.5 1 0", "30 4 2000 12 3 5 0", "30 4 2001 1 6 5 0", "40 4 2000 12 2 7 0", "40 4 2001 1 4 7 0"},
                     Filas(New EditorBDA(Path.Combine(Carpeta, "RESULTADOS.mdb"), 4)))
    End Sub

    <Fact>
    Public Sub VentanaExportarMarcaLosCodigosYLaBase()
        ' The window is hosted in a plain form so that its controls are created and Pulsar can
        ' find them through the form.
        Dim ventana As New ExportarToBD With {.CodigosResultados = New List(Of Integer) From {12, 30}, .BDfromProyecto = False}
        Dim marcadas = Function() ventana.Controls.Find("GB_Resultados", False)(0).Controls.OfType(Of CheckBox).Where(Function(c) c.Checked).Select(Function(c) c.Name).OrderBy(Function(n) n)
        Using formulario As New Form
            ventana.Parent = formulario
            formulario.Show()
            ' Codes 12 and 30 tick CB_Embalses and CB_Demandas, and with BDfromProyecto False the
            ' LB_BD label is shown.
            Assert.Equal({"CB_Demandas", "CB_Embalses"}, marcadas())
            Assert.True(ventana.Controls.Find("LB_BD", True)(0).Visible)
            Assert.False(ventana.DialogResultOk)

            Pulsar("BT_Exportar")(formulario)
            Assert.True(ventana.DialogResultOk)
            Assert.Equal({12, 30}, ventana.CodigosResultados)
            Assert.False(ventana.BDfromProyecto)
        End Using
        ' A window given no codes lists 13 by default.
        Assert.Equal(13, New ExportarToBD().CodigosResultados.Count)
    End Sub
End Class
