' Stand-in for Microsoft SQL Server Compact 4.0 (System.Data.SqlServerCe), which is not to be had here.
' Only the members that the project and Kimmo call; the work is handed on to SQLite through
' Mono.Data.Sqlite. It adds what SQLite lacks and the given SQL uses: T-SQL len(), and, as
' SQL CE does, no new file on open: a missing database is an error.
Imports System.Data
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Implements IDisposable

        Friend ReadOnly Inner As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(LenFunction))
        End Sub

        Public Sub New(ByVal connectionString As String)
            Inner = New SqliteConnection(connectionString & ";FailIfMissing=True")
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    Public Class SqlCeCommand
        Implements IDisposable

        Friend ReadOnly Inner As New SqliteCommand()
        Private ReadOnly mParameters As New SqlCeParameterCollection(Inner)

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
            Inner.CommandText = commandText
            Inner.Connection = connection.Inner
        End Sub

        Public ReadOnly Property Parameters As SqlCeParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    Public Class SqlCeParameterCollection

        Private ReadOnly Inner As SqliteCommand

        Friend Sub New(ByVal command As SqliteCommand)
            Inner = command
        End Sub

        Public Sub Clear()
            Inner.Parameters.Clear()
        End Sub

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As Object
            Return Inner.Parameters.AddWithValue(parameterName, value)
        End Function

    End Class

    Public Class SqlCeDataAdapter

        Private ReadOnly Inner As SqliteDataAdapter

        Public Sub New(ByVal command As SqlCeCommand)
            Inner = New SqliteDataAdapter(command.Inner)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return Inner.Fill(dataSet)
        End Function

    End Class

    ''' <summary>T-SQL len(): the length of the text without its trailing blanks.</summary>
    <SqliteFunction(Name:="len", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class LenFunction
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Return Convert.ToString(args(0)).TrimEnd(" "c).Length
        End Function

    End Class

End Namespace
