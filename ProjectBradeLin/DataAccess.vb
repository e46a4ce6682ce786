Imports System.Data.OleDb

Public Class DataAccess

    ''' <summary>
    ''' Both methods run lSql on the module-wide db connection, which Connect or ConnectAccess must
    ''' already have opened.
    ''' </summary>
    Public Function GetRecords(ByVal lSql As String) As OleDbDataReader
        Return New OleDbCommand(lSql, db).ExecuteReader()
    End Function

    Public Sub InsertUpdateDeleteRecord(ByVal lSql As String)
        Dim lCmd As New OleDbCommand(lSql, db)
        lCmd.ExecuteNonQuery()
    End Sub

End Class
