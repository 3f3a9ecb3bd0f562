Imports System.Configuration
Imports System.Data.Common

''' <summary>
''' Reads and writes an Access database through the ADO.NET provider named by the appSettings key
''' ProveedorBDA (System.Data.OleDb when it is not set).
''' </summary>
Public Class EditorBDA
    ''' <summary>
    ''' Kept so that dtsetConsultaBD builds its data adapter from the same provider that made
    ''' mConexion.
    ''' </summary>
    Private ReadOnly mFactoria As DbProviderFactory
    Private ReadOnly mConexion As DbConnection

    ''' <summary>
    ''' Builds the connection but does not open it; whichever provider ProveedorBDA picks, the
    ''' connection string names the Jet 4.0 provider with ruta as its Data Source.
    ''' </summary>
    Public Sub New(ByVal ruta As String, ByVal codEscenario As Integer)
        Dim proveedor As String = ConfigurationManager.AppSettings("ProveedorBDA")
        If String.IsNullOrEmpty(proveedor) Then proveedor = "System.Data.OleDb"
        mFactoria = DbProviderFactories.GetFactory(proveedor)
        mConexion = mFactoria.CreateConnection()
        mConexion.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ruta
    End Sub

    Public Sub AbrirBDA()
        ' Opens only when the connection is not already open, so InserSQL and DameTablasBD can
        ' call this every time; the connection then stays open until CerrarBDA.
        If mConexion.State <> ConnectionState.Open Then mConexion.Open()
    End Sub

    Public Sub CerrarBDA()
        mConexion.Close()
    End Sub

    ''' <summary>
    ''' Runs the sql text as given, with no parameters, and leaves the connection open afterwards.
    ''' </summary>
    Public Sub InserSQL(ByVal sql As String)
        AbrirBDA()
        Using comando As DbCommand = mConexion.CreateCommand()
            comando.CommandText = sql
            comando.ExecuteNonQuery()
        End Using
    End Sub

    Public Function DameTablasBD() As DataTable
        AbrirBDA()
        Return mConexion.GetSchema("Tables")
    End Function

    Public Function dtsetConsultaBD(ByVal sql As String, ByVal tabla As String) As DataSet
        Dim dtset As New DataSet
        ' There is no AbrirBDA here because DbDataAdapter.Fill opens a closed connection and
        ' closes it again, and leaves an already open one open.
        Using adaptador As DbDataAdapter = mFactoria.CreateDataAdapter()
            adaptador.SelectCommand = mConexion.CreateCommand()
            adaptador.SelectCommand.CommandText = sql
            adaptador.Fill(dtset, tabla)
        End Using
        Return dtset
    End Function
End Class
