' Loads chart data from a tagged file and exports it to databases and a pivot-chart workbook. A
' read enters through RutaArchivResult or LecturaDeArchivo, runs LecturaDetallada over the tags,
' then LecturaValores to fill MatrixValores and the abscissa arrays. Simulated and observed data
' are kept in parallel fields, the observed ones ending in _Obs, and an observed read checks its X
' layout against CodFecha and numColumFech left by a simulated read. The constructor fixes point
' decimals and semicolon lists in the thread culture, keeping the user's separators for the CSV
' files the export methods import. Export and chart methods share a progress window from
' CreateFormAvisos.
Option Explicit On
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ControlDatosLib
#Region "Variables"
    ''' <summary>
    ''' Path of the tagged file last assigned through RutaArchivResult; LecturaDetallada reads it,
    ''' and a SERIESTABLA path that does not exist as given is looked up in this file's folder.
    ''' </summary>
    Private RutaArchiv As String = ""
    ''' <summary>
    ''' Selects the kind of read in LecturaDeArchivo: 0 reads simulated series, 1 reads observed
    ''' series, and any other value reads nothing and leaves the loaded data as it was.
    ''' </summary>
    Public CodObser As Integer
    ''' <summary>
    ''' Set from the observed flag at the start of each read. ConfigTabla returns different column
    ''' counts for codes -11, -12 and -15 depending on it, so the observed layout checks switch it
    ''' off and on around those calls.
    ''' </summary>
    Public observados As Boolean = False
    Public TipoSerie As TipoSeries
    ''' <summary>
    ''' Result of the last read, exposed as LecturaCorrecta; the failure paths set it False, most of
    ''' them after showing a message.
    ''' </summary>
    Private LectCorrecta As Boolean = False
    ''' <summary>
    ''' Names of the X columns, filled from TITULOS or fixed per code during a simulated read.
    ''' </summary>
    Private NomAcum() As String
    ''' <summary>
    ''' Tag parser, replaced by a new instance at the start of each read so no tag from an earlier
    ''' file survives. DameValor returning the text "False" is treated throughout as a missing tag.
    ''' </summary>
    Friend LectorComand As New LectorComandos
    Private TituloVentana As String = "eGraf"
    ''' <summary>
    ''' CONFIGTABLA code of the simulated file; ConfigTabla and LecturaValores decide what each zero
    ''' or negative value means, while a positive value is a column count.
    ''' </summary>
    Public CodFecha As Integer = 0
    ''' <summary>
    ''' CONFIGTABLA code of the observed file; it must describe the same X layout as CodFecha.
    ''' </summary>
    Public CodFecha_Obs As Integer = 0
    Private TituloEjeX As String = ""
    ''' <summary>
    ''' Number of leading X columns in each SERIES line, the columns after them being series. Set by
    ''' the simulated read and reused by the observed read and by LecturaValores.
    ''' </summary>
    Private numColumFech As Integer = 0
    ''' <summary>
    ''' Series count from NUMEROSERIES of the current read; sizes the titles matrix and the layout
    ''' checks.
    ''' </summary>
    Private numResult As Integer
    ''' <summary>
    ''' Dropdown labels from CONFIGTITULOS, or the single label Series; each becomes a column of
    ''' DT_Datos_Series.
    ''' </summary>
    Private etiqDesplegables() As String
    Private rutaArchivoValores As String
    ''' <summary>
    ''' True when SERIESTABLA points to a separate values file. Both simulated and observed reads
    ''' set this field, and LecturaValores reads it right after.
    ''' </summary>
    Private SerieTabla As Boolean = False
    ''' <summary>
    ''' One row per series and one text column per dropdown label, holding the series' name at each
    ''' level.
    ''' </summary>
    Private DT_Datos_Series As New DataTable("Desplegables")
    ''' <summary>
    ''' Integer codes parallel to DT_Datos_Series: same rows in the same order, with columns Cod_1,
    ''' Cod_2 and so on.
    ''' </summary>
    Private DT_Datos_Codigos As New DataTable("Codigos")
    ''' <summary>
    ''' Table built from the GARANTIAS tag, with every column typed as string.
    ''' </summary>
    Private DT_Garantias As New DataTable("Garantias")
    ''' <summary>
    ''' X-axis values per time step; LecturaValores stores a Double, Date or String array here
    ''' depending on the CONFIGTABLA code.
    ''' </summary>
    Private Abcisas As Object
    ''' <summary>
    ''' X values split by component and indexed (component, time step); for the generated monthly
    ''' codes row 0 holds the month and row 1 the year.
    ''' </summary>
    Private Abcisas_Separadas(,) As String
    ''' <summary>
    ''' Series values indexed (series, time step), built by LecturaValores from the columns after
    ''' the X columns.
    ''' </summary>
    Public MatrixValores(,) As Double
    Private vectorvaloresX() As String
    Private vectMeses(0) As String
    Private etiqDesplegables_Obs() As String
    Private rutaArchivoValores_Obs As String
    Private SerieTabla_Obs As Boolean = False
    Private DT_Datos_Series_Obs As New DataTable("Desplegables_Obs")
    Private DT_Datos_CodigosObserv As New DataTable("Codigos_Obs")
    Private DT_GarantiasObserv As New DataTable("Garantias_Obs")
    Private Abcisas_Obs As Object
    Private Abcisas_Separadas_Obs(,) As String
    Public MatrixValores_Obs(,) As Double
    ''' <summary>
    ''' Start and end year and month from ANIINI, MESINI, ANIFIN and MESFIN. They are read only for
    ''' codes -15 to -11 and otherwise keep whatever an earlier read left.
    ''' </summary>
    Private Aniini As Integer = 0, mesini As Integer = 0, anifin As Integer = 0, mesfin As Integer = 0
    ''' <summary>
    ''' When True, a positive CONFIGTABLA code reuses the code saved by the previous read instead of
    ''' opening the FormatoFecha dialog.
    ''' </summary>
    Public refrescar As Boolean = False
    ''' <summary>
    ''' Codes saved after each CONFIGTABLA step, used in place of the dialog when refrescar is set.
    ''' </summary>
    Private Cod_fec_Refresh As Integer = 0, Cod_fecObs_Refresh As Integer = 0
    ''' <summary>
    ''' Scenario folder for the temporary CSV and schema.ini files and for the chart database and
    ''' workbook; rutaBDAQT is the project database used by PrepararBD.
    ''' </summary>
    Public rutaEscenario As String = "", rutaBDAQT As String = ""
    ''' <summary>
    ''' Written into the CodEscenario column of every exported row and passed to EditorBDA when
    ''' opening the export database.
    ''' </summary>
    Public CodEscenario As Integer = -1
    ''' <summary>
    ''' User's decimal and list separators captured before the constructor overrides the culture;
    ''' used as the delimiter of the CSV files handed to the database text driver and to normalise
    ''' observed CSV input.
    ''' </summary>
    Private originalDecimalSeparator
    Private originalListSeparator
    ''' <summary>
    ''' Database editor for gdgescal.mdb, created by EscribeBD and released at its end.
    ''' </summary>
    Private mcBDA As EditorBDA
#End Region

    ''' <summary>
    ''' Kind of series; ConfigTabla sets it from zero or negative codes, and LecturaDetallada sets
    ''' SerieString for positive codes.
    ''' </summary>
    Public Enum TipoSeries As Integer
        SerieDiaria = 1
        SerieMensual = 2
        SerieAnual = 3
        SerieHoraria = 4
        SerieString = 5
    End Enum

#Region "Propiedades"
    ''' <summary>
    ''' Indexes simulated and observed series as one list: indices below the simulated row count
    ''' read MatrixValores, higher ones read MatrixValores_Obs shifted by that count. With 3
    ''' simulated series, index 4 returns observed row 1. Values come back as strings formatted by
    ''' the current culture, so with a point decimal.
    ''' </summary>
    Default Public ReadOnly Property DameSerie(ByVal ind As Integer) As String()
        Get
            If Me.MatrixValores.GetLength(0) >= ind + 1 Then
                Dim ContIndex As Integer
                Dim result(Me.MatrixValores.GetLength(1) - 1) As String
                For ContIndex = 0 To result.Length - 1
                    result(ContIndex) = Me.MatrixValores(ind, ContIndex)

                Next ContIndex
                Return result
            Else
                Dim ContIndex As Integer
                Dim result(Me.MatrixValores_Obs.GetLength(1) - 1) As String
                For ContIndex = 0 To result.Length - 1
                    result(ContIndex) = Me.MatrixValores_Obs(ind - Me.MatrixValores.GetLength(0), ContIndex)

                Next ContIndex
                Return result
            End If

        End Get
    End Property
    ''' <summary>
    ''' Uses the same index split as DameSerie to pick the simulated or observed X values; the
    ''' Object is whichever array LecturaValores stored for that read's code.
    ''' </summary>
    Public ReadOnly Property DameLeyendaX(ByVal ind As Integer) As Object
        Get
            If Me.MatrixValores.GetLength(0) >= ind + 1 Then
                Return Abcisas
            Else
                Return Me.Abcisas_Obs
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same index split as DameSerie, returning the component rows that the export methods use as
    ''' month (row 0) and year (row 1).
    ''' </summary>
    Public ReadOnly Property DameLeySeparX(ByVal ind As Integer) As String(,)
        Get
            If Me.MatrixValores.GetLength(0) >= ind + 1 Then
                Return Me.Abcisas_Separadas
            Else
                Return Me.Abcisas_Separadas_Obs
            End If
        End Get
    End Property
    Public ReadOnly Property DameTitulosAcumula() As String()
        Get
            Return NomAcum

        End Get
    End Property
    Public ReadOnly Property DameTituloVentana() As String
        Get
            Return TituloVentana

        End Get
    End Property
    Public ReadOnly Property DameTituloEjeX() As String
        Get
            Return TituloEjeX

        End Get
    End Property
    Public ReadOnly Property DameEtiquetasDespleg() As String()
        Get
            Return etiqDesplegables
        End Get
    End Property
    Public ReadOnly Property DameContenidoDespleg() As DataTable
        Get
            Return DT_Datos_Series
        End Get
    End Property
    Public ReadOnly Property DameContenidoCodigos() As DataTable
        Get
            Return DT_Datos_Codigos
        End Get
    End Property
    Public ReadOnly Property DameContenidoCodigosObs() As DataTable
        Get
            Return DT_Datos_CodigosObserv
        End Get
    End Property
    Public ReadOnly Property DameGarantias() As DataTable
        Get
            Return DT_Garantias
        End Get
    End Property
    Public ReadOnly Property DameGarantiasObs() As DataTable
        Get
            Return DT_GarantiasObserv
        End Get
    End Property
    Public ReadOnly Property DameEtiquetasDespleg_Obs() As String()
        Get
            Return etiqDesplegables_Obs
        End Get
    End Property
    Public ReadOnly Property DameContenidoDespleg_obs() As DataTable
        Get
            Return DT_Datos_Series_Obs
        End Get
    End Property
    Public ReadOnly Property DameVetorValoresX() As String()
        Get
            Return vectorvaloresX
        End Get
    End Property
    Public ReadOnly Property DameVetorMeses() As String()
        Get
            Return vectMeses
        End Get
    End Property
    Public ReadOnly Property LecturaCorrecta() As Boolean
        Get
            Return LectCorrecta
        End Get
    End Property

    ''' <summary>
    ''' Assigning the path starts a read at once; the optional index becomes CodObser, so assigning
    ''' with 1 reads observed series into the _Obs fields.
    ''' </summary>
    Public WriteOnly Property RutaArchivResult(Optional ByVal Cod As Integer = 0) As String
        Set(ByVal Valor As String)
            RutaArchiv = Valor
            CodObser = Cod
            LecturaDeArchivo()
        End Set
    End Property

#End Region

#Region "Métodos"

#Region "Sub Close()"

    Public Sub New()
        originalDecimalSeparator = My.Application.Culture.NumberFormat.NumberDecimalSeparator
        originalListSeparator = My.Application.Culture.TextInfo.ListSeparator

        My.Application.ChangeCulture(My.Application.Culture.Name)
        My.Application.Culture.NumberFormat.NumberDecimalSeparator = "."
        My.Application.Culture.NumberFormat.NumberGroupSeparator = ","
        My.Application.Culture.TextInfo.ListSeparator = ";"
    End Sub

    ''' <summary>
    ''' Rebuilding the culture from its name discards the separator changes made in New.
    ''' </summary>
    Public Sub Close()
        My.Application.ChangeCulture(My.Application.Culture.Name)
    End Sub

