' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0): there is no Jet or Access here.
' Each database file is an SQLite database, reached through Mono.Data.Sqlite; JetCommand turns the
' Jet SQL that the project sends into SQLite's.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Public NotInheritable Class JetFactory
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New JetFactory

    Public Overrides Function CreateConnection() As DbConnection
        Return New JetConnection
    End Function

    Public Overrides Function CreateDataAdapter() As DbDataAdapter
        Return New JetDataAdapter
    End Function
End Class

Public Class JetDataAdapter
    Inherits DbDataAdapter
End Class

Public Class JetConnection
    Inherits DbConnection

    Friend ReadOnly Sqlite As New SqliteConnection
    Private mCadena As String

    ''' <summary>
    ''' Takes Jet's "Provider=...;Data Source=ruta" and opens ruta, a Windows path or not, as an
    ''' SQLite file that must exist, as Jet's must.
    ''' </summary>
    Public Overrides Property ConnectionString As String
        Get
            Return mCadena
        End Get
        Set(ByVal value As String)
            mCadena = value
            Dim ruta As String = New DbConnectionStringBuilder With {.ConnectionString = value}.Item("Data Source")
            Sqlite.ConnectionString = New SqliteConnectionStringBuilder With {.DataSource = ruta.Replace("\"c, IO.Path.DirectorySeparatorChar), .FailIfMissing = True}.ConnectionString
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return Sqlite.Database
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return Sqlite.DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return Sqlite.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return Sqlite.State
        End Get
    End Property

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Sqlite.ChangeDatabase(databaseName)
    End Sub

    Public Overrides Sub Close()
        Sqlite.Close()
    End Sub

    Public Overrides Sub Open()
        Sqlite.Open()
    End Sub

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        Return Sqlite.BeginTransaction(isolationLevel)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New JetCommand With {.Connection = Me}
    End Function

    ''' <summary>
    ''' Only the "Tables" collection: TABLE_NAME, and TABLE_TYPE "TABLE", or "SYSTEM TABLE" for
    ''' SQLite's own tables.
    ''' </summary>
    Public Overrides Function GetSchema(ByVal collectionName As String) As DataTable
        Dim tablas As New DataTable(collectionName)
        Using comando As New SqliteCommand("SELECT name AS TABLE_NAME, CASE WHEN substr(name, 1, 7) = 'sqlite_' THEN 'SYSTEM TABLE' ELSE 'TABLE' END AS TABLE_TYPE FROM sqlite_master WHERE type = 'table'", Sqlite)
            tablas.Load(comando.ExecuteReader())
        End Using
        Return tablas
    End Function
End Class
