' Stand-in for System.Data.OleDb with the Jet OLE DB provider, which Mono does not implement.
' The Jet SQL the callers send runs on SQLite database files through Mono.Data.Sqlite.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class OleDbException
    Inherits DbException

    Public Sub New(ByVal message As String, ByVal errorCode As Integer, Optional ByVal inner As Exception = Nothing)
        MyBase.New(message, inner)
        HResult = errorCode
    End Sub

    Friend Shared Function FromSqlite(ByVal ex As SqliteException) As OleDbException
        Dim m As Match = Regex.Match(ex.Message, "no such table: (?:\w+\.)?(\w+)")
        If m.Success Then
            Return New OleDbException("The database engine cannot find the input table or query '" & m.Groups(1).Value & _
                "'. Make sure it exists and that its name is spelled correctly.", &H80040E37, ex)
        End If
        Return New OleDbException(ex.Message.Split(ControlChars.Lf).Last().Trim(), &H80040E14, ex)
    End Function
End Class

Public Class OleDbConnection
    Implements IDisposable
    Private ReadOnly source As String = ""
    Friend Sqlite As SqliteConnection

    Public Sub New(ByVal connectionString As String)
        Dim b As New DbConnectionStringBuilder
        b.ConnectionString = connectionString
        If b.ContainsKey("Data Source") Then source = CStr(b("Data Source"))
    End Sub

    Public Sub Open()
        Dim file As String = FindFile(source)
        If file Is Nothing Then Throw New OleDbException("Could not find file '" & source & "'.", &H80004005)
        Try
            Sqlite = New SqliteConnection("Data Source=" & file)
            Sqlite.Open()
        Catch ex As SqliteException
            Close()
            Throw OleDbException.FromSqlite(ex)
        End Try
    End Sub

    ' Finds the file as Windows would: "\" separates parts, and each part matches in any case.
    Private Shared Function FindFile(ByVal windowsPath As String) As String
        Dim p As String = windowsPath.Replace("\", "/")
        Dim found As String = If(p.StartsWith("/"), "/", ".")
        For Each part As String In p.Split("/"c)
            If part = "" Then Continue For
            Dim nextPath As String = Path.Combine(found, part)
            If Not File.Exists(nextPath) AndAlso Not Directory.Exists(nextPath) Then
                If Not Directory.Exists(found) Then Return Nothing
                nextPath = Directory.GetFileSystemEntries(found).FirstOrDefault( _
                    Function(e) String.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
                If nextPath Is Nothing Then Return Nothing
            End If
            found = nextPath
        Next
        Return If(File.Exists(found), found, Nothing)
    End Function

    Public Sub Close()
        If Sqlite IsNot Nothing Then Sqlite.Dispose()
        Sqlite = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub
End Class

Public Class OleDbParameterCollection
    Friend ReadOnly Values As New List(Of Object)

    ' Jet binds "?" markers by position, whatever name a parameter is given.
    Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
        ' Unlike System.Data.OleDb, whose AddWithValue returns the new OleDbParameter, this stub
        ' returns nothing and keeps only the value, so a caller cannot set a parameter's type
        ' afterwards.
        Values.Add(value)
    End Sub
End Class

Public Class OleDbCommand
    Implements IDisposable
    Public Property CommandText As String
    Public Property Connection As OleDbConnection
    Public ReadOnly Property Parameters As New OleDbParameterCollection

    ' Outside string literals: a name after a dot is bracketed (SQLite rejects keywords such as
    ' "order" there) and Jet's mid$( becomes substr(.
    Private Shared ReadOnly JetSyntax As New Regex("('[^']*')|(?<=\b[A-Za-z_]\w*)\.([A-Za-z_]\w*)|\bmid\$\(", RegexOptions.IgnoreCase)

    Friend Function ToSqlite() As SqliteCommand
        If Connection Is Nothing OrElse Connection.Sqlite Is Nothing Then
            Throw New InvalidOperationException("The command requires an open and available Connection.")
        End If
        Dim sql As String = JetSyntax.Replace(CommandText, _
            Function(m) If(m.Groups(1).Success, m.Value, If(m.Groups(2).Success, ".[" & m.Groups(2).Value & "]", "substr(")))
        Dim c As New SqliteCommand(sql, Connection.Sqlite)
        For Each v As Object In Parameters.Values
            c.Parameters.Add(New SqliteParameter With {.Value = If(v, DBNull.Value)})
        Next
        Return c
    End Function

    Public Function ExecuteNonQuery() As Integer
        Try
            Using c As SqliteCommand = ToSqlite()
                Return c.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            Throw OleDbException.FromSqlite(ex)
        End Try
    End Function

    ''' <summary>
    ''' This Dispose has an empty body, where the real command releases its resources; each
    ''' execution here disposes its own SqliteCommand instead.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class OleDbDataAdapter
    Implements IDisposable
    Public Property SelectCommand As OleDbCommand

    ' Column names as Jet gives them: a name found more than once is prefixed with its table.
    ' Integers come back as Int32 (Jet Long) and BOOLEAN/BIT columns as Boolean (Yes/No).
    Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
        ' Unlike DbDataAdapter.Fill, which adds rows to a table of that name already in the
        ' DataSet, this always builds a new table, so a second Fill into the same name throws when
        ' the table is added.
        Dim table As New DataTable(srcTable)
        Try
            ' The real adapter opens a closed connection for the call and closes it afterwards;
            ' here ToSqlite throws unless Open was already called.
            Using c As SqliteCommand = SelectCommand.ToSqlite(), r As SqliteDataReader = c.ExecuteReader()
                Dim info As DataTable = r.GetSchemaTable()
                Dim names As New List(Of String)
                For i As Integer = 0 To r.FieldCount - 1
                    names.Add(r.GetName(i))
                Next
                For i As Integer = 0 To r.FieldCount - 1
                    Dim name As String = names(i)
                    If names.FindAll(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase)).Count > 1 Then
                        name = info.Rows(i)("BaseTableName") & "." & name
                    End If
                    Dim t As Type = r.GetFieldType(i)
                    Dim decl As String = UCase(r.GetDataTypeName(i))
                    If decl Like "BOOL*" OrElse decl = "BIT" Then
                        t = GetType(Boolean)
                    ElseIf t Is GetType(Long) OrElse t Is GetType(Short) OrElse t Is GetType(Byte) Then
                        t = GetType(Integer)
                    End If
                    table.Columns.Add(name, t)
                Next
                Dim values(r.FieldCount - 1) As Object
                While r.Read()
                    r.GetValues(values)
                    table.Rows.Add(values)
                End While
            End Using
        Catch ex As SqliteException
            Throw OleDbException.FromSqlite(ex)
        End Try
        dataSet.Tables.Add(table)
        Return table.Rows.Count
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
