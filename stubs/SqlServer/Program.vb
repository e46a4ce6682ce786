' Stand-in for SQL Server, which can't be had here. Listens on 127.0.0.1 and speaks as much TDS
' (with SMP for MARS) as Mono's SqlClient needs for the two programs. Each catalog is a SQLite file
' in the data folder (Mono.Data.Sqlite over libsqlite3); T-SQL forms SQLite lacks are rewritten.
' Usage: SqlServer.exe PORT DATAFOLDER
Imports System.Data.Common
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Public Module Program

    Private Const SqliteType As String = "Mono.Data.Sqlite.SqliteConnection, Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756"
    Private mDataFolder As String

    Sub Main(ByVal args As String())
        Start(CInt(args(0)), args(1))
        Console.WriteLine("SQL Server stand-in on 127.0.0.1," & args(0) & ", data in " & Path.GetFullPath(args(1)))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start(ByVal lPort As Integer, ByVal lDataFolder As String)
        mDataFolder = lDataFolder
        Directory.CreateDirectory(lDataFolder)
        ' Binds to the loopback address only, so unlike SQL Server it takes no connections from
        ' other machines.
        Dim lListener As New TcpListener(IPAddress.Loopback, lPort)
        lListener.Start()
        Dim lAccept As New Thread(
            Sub()
                Do
                    Dim lClient = lListener.AcceptTcpClient()
                    Dim lServe As New Thread(Sub() Serve(lClient)) With {.IsBackground = True}
                    lServe.Start()
                Loop
            End Sub) With {.IsBackground = True}
        lAccept.Start()
    End Sub

    ' the SQLite file that holds a catalog
    Public Function CatalogFile(ByVal lCatalog As String) As String
        Return Path.Combine(mDataFolder, lCatalog & ".db")
    End Function

    Public Function OpenCatalog(ByVal lCatalog As String) As DbConnection
        Dim lDb As DbConnection = Activator.CreateInstance(Type.GetType(SqliteType, True))
        lDb.ConnectionString = "Data Source=" & CatalogFile(lCatalog) & ";Default Timeout=10"
        lDb.Open()
        Return lDb
    End Function

    Private Class Session
        Public Message As New MemoryStream
        Public Received, Sent As Integer
    End Class

    Private Sub Serve(ByVal lClient As TcpClient)
        Dim lStream = lClient.GetStream()
        Dim lDb As DbConnection = Nothing
        Try
            Dim lType As Byte
            Dim lPrelogin = ReadMessage(lStream, lType)
            Dim lMars = PreloginOption(lPrelogin, 4)
            SendPackets(lStream, PreloginAnswer(lMars), Nothing, 0)

            Dim lLogin = ReadMessage(lStream, lType)
            Dim lCatalog = Encoding.Unicode.GetString(lLogin, BitConverter.ToUInt16(lLogin, 68), BitConverter.ToUInt16(lLogin, 70) * 2)
            ' Any user name and password are accepted, where SQL Server checks the login, and a
            ' catalog with no file gets a new empty SQLite file instead of a login failure.
            lDb = OpenCatalog(lCatalog)
            SendPackets(lStream, LoginAnswer(lCatalog), Nothing, 0)

            If lMars = 0 Then
                Do
                    Dim lMessage = ReadMessage(lStream, lType)
                    SendPackets(lStream, Answer(lDb, lType, lMessage), Nothing, 0)
                Loop
            End If

            Dim lSessions As New Dictionary(Of Integer, Session)
            Do
                Dim lHeader = ReadExact(lStream, 16)
                Dim lFlags = lHeader(1)
                Dim lSid = BitConverter.ToUInt16(lHeader, 2)
                Dim lData = ReadExact(lStream, BitConverter.ToInt32(lHeader, 4) - 16)
                If lFlags = &H1 Then lSessions(lSid) = New Session
                If lFlags = &H4 Then lSessions.Remove(lSid)
                If lFlags <> &H8 Then Continue Do
                Dim lSession = lSessions(lSid)
                lSession.Received += 1
                lSession.Message.Write(lData, 8, lData.Length - 8)
                If (lData(1) And 1) = 0 Then
                    WriteSmp(lStream, &H2, lSid, lSession, New Byte() {})
                Else
                    Dim lMessage = lSession.Message.ToArray()
                    lSession.Message.SetLength(0)
                    SendPackets(lStream, Answer(lDb, lData(0), lMessage), lSession, lSid)
                End If
            Loop
        Catch ex As Exception
            ' the client went away
        Finally
            If lDb IsNot Nothing Then lDb.Close()
            lClient.Close()
        End Try
    End Sub

    Private Function ReadExact(ByVal lStream As Stream, ByVal lCount As Integer) As Byte()
        Dim lBytes(lCount - 1) As Byte
        Dim lDone = 0
        While lDone < lCount
            Dim lRead = lStream.Read(lBytes, lDone, lCount - lDone)
            If lRead = 0 Then Throw New EndOfStreamException()
            lDone += lRead
        End While
        Return lBytes
    End Function

    ' one TDS message, not framed by SMP: packets until the one marked last
    Private Function ReadMessage(ByVal lStream As Stream, ByRef lType As Byte) As Byte()
        Dim lMessage As New MemoryStream
        Dim lHeader As Byte()
        Do
            lHeader = ReadExact(lStream, 8)
            lType = lHeader(0)
            Dim lLength = lHeader(2) * 256 + lHeader(3)
            lMessage.Write(ReadExact(lStream, lLength - 8), 0, lLength - 8)
        Loop Until (lHeader(1) And 1) = 1
        Return lMessage.ToArray()
    End Function

    Private Sub SendPackets(ByVal lStream As Stream, ByVal lTokens As Byte(), ByVal lSession As Session, ByVal lSid As Integer)
        Dim lOffset = 0
        Dim lPacketId = 1
        Do
            Dim lSize = Math.Min(4088, lTokens.Length - lOffset)
            Dim lPacket(lSize + 7) As Byte
            lPacket(0) = &H4
            lPacket(1) = If(lOffset + lSize = lTokens.Length, 1, 0)
            lPacket(2) = (lSize + 8) \ 256
            lPacket(3) = (lSize + 8) Mod 256
            lPacket(5) = 51
            lPacket(6) = lPacketId Mod 256
            Array.Copy(lTokens, lOffset, lPacket, 8, lSize)
            If lSession Is Nothing Then
                lStream.Write(lPacket, 0, lPacket.Length)
            Else
                WriteSmp(lStream, &H8, lSid, lSession, lPacket)
            End If
            lOffset += lSize
            lPacketId += 1
        Loop While lOffset < lTokens.Length
    End Sub

    ' an SMP packet whose window stays above the client's last sequence number
    Private Sub WriteSmp(ByVal lStream As Stream, ByVal lFlags As Byte, ByVal lSid As Integer, ByVal lSession As Session, ByVal lData As Byte())
        Dim lHeader As New BinaryWriter(New MemoryStream)
        lHeader.Write(CByte(&H53))
        lHeader.Write(lFlags)
        lHeader.Write(CUShort(lSid))
        lHeader.Write(16 + lData.Length)
        lHeader.Write(lSession.Sent)
        lHeader.Write(lSession.Received + 4)
        lHeader.Write(lData)
        If lFlags = &H8 Then lSession.Sent += 1
        Dim lBytes = CType(lHeader.BaseStream, MemoryStream).ToArray()
        lStream.Write(lBytes, 0, lBytes.Length)
    End Sub

    Private Function PreloginOption(ByVal lPrelogin As Byte(), ByVal lToken As Byte) As Byte
        Dim i = 0
        While lPrelogin(i) <> &HFF
            If lPrelogin(i) = lToken Then Return lPrelogin(lPrelogin(i + 1) * 256 + lPrelogin(i + 2))
            i += 5
        End While
        Return 0
    End Function

    ' version 15.0, no encryption, the client's own MARS choice
    Private Function PreloginAnswer(ByVal lMars As Byte) As Byte()
        Return New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                           15, 0, 7, &HD0, 0, 0, 2, 0, lMars}
    End Function

    Private Function LoginAnswer(ByVal lCatalog As String) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Dim lDbName = Encoding.Unicode.GetBytes(lCatalog)
        w.Write(CByte(&HE3))
        w.Write(CUShort(3 + lDbName.Length))
        w.Write(CByte(1))
        w.Write(CByte(lCatalog.Length))
        w.Write(lDbName)
        w.Write(CByte(0))
        w.Write(New Byte() {&HE3, 8, 0, 7, 5, 9, 4, &HD0, 0, &H34, 0})
        Dim lProgram = Encoding.Unicode.GetBytes("SqlServer stand-in")
        w.Write(CByte(&HAD))
        w.Write(CUShort(10 + lProgram.Length))
        w.Write(CByte(1))
        w.Write(New Byte() {&H74, 0, 0, 4})
        w.Write(CByte(lProgram.Length \ 2))
        w.Write(lProgram)
        w.Write(New Byte() {15, 0, 7, &HD0})
        WriteDone(w, 0, 0)
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Sub WriteDone(ByVal w As BinaryWriter, ByVal lStatus As UShort, ByVal lCount As Long)
        w.Write(CByte(&HFD))
        w.Write(lStatus)
        w.Write(CUShort(0))
        w.Write(lCount)
    End Sub

    Private Function Answer(ByVal lDb As DbConnection, ByVal lType As Byte, ByVal lMessage As Byte()) As Byte()
        Dim w As New BinaryWriter(New MemoryStream)
        Dim lHeaders = BitConverter.ToInt32(lMessage, 0)
        Try
            Select Case lType
                Case &H1
                    RunBatch(lDb, Encoding.Unicode.GetString(lMessage, lHeaders, lMessage.Length - lHeaders), w)
                Case &HE
                    RunTransaction(lDb, BitConverter.ToUInt16(lMessage, lHeaders), w)
                Case &H6
                    WriteDone(w, &H20, 0)
                Case Else
                    Throw New NotSupportedException("TDS message type " & lType & " is not supported by the stand-in")
            End Select
        Catch ex As Exception
            w = New BinaryWriter(New MemoryStream)
            WriteError(w, ex.Message)
            WriteDone(w, &H2, 0)
        End Try
        Return CType(w.BaseStream, MemoryStream).ToArray()
    End Function

    Private Sub RunTransaction(ByVal lDb As DbConnection, ByVal lRequest As UShort, ByVal w As BinaryWriter)
        Dim lEnvType As Byte = If(lRequest = 5, 8, If(lRequest = 7, 9, 10))
        Using lCmd = lDb.CreateCommand()
            lCmd.CommandText = If(lRequest = 5, "begin", If(lRequest = 7, "commit", "rollback"))
            lCmd.ExecuteNonQuery()
        End Using
        ' Every transaction gets the same descriptor, where SQL Server hands out a distinct one
        ' for each transaction.
        Dim lDescriptor As Byte() = BitConverter.GetBytes(1L)
        w.Write(CByte(&HE3))
        w.Write(CUShort(11))
        w.Write(lEnvType)
        If lEnvType = 8 Then
            w.Write(CByte(8))
            w.Write(lDescriptor)
            w.Write(CByte(0))
        Else
            w.Write(CByte(0))
            w.Write(CByte(8))
            w.Write(lDescriptor)
        End If
        WriteDone(w, 0, 0)
    End Sub

    Private Sub RunBatch(ByVal lDb As DbConnection, ByVal lSql As String, ByVal w As BinaryWriter)
        Using lCmd = lDb.CreateCommand()
            lCmd.CommandText = ToSqlite(lSql)
            Using lReader = lCmd.ExecuteReader()
                If lReader.FieldCount = 0 Then
                    WriteDone(w, If(lReader.RecordsAffected >= 0, &H10, 0), Math.Max(lReader.RecordsAffected, 0))
                    Return
                End If
                ' Unlike SQL Server, every column is announced with one fixed type and length and
                ' every value is sent as its invariant-culture text, cut off after 8000 bytes, so
                ' clients get strings for numbers and dates too.
                w.Write(CByte(&H81))
                w.Write(CUShort(lReader.FieldCount))
                For i = 0 To lReader.FieldCount - 1
                    w.Write(0)
                    w.Write(CUShort(1))
                    w.Write(CByte(&HE7))
                    w.Write(CUShort(8000))
                    w.Write(New Byte() {9, 4, &HD0, 0, &H34})
                    WriteBVarchar(w, lReader.GetName(i))
                Next
                Dim lRows As Long = 0
                While lReader.Read()
                    w.Write(CByte(&HD1))
                    For i = 0 To lReader.FieldCount - 1
                        Dim lValue = lReader.GetValue(i)
                        If IsDBNull(lValue) Then
                            w.Write(CUShort(&HFFFF))
                        Else
                            Dim lText = Encoding.Unicode.GetBytes(Convert.ToString(lValue, Globalization.CultureInfo.InvariantCulture))
                            w.Write(CUShort(Math.Min(lText.Length, 8000)))
                            w.Write(lText, 0, Math.Min(lText.Length, 8000))
                        End If
                    Next
                    lRows += 1
                End While
                WriteDone(w, &H10, lRows)
            End Using
        End Using
    End Sub

    ' the T-SQL forms the programs send that SQLite lacks
    Public Function ToSqlite(ByVal lSql As String) As String
        Dim lOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        ' Only these four rewrites are made, and the last three match only when the whole batch is
        ' that one statement; any other T-SQL reaches SQLite unchanged and fails there if SQLite
        ' rejects it.
        lSql = Regex.Replace(lSql, "\s+with\s*\(\s*nolock\s*\)", "", lOptions)
        lSql = Regex.Replace(lSql, "^\s*select\s+top\s+(\d+)\s+(.*)$", "select $2 limit $1", lOptions)
        lSql = Regex.Replace(lSql, "^\s*select\s+(.*?)\s+into\s+(\w+)\s+from\s+(.*)$", "create table $2 as select $1 from $3", lOptions)
        lSql = Regex.Replace(lSql, "^\s*alter\s+table\s+(\w+)\s+add\s+(\w+)\s+integer\s+identity\s*$", "alter table $1 add $2 integer; update $1 set $2 = rowid", lOptions)
        Return lSql
    End Function

    Private Sub WriteBVarchar(ByVal w As BinaryWriter, ByVal lText As String)
        w.Write(CByte(lText.Length))
        w.Write(Encoding.Unicode.GetBytes(lText))
    End Sub

    Private Sub WriteError(ByVal w As BinaryWriter, ByVal lMessage As String)
        Dim lText = Encoding.Unicode.GetBytes(lMessage)
        w.Write(CByte(&HAA))
        w.Write(CUShort(4 + 1 + 1 + 2 + lText.Length + 1 + 1 + 4))
        ' Every failure carries the same fixed number, state and severity whatever the SQLite
        ' message, where SQL Server reports a distinct number for each kind of error.
        w.Write(50000)
        w.Write(CByte(1))
        w.Write(CByte(16))
        w.Write(CUShort(lMessage.Length))
        w.Write(lText)
        w.Write(CByte(0))
        w.Write(CByte(0))
        w.Write(0)
    End Sub

End Module
