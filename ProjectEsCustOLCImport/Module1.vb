Imports System.Data.SqlClient
Imports System.IO


Module Module1
    Public Const DateFormat As String = "dd-MMM-yyyy"
    ''' <summary>
    ''' The single connection every DataAccess call uses; MultipleActiveResultSets in its connection
    ''' string lets several readers from GetRecords stay open on it together.
    ''' </summary>
    Public db As New SqlConnection
    Public gServerName, gDBaseName, gBranchName, gInterval, gLocal, gIP, gUser, gServerUserID, gServerUserPWD As String
    Public gda As New DataAccess
    Function Connect() As Boolean
        Dim FSDO As StreamReader
        Dim ServerName As String
        On Error GoTo err_

        ' ServerName.txt gives the server on its first line and the catalog on its second; an
        ' empty server name ends the program at once.
        FSDO = My.Computer.FileSystem.OpenTextFileReader(My.Application.Info.DirectoryPath & "\ServerName.txt")
        ServerName = FSDO.ReadLine
        If ServerName = "" Then
            MsgBox("Server Name not specified", MsgBoxStyle.Critical)
            End
        End If

        gDBaseName = FSDO.ReadLine()

        ' Both readers run before the connection string is built: CheckServerDetail sets
        ' gServerUserID, which picks the authentication mode below, and CheckAPI_Detail fills
        ' gInterval and gIP.
        CheckServerDetail()
        CheckAPI_Detail()

        If (gDBaseName = "") Then
            MsgBox("Database Name not specified", MsgBoxStyle.Critical + MsgBoxStyle.OkCancel)
            End
        End If


        ' An empty user ID means Windows integrated security; otherwise the SQL login decrypted
        ' from ServerDetail.txt is used.
        If (gServerUserID = "") Then
            db.ConnectionString = ("data source = " & ServerName & ";Integrated Security=True;Initial catalog=" & gDBaseName & ";MultipleActiveResultSets=True")
        Else
            db.ConnectionString = ("Data Source= " & ServerName & ";Initial Catalog= " & gDBaseName & ";Persist Security Info=True;User ID=" & gServerUserID & ";password = " & gServerUserPWD & ";MultipleActiveResultSets=True")
        End If

        FSDO.Close()
        db.Open()
        ' gServerName is set only after Open has succeeded.
        gServerName = ServerName
        Return True
err_:
        ' Every failure ends the program after its message, so Connect never returns False; error
        ' 5 shows only the description.
        If Err.Number = 5 Then
            MsgBox(Err.Description, MsgBoxStyle.Critical)
            End
        Else
            MsgBox(Err.Number & vbCrLf & Err.Description, MsgBoxStyle.Critical)
            End
        End If
    End Function

    Sub CheckAPI_Detail()
        Dim sPtr As StreamReader
        ' gIP starts at the built-in default and is replaced only by a second line in
        ' SyncDetail.txt.
        gIP = "https://203.0.113.10"
        Try
            sPtr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\SyncDetail.txt")
            If sPtr.EndOfStream Then
                ' gInterval is a string, so the integer 1 is stored as "1"; a missing or empty
                ' file gives that default, while any other error only shows a message and can
                ' leave gInterval unset.
                gInterval = 1
            Else
                gInterval = sPtr.ReadLine
            End If
            If Not sPtr.EndOfStream Then gIP = sPtr.ReadLine
            sPtr.Close()
        Catch ex As FileNotFoundException
            gInterval = 1
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub
    Sub CheckServerDetail()
        Dim FSDO As StreamReader
        On Error GoTo ErrorHandler
        FSDO = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\ServerDetail.txt")

        ' Only the user ID and password lines are read here, both decoded; error 53 (file not
        ' found) leaves them empty, which selects Windows security in Connect.
        gServerUserID = EncryptPassword((FSDO.ReadLine()), "D")
        If Not FSDO.EndOfStream Then gServerUserPWD = EncryptPassword((FSDO.ReadLine()), "D")
        FSDO.Close()
        Exit Sub
ErrorHandler:
        If FSDO IsNot Nothing Then FSDO.Close()
        If Err.Number = 53 Then
            Exit Sub
        Else
            MsgBox(Err.Number & " " & Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Each character moves by the key character's code plus its 1-based position, added for "E"
    ''' and subtracted for any other Ltype, so the two modes undo each other.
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
    ''' <summary>
    ''' One complaint record; its date is held as a Date while its time stays a string.
    ''' </summary>
    Public Structure Complaint
        Public ComplaintNo, ComplaintCode, Acno, EsVersion, DataSep As Integer
        Public Remarks, GSTNo, Mobile1, Mobile2, EmailId, Telephone, Branch, Project_type, Name, Offline, StaffName, StaffRemarks, Username, MaxUser As String
        Public c_Date As Date
        Public c_Time As String
    End Structure

    Public Structure CheckIn
        Public StaffCode As String
        Public Acno As Integer
        Public s_Date As Date
        Public s_Time As String
    End Structure

End Module
