' Stand-in for the OLE DB provider (System.Data.OleDb) and the SQL Server behind it, which Mono does
' not implement and this machine does not have. It hands every call on to SQLite through
' Mono.Data.Sqlite, which runs the page's SQL as written: [bracketed] names and positional ?
' parameters. Only the members that the page and the project's own code call.
Imports System.Linq
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection

        ''' <summary>Drops the Provider= part, which names the OLE DB driver, and gives the rest to SQLite.</summary>
        Public Sub New(connectionString As String)
            Dim parts = connectionString.Split(";"c).Where(Function(p) Not p.Trim().StartsWith("Provider=", StringComparison.OrdinalIgnoreCase))
            Connection = New SqliteConnection(String.Join(";", parts))
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub

    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly Command As SqliteCommand

        Public ReadOnly Property Parameters As OleDbParameterCollection

        Public Sub New(sql As String, connection As OleDbConnection)
            Command = New SqliteCommand(sql, connection.Connection)
            Parameters = New OleDbParameterCollection(Command)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Command.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Command.Dispose()
        End Sub

    End Class

    Public Class OleDbParameterCollection

        Private ReadOnly Command As SqliteCommand

        Friend Sub New(command As SqliteCommand)
            Me.Command = command
        End Sub

        ''' <summary>The ? marks are filled in the order the parameters are added; a Nothing value is NULL.</summary>
        Public Sub AddWithValue(parameterName As String, value As Object)
            Command.Parameters.Add(New SqliteParameter With {.Value = If(value, DBNull.Value)})
        End Sub

    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly Reader As SqliteDataReader

        Friend Sub New(reader As SqliteDataReader)
            Me.Reader = reader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Reader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Reader(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Reader.Dispose()
        End Sub

    End Class

End Namespace
