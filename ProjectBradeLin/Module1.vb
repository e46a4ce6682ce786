Imports System.Data.OleDb
Imports System.IO


Module Module1
    ''' <summary>
    ''' One connection for the whole program: DataAccess runs every command on it, and Connect or
    ''' ConnectAccess sets its connection string and opens it.
    ''' </summary>
    Public db As New OleDbConnection
    Public gServerName, gDBaseName, gDbType, gProjectType, gServerUserID, gServerUserPWD As String
    Public gIP As String = "https://203.0.113.10"
    Public gda As New DataAccess

    Function Connect() As Boolean
        Dim FSDO As StreamReader
        On Error GoTo err_

        ' ServerName.txt gives the server on its first line and the catalog on its second; any
        ' failure jumps to err_, which shows the error and returns False.
        FSDO = My.Computer.FileSystem.OpenTextFileReader(My.Application.Info.DirectoryPath & "\ServerName.txt")
        gServerName = FSDO.ReadLine
        gDBaseName = FSDO.ReadLine()
        FSDO.Close()

        ' An empty user ID, as when ServerDetail.txt is missing, selects Windows authentication;
        ' otherwise the decrypted SQL login is used, so CheckServerDetail has to run first.
        If (gServerUserID = "") Then
            db.ConnectionString = "Provider=SQLOLEDB;Data Source=" & gServerName & ";Integrated Security=SSPI;Initial Catalog=" & gDBaseName
        Else
            db.ConnectionString = "Provider=SQLOLEDB;Data Source=" & gServerName & ";Initial Catalog=" & gDBaseName & ";User ID=" & gServerUserID & ";Password=" & gServerUserPWD
        End If
        db.Open()
        Return True
err_:
        MsgBox(Err.Number & vbCrLf & Err.Description, MsgBoxStyle.Critical)
        Return False
    End Function

    Function ConnectAccess() As Boolean
        Dim FSDO As StreamReader
        On Error GoTo err_

        ' Here the first line of ServerName.txt is the path of the Access database file, not a
        ' server name.
        FSDO = My.Computer.FileSystem.OpenTextFileReader(My.Application.Info.DirectoryPath & "\ServerName.txt")
        gDBaseName = FSDO.ReadLine
        FSDO.Close()

        db.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDBaseName & ";Jet OLEDB:Database Password=" & gServerUserPWD
        db.Open()
        Return True
err_:
        MsgBox(Err.Number & vbCrLf & Err.Description, MsgBoxStyle.Critical)
        Return False
    End Function

    Sub CheckServerDetail()
        Dim FSDO As StreamReader
        On Error GoTo ErrorHandler
        FSDO = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\ServerDetail.txt")

        ' The first two lines are stored encrypted and are decoded with "D"; the rest are plain,
        ' and each later line is read only while the file lasts, so a short file leaves the
        ' remaining globals unchanged.
        gServerUserID = EncryptPassword((FSDO.ReadLine()), "D")
        If Not FSDO.EndOfStream Then gServerUserPWD = EncryptPassword((FSDO.ReadLine()), "D")
        If Not FSDO.EndOfStream Then gDbType = FSDO.ReadLine()
        If Not FSDO.EndOfStream Then gIP = FSDO.ReadLine()
        FSDO.Close()
        Exit Sub
ErrorHandler:
        If FSDO IsNot Nothing Then FSDO.Close()
        ' Error 53 is file not found: a missing ServerDetail.txt is not reported and keeps the
        ' defaults.
        If Err.Number = 53 Then
            Exit Sub
        Else
            MsgBox(Err.Number & " " & Err.Description)
        End If
    End Sub

    'the 7th line of OnlineComp_Cred.txt, as CreateOnlineCredTxt writes it; empty for the normal mode
    Sub PickProjectType()
        ' A missing file, or one shorter than seven lines (ReadLine gives Nothing, which Trim
        ' turns into an empty string), leaves gProjectType empty; other I/O errors are not caught.
        Dim FSDO As StreamReader
        gProjectType = ""
        Try
            FSDO = My.Computer.FileSystem.OpenTextFileReader(My.Application.Info.DirectoryPath & "\OnlineComp_Cred.txt")
            For i As Integer = 1 To 6
                FSDO.ReadLine()
            Next
            gProjectType = Trim(FSDO.ReadLine())
            FSDO.Close()
        Catch ex As FileNotFoundException
        End Try
    End Sub

    ''' <summary>
    ''' Shifts each character by the code of the key character at the same position plus its 1-based
    ''' position; "E" adds the shift and any other Ltype subtracts it, so decoding an encoded string
    ''' gives it back.
    ''' </summary>
    Public Function EncryptPassword(lPass As String, Ltype As String) As String
        Dim Passt, EnPass, LPasst As String
        Dim m, LLen As Integer
        EncryptPassword = ""
        LLen = Len(lPass)
        LPasst = Left("ESPLESPLES", 10)
        For m = 1 To LLen
            Passt = Mid(lPass, m, 1)
            EnPass = Mid(LPasst, m, 1)
            If EnPass = "°" Then EnPass = "0"
            If Ltype = "E" Then
                EncryptPassword = EncryptPassword & Chr(Asc(Passt) + Asc(EnPass) + m)
            Else
                EncryptPassword = EncryptPassword & Chr(Asc(Passt) - Asc(EnPass) - m)
            End If
        Next
    End Function

End Module
