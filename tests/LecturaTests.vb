Imports System.Globalization
Imports System.Threading
Imports Xunit

''' <summary>
''' Each test reads result files through RutaArchivResult and checks what ControlDatosLib hands
''' back. xUnit builds a new instance for every test, so each test also gets a new Datos.
''' </summary>
Public Class LecturaTests
    Inherits Ayudas

    Private ReadOnly Datos As New ControlDatosLib

    ''' <summary>
    ''' Assigning a path is what triggers the read: index 0 is the simulated file and index 1 the
    ''' observed one. The list returned holds the forms the read showed.
    ''' </summary>
    Private Function Leer(ByVal cod As Integer, ByVal ruta As String, ByVal ParamArray respuestas() As Action(Of Form)) As List(Of String)
        Return Responder(Sub() Datos.RutaArchivResult(cod) = ruta, respuestas)
    End Function

    ''' <summary>Two dropdowns, CONFIGTABLA -2 (month and year columns before the values).</summary>
    Private Function Simulado(ByVal ParamArray extra() As String) As String
        ' Under CONFIGTABLA -2 the first two columns, Mes and Año, are the X values, which leaves
        ' three series: E1, E2 and D1. Any extra tags go after SERIES.
        Return Archivo("simulado.txt", {"<CONTENIDO>""Caudales""</CONTENIDO>", "<NUMEROSERIES>3</NUMEROSERIES>",
            Etiqueta("CONFIGTITULOS", "2", """Tipo""", """Elemento"""), "<CONFIGTABLA>-2</CONFIGTABLA>",
            Etiqueta("TITULOS", """Mes""" & vbTab & """Año""" & vbTab & """Embalses""" & vbTab & """Embalses""" & vbTab & """Demandas""",
                                """Mes""" & vbTab & """Año""" & vbTab & """E1""" & vbTab & """E2""" & vbTab & """D1"""),
            Etiqueta("SERIES", "10" & vbTab & "2000" & vbTab & "1.5" & vbTab & "2" & vbTab & "3", "11" & vbTab & "2000" & vbTab & "2.5" & vbTab & "3" & vbTab & "4")}.Concat(extra).ToArray())
    End Function

    <Fact>
    Public Sub LeeSimuladoConDesplegablesCodigosYGarantias()
        ' The codes are 0 under the two X columns. The series get types 12, 12 and 30 and elements
        ' 1, 2 and 5. Each GARANTIAS line ends in a tab.
        Dim avisos = Leer(0, Simulado(Etiqueta("CODELEMENTOS", "0" & vbTab & "0" & vbTab & "12" & vbTab & "12" & vbTab & "30", "0" & vbTab & "0" & vbTab & "1" & vbTab & "2" & vbTab & "5"),
                                      Etiqueta("GARANTIAS", "Serie" & vbTab & "Mensual" & vbTab & "Anual" & vbTab, "D1" & vbTab & "0.95" & vbTab & "0.9" & vbTab)))

        ' Codes that match the names raise no form.
        Assert.Empty(avisos)
        Assert.True(Datos.LecturaCorrecta)
        Assert.Equal("Caudales", Datos.DameTituloVentana)
        Assert.Equal({"Tipo", "Elemento"}, Datos.DameEtiquetasDespleg)
        ' Row 1 is the second series: Embalses, E2.
        Assert.Equal({"Embalses", "E2"}, Datos.DameContenidoDespleg.Rows(1).ItemArray)
        Assert.Equal({"Mes", "Año"}, Datos.DameTitulosAcumula)
        ' The two X columns carry no codes, so three rows remain, one per series.
        Assert.Equal({12, 12, 30}, Datos.DameContenidoCodigos.Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        Assert.Equal({1, 2, 5}, Datos.DameContenidoCodigos.Rows.Cast(Of DataRow).Select(Function(r) r(1)))
        ' The trailing tab adds no column, and the values stay text.
        Assert.Equal({"Serie", "Mensual", "Anual"}, Datos.DameGarantias.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal({"0.95", "0.9"}, Datos.DameGarantias.Rows(0).ItemArray.Skip(1))
        ' Datos(i) is the column of series i as text: 1.5 and 2.5 for E1, 3 and 4 for D1.
        Assert.Equal({"1.5", "2.5"}, Datos(0))
        Assert.Equal({"3", "4"}, Datos(2))
        Assert.Equal("Fecha", Datos.DameTituloEjeX)
        ' Month 10 and year 2000 become the first day of that month.
        Assert.Equal({#10/1/2000#, #11/1/2000#}, Datos.DameLeyendaX(0))
        ' The first index picks the X column (0 for month, 1 for year) and the second picks the
        ' point, so (1, 1) is the year of November.
        Assert.Equal("2000", Datos.DameLeySeparX(0)(1, 1))
    End Sub

    <Fact>
    Public Sub CodigosQueNoCoincidenSeSustituyenPorLosDeLosNombres()
        ' Only the type row is given, so the codes do not fit. The one message is accepted, and
        ' the codes are then taken from the names.
        Assert.Single(Leer(0, Simulado(Etiqueta("CODELEMENTOS", "0" & vbTab & "0" & vbTab & "12" & vbTab & "12" & vbTab & "30")), Aceptar))

        Assert.True(Datos.LecturaCorrecta)
        ' The two Embalses series share type 1 and Demandas gets type 2, while the elements are
        ' numbered 1 to 3 in series order.
        Assert.Equal({1, 1, 2}, Datos.DameContenidoCodigos.Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        Assert.Equal({1, 2, 3}, Datos.DameContenidoCodigos.Rows.Cast(Of DataRow).Select(Function(r) r(1)))
    End Sub

    <Fact>
    Public Sub ConfigTablaCeroNumeraLasAbcisas()
        ' CONFIGTABLA 0 has no X column, so both columns are series.
        Leer(0, Archivo("cero.txt", "<NUMEROSERIES>2</NUMEROSERIES>", "<CONFIGTABLA>0</CONFIGTABLA>", Etiqueta("TITULOS", """S1""" & vbTab & """S2"""),
                        Etiqueta("SERIES", "1" & vbTab & "2", "3" & vbTab & "4")))

        Assert.True(Datos.LecturaCorrecta)
        ' With no X column, the X axis is numbered from 1 as Double values.
        Assert.Equal({1.0, 2.0}, Datos.DameLeyendaX(0))
        Assert.Equal({"2", "4"}, Datos(1))
    End Sub

    <Fact>
    Public Sub LeeFechasDeEtiquetasYValoresDeSeriesTabla()
        ' The file has three rows, one per month from 11/2000 to 1/2001 inclusive, and its second
        ' column is series S2.
        Archivo("valores.txt", "1.5" & vbTab & "10", "2" & vbTab & "20", "2.5" & vbTab & "30")
        Leer(0, Archivo("tabla.txt", "<NUMEROSERIES>2</NUMEROSERIES>", "<CONFIGTABLA>-11</CONFIGTABLA>",
                        Etiqueta("TITULOS", """S1""" & vbTab & """S2"""), "<SERIESTABLA>""valores.txt""</SERIESTABLA>",
                        "<ANIINI>2000</ANIINI>", "<MESINI>11</MESINI>", "<ANIFIN>2001</ANIFIN>", "<MESFIN>1</MESFIN>"))

        Assert.True(Datos.LecturaCorrecta)
        Dim fechas As String(,) = Datos.DameLeySeparX(0)
        ' Under -11 the labels are built from ANIINI/MESINI through ANIFIN/MESFIN, not read from
        ' the file.
        Assert.Equal({"11", "12", "1"}, Enumerable.Range(0, 3).Select(Function(i) fechas(0, i)))
        Assert.Equal({"2000", "2000", "2001"}, Enumerable.Range(0, 3).Select(Function(i) fechas(1, i)))
        Assert.Equal({"10", "20", "30"}, Datos(1))
        ' The Mes and Año titles are supplied even though TITULOS holds neither.
        Assert.Equal({"Mes", "Año"}, Datos.DameTitulosAcumula)

        ' Code -14 also labels the months; a second read gives the same labels.
        Dim meses = Archivo("meses.txt", "<NUMEROSERIES>2</NUMEROSERIES>", "<CONFIGTABLA>-14</CONFIGTABLA>", Etiqueta("TITULOS", """S1""" & vbTab & """S2"""),
                            Etiqueta("CODELEMENTOS", "4" & vbTab & "5"), "<VALORESX>1" & vbTab & "2</VALORESX>", "<SERIESTABLA>""valores.txt""</SERIESTABLA>",
                            "<ANIINI>2000</ANIINI>", "<MESINI>11</MESINI>", "<ANIFIN>2001</ANIFIN>", "<MESFIN>1</MESFIN>")
        Leer(0, meses)
        ' Reading twice checks that the labels are rebuilt rather than appended, giving three
        ' labels, not six.
        Leer(0, meses)
        Assert.True(Datos.LecturaCorrecta)
        Assert.Equal({"11/2000", "12/2000", "1/2001"}, Datos.DameVetorMeses)
    End Sub

    <Fact>
    Public Sub LeeObservadosTrasLosSimulados()
        Dim simulado = Archivo("sim.txt", "<NUMEROSERIES>2</NUMEROSERIES>", "<CONFIGTABLA>-11</CONFIGTABLA>", Etiqueta("TITULOS", """S1""" & vbTab & """S2"""),
                               "<ANIINI>2000</ANIINI>", "<MESINI>1</MESINI>", "<ANIFIN>2000</ANIFIN>", "<MESFIN>2</MESFIN>", Etiqueta("SERIES", "1" & vbTab & "3", "2" & vbTab & "4"))
        ' configTabla sets the observed file's X columns, which are written before the single
        ' value on each row.
        Dim observado = Function(configTabla As String, columnas As String) Archivo("obs.txt", "<NUMEROSERIES>1</NUMEROSERIES>", "<CONFIGTABLA>" & configTabla & "</CONFIGTABLA>",
                                Etiqueta("TITULOS", """Mes""" & vbTab & """Año""" & vbTab & """O1"""), Etiqueta("CODELEMENTOS", "0" & vbTab & "0" & vbTab & "7"),
                                Etiqueta("SERIES", columnas & vbTab & "5.5", columnas & vbTab & "6"))
        ' The simulated file is read first: month and year under -11, covering January and
        ' February 2000.
        Leer(0, simulado)

        Leer(1, observado("-2", "2" & vbTab & "2000"))
        Assert.True(Datos.LecturaCorrecta)
        ' The observed series comes after the two simulated ones, so it is Datos(2), while
        ' Datos(0) is still simulated.
        Assert.Equal({"1", "2"}, Datos(0))
        Assert.Equal({"5.5", "6"}, Datos(2))
        Assert.Equal("O1", Datos.DameContenidoDespleg_obs.Rows(0)(0))
        ' The observed dropdown has a single label, Series, regardless of the simulated labels.
        Assert.Equal({"Series"}, Datos.DameEtiquetasDespleg_Obs)
        Assert.Equal(7, Datos.DameContenidoCodigosObs.Rows(0)(0))
        ' Its first X value, month 2 of 2000, becomes the first day of February.
        Assert.Equal(#2/1/2000#, Datos.DameLeyendaX(2)(0))

        ' Read again, it replaces the observed codes.
        Leer(1, observado("-2", "2" & vbTab & "2000"))
        Assert.True(Datos.LecturaCorrecta)
        ' One row, not two: the second read does not add to the first.
        Assert.Equal(1, Datos.DameContenidoCodigosObs.Rows.Count)

        ' One X column (year) does not match the two of the simulated month and year.
        Assert.Single(Leer(1, observado("-1", "2000"), Aceptar))
        ' The message is accepted and the read is marked as wrong.
        Assert.False(Datos.LecturaCorrecta)
    End Sub

    <Fact>
    Public Sub ConfigTablaPositivaPideElFormatoDeFecha()
        ' CONFIGTABLA 3 is positive, which makes the read ask for the date format of its X
        ' columns, M and A.
        Dim ruta = Archivo("positiva.txt", "<NUMEROSERIES>1</NUMEROSERIES>", "<CONFIGTABLA>3</CONFIGTABLA>",
                           Etiqueta("TITULOS", """M""" & vbTab & """A""" & vbTab & """S1"""), Etiqueta("SERIES", "3" & vbTab & "2001" & vbTab & "7"))

        ' The Tag of RB_MesAnio is -2 (month and year), so 3 and 2001 give 1 March 2001.
        Assert.Single(Leer(0, ruta, Pulsar("RB_MesAnio", "BT_Aceptar")))
        Assert.Equal(-2, Datos.CodFecha)
        Assert.Equal(#3/1/2001#, Datos.DameLeyendaX(0)(0))

        Datos.refrescar = True
        ' With refrescar True the read asks nothing and keeps the code chosen before.
        Assert.Empty(Leer(0, ruta))
        Assert.Equal(-2, Datos.CodFecha)
        Assert.Equal(#3/1/2001#, Datos.DameLeyendaX(0)(0))

        ' Cancelled, the code stays the column count and the X values stay text.
        Datos.refrescar = False
        Assert.Single(Leer(0, ruta, Pulsar("RB_Mes", "BT_Cancelar")))
        Assert.Equal(3, Datos.CodFecha)
        ' With no format chosen, the two X columns are joined with '-'.
        Assert.Equal({"3-2001"}, Datos.DameLeyendaX(0))
    End Sub

    <Fact>
    Public Sub LecturaErroneaAvisaYNoEsCorrecta()
        ' The three files are one with no NUMEROSERIES, one with fewer titles than series, and one
        ' whose CONFIGTABLA tag is never closed. LectorComandos.Lee rejects the last because that
        ' tag is still on its stack at the end.
        Dim erroneos = {Archivo("sin_numero.txt", "<CONFIGTABLA>0</CONFIGTABLA>", Etiqueta("TITULOS", """S1"""), Etiqueta("SERIES", "1")),
                        Archivo("pocos_titulos.txt", "<NUMEROSERIES>2</NUMEROSERIES>", "<CONFIGTABLA>0</CONFIGTABLA>", Etiqueta("TITULOS", """S1"""), Etiqueta("SERIES", "1" & vbTab & "2")),
                        Archivo("abierta.txt", "<NUMEROSERIES>1</NUMEROSERIES>", "<CONFIGTABLA>0", Etiqueta("TITULOS", """S1"""), Etiqueta("SERIES", "1"))}
        For Each ruta In erroneos
            ' Each file shows one message, which is answered with Aceptar.
            Assert.Single(Leer(0, ruta, Aceptar))
            Assert.False(Datos.LecturaCorrecta)
        Next
    End Sub

    <Fact>
    Public Sub CloseDevuelveLosSeparadoresDeLaCultura()
        ' GetCultureInfo gives the culture's unmodified settings, which is the separator to expect
        ' once Close has run.
        Dim propio As String = CultureInfo.GetCultureInfo(Thread.CurrentThread.CurrentCulture.Name).NumberFormat.NumberDecimalSeparator
        ' While Datos is open, the thread's decimal separator reads '.'.
        Assert.Equal(".", Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        Datos.Close()
        Assert.Equal(propio, Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    End Sub
End Class
