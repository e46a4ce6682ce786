Imports System.Data.SqlClient

Public Class DataAccess

    Public Function GetRecords(ByVal lSql As String) As SqlDataReader
        ' Each method reopens db if BackgroundWorker1_DoWork has closed it, so callers need not
        ' open the connection themselves.
        OpenConnection()
        Return New SqlCommand(lSql, db).ExecuteReader()
    End Function

    Public Function GetRecordsCount(ByVal lSql As String) As Integer
        OpenConnection()
        ' ExecuteScalar yields the first column of the first row, converted implicitly to Integer;
        ' a query with no rows gives Nothing, which becomes 0.
        Return New SqlCommand(lSql, db).ExecuteScalar()
    End Function

    Public Sub InsertUpdateDeleteRecord(ByVal lSql As String, Optional ByVal lTrans As SqlTransaction = Nothing)
        OpenConnection()
        Dim lCmd As New SqlCommand(lSql, db, lTrans)
        lCmd.ExecuteNonQuery()
    End Sub

    Private Sub OpenConnection()
        'BackgroundWorker1_DoWork closes db after every import
        If db.State = ConnectionState.Closed Then db.Open()
    End Sub

End Class
