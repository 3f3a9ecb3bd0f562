' Stand-in for the Jet OLE DB provider's command: runs Jet's SQL on the SQLite file of its
' JetConnection. Jet's text import (SELECT * INTO [T] FROM [Text;Database=folder].[file]) reads
' folder\schema.ini and the delimited file itself; Jet's DELETE list FROM T becomes DELETE FROM T;
' other SQL goes to SQLite as written.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class JetCommand
    Inherits DbCommand

    Private ReadOnly mComando As New SqliteCommand

    Public Overrides Property CommandText As String
    Public Overrides Property CommandTimeout As Integer
    Public Overrides Property CommandType As CommandType
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource
    Protected Overrides Property DbConnection As DbConnection
    Protected Overrides Property DbTransaction As DbTransaction

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return mComando.Parameters
        End Get
    End Property

    Public Overrides Sub Cancel()
        mComando.Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return mComando.CreateParameter()
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        Dim importacion As Match = Regex.Match(CommandText, "^\s*SELECT \* INTO \[(.+?)\] FROM \[Text;Database=([^;\]]+)[^\]]*\]\.\[(.+?)\]", RegexOptions.IgnoreCase)
        If importacion.Success Then Return ImportarTexto(importacion.Groups(1).Value, importacion.Groups(2).Value, importacion.Groups(3).Value)
        Return Sqlite().ExecuteNonQuery()
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Return Sqlite().ExecuteScalar()
    End Function

    Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
        Return Sqlite().ExecuteReader(behavior)
    End Function

    ''' <summary>
    ''' The SQLite command for CommandText, with Jet's "DELETE list FROM" turned into "DELETE FROM".
    ''' </summary>
    Private Function Sqlite(Optional ByVal sql As String = Nothing) As SqliteCommand
        mComando.Connection = CType(Connection, JetConnection).Sqlite
        mComando.CommandText = If(sql, Regex.Replace(CommandText, "^\s*DELETE\s+(?!FROM\b).*?\bFROM\b", "DELETE FROM", RegexOptions.IgnoreCase))
        Return mComando
    End Function

    ''' <summary>
    ''' Creates tabla with the columns of the file's section in schema.ini (ColN="Name" Type), or of
    ''' its header line, and inserts its rows. Fields past those columns are dropped; an empty
    ''' field is NULL.
    ''' </summary>
    Private Function ImportarTexto(ByVal tabla As String, ByVal carpeta As String, ByVal archivo As String) As Integer
        Dim esquema As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim seccion As String = ""
        For Each linea As String In File.ReadAllLines(Path.Combine(carpeta, "schema.ini"), Encoding.Default)
            If linea.StartsWith("[") Then
                seccion = linea.Trim().Trim("["c, "]"c)
            ElseIf seccion.Equals(archivo, StringComparison.OrdinalIgnoreCase) And linea.Contains("=") Then
                esquema(linea.Split("="c)(0).Trim()) = linea.Substring(linea.IndexOf("="c) + 1).Trim()
            End If
        Next
        Dim separador As String = Regex.Match(esquema("Format"), "Delimited\((.+)\)").Groups(1).Value
        Dim decimales As New NumberFormatInfo With {.NumberDecimalSeparator = If(esquema.ContainsKey("DecimalSymbol"), esquema("DecimalSymbol"), ".")}
        Dim lineas As List(Of String) = File.ReadAllLines(Path.Combine(carpeta, archivo), Encoding.Default).Where(Function(l) l <> "").ToList()

        Dim nombres As New List(Of String), tipos As New List(Of String)
        While esquema.ContainsKey("Col" & nombres.Count + 1)
            Dim columna As Match = Regex.Match(esquema("Col" & nombres.Count + 1), "^""?([^""]+)""?\s+(\w+)")
            nombres.Add(columna.Groups(1).Value) : tipos.Add(columna.Groups(2).Value.ToLower())
        End While
        If nombres.Count = 0 Then
            nombres.AddRange(Split(lineas(0), separador))
            tipos.AddRange(nombres.Select(Function(n) ""))
        End If
        If esquema.ContainsKey("ColNameHeader") AndAlso CBool(esquema("ColNameHeader")) Then lineas.RemoveAt(0)

        Dim afinidades As New Dictionary(Of String, String) From {{"text", " TEXT"}, {"datetime", " DATETIME"}, {"double", " DOUBLE"}, {"", ""}}
        Sqlite("CREATE TABLE [" & tabla & "] (" & String.Join(", ", nombres.Select(Function(n, i) "[" & n & "]" & afinidades(tipos(i)))) & ")").ExecuteNonQuery()
        Using transaccion As SqliteTransaction = mComando.Connection.BeginTransaction()
            Sqlite("INSERT INTO [" & tabla & "] VALUES (" & String.Join(", ", nombres.Select(Function(n, i) "@p" & i)) & ")")
            For Each linea As String In lineas
                Dim campos() As String = Split(linea, separador)
                mComando.Parameters.Clear()
                For i = 0 To nombres.Count - 1
                    mComando.Parameters.AddWithValue("@p" & i, If(i < campos.Length, Valor(campos(i), tipos(i), decimales), DBNull.Value))
                Next
                mComando.ExecuteNonQuery()
            Next
            transaccion.Commit()
        End Using
        Return lineas.Count
    End Function

    ''' <summary>
    ''' Numbers read with the schema's decimal symbol, dates with the current culture; an untyped
    ''' field that reads as a number is one.
    ''' </summary>
    Private Shared Function Valor(ByVal campo As String, ByVal tipo As String, ByVal decimales As NumberFormatInfo) As Object
        Dim numero As Double
        If campo = "" Then Return DBNull.Value
        Select Case tipo
            Case "datetime" : Return Convert.ToDateTime(campo)
            Case "double" : Return Double.Parse(campo, decimales)
            Case "" : If Double.TryParse(campo, NumberStyles.Float, decimales, numero) Then Return numero
        End Select
        Return campo
    End Function
End Class
