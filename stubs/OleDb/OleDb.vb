' Stand-in for System.Data.OleDb, compiled into Online Complaint when it is not built on Windows (Mono's
' OleDbConnection.Open throws "OleDb is not implemented"). Only the members Online Complaint calls.
' Provider=SQLOLEDB hands on to System.Data.SqlClient. Provider=Microsoft.Jet.OLEDB.4.0 stands in for the
' Access engine: it opens its Data Source file as a SQLite database through Mono.Data.Sqlite, accepts any
' database password, and fails on a missing file. No other provider can be had here.
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection

        Private Const SqliteType As String = "Mono.Data.Sqlite.SqliteConnection, Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756"
        Public Property ConnectionString As String
        Friend Connection As DbConnection

        Public ReadOnly Property State As ConnectionState
            Get
                If Connection Is Nothing Then Return ConnectionState.Closed
                Return Connection.State
            End Get
        End Property

        Public Sub Open()
            Dim lBuilder As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim lProvider As String = CStr(lBuilder("Provider"))
            lBuilder.Remove("Provider")
            If lProvider.Equals("SQLOLEDB", StringComparison.OrdinalIgnoreCase) Then
                Connection = New SqlConnection(lBuilder.ConnectionString)
            ElseIf lProvider.Equals("Microsoft.Jet.OLEDB.4.0", StringComparison.OrdinalIgnoreCase) Then
                Connection = Activator.CreateInstance(Type.GetType(SqliteType, True))
                Connection.ConnectionString = New DbConnectionStringBuilder From {{"Data Source", lBuilder("Data Source")}, {"FailIfMissing", True}}.ConnectionString
            Else
                Throw New InvalidOperationException("The '" & lProvider & "' provider is not registered on the local machine.")
            End If
            Connection.Open()
        End Sub

        Public Sub Close()
            If Connection IsNot Nothing Then Connection.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly mCommand As DbCommand

        Public Sub New(ByVal lSql As String, ByVal lConnection As OleDbConnection)
            mCommand = lConnection.Connection.CreateCommand()
            mCommand.CommandText = lSql
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(mCommand.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return mCommand.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly mReader As DbDataReader

        Friend Sub New(ByVal lReader As DbDataReader)
            mReader = lReader
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mReader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal lName As String) As Object
            Get
                Return mReader(lName)
            End Get
        End Property

        Public Function Read() As Boolean
            Return mReader.Read()
        End Function

        Public Sub Close()
            mReader.Close()
        End Sub
    End Class

End Namespace
