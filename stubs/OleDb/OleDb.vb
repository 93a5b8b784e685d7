' Stand-in for the Jet OLE DB provider, which Mono does not implement and no registry serves:
' the System.Data.OleDb members that EZPrint calls, compiled into EZPrint so that they win over
' System.Data's. The work is handed on to SQLite through Mono.Data.Sqlite; the data file named
' by the connection string's Data Source is a SQLite database.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>Thrown for every error of the data engine, as the Jet provider does.</summary>
    Public Class OleDbException
        Inherits Exception
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class OleDbConnection
        Implements IDisposable
        Public Property ConnectionString As String = ""
        Friend Engine As SqliteConnection

        Public Sub New()
        End Sub
        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>Opens the file named by Data Source, given as a Windows path or a plain one.</summary>
        Public Sub Open()
            Dim csb As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim fileName As String = CStr(csb("Data Source")).Replace("\"c, IO.Path.DirectorySeparatorChar)
            Try
                Engine = New SqliteConnection("Data Source=" & fileName & ";FailIfMissing=True")
                Engine.Open()
            Catch ex As Exception
                Throw New OleDbException("Could not open " & fileName & ": " & ex.Message, ex)
            End Try
        End Sub

        Public Sub Close()
            If Engine IsNot Nothing Then Engine.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    ''' <summary>Values bind to the ? placeholders by position, as in OLE DB; names are ignored.</summary>
    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Public ReadOnly Parameters As New OleDbParameterCollection
        Private ReadOnly sql As String
        Private ReadOnly connection As OleDbConnection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            sql = cmdText
            Me.connection = connection
        End Sub

        Friend Function Prepare() As SqliteCommand
            Dim cmd As New SqliteCommand(sql, connection.Engine)
            For Each value As Object In Parameters.Values
                cmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Try
                Using cmd As SqliteCommand = Prepare()
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Public ReadOnly SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Try
                Using cmd As SqliteCommand = SelectCommand.Prepare(), adapter As New SqliteDataAdapter(cmd)
                    Return adapter.Fill(dataSet, srcTable)
                End Using
            Catch ex As Exception
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
