''' <summary>
''' User control that lets the user pick which numeric result codes to export and whether to use the
''' project database or an external one, then closes its hosting form. The CodigosResultados setter
''' clears every check box and then checks the one for each code given. The export button rebuilds
''' the code list from the check boxes, records the database choice, and raises DialogResultOk. The
''' caller should read the properties after the form closes.
''' </summary>
Public Class ExportarToBD
#Region " Miembros "
    ''' <summary>
    ''' Holds the codes chosen by the user. The export click replaces it with a new list, so a list
    ''' passed to the setter is never changed afterwards.
    ''' </summary>
    Private mCodigoResultados As List(Of Integer)
    Private mBDfromProyecto As Boolean = True
    ''' <summary>
    ''' Stays False unless the export button closed the form. Closing any other way leaves it False.
    ''' </summary>
    Private mDialogResultOk As Boolean
#End Region
#Region " Propiedades "
    Public Property CodigosResultados() As List(Of Integer)
        Get
            Return mCodigoResultados
        End Get
        Set(ByVal value As List(Of Integer))
            ' UnCheckResults must run first, because CheckResults can only tick boxes and never
            ' clears them. A Nothing list would throw in the loop below.
            mCodigoResultados = value
            'Desmarcar todas las marcas por defecto
            UnCheckResults()
            For Each Val As Integer In mCodigoResultados
                'Marcar las que devuelve la propiedad
                CheckResults(Val)
            Next
        End Set
    End Property
    Public Property BDfromProyecto() As Boolean
        Get
            Return mBDfromProyecto
        End Get
        Set(ByVal value As Boolean)
            mBDfromProyecto = value
            ' Only False acts on the radio buttons. Setting True leaves whichever button is
            ' already checked.
            If Value = False Then
                RB_Externa.Checked = True
            End If
        End Set
    End Property
    Public ReadOnly Property DialogResultOk() As Boolean
        Get
            Return mDialogResultOk
        End Get
    End Property
#End Region
#Region " Constructores "
    Public Sub New()
        InitializeComponent()
        Dim codlist As New List(Of Integer)
        'Establecer marcas por defecto
        codlist.Add(12)
        codlist.Add(30)
        codlist.Add(40)
        codlist.Add(80)
        codlist.Add(50)
        codlist.Add(51)
        codlist.Add(52)
        codlist.Add(90)
        codlist.Add(20)
        codlist.Add(60)
        codlist.Add(70)
        codlist.Add(110)
        codlist.Add(120)
        ' Assigning through the property rather than the field ticks the matching boxes. With
        ' these defaults, all thirteen boxes start checked.
        CodigosResultados = codlist
    End Sub
#End Region
#Region " Eventos "
    ''' <summary>
    ''' The rebuilt list follows the check box order, not the order passed to the setter. Each code
    ''' appears at most once, even if the setter received duplicates.
    ''' </summary>
    Private Sub BT_Exportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BT_Exportar.Click
        'Recoger la lista de elementos
        mCodigoResultados = New List(Of Integer)
        'Embalses (12)
        If CB_Embalses.Checked = True Then mCodigoResultados.Add(12)
        'Demandas (30)
        If CB_Demandas.Checked = True Then mCodigoResultados.Add(30)
        'Tomas de Demanda (40)
        If CB_Tomas.Checked = True Then mCodigoResultados.Add(40)
        'Centrales Hidroeléctricas (80)
        If CB_Centrales.Checked = True Then mCodigoResultados.Add(80)
        'Tramos de río 1 (50)
        If CB_rio1.Checked = True Then mCodigoResultados.Add(50)
        'Tramos de río 2 (51)
        If CB_rio2.Checked = True Then mCodigoResultados.Add(51)
        'Tramos de río 3 (52)
        If CB_rio3.Checked = True Then mCodigoResultados.Add(52)
        'Retorno Superficial (90)
        If CB_Retorno.Checked = True Then mCodigoResultados.Add(90)
        'Aportaciones (20)
        If CB_Aporta.Checked = True Then mCodigoResultados.Add(20)
        'Bombeos Adicionales (60)
        If CB_Bombeos.Checked = True Then mCodigoResultados.Add(60)
        'Recargas Artificiales (70)
        If CB_Recargas.Checked = True Then mCodigoResultados.Add(70)
        'Acuíferos (110)
        If CB_Acuiferos.Checked = True Then mCodigoResultados.Add(110)
        'Parámetros de Control (120)
        If CB_ParamControl.Checked = True Then mCodigoResultados.Add(120)
        'La selección de la BD
        If RB_AQT.Checked = True Then
            ' The project database counts as chosen only when RB_AQT is checked. Any other radio
            ' state means external.
            mBDfromProyecto = True
        Else
            mBDfromProyecto = False
        End If
        mDialogResultOk = True
        ' The flag is set before closing so the caller sees True once the form has closed. The
        ' control must sit on a form, because ParentForm is used here.
        Me.ParentForm.Close()
    End Sub
    ''' <summary>
    ''' LB_BD is shown only while the external database option is selected.
    ''' </summary>
    Private Sub RB_Externa_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB_Externa.CheckedChanged
        If RB_Externa.Checked = True Then
            LB_BD.Visible = True
        Else
            LB_BD.Visible = False
        End If
    End Sub
#End Region
#Region " Funciones "
    ''' <summary>
    ''' Codes with no matching check box, such as 13, fall through every case and are silently
    ''' ignored.
    ''' </summary>
    Private Sub CheckResults(ByVal code As Integer)
        Select Case code
            Case 12
                CB_Embalses.Checked = True
            Case 30
                CB_Demandas.Checked = True
            Case 40
                CB_Tomas.Checked = True
            Case 80
                CB_Centrales.Checked = True
            Case 50
                CB_rio1.Checked = True
            Case 51
                CB_rio2.Checked = True
            Case 52
                CB_rio3.Checked = True
            Case 90
                CB_Retorno.Checked = True
            Case 20
                CB_Aporta.Checked = True
            Case 60
                CB_Bombeos.Checked = True
            Case 70
                CB_Recargas.Checked = True
            Case 110
                CB_Acuiferos.Checked = True
            Case 120
                CB_ParamControl.Checked = True
        End Select
    End Sub
    Private Sub UnCheckResults()
        CB_Embalses.Checked = False
        CB_Demandas.Checked = False
        CB_Tomas.Checked = False
        CB_Centrales.Checked = False
        CB_rio1.Checked = False
        CB_rio2.Checked = False
        CB_rio3.Checked = False
        CB_Retorno.Checked = False
        CB_Aporta.Checked = False
        CB_Bombeos.Checked = False
        CB_Recargas.Checked = False
        CB_Acuiferos.Checked = False
        CB_ParamControl.Checked = False
    End Sub
#End Region
End Class
