' Stand-in for System.Data.OleDb, compiled into part 1 when it is not built on Windows (Mono's
' OleDbConnection.Open throws "OleDb is not implemented"). Only the members part 1 calls.
' Provider=SQLOLEDB hands on to System.Data.SqlClient; no other provider can be had here.
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection

        Public Property ConnectionString As String
        Friend Connection As SqlConnection

        Public ReadOnly Property State As ConnectionState
            Get
                If Connection Is Nothing Then Return ConnectionState.Closed
                Return Connection.State
            End Get
        End Property

        Public Sub Open()
            Dim lBuilder As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim lProvider As String = CStr(lBuilder("Provider"))
            If Not lProvider.Equals("SQLOLEDB", StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException("The '" & lProvider & "' provider is not registered on the local machine.")
            End If
            lBuilder.Remove("Provider")
            Connection = New SqlConnection(lBuilder.ConnectionString)
            Connection.Open()
        End Sub

        Public Sub Close()
            If Connection IsNot Nothing Then Connection.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly mCommand As SqlCommand

        Public Sub New(ByVal lSql As String, ByVal lConnection As OleDbConnection)
            mCommand = New SqlCommand(lSql, lConnection.Connection)
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(mCommand.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return mCommand.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly mReader As SqlDataReader

        Friend Sub New(ByVal lReader As SqlDataReader)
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