#End Region

    ''' <summary>
    ''' Dispatches on CodObser; only 0 and 1 start a read.
    ''' </summary>
    Public Sub LecturaDeArchivo()

        Select Case CodObser
            Case 0
                LecturaDetallada()
            Case 1
                LecturaDetallada(True)
        End Select

    End Sub
    ''' <summary>
    ''' A simulated read clears both simulated and observed tables. An observed read clears only the
    ''' observed tables and labels.
    ''' </summary>
    Public Sub LecturaDetallada(Optional ByVal observed As Boolean = False)

        Dim Resumen As String
        ' Tags are read in a fixed order because later steps use earlier results: NUMEROSERIES and
        ' CONFIGTITULOS size the titles matrix, CONFIGTABLA fixes numColumFech for TITULOS,
        ' CODELEMENTOS and the values, and the date tags feed LecturaValores, which runs last. Any
        ' failure clears LectCorrecta and returns, leaving the tables partly filled.
        observados = observed
        LectorComand = New LectorComandos
        If observed = False Then
            DT_Datos_Series = New DataTable : DT_Datos_Codigos = New DataTable : DT_Garantias = New DataTable : etiqDesplegables = Nothing
            SerieTabla = False : TituloVentana = "" : TituloEjeX = ""
            DT_Datos_Series_Obs = New DataTable : DT_Datos_CodigosObserv = New DataTable : DT_GarantiasObserv = New DataTable : etiqDesplegables_Obs = Nothing
            SerieTabla_Obs = False
        Else
            DT_Datos_Series_Obs = New DataTable : DT_Datos_CodigosObserv = New DataTable : DT_GarantiasObserv = New DataTable : etiqDesplegables_Obs = Nothing
            SerieTabla_Obs = False
        End If
        Dim Paso(), Per(), Generic() As String
        Dim MatrixTitulos(,) As String
        Dim ElemString As String
        Dim Status(2) As Boolean
        Dim contador As Integer
        ' The file is read with Encoding.Default and wrapped in an eGraf element so the parser
        ' sees one tag enclosing all the file's tags.
        Resumen = My.Computer.FileSystem.ReadAllText(RutaArchiv, System.Text.Encoding.Default)
        Resumen = "<eGraf>" & vbNewLine & Resumen & vbNewLine & "</eGraf>"
        LectCorrecta = LectorComand.Lee(Resumen)

        If LectCorrecta Then
            ElemString = ""
            contador = 1
            If observed = False Then
                ' The window title comes from CONTENIDO: text inside the first pair of double
                ' quotes on any line wins; without quotes a one-line value is used as is, and a
                ' multi-line value is kept whole with its line breaks removed. A missing or empty
                ' tag gives eGraf.
                TituloVentana = LectorComand.DameValor("CONTENIDO", 0)
                If TituloVentana = "" Or TituloVentana = "False" Then
                    TituloVentana = "eGraf"
                Else
                    Dim TituloEntreComillas As Boolean = False
                    Dim TS As String() = TituloVentana.Split(vbNewLine)
                    For i = 0 To TS.Length - 1
                        Dim Dos_Comillas() As String = Split(TS(i), Chr(34))
                        If Dos_Comillas.Length > 1 Then
                            TituloVentana = Dos_Comillas(1)
                            TituloEntreComillas = True
                            Exit For
                        End If
                    Next
                    If Not TituloEntreComillas Then
                        If TS.Length = 1 Then TituloVentana = TS(0)
                    End If
                End If
                TituloVentana = TituloVentana.Replace(vbNewLine, "")
                TituloVentana = TituloVentana.Trim(" ")
            End If
            ' NUMEROSERIES must be present and parse as a nonzero integer; it becomes numResult.
            ElemString = LectorComand.DameValor("NUMEROSERIES", 0)
            If ElemString <> "False" Then
                If ElemString <> "" Then
                    Try
                        numResult = Convert.ToInt32(ElemString)
                        If numResult = 0 Then
                            MsgBox("No hay ninguna serie a representar.", MsgBoxStyle.Information, "Atención")
                            LectCorrecta = False
                            Exit Sub
                        End If

                        Status(0) = True
                    Catch ex As Exception
                        MsgBox("Ha habido un error en la lectura de la etiquieta NUMEROSERIES", MsgBoxStyle.Critical, "Atención")
                        LectCorrecta = False
                        Exit Sub
                    End Try
                Else
                    MsgBox("Ha habido un error en la lectura de la etiquieta NUMEROSERIES", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                End If
            Else
                MsgBox("La etiqueta NUMEROSERIES es obligatoria", MsgBoxStyle.Critical, "Atención")
                LectCorrecta = False
                Exit Sub
            End If
            ' After quotes are removed, CONFIGTITULOS holds the dropdown count on its second line
            ' and the names on the lines after it, and the check allows one leading and one
            ' trailing line. A tag holding a line break, 2, A, B and a final line break splits
            ' into 5 pieces, and 5 - 3 = 2 names cover the count of 2.
            ElemString = LectorComand.DameValor("CONFIGTITULOS", 0)
            If ElemString <> "False" Then
                ElemString = ElemString.Replace(Chr(34), "")
                Paso = Split(ElemString, vbNewLine)
                Try
                    contador = Convert.ToInt32(Paso(1))
                Catch ex As Exception
                    MsgBox("Ha habido un error en la lectura del 'número de desplegables' de la etiquieta CONFIGTITULOS", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                End Try
                If Paso.Length - 3 < contador Then
                    MsgBox("Hay menos nombres para los desplegables en la etiqueta CONFIGTITULOS de los que se indica en la misma.", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                Else
                    If observed = False Then
                        ReDim etiqDesplegables(contador - 1)
                        Try
                            For i = 0 To contador - 1
                                etiqDesplegables(i) = Paso(i + 2)

                            Next
                        Catch ex As Exception
                            MsgBox("Ha habido un error en la lectura de la etiquieta CONFIGTITULOS. Cod 1001.", MsgBoxStyle.Critical, "Atención")
                            LectCorrecta = False
                            Exit Sub
                        End Try
                    Else
                        ReDim etiqDesplegables_Obs(contador - 1)
                        Try
                            For i = 0 To contador - 1
                                etiqDesplegables_Obs(i) = Paso(i + 2)

                            Next
                        Catch ex As Exception
                            MsgBox("Ha habido un error en la lectura de la etiquieta CONFIGTITULOS. Cod 1002.", MsgBoxStyle.Critical, "Atención")
                            LectCorrecta = False
                            Exit Sub
                        End Try
                    End If
                End If
            Else
                ' Without CONFIGTITULOS there is one dropdown named Series, and contador keeps its
                ' initial 1.
                If observed = False Then
                    ReDim etiqDesplegables(0)
                    etiqDesplegables(0) = "Series"
                Else
                    ReDim etiqDesplegables_Obs(0)
                    etiqDesplegables_Obs(0) = "Series"
                End If
            End If

            ' One text column per dropdown label; TITULOS later fills one row per series.
            For i = 0 To contador - 1
                Dim newcolumn As DataColumn
                If observed = False Then
                    newcolumn = New DataColumn(etiqDesplegables(i).ToString)
                    DT_Datos_Series.Columns.Add(newcolumn)

                Else
                    Dim newColumn_Obs As DataColumn
                    newColumn_Obs = New DataColumn(etiqDesplegables_Obs(i).ToString)
                    DT_Datos_Series_Obs.Columns.Add(newColumn_Obs)
                End If
            Next
            ' An empty CONFIGTABLA fails, but an absent one skips this block, so the code left by
            ' the previous read stays in force.
            ElemString = LectorComand.DameValor("CONFIGTABLA", 0)

            If ElemString <> "False" Then
                If ElemString <> "" Then
                    Dim Fechforma As New FormatoFecha
                    ' The dialog receives this object and is shown only for positive codes, unless
                    ' refrescar asks to reuse the saved code.
                    Fechforma.AsignarDatos = Me

                    Try
                        If observed = False Then
                            CodFecha = Convert.ToDouble(ElemString)
                            'Se activa el estatus para poder avanzar
                            Status(1) = True
                            If CodFecha > 0 Then
                                If refrescar = False Then Fechforma.ShowDialog() Else CodFecha = Cod_fec_Refresh
                            End If
                        Else
                            ' An observed read must match the simulated X layout. With a negative
                            ' simulated code, a code below 1 must map to the same column count in
                            ' ConfigTabla; with a zero or positive simulated code, the observed
                            ' code minus its series count must equal the simulated numColumFech.
                            CodFecha_Obs = Convert.ToDouble(ElemString)
                            Status(1) = True
                            If CodFecha < 0 Then
                                If CodFecha_Obs > 0 Then
                                    If refrescar = False Then Fechforma.ShowDialog() Else CodFecha_Obs = Cod_fecObs_Refresh
                                End If

                                ' Both ConfigTabla calls run with observados True, so codes -11,
                                ' -12 and -15 all count 2 here; the recomputation below switches
                                ' observados off so numColumFech gets the same 0 the simulated
                                ' read uses, and every SERIES column counts as a series.
                                If CodFecha_Obs < 1 Then
                                    'La negativa se ha insertado por comando
                                    If Me.ConfigTabla(CodFecha_Obs) <> Me.ConfigTabla(CodFecha) Then
                                        MsgBox("El formato de fecha de las series observadas no coincide con las actuales.", MsgBoxStyle.Critical, "Atención")
                                        Me.observados = False
                                        ' Re-applies the simulated code with observados off, so
                                        ' TipoSerie and TituloEjeX are set as by a simulated read.
                                        Me.ConfigTabla(Me.CodFecha)
                                        LectCorrecta = False
                                        Exit Sub
                                    Else
                                        Me.observados = False
                                        numColumFech = Me.ConfigTabla(CodFecha_Obs)
                                        Me.observados = True

                                    End If

                                Else
                                    MsgBox("El formato de fecha de las series observadas no coincide con las actuales.", MsgBoxStyle.Critical, "Atención")
                                    LectCorrecta = False
                                    Exit Sub
                                End If
                            Else
                                ' Example: a simulated CONFIGTABLA 5 with 3 series leaves
                                ' numColumFech 2, so an observed file with 4 series needs
                                ' CONFIGTABLA 6.
                                If numColumFech <> CodFecha_Obs - numResult Then
                                    MsgBox("El formato de fecha de las series observadas no coincide con las actuales.", MsgBoxStyle.Critical, "Atención")
                                    LectCorrecta = False
                                    Exit Sub
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        MsgBox("Ha habido un error en la lectura de la etiquieta CONFIGTABLA", MsgBoxStyle.Critical, "Atención")
                        LectCorrecta = False
                        Exit Sub
                    End Try

                Else
                    MsgBox("La etiqueta CONFIGTABLA es obligatoria", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                End If
            End If
            ' Saved after every read so a later read with refrescar set reuses these codes without
            ' the dialog.
            Cod_fec_Refresh = CodFecha : Cod_fecObs_Refresh = CodFecha_Obs
            If observed = False Then
                ' A positive code is the total column count of each SERIES line. With
                ' CONFIGTABLA 5 and NUMEROSERIES 3, the first 2 columns are X values.
                If CodFecha > 0 Then
                    numColumFech = CodFecha - numResult
                    TipoSerie = TipoSeries.SerieString
                Else
                    ' Zero and negative codes take their X-column count from ConfigTabla; codes it
                    ' does not list come back as themselves, so an unknown negative code fails the
                    ' check below.
                    numColumFech = ConfigTabla(CodFecha)

                End If
                If numColumFech < 0 Then
                    MsgBox("El código de la etiqueta CONFIGTABLA no se reconoce. Consulte el manual.", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                End If
            End If

            ' TITULOS holds one line per dropdown level after a leading line; each line lists
            ' quoted names, first the numColumFech X-column headers, then one name per series.
            ElemString = LectorComand.DameValor("TITULOS", 0)
            Try
                If ElemString <> "False" Then
                    Generic = Split(ElemString, vbNewLine)
                    MatrixTitulos = New String(contador - 1, numResult - 1) {}
                    ElemString = Generic(1)
                    ElemString = ElemString.Trim(" ")
                    ElemString = ElemString.Trim(Chr(9))

                    Dim NuevaSerie As String() = Split(ElemString, Chr(34))

                    ' Splitting on double quotes, n quoted names give 2n + 1 pieces with the names
                    ' at odd indices, so Length / 2 - 0.5 is n. With two X headers and three
                    ' series, 11 pieces give 5 names, and 5 - 2 must equal NUMEROSERIES 3.
                    If numResult <> NuevaSerie.Length / 2 - 0.5 - numColumFech Then ' esta es la que debería ser igual que la del comando numseries
                        MsgBox("El número de nombres que aparecen en la etiqueta títulos <TITULOS> no coincide con el número de series.", MsgBoxStyle.Critical, "Atención")
                        LectCorrecta = False
                        Exit Sub
                    End If

                    For i = 1 To contador
                        Dim acumul As Double
                        ElemString = Generic(i)
                        ElemString = ElemString.Trim(" ")
                        ElemString = ElemString.Trim(Chr(9))

                        NuevaSerie = Split(ElemString, Chr(34))

                        ' The upper bound Length / 2 - 1.5 is the last name index n - 1; name
                        ' number acumul sits at piece 2 * acumul + 1 and is stored under series
                        ' acumul - numColumFech.
                        For acumul = numColumFech To NuevaSerie.Length / 2 - 1.5
                            MatrixTitulos(i - 1, acumul - numColumFech) = NuevaSerie(2 * acumul + 1)
                        Next
                    Next

                    If observed = False Then

                        ' The generated monthly codes get fixed X names; code -13 leaves NomAcum
                        ' as it was; other codes take the X headers from the last TITULOS line
                        ' parsed.
                        Select Case Me.CodFecha
                            Case -15, -12, -11
                                ReDim NomAcum(1)
                                NomAcum(0) = "Mes" : NomAcum(1) = "Año"

                            Case -13

                            Case -14
                                ReDim NomAcum(1)
                                NomAcum(0) = "Mes" : NomAcum(1) = "Año"

                            Case Else
                                ReDim NomAcum(numColumFech - 1)
                                For Acumul = 0 To numColumFech - 1
                                    NomAcum(Acumul) = NuevaSerie(2 * Acumul + 1)
                                Next

                        End Select

                        ' Each series becomes a row holding its name at every dropdown level, in
                        ' TITULOS order, which is also the order of the value columns.
                        For i = 0 To numResult - 1
                            Me.DT_Datos_Series.Rows.Add()
                            For j = 0 To contador - 1
                                Me.DT_Datos_Series.Rows(i)(j) = MatrixTitulos(j, i)

                            Next
                        Next

                    Else
                        For i = 0 To numResult - 1
                            Me.DT_Datos_Series_Obs.Rows.Add()
                            For j = 0 To contador - 1
                                Me.DT_Datos_Series_Obs.Rows(i)(j) = MatrixTitulos(j, i)

                            Next
                        Next
                    End If
                    Status(2) = True
                Else
                    MsgBox("La etiqueta TITULOS es obligatoria", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox("Ha ocurrido un error en la lectura de la etiqueta <TITULOS>.", MsgBoxStyle.Critical, "Atención")
                LectCorrecta = False
                Exit Sub

            End Try
            ' VALORESX is cleaned before splitting on tabs: line breaks at the ends and all spaces
            ' go, every .000 is removed and escaped angle brackets are restored, so 1.000, tab,
            ' 2.000 gives 1 and 2. Only code -14 requires this tag.
            ElemString = LectorComand.DameValor("VALORESX", 0)
            If ElemString <> "False" And (ElemString <> "") Then
                ElemString = ElemString.TrimEnd(Chr(10))
                ElemString = ElemString.Trim(Chr(13))
                ElemString = ElemString.Trim(Chr(10))
                ElemString = ElemString.Replace(" ", "")
                ElemString = ElemString.Replace(".000", "")
                ElemString = ElemString.Replace("&lt;", "<")
                ElemString = ElemString.Replace("&gt;", ">")
                vectorvaloresX = Split(ElemString, Chr(9))

            Else
                If CodFecha = -14 Then
                    MsgBox("Ha ocurrido un error en la lectura de la etiqueta <VALORESX>.", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                End If
            End If

            ' Without SERIESTABLA the SERIES tag of the same file holds the values.
            ElemString = LectorComand.DameValor("SERIESTABLA", 0)
            If ElemString = "False" Then
                'Series incluidas en el nombre de arhivo

                rutaArchivoValores = RutaArchiv
                SerieTabla = False
            Else
                'Series Tabla en otro archivo:

                Dim RutaArch() As String = ElemString.Split(Chr(34))
                ' A quoted path is taken from between the first pair of quotes; an unquoted one is
                ' the whole value. An existing path is used directly, otherwise it is looked up in
                ' the folder of the tagged file.
                Dim codR As Integer = 0
                ' In this single-line If both trims belong to the Else branch, so only an unquoted
                ' path is trimmed of line breaks.
                If RutaArch.Length > 1 Then codR = 1 Else codR = 0 : RutaArch(0) = RutaArch(0).Trim(Chr(13)) : RutaArch(0) = RutaArch(0).Trim(Chr(10))

                If IO.File.Exists(RutaArch(codR)) Then
                    rutaArchivoValores = RutaArch(codR)
                Else
                    rutaArchivoValores = Left(RutaArchiv, InStrRev(RutaArchiv, "\")) & RutaArch(codR)
                    If IO.File.Exists(rutaArchivoValores) = False Then
                        MsgBox("No se encuentra el archivo especificado en SERIESTABLA.", MsgBoxStyle.Critical, "Atención")
                        LectCorrecta = False
                        Exit Sub
                    End If
                End If
                SerieTabla = True
            End If
            ' After spaces are removed, CODELEMENTOS is split on carriage returns and, like
            ' CONFIGTITULOS, has one leading and one trailing piece around one line per dropdown
            ' level. Code -14 needs the tag and, on a mismatch, exactly 5 pieces; for other codes
            ' a mismatch discards the codes so they are generated below.
            ElemString = LectorComand.DameValor("CODELEMENTOS", 0)
            If ElemString <> "False" And ElemString <> "" Then
                ElemString = ElemString.Replace(" ", "")
                Per = ElemString.Split(Chr(13))

                If Per.Length - 2 <> contador Then

                    Select Case Me.CodFecha

                        Case -14
                            If Per.Length <> 5 Then
                                MsgBox("Faltan líneas de códigos en la etiqueta <CODELEMENTOS>.", MsgBoxStyle.Critical, "Atención")
                                LectCorrecta = False
                                Exit Sub
                            End If

                        Case Else
                            MsgBox("No coinciden las líneas de códigos de <CODELEMENTOS> con el número de títulos (desplegables). No se utilizarán estos códigos.")
                            Per = Nothing

                    End Select
                End If

            Else
                Select Case Me.CodFecha

                    Case -14
                        MsgBox("Ha ocurrido un error en la lectura de la etiqueta <CODELEMENTOS>.", MsgBoxStyle.Critical, "Atención")
                        LectCorrecta = False
                        Exit Sub

                End Select
            End If

            For i = 1 To contador
                ' A DataColumn can belong to only one table, so each new column is added to just
                ' the table of the current read.
                Dim newCols = New DataColumn("Cod_" & i, Type.GetType("System.Int32"))
                If observed = False Then DT_Datos_Codigos.Columns.Add(newCols)
                If observed = True Then DT_Datos_CodigosObserv.Columns.Add(newCols)
            Next


            If observed = False Then
                For i = 1 To contador
                    ' Without explicit codes, a level's code is the 1-based position of the row's
                    ' name among that column's distinct names in order of first appearance: names
                    ' A, B, A give 1, 2, 1. Code rows are added during the first level only.
                    If Per Is Nothing Then

                        Dim PlantillaConsulta As DataView = Me.DT_Datos_Series.Select().CopyToDataTable().DefaultView
                        Dim DT_NomDesplegabVal As DataTable
                        DT_NomDesplegabVal = PlantillaConsulta.ToTable(True, Me.DT_Datos_Series.Columns(i - 1).ColumnName)

                        For j = 0 To Me.DT_Datos_Series.Rows.Count - 1
                            If i = 1 Then Me.DT_Datos_Codigos.Rows.Add()

                            For k = 0 To DT_NomDesplegabVal.Rows.Count - 1
                                If Me.DT_Datos_Series.Rows(j)(i - 1) = DT_NomDesplegabVal.Rows(k)(0) Then

                                    Me.DT_Datos_Codigos.Rows(j)(i - 1) = k + 1
                                    Exit For
                                End If
                            Next
                        Next
                    Else

                        ' Explicit codes: line i of CODELEMENTOS is split on tabs and, like a
                        ' SERIES line, starts with numColumFech X columns, so entry j belongs to
                        ' series j - numColumFech.
                        Dim CodigosLinea() As String = Split(Per(i), vbTab)

                        For j = numColumFech To Me.DT_Datos_Series.Rows.Count - 1 + numColumFech
                            If i = 1 Then Me.DT_Datos_Codigos.Rows.Add()
                            Me.DT_Datos_Codigos.Rows(j - numColumFech)(i - 1) = CodigosLinea(j)
                        Next

                    End If
                Next

            Else
                For i = 1 To contador
                    If Per Is Nothing Then

                        Dim PlantillaConsulta As DataView = Me.DT_Datos_Series_Obs.Select().CopyToDataTable().DefaultView
                        Dim DT_NomDesplegabVal As DataTable
                        DT_NomDesplegabVal = PlantillaConsulta.ToTable(True, Me.DT_Datos_Series_Obs.Columns(i - 1).ColumnName)

                        For j = 0 To Me.DT_Datos_Series_Obs.Rows.Count - 1
                            If i = 1 Then Me.DT_Datos_CodigosObserv.Rows.Add()

                            For k = 0 To DT_NomDesplegabVal.Rows.Count - 1
                                If Me.DT_Datos_Series_Obs.Rows(j)(i - 1) = DT_NomDesplegabVal.Rows(k)(0) Then

                                    Me.DT_Datos_CodigosObserv.Rows(j)(i - 1) = k + 1
                                    Exit For
                                End If
                            Next
                        Next
                    Else

                        Dim CodigosLinea() As String = Split(Per(i), vbTab)

                        For j = numColumFech To Me.DT_Datos_Series_Obs.Rows.Count - 1 + numColumFech
                            If i = 1 Then Me.DT_Datos_CodigosObserv.Rows.Add()

                            Me.DT_Datos_CodigosObserv.Rows(j - numColumFech)(i - 1) = CodigosLinea(j)

                        Next

                    End If
                Next
            End If

            ' The date range belongs to the code of the current read, simulated or observed.
            Dim id As Integer = 0
            If Not observed Then
                id = CodFecha
            Else
                id = CodFecha_Obs

            End If

            ' Codes -15 to -11 need all four date tags; any missing or empty one jumps to the
            ' shared error block, and Fechas_Leidas only skips that block.
            If (-16 < id) And (id < -10) Then

                ElemString = LectorComand.DameValor("ANIINI", 0)
                If ElemString <> "False" And ElemString <> "" Then Aniini = Convert.ToInt32(ElemString) Else GoTo Faltan_Datos_Fechas
                ElemString = LectorComand.DameValor("MESINI", 0)
                If ElemString <> "False" And ElemString <> "" Then mesini = Convert.ToInt32(ElemString) Else GoTo Faltan_Datos_Fechas
                ElemString = LectorComand.DameValor("ANIFIN", 0)
                If ElemString <> "False" And ElemString <> "" Then anifin = Convert.ToInt32(ElemString) Else GoTo Faltan_Datos_Fechas
                ElemString = LectorComand.DameValor("MESFIN", 0)
                If ElemString <> "False" And ElemString <> "" Then mesfin = Convert.ToInt32(ElemString) Else GoTo Faltan_Datos_Fechas
                GoTo Fechas_Leidas
Faltan_Datos_Fechas:
                MsgBox("Falta información relativa a la Fecha.", MsgBoxStyle.Critical, "Atención")
                LectCorrecta = False
                Exit Sub

Fechas_Leidas:
            End If
            ' Builds month/year labels from the start to the end month inclusive: 11/2000 to
            ' 2/2001 gives 11/2000, 12/2000, 1/2001 and 2/2001, the loop stopping when the month
            ' passes MESFIN in the end year.
            If CodFecha = -14 Then
                Dim Anibucle As Integer = Aniini, Mesbucle As Integer = mesini
                ReDim vectMeses(0)
                vectMeses(0) = Mesbucle & "/" & Anibucle
                Mesbucle += 1
                If Mesbucle > 12 Then Mesbucle = 1 : Anibucle += 1
                While Anibucle <= anifin
                    If Anibucle = anifin Then
                        If Mesbucle > mesfin Then Exit While
                    End If

                    ReDim Preserve vectMeses(vectMeses.Length)
                    vectMeses(vectMeses.Length - 1) = Mesbucle & "/" & Anibucle
                    Mesbucle += 1
                    If Mesbucle > 12 Then Mesbucle = 1 : Anibucle += 1
                End While
            End If
            ' GARANTIAS is split like CODELEMENTOS: piece 1 is the tab-separated header and pieces
            ' 2 to Length - 2 are rows, the last piece being the trailing line. The final
            ' tab-separated entry of the header and of each row is dropped, each line being
            ' expected to end with a tab.
            ElemString = Me.LectorComand.DameValor("GARANTIAS", 0)
            If ElemString <> "False" And ElemString <> "" Then
                ElemString = ElemString.Replace(" ", "")
                Dim Garant() As String = ElemString.Split(Chr(13))
                Dim array() As String = Garant(1).Split(Chr(9))

                For i = 0 To array.Length - 2
                    Dim columna As DataColumn = New DataColumn(array(i).Trim(Chr(10)), Type.GetType("System.String"))
                    If observed = False Then DT_Garantias.Columns.Add(columna)
                    If observed = True Then DT_GarantiasObserv.Columns.Add(columna)

                Next

                For i = 2 To Garant.Length - 2
                    array = Nothing  'Lo pongo a nothing  para que se limpie.
                    array = Garant(i).Split(Chr(9))
                    ReDim Preserve array(array.Length - 2)
                    If observed = False Then DT_Garantias.Rows.Add(array)
                    If observed = True Then DT_GarantiasObserv.Rows.Add(array)
                Next

            End If

            ' Values are read only after every tag above has been accepted.
            LecturaValores(observed)
        Else
                MsgBox("No se ha podido leer el archivo. Puede que haya algún error en las etiquetas.", MsgBoxStyle.Critical, "Atención")
                LectCorrecta = False
        End If
    End Sub

    ''' <summary>
    ''' Builds the raw value grid from the SERIES tag or the separate values file, splits it into X
    ''' columns and series, then builds the abscissas for the current code. It reads SerieTabla and
    ''' numColumFech as LecturaDetallada left them, so it belongs right after that method.
    ''' </summary>
    Public Sub LecturaValores(ByVal observad As Boolean)
        Dim valores(,) As Double
        Dim Resumen As String = "" ' Ya lo había arriiba, pero se carga.
        If Me.SerieTabla = False Then

            Try

                'Series en el mismo archivo
                Resumen = Me.LectorComand.DameValor("SERIES", 0)
                ' Two characters come off each end, the line breaks around the tag's content when
                ' it starts and ends on its own lines.
                Resumen = Resumen.Remove(0, 2)
                Resumen = Resumen.Remove(Resumen.Length - 2, 2)
            Catch ex As Exception
                MsgBox("Ha habido un error en la lectura de la etiquieta SERIES", MsgBoxStyle.Critical, "Atención")
                LectCorrecta = False
                Exit Sub
            End Try
        Else
            'Series en un archivo a parte:

            If IO.File.Exists(rutaArchivoValores) Then
                Resumen = My.Computer.FileSystem.ReadAllText(rutaArchivoValores, System.Text.Encoding.Default)
            Else
                MsgBox("No se encuentra el archivo " & rutaArchivoValores & ".", MsgBoxStyle.Critical, "Atención")
                LectCorrecta = False
                Exit Sub
            End If
        End If

        ' A trailing line break would leave an empty last line; it is dropped so every remaining
        ' line is one time step.
        Dim Lineas() As String = Split(Resumen, vbNewLine)
        If Lineas(Lineas.Length - 1) = "" Then ReDim Preserve Lineas(Lineas.Length - 2)


        Try

            For i = 0 To Lineas.Length - 1
                Dim stat As String = Lineas(i)
                stat = stat.TrimEnd(Chr(9))
                stat = stat.TrimEnd(" ")
                Lineas(i) = stat
            Next

            ' The first line must hold at least the X columns plus the NUMEROSERIES columns: code
            ' -2, with 2 X columns, and 3 series need at least 5 columns.
            Dim Elementos() As String = Split(Lineas(0), Chr(9))
            If Elementos.Length < numColumFech + numResult Then
                MsgBox("El número de columnas con resultados es inferior al número de series que se ha indicado en NUMEROSERIES.", MsgBoxStyle.Critical, "Atención")
                LectCorrecta = False
                Exit Sub
            ElseIf Elementos.Length = 1 Then
                If Me.CodFecha <> 0 Then LectCorrecta = False : Exit Sub
            End If

            ReDim valores(Elementos.Length - 1, Lineas.Length - 1)
            For i = 0 To Lineas.Length - 1
                Lineas(i) = Lineas(i).TrimEnd(Chr(9))
                Elementos = Nothing
                Elementos = Split(Lineas(i), vbTab)
                If Elementos.Length = 1 Then
                    LectCorrecta = False
                    Exit Sub
                End If
                For j = 0 To Elementos.Length - 1

                    valores(j, i) = Convert.ToDouble(Elementos(j))
                Next
            Next

            ' Columns after the X columns become series rows: with 5 columns and numColumFech 2,
            ' the matrix gets 3 rows, each as long as the line count. The width here comes from
            ' the last line read.
            If observad = False Then
                ReDim MatrixValores(Elementos.Length - numColumFech - 1, Lineas.Length - 1)

                For i = 0 To Lineas.Length - 1
                    For j = 0 To Elementos.Length - numColumFech - 1

                        MatrixValores(j, i) = valores(j + numColumFech, i)
                    Next
                Next
            Else
                ReDim MatrixValores_Obs(Elementos.Length - numColumFech - 1, Lineas.Length - 1)

                For i = 0 To Lineas.Length - 1
                    For j = 0 To Elementos.Length - numColumFech - 1

                        MatrixValores_Obs(j, i) = valores(j + numColumFech, i)
                    Next
                Next

            End If
        Catch ex As Exception
            MsgBox("Hay algún error en la matriz de <SERIES>.", MsgBoxStyle.Critical, "Atención")
            LectCorrecta = False
            Exit Sub
        End Try

        Try
            Dim Val_cod As Integer = 0
            If observad = False Then
                Val_cod = CodFecha
            Else
                Val_cod = CodFecha_Obs
            End If
            ' The abscissa follows the current read's code. Dates are built as text and parsed
            ' with the current culture, so that culture's day-month-year order decides how the
            ' pieces are read.
            Select Case Val_cod
                ' Code 0 numbers the time steps 1, 2, 3 and so on.
                Case 0
                    Dim Abci(Lineas.Length - 1) As Double
                    For i = 0 To Abci.Length - 1
                        Abci(i) = i + 1

                    Next
                    If observad = False Then
                        Me.Abcisas = Abci

                        ReDim Me.Abcisas_Separadas(0, Me.Abcisas.Length - 1)

                        For i = 0 To Me.Abcisas.length - 1
                            Me.Abcisas_Separadas(0, i) = Me.Abcisas(i)

                        Next
                    Else
                        Me.Abcisas_Obs = Abci

                        ReDim Me.Abcisas_Separadas_Obs(0, Me.Abcisas_Obs.Length - 1)

                        For i = 0 To Me.Abcisas_Obs.length - 1
                            Me.Abcisas_Separadas_Obs(0, i) = Me.Abcisas_Obs(i)

                        Next

                    End If

                ' Column 0 is a year, shown as 1 January of that year.
                Case -1
                    Dim Abci(Lineas.Length - 1) As Date

                    For i = 0 To Lineas.Length - 1

                        Abci(i) = Convert.ToDateTime("1-1-" & valores(0, i))
                    Next
                    If observad = False Then
                        Me.Abcisas = Abci

                        ReDim Me.Abcisas_Separadas(0, Me.Abcisas.Length - 1)

                        For i = 0 To Me.Abcisas.length - 1
                            Me.Abcisas_Separadas(0, i) = valores(0, i)

                        Next
                    Else
                        Me.Abcisas_Obs = Abci

                        ReDim Me.Abcisas_Separadas_Obs(0, Me.Abcisas_Obs.Length - 1)

                        For i = 0 To Me.Abcisas_Obs.length - 1
                            Me.Abcisas_Separadas_Obs(0, i) = valores(0, i)

                        Next

                    End If

                ' Columns 0 and 1 form day 1 of a month; both stay in the separated rows in file
                ' order.
                Case -2
                    Dim Abci(Lineas.Length - 1) As Date

                    For i = 0 To Lineas.Length - 1

                        Abci(i) = Convert.ToDateTime("1-" & valores(0, i) & "-" & valores(1, i))
                    Next

                    If observad = False Then
                        Me.Abcisas = Abci

                        ReDim Me.Abcisas_Separadas(1, Me.Abcisas.Length - 1)

                        For i = 0 To Me.Abcisas.length - 1
                            Me.Abcisas_Separadas(0, i) = valores(0, i)
                            Me.Abcisas_Separadas(1, i) = valores(1, i)

                        Next
                    Else
                        Me.Abcisas_Obs = Abci

                        ReDim Me.Abcisas_Separadas_Obs(1, Me.Abcisas_Obs.Length - 1)

                        For i = 0 To Me.Abcisas_Obs.length - 1
                            Me.Abcisas_Separadas_Obs(0, i) = valores(0, i)
                            Me.Abcisas_Separadas_Obs(1, i) = valores(1, i)

                        Next

                    End If
                ' Three columns joined with dashes form a full date.
                Case -3
                    Dim Abci(Lineas.Length - 1) As Date
                    For i = 0 To Lineas.Length - 1
                        Abci(i) = Convert.ToDateTime(valores(0, i) & "-" & valores(1, i) & "-" & valores(2, i))

                    Next

                    If observad = False Then
                        Me.Abcisas = Abci

                        ReDim Me.Abcisas_Separadas(2, Me.Abcisas.Length - 1)

                        For i = 0 To Me.Abcisas.length - 1
                            Me.Abcisas_Separadas(0, i) = valores(0, i)
                            Me.Abcisas_Separadas(1, i) = valores(1, i)
                            Me.Abcisas_Separadas(2, i) = valores(2, i)

                        Next
                    Else
                        Me.Abcisas_Obs = Abci

                        ReDim Me.Abcisas_Separadas_Obs(2, Me.Abcisas_Obs.Length - 1)

                        For i = 0 To Me.Abcisas_Obs.length - 1
                            Me.Abcisas_Separadas_Obs(0, i) = valores(0, i)
                            Me.Abcisas_Separadas_Obs(1, i) = valores(1, i)
                            Me.Abcisas_Separadas_Obs(2, i) = valores(2, i)

                        Next
                    End If
                ' Column 0 is a week number shown as a text label.
                Case -4
                    Dim Abci(Lineas.Length - 1) As String

                    For i = 0 To Lineas.Length - 1
                        Abci(i) = "Semana " & valores(0, i)
                    Next

                    If observad = False Then
                        Me.Abcisas = Abci

                        ReDim Me.Abcisas_Separadas(0, Me.Abcisas.Length - 1)

                        For i = 0 To Me.Abcisas.length - 1
                            Me.Abcisas_Separadas(0, i) = valores(0, i)

                        Next
                    Else
                        Me.Abcisas_Obs = Abci

                        ReDim Me.Abcisas_Separadas_Obs(0, Me.Abcisas_Obs.Length - 1)

                        For i = 0 To Me.Abcisas_Obs.length - 1
                            Me.Abcisas_Separadas_Obs(0, i) = valores(0, i)


                        Next
                    End If

                ' Day 1 and year 2000 are fixed, so only column 0 varies between dates.
                Case -5
                    Dim Abci(Lineas.Length - 1) As Date


                    For i = 0 To Lineas.Length - 1
                        Abci(i) = Convert.ToDateTime("1-" & valores(0, i) & "-2000")
                    Next

                    If observad = False Then
                        Me.Abcisas = Abci

                        ReDim Me.Abcisas_Separadas(0, Me.Abcisas.Length - 1)

                        For i = 0 To Me.Abcisas.length - 1
                            Me.Abcisas_Separadas(0, i) = valores(0, i)

                        Next
                    Else
                        Me.Abcisas_Obs = Abci

                        ReDim Me.Abcisas_Separadas_Obs(0, Me.Abcisas_Obs.Length - 1)

                        For i = 0 To Me.Abcisas_Obs.length - 1
                            Me.Abcisas_Separadas_Obs(0, i) = valores(0, i)


                        Next
                    End If

                Case -6
                    MsgBox("Aún no está programado este tipo de formato de fecha. Disculpe las molestias.", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                Case -7
                    MsgBox("Aún no está programado este tipo de formato de fecha. Disculpe las molestias.", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                Case -8
                    MsgBox("Aún no está programado este tipo de formato de fecha. Disculpe las molestias.", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub
                ' These codes generate one monthly date per line from MESINI/ANIINI to
                ' MESFIN/ANIFIN inclusive instead of reading X columns, and the month count must
                ' equal the line count. From 1/2000 to 12/2001 needs 24 lines: more months fail
                ' inside the loop, fewer fail after it.
                Case -15, -14, -12, -11
                    Dim Elementos(Lineas.Length - 1) As Date
                    If observad = False Then

                        ReDim Me.Abcisas_Separadas(1, Elementos.Length - 1)
                    Else
                        ReDim Me.Abcisas_Separadas_Obs(1, Elementos.Length - 1)

                    End If

                    Dim iterr, MesVar, periodo As Integer
                    iterr = 0
                    MesVar = mesini
                    periodo = Aniini
                    While periodo < anifin + 1
                        ' Stops at the month after the end month in the end year; when the end
                        ' month is 12, the year rollover ends the loop through the While condition
                        ' instead.
                        If MesVar = mesfin + 1 And periodo = anifin Then Exit While
                        If iterr = Lineas.Length Then
                            MsgBox("No coinciden las fechas con la longitud de las series.", vbCritical, "Atención")
                            Me.LectCorrecta = False
                            Exit Sub
                        Else
                            Elementos(iterr) = Convert.ToDateTime("1-" & MesVar & "-" & periodo)
                            If observad = False Then
                                Me.Abcisas_Separadas(0, iterr) = MesVar
                                Me.Abcisas_Separadas(1, iterr) = periodo
                            Else
                                Me.Abcisas_Separadas_Obs(0, iterr) = MesVar
                                Me.Abcisas_Separadas_Obs(1, iterr) = periodo
                            End If

                            MesVar += 1
                            If MesVar > 12 Then MesVar = 1 : periodo += 1
                            iterr += 1
                        End If

                    End While
                    If iterr <> Lineas.Length Then
                        MsgBox("No coinciden las fechas con la longitud de las series.", vbCritical, "Atención")
                        Me.LectCorrecta = False
                        Exit Sub
                    End If
                    If observad = False Then
                        Me.Abcisas = Elementos
                    Else
                        Me.Abcisas_Obs = Elementos
                    End If

                Case -13
                    MsgBox("Aún no está programado este tipo de formato de fecha. Disculpe las molestias.", MsgBoxStyle.Critical, "Atención")
                    LectCorrecta = False
                    Exit Sub

                ' Positive codes and any others: each line's X columns are joined with dashes as
                ' its label, so 3 and 2001 give 3-2001, and the separated rows keep each column.
                Case Else

                    Dim Elementos(Lineas.Length - 1) As String
                    For i = 0 To Lineas.Length - 1

                        For j = 0 To numColumFech - 1
                            Elementos(i) = Elementos(i) & valores(j, i) & "-"
                        Next
                        Elementos(i) = Elementos(i).TrimEnd("-"c)
                    Next
                    If observad = False Then

                        Me.Abcisas = Elementos

                        ReDim Me.Abcisas_Separadas(numColumFech - 1, Me.Abcisas.Length - 1)

                        For i = 0 To Me.Abcisas.length - 1
                            For j = 0 To numColumFech - 1
                                Me.Abcisas_Separadas(j, i) = valores(j, i)

                            Next
                        Next
                    Else
                        Me.Abcisas_Obs = Elementos

                        ReDim Me.Abcisas_Separadas_Obs(numColumFech - 1, Me.Abcisas_Obs.Length - 1)

                        For i = 0 To Me.Abcisas_Obs.length - 1
                            For j = 0 To numColumFech - 1
                                Me.Abcisas_Separadas_Obs(j, i) = valores(j, i)

                            Next
                        Next
                    End If

            End Select


        Catch ex As Exception
            MsgBox("Ha habido algún error en la lectura de las abcisas del gráfico.", MsgBoxStyle.Critical, "Atención")
            LectCorrecta = False
        End Try
    End Sub

    ''' <summary>
    ''' Maps a zero or negative CONFIGTABLA code to the number of leading X columns in each SERIES
    ''' line, setting TipoSerie and TituloEjeX on the way. For -11, -12 and -15 it returns 0 on a
    ''' simulated read, whose dates LecturaValores generates, and 2 otherwise without touching
    ''' TipoSerie or TituloEjeX. Unlisted codes return themselves.
    ''' </summary>
    Public Function ConfigTabla(ByVal codigo As Double) As Integer
        Select Case codigo
            Case -1
                TipoSerie = TipoSeries.SerieAnual
                TituloEjeX = "Fecha"
                Return 1

            Case -2
                TipoSerie = TipoSeries.SerieMensual
                TituloEjeX = "Fecha"
                Return 2

            Case -3
                TipoSerie = TipoSeries.SerieDiaria
                TituloEjeX = "Fecha"
                Return 3

            Case -4
                TipoSerie = TipoSeries.SerieString
                TituloEjeX = "Fecha"
                Return 1

            Case -5
                TipoSerie = TipoSeries.SerieMensual
                TituloEjeX = "Fecha"
                Return 1

            Case -6
                TipoSerie = TipoSeries.SerieString
                TituloEjeX = "Fecha"
                Return 2

            Case -7
                TipoSerie = TipoSeries.SerieString
                TituloEjeX = "Fecha"
                Return 2

            Case -8
                TipoSerie = TipoSeries.SerieHoraria
                TituloEjeX = "Fecha"
                Return 4

            Case -11
                If observados = False Then
                    TipoSerie = TipoSeries.SerieMensual
                    TituloEjeX = "Fecha"
                    Return 0
                Else
                    Return 2
                End If

            Case -12
                If observados = False Then
                    TipoSerie = TipoSeries.SerieMensual
                    TituloEjeX = "Fecha"
                    Return 0
                Else
                    Return 2
                End If

            Case -13
                TipoSerie = TipoSeries.SerieMensual
                TituloEjeX = "Fecha"
                Return 3

            ' Code -14 leaves TituloEjeX unchanged.
            Case -14
                TipoSerie = TipoSeries.SerieMensual
                Return 0

            Case -15
                If observados = False Then
                    TipoSerie = TipoSeries.SerieMensual
                    TituloEjeX = "Fecha"
                    Return 0
                Else
                    Return 2
                End If

            Case Else
                Return codigo
        End Select
    End Function


#Region " EXPORTAR_BD "

    ''' <summary>
    ''' Writes selected series into ResulMensualHistor of the project database or of a fresh
    ''' RESULTADOS.mdb copy. Rows go to exportar.csv with the user's list separator, schema.ini
    ''' describes that file, and the database text driver imports it into a temporary table that is
    ''' appended and dropped. Year and month come from rows 1 and 0 of the separated abscissas, so
    ''' the loaded layout needs both rows.
    ''' </summary>
    Public Sub ExportarResultsToBD(Optional ByVal VisibleWindows As Boolean = True, Optional ByVal listResult As List(Of Integer) = Nothing, Optional ByVal inBDaqt As Boolean = True, Optional ByVal fromEvalHid As Boolean = False)
        Dim formBase As New Form
        formBase.Width = 320
        formBase.Height = 480
        formBase.ShowInTaskbar = False
        ' The options control is hosted on a plain form; when VisibleWindows is False the form is
        ' never shown and listResult supplies the codes.
        Dim form1 As New ExportarToBD
        form1.Parent = formBase
        If listResult IsNot Nothing Then
            form1.CodigosResultados = listResult
        End If
        form1.BDfromProyecto = inBDaqt
        If VisibleWindows Then
            formBase.ShowDialog()
            ' Cancelling the dialog ends the export before any file is written.
            If Not form1.DialogResultOk Then Exit Sub
        End If

        ' The progress window must exist before the database steps below update its label.
        CreateFormAvisos()

        'Se lee la BD y se preparan los datos para insertar
        Dim tbCodigos As DataTable = Me.DameContenidoCodigos()
        Dim listCodigos As List(Of Integer)
        If VisibleWindows Then
            listCodigos = form1.CodigosResultados
        Else
            listCodigos = listResult
        End If

        ' An empty selection stops before the progress window is shown or any file is touched.
        If listCodigos IsNot Nothing Then
            If listCodigos.Count = 0 Then
                MsgBox("No hay resultados seleccionados para exportar.")
                Exit Sub
            End If
        End If

        mAvisos.MensajeLabel = "Preparando la base de datos para exportar..."
        FormAvisos.Show()

        ' Project database: earlier ResulMensualHistor rows are deleted. New database: the
        ' template is copied over RESULTADOS.mdb.
        If form1.BDfromProyecto Then
            If Not PrepararBD() Then
                FormAvisos.Close()
                Exit Sub
            End If

        Else
            If Not CrearNuevaBD() Then
                FormAvisos.Close()
                Exit Sub
            End If
        End If

        mAvisos.MensajeLabel = "Preparando los resultados para exportar..."

        Try
            ' Row i of the codes table is series i for DameSerie and DameLeySeparX, so codes and
            ' values pair by position. Only rows whose first code is in the selection are written.
            If fromEvalHid = False Then
                Using HidSw As New StreamWriter(Path.Combine(Me.rutaEscenario, "exportar.csv"), False, System.Text.Encoding.Default)
                    HidSw.WriteLine("CodElemento" & originalListSeparator & "CodEscenario" & originalListSeparator & "Annio" & originalListSeparator & "Mes" & originalListSeparator & "Valor" & originalListSeparator & "TipoDato" & originalListSeparator & "CodDato")
                    For i = 0 To tbCodigos.Rows.Count - 1
                        If listCodigos.Contains(tbCodigos.Rows(i)(0)) Then
                            Dim Serie() As String = Me.DameSerie(i)
                            Dim FechaLey = Me.DameLeySeparX(i)
                            ' Rows whose first code is 40 take the element code from the third
                            ' code column and a fixed data type of 302; other rows take the
                            ' element from the second column and the data type from the third.
                            If tbCodigos.Rows(i)(0) = 40 Then
                                For j = 0 To Serie.Length - 1
                                    HidSw.WriteLine($"{tbCodigos.Rows(i)(2)}{originalListSeparator}{Me.CodEscenario}{originalListSeparator}{FechaLey(1, j)}{originalListSeparator}{FechaLey(0, j)}{originalListSeparator}{Serie(j)}{originalListSeparator}302{originalListSeparator}0")
                                Next
                            Else
                                For j = 0 To Serie.Length - 1
                                    HidSw.WriteLine($"{tbCodigos.Rows(i)(1)}{originalListSeparator}{Me.CodEscenario}{originalListSeparator}{FechaLey(1, j)}{originalListSeparator}{FechaLey(0, j)}{originalListSeparator}{Serie(j)}{originalListSeparator}{tbCodigos.Rows(i)(2)}{originalListSeparator}0")
                                Next
                            End If

                        End If
                    Next
                End Using
            Else
                ' Here every row is written, with the element code from the first column and the
                ' data type from the second.
                Using HidSw As New StreamWriter(Path.Combine(Me.rutaEscenario, "exportar.csv"), False, System.Text.Encoding.Default)
                    HidSw.WriteLine("CodElemento" & originalListSeparator & "CodEscenario" & originalListSeparator & "Annio" & originalListSeparator & "Mes" & originalListSeparator & "Valor" & originalListSeparator & "TipoDato" & originalListSeparator & "CodDato")
                    For i = 0 To tbCodigos.Rows.Count - 1
                        Dim Serie() As String = Me.DameSerie(i)
                        Dim FechaLey = Me.DameLeySeparX(i)


                        For j = 0 To Serie.Length - 1
                            HidSw.WriteLine($"{tbCodigos.Rows(i)(0)}{originalListSeparator}{Me.CodEscenario}{originalListSeparator}{FechaLey(1, j)}{originalListSeparator}{FechaLey(0, j)}{originalListSeparator}{Serie(j)}{originalListSeparator}{tbCodigos.Rows(i)(1)}{originalListSeparator}0")
                        Next

                    Next
                End Using
            End If
        Catch ex As Exception
            MsgBox("Se ha producido un error en el procesamiento de los resultados.", vbCritical)
            FormAvisos.Close()
            Exit Sub
        End Try

        mAvisos.MensajeLabel = "Exportando resultados a la Base de Datos..."
        ' schema.ini gives the text driver the delimiter and a point decimal, matching how the
        ' series values were formatted under the culture set in New.
        Using StrWIni As New StreamWriter(Me.rutaEscenario & "\schema.ini", False, System.Text.Encoding.Default)
            StrWIni.WriteLine("[exportar.csv]")
            StrWIni.WriteLine("DecimalSymbol = .")
            StrWIni.WriteLine("ColNameHeader = True")
            StrWIni.WriteLine("Format=Delimited(" & originalListSeparator & ")")
        End Using

        Try
            mBDexportar.AbrirBDA()
            ' SELECT INTO builds the temporary table from the CSV; it is then appended to
            ' ResulMensualHistor and dropped.
            mBDexportar.InserSQL("SELECT * INTO [ResulMensualHistor2] FROM [Text;Database=" & rutaEscenario & ";Hdr=Yes].[exportar.csv]")
            mBDexportar.InserSQL("INSERT INTO ResulMensualHistor SELECT * FROM ResulMensualHistor2;")
            mBDexportar.InserSQL("DROP TABLE ResulMensualHistor2;")
            mBDexportar.CerrarBDA()
        Catch ex As Exception
            MsgBox("Se ha producido un error al escribir los resultados en la base de datos.", MsgBoxStyle.Critical)
            ' The temporary table is dropped, where it was made, so that the next export can make it.
            Try
                mBDexportar.InserSQL("DROP TABLE ResulMensualHistor2;")
            Catch
            End Try
            mBDexportar.CerrarBDA()
            FormAvisos.Close()
            Exit Sub
        End Try
        FormAvisos.Close()

        ' The temporary files are removed when possible; deletion errors are ignored.
        Try
            File.Delete(Path.Combine(rutaEscenario, "exportar.csv"))
        Catch ex As Exception

        End Try
        Try
            File.Delete(Path.Combine(rutaEscenario, "schema.ini"))
        Catch ex As Exception

        End Try

        MsgBox("Exportación completa. Los resultados se encuentran en la tabla ResulMensualHistor.", vbInformation)
    End Sub
    ''' <summary>
    ''' Editor of the export target, set by PrepararBD or CrearNuevaBD before the import runs.
    ''' </summary>
    Private mBDexportar As EditorBDA
    ''' <summary>
    ''' Copies the bdAQT.0 template from the application folder over RESULTADOS.mdb in the scenario
    ''' folder, opens it, and drops every listed entry except ResulMensualHistor and those typed
    ''' ACCESS TABLE or SYSTEM TABLE. Each step shows a message and returns False when it fails.
    ''' </summary>
    Private Function CrearNuevaBD() As Boolean
        Try
            File.Copy(Path.Combine(Application.StartupPath, "bdAQT.0"), Path.Combine(rutaEscenario, "RESULTADOS.mdb"), True)
        Catch ex As Exception
            MsgBox("Se ha producido un error al intentar copiar la base de datos por defecto.", MsgBoxStyle.Critical)
            Return False
        End Try
        Try
            mBDexportar = New EditorBDA(Path.Combine(rutaEscenario, "RESULTADOS.mdb"), Me.CodEscenario)
        Catch ex As Exception
            MsgBox("Se ha producido un error al abrir la base de datos RESULTADOS.mdb.", MsgBoxStyle.Critical)
            Return False
        End Try
        Try
            Dim dt As DataTable = mBDexportar.DameTablasBD()
            For Each row As DataRow In dt.Rows
                If row("TABLE_NAME") <> "ResulMensualHistor" And row("TABLE_TYPE") <> "ACCESS TABLE" And row("TABLE_TYPE") <> "SYSTEM TABLE" Then
                    mBDexportar.InserSQL("DROP TABLE " & row("TABLE_NAME"))
                End If
            Next
        Catch ex As Exception
            MsgBox("Se ha producido un error al preparar la base de datos RESULTADOS.mdb.", MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Opens the project database at rutaBDAQT and empties ResulMensualHistor, so an export there
    ''' replaces all earlier results instead of adding to them.
    ''' </summary>
    Private Function PrepararBD() As Boolean
        Try
            mBDexportar = New EditorBDA(Path.Combine(Me.rutaBDAQT), Me.CodEscenario)
        Catch ex As Exception
            MsgBox("Se ha producido un error al abrir la base de datos del proyecto.", MsgBoxStyle.Critical)
            Return False
        End Try

        Try
            mBDexportar.AbrirBDA()
            mBDexportar.InserSQL("DELETE ResulMensualHistor.* FROM ResulMensualHistor;")
            mBDexportar.CerrarBDA()
        Catch ex As Exception
            MsgBox("Se ha producido un error al intentar eliminar los resultados previos.", MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Progress window and its message control, shared by the export and chart methods; created by
    ''' CreateFormAvisos and closed by its callers.
    ''' </summary>
    Private FormAvisos As Form
    Private mAvisos As VisorAvisos

    ''' <summary>
    ''' Builds a borderless, centred progress window hosting a VisorAvisos; nothing is shown here,
    ''' so callers show or hide it.
    ''' </summary>
    Private Sub CreateFormAvisos()
        FormAvisos = New Form
        FormAvisos.ShowInTaskbar = False
        FormAvisos.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        FormAvisos.Width = 480
        FormAvisos.Height = 100
        FormAvisos.StartPosition = FormStartPosition.CenterScreen
        mAvisos = New VisorAvisos
        mAvisos.Parent = FormAvisos
    End Sub

#End Region


#Region "Generación de Gráficos Dinámicos"


    ''' <summary>
    ''' Builds or updates gdgescal.mdb and gdgescal.xls in the scenario folder. With no workbook, or
    ''' when the user answers Yes, both are recreated from templates, the simulated and optional
    ''' observed quality data are loaded and the workbook is built; answering No only rewrites the
    ''' rows under the label entered in the existing database.
    ''' </summary>
    Public Sub GenerarGD()
        Dim CreaNuevoGD As Boolean = False
        Dim mens As Integer
        ' A trailing backslash is removed because every path below appends one.
        rutaEscenario = rutaEscenario.TrimEnd("\")
        If IO.File.Exists(rutaEscenario & "\gdgescal.xls") Then
            mens = MsgBox("¿Desea crear un nuevo gráfico dinámico? Si pulsa en 'Sí', se creará uno nuevo, si por el contrario pulsa en 'No', se actualizará.", MsgBoxStyle.YesNo)
            If mens = vbYes Then
                CreaNuevoGD = True
            End If
        Else
            CreaNuevoGD = True
        End If

        CreateFormAvisos()
        ' Showing then hiding creates the window; later steps toggle Visible.
        FormAvisos.Show()


        FormAvisos.Visible = False
        If CreaNuevoGD Then
            Try
                If IO.File.Exists(rutaEscenario & "\gdgescal.xls") Then File.Delete(rutaEscenario & "\gdgescal.xls")
            Catch ex As Exception
                MsgBox("Se ha producido un error. Posiblemente el Excel con el Gráfico Dinámico esté abierto. Cierrelo y vuelva a intentarlo.", MsgBoxStyle.Critical)
                Exit Sub
            End Try

            ' The old database is deleted, errors ignored, because the template copy in
            ' CrearBDnuevoGD does not overwrite an existing file.
            Try
                File.Delete(rutaEscenario & "\gdgescal.mdb")
            Catch ex As Exception

            End Try


            If Not CrearBDnuevoGD() Then
                FormAvisos.Close()
                Exit Sub
            End If

            If Not BDObservados() Then FormAvisos.Close() : Exit Sub
            CrearExcel()
            FormAvisos.Close()
        Else
            If Not IO.File.Exists(rutaEscenario & "\gdgescal.mdb") Then
                FormAvisos.Visible = False
                MsgBox("No existe la base de datos gdgescal.mdb, no se puede actualizar.")
                Exit Sub
            End If
            If Not CrearBDnuevoGD(False) Then
                FormAvisos.Close()
                Exit Sub
            End If
            FormAvisos.Close()
            MsgBox("Se han actualizado los datos. Debe ejecutar la macro de actualización (o pulsar en el botón de Actualizar Todo) en su excel para que sean visibles.")
            Exit Sub

        End If


    End Sub

    ''' <summary>
    ''' When nuevo is True, copies the template gdgescal0.mdb from the application folder. It then
    ''' asks for a label for the simulated rows, default Simulado, and loads calidad.csv from the
    ''' scenario folder under it; cancelling or clearing the prompt returns False.
    ''' </summary>
    Public Function CrearBDnuevoGD(Optional ByVal nuevo As Boolean = True) As Boolean

        If nuevo Then
            'Se copia la BD que ya existe con la estructura correcta.
            Try
                File.Copy(Application.StartupPath & "\gdgescal0.mdb", rutaEscenario & "\gdgescal.mdb")
            Catch ex As Exception
                FormAvisos.Visible = False
                MsgBox("Ha habido un error durante el proceso. Puede deberse a que el archivo gdgescal.mdb esté abierto o que no exista el archivo original gdgescal0.mdb en el directorio de Aquatool.", MsgBoxStyle.Critical)
                Return False
            End Try
        End If

        Dim Eti As String
        Eti = InputBox("Indique la etiqueta para los resultados de la simulación:", "Etiqueta simulados", "Simulado")
        If Eti = "" Then
            Return False
        Else
            If Not EscribeBD(rutaEscenario & "\calidad.csv", Eti) Then
                Return False
            Else
                Return True
            End If

        End If
    End Function

    ''' <summary>
    ''' Replaces the rows of table Calidad labelled eti with the rows of a semicolon-separated
    ''' quality file. Earlier rows with that label are deleted first, so reloading a label does not
    ''' duplicate it, and other labels remain. The table's structure is loaded and its rows cleared,
    ''' so new rows pass through typed columns that reject bad dates and values.
    ''' </summary>
    Public Function EscribeBD(ByVal fileCal As String, ByVal eti As String) As Boolean
        Dim nuevoreg As DataRow
        mAvisos.MensajeLabel = "Escribiendo " & eti & " en base de datos..."
        FormAvisos.Visible = True


        mcBDA = New EditorBDA(rutaEscenario & "\gdgescal.mdb", 1)
        mcBDA.AbrirBDA()
        ' Single quotes in the label are doubled so it stays one SQL string literal.
        mcBDA.InserSQL("DELETE Calidad.*, Calidad.Tipo FROM Calidad WHERE (((Calidad.Tipo)='" & Replace(eti, "'", "''") & "'));")
        mcBDA.CerrarBDA()


        Dim dtset As New DataSet
        mcBDA.AbrirBDA() ' Hacemos la consulta a dtset
        dtset = mcBDA.dtsetConsultaBD("SELECT Calidad.* FROM Calidad", "Calidad")
        mcBDA.CerrarBDA()
        dtset.Tables("Calidad").Rows.Clear()

        Dim calid As String
        Try
            calid = My.Computer.FileSystem.ReadAllText(fileCal, System.Text.Encoding.Default)

        Catch ex As Exception
            FormAvisos.Visible = False
            MsgBox("Compruebe que existe el archivo " & fileCal & " y que tiene el formato adecuado.", MsgBoxStyle.Critical)
            ' Exit Function returns the default False.
            Exit Function
        End Try

        Dim cadena() As String
        ' Files other than calidad.csv get point decimals and semicolon separators by replacing
        ' the user's separators, decimal first: with a comma decimal and a semicolon list
        ' separator, 2,5 becomes 2.5 and the semicolons stay.
        If IO.Path.GetFileName(fileCal) <> "calidad.csv" Then
            If Me.originalDecimalSeparator <> "." Then
                calid = calid.Replace(Me.originalDecimalSeparator, ".")
            End If
            If Me.originalListSeparator <> ";" Then
                calid = calid.Replace(Me.originalListSeparator, ";")
            End If
        End If
        cadena = Split(calid, vbNewLine)
        For i = 1 To cadena.Length - 1
            Dim Elemento() As String = Split(cadena(i), ";")
            If Elemento.Length = 1 Then
                If i = cadena.Length - 1 Then


                    If cadena.Length - 1 = 1 Then
                        FormAvisos.Visible = False
                        MsgBox("Ha habido un error en el archivo archivo " & fileCal & ", puede que falte algún dato o haya líneas vacías.")
                        Exit Function
                    Else
                        Exit For
                    End If

                Else
                    FormAvisos.Visible = False
                    MsgBox("Ha habido un error en el archivo archivo " & fileCal & ", puede que falte algún dato o haya líneas vacías.")
                    Exit Function
                End If
            End If
            Try
                ' When the first field starts with a double quote, the first three fields lose
                ' their first and last characters. An empty first field throws and is reported.
                If Elemento(0)(0) = Chr(34) Then
                    For j = 0 To 2
                        Elemento(j) = Mid(Elemento(j), 2, Len(Elemento(j)) - 2)
                    Next
                End If
            Catch ex As Exception
                FormAvisos.Visible = False
                MsgBox("Ha habido un error en el archivo archivo " & fileCal & ", puede que falte algún dato o haya líneas vacías.")
                Exit Function
            End Try

            nuevoreg = dtset.Tables("Calidad").NewRow()
            nuevoreg("Contaminante") = Elemento(0)
            Try
                nuevoreg("Fecha") = Elemento(1)
            Catch ex As Exception
                MsgBox("Ha habido un error en el formato de fecha del archivo " & fileCal)
                Exit Function
            End Try

            nuevoreg("Elemento") = Elemento(2)
            Try
                ' An empty value, a dash or N,D, is stored as -999.
                If Elemento(3) = "" Or Elemento(3) = "-" Or Elemento(3) = "N,D," Then nuevoreg("Valor") = "-999" Else nuevoreg("Valor") = Elemento(3)
            Catch ex As Exception
                FormAvisos.Visible = False
                MsgBox("Ha habido algún error en el 'valor' del archivo " & fileCal)
                Exit Function
            End Try
            nuevoreg("Tipo") = eti

            dtset.Tables("Calidad").Rows.Add(nuevoreg)
        Next


        ' Rows are written in the table's own column order with the user's list separator, each
        ' line ending with a separator. The header, schema.ini and INSERT INTO ... SELECT * all
        ' assume Calidad has exactly these five columns in this order.
        Using wrtext As New StreamWriter(rutaEscenario & "\calidad_GD.csv", False, System.Text.Encoding.Default)
            wrtext.WriteLine("Contaminante" & originalListSeparator & "Fecha" & originalListSeparator & "Elemento" & originalListSeparator & "Valor" & originalListSeparator & "Tipo")
            For Each myrow As DataRow In dtset.Tables("Calidad").Rows
                Dim lin As String = ""
                For j = 0 To dtset.Tables("Calidad").Columns.Count - 1
                    lin = lin & myrow(j) & originalListSeparator
                Next
                wrtext.WriteLine(lin)
            Next

        End Using


        ' Declares column types for the text driver, so Fecha is read as a date and Valor as a
        ' double with a point decimal.
        Using schematext As New StreamWriter(rutaEscenario & "\schema.ini", False, System.Text.Encoding.Default)

            schematext.WriteLine("[calidad_GD.csv]")
            schematext.WriteLine("DecimalSymbol = .")
            schematext.WriteLine("ColNameHeader = True")
            schematext.WriteLine("Format=Delimited(" & originalListSeparator & ")")
            schematext.WriteLine("Col1=" & Chr(34) & "Contaminante" & Chr(34) & " Text")
            schematext.WriteLine("Col2=" & Chr(34) & "Fecha" & Chr(34) & " DateTime")
            schematext.WriteLine("Col3=" & Chr(34) & "Elemento" & Chr(34) & " Text")
            schematext.WriteLine("Col4=" & Chr(34) & "Valor" & Chr(34) & " Double")
            schematext.WriteLine("Col5=" & Chr(34) & "Tipo" & Chr(34) & " Text")

        End Using

        Try
            mcBDA.AbrirBDA()
            ' The CSV is imported into a temporary table, appended to Calidad and dropped; on
            ' failure the temporary table is dropped as well, errors ignored.
            mcBDA.InserSQL("SELECT * INTO [Calidad2] FROM [Text;Database=" & rutaEscenario & "].[calidad_GD.csv]")
            mcBDA.InserSQL("INSERT INTO Calidad SELECT * FROM Calidad2;")
            mcBDA.InserSQL("DROP TABLE Calidad2;")
            mcBDA.CerrarBDA()
        Catch ex As Exception
            FormAvisos.Visible = False
            MsgBox("Ha habido un error al escribir " & eti & " en la base de datos.", MsgBoxStyle.Critical)
            Try
                mcBDA.InserSQL("DROP TABLE Calidad2;")
            Catch
            End Try
            mcBDA.CerrarBDA()
            Exit Function
        End Try
        Try
            File.Delete(rutaEscenario & "\calidad_GD.csv")
        Catch ex As Exception

        End Try
        Try
            File.Delete(rutaEscenario & "\schema.ini")
        Catch ex As Exception

        End Try
        mcBDA = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Hides the progress window and asks for an optional observed-data file in the scenario
    ''' folder. Cancelling or clearing the name returns True with nothing loaded, a missing file
    ''' returns False, and otherwise the file is loaded under the label Observado, replacing earlier
    ''' observed rows.
    ''' </summary>
    Public Function BDObservados() As Boolean
        FormAvisos.Visible = False
        Dim respuesta As String = InputBox("Si dispone de datos de calidad observados puede incluirlos en un archivo de texto con formato *.csv " & vbNewLine & "Formato: contaminante;Fecha=dd/mm/aaaa (01/05/2001) o mm/aaaa (05/2001) ;Elemento;Valor;Tipo=Observado" & vbNewLine & vbNewLine & "RECUERDE QUE LOS DATOS DEBEN TENER EL PUNTO COMO SEPARADOR DECIMAL" & vbNewLine & vbNewLine & "Si no dispone de estos datos pulse: Cancelar" & vbNewLine & vbNewLine & "Escriba aquí el nombre del archivo", "¿Datos Observados?", "observado.csv")


        If respuesta <> "" Then

            If IO.File.Exists(rutaEscenario & "\" & respuesta) = False Then
                MsgBox("No se encuentra ela archivo de observados en: " & rutaEscenario & "\" & respuesta)
                Return False
            Else
                If Not EscribeBD(rutaEscenario & "\" & respuesta, "Observado") Then Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies the template gdgescal0.xls to gdgescal.xls, which GenerarGD has already deleted since
    ''' the copy does not overwrite, opens it in a hidden Excel instance and runs its macros in
    ''' order, passing the scenario folder to conexion. Excel is then made visible and left open for
    ''' the user; only the references are released.
    ''' </summary>
    Public Function CrearExcel() As Boolean
        mAvisos.MensajeLabel = "Creando Excel..."
        FormAvisos.Visible = True

        Try
            File.Copy(Application.StartupPath & "\gdgescal0.xls", rutaEscenario & "\gdgescal.xls")
        Catch ex As Exception
            FormAvisos.Visible = False
            MsgBox("Ha habido un error durante el proceso. Puede deberse a que el archivo gdgescal.xls esté abierto o que no exista el archivo original gdgescal0.xls en el directorio de Aquatool.", MsgBoxStyle.Critical)
        End Try

        Dim ObjetoExcel As Excel.Application
        Dim obJCarga As Excel.Workbook
        ObjetoExcel = New Excel.Application
        Try
            obJCarga = ObjetoExcel.Workbooks.Open(rutaEscenario & "\gdgescal.xls")
            ObjetoExcel.Visible = False
            ObjetoExcel.Run("conexion", "" & rutaEscenario)
            ObjetoExcel.Run("creagraficodinamico")
            ObjetoExcel.Run("formatografico")
            ObjetoExcel.Run("ActualizaResultados")
            ObjetoExcel.Visible = True


            obJCarga = Nothing
            ObjetoExcel = Nothing
        Catch ex As Exception
            FormAvisos.Visible = False
            MsgBox("Ha habido un problema durante la creación del Gráfico Dinámico.")
            Exit Function
        End Try

        Return True
    End Function

#End Region

#End Region

End Class
