Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates


''' <summary>
''' Keeps a local SQL database and a remote complaint web service in step, running from the system
''' tray. A timer tick or the Sync button starts BackgroundWorker1, which runs six steps in a fixed
''' order: push new customers, push deleted customers, pull open complaints, pull closed complaints,
''' push offline complaints, and pull staff check-ins. Outgoing data is copied into a scratch table,
''' sent in batches of 100 rows, and then marked with '#' inside a transaction. Incoming records are
''' inserted only when missing and are then acknowledged to the service. Every HTTP call goes
''' through methodRequest, which leaves the status and body in shared fields; errors are written to
''' text files beside the executable.
''' </summary>
Public Class frmSync
    ''' <summary>
    ''' Lets ProgramStop call itself again on the UI thread when it is called from another thread.
    ''' </summary>
    Delegate Sub ProgramStopDel(ByVal lMessage As String)
    ''' <summary>
    ''' Lets Switch call itself again on the thread that owns a label, with the same two arguments.
    ''' </summary>
    Private Delegate Sub SwitchDelegate(ByVal lConnected As Boolean, ByVal lMessage As String)
    ''' <summary>
    ''' JSON for the batch being uploaded. It is cleared at the start of each chunk, so an empty
    ''' value means nothing was built for that chunk and the POST is skipped.
    ''' </summary>
    Dim mJsonStr As String
    ''' <summary>
    ''' Body of the most recent HTTP call. methodRequest sets it on success and on failure, so each
    ''' call overwrites the one before it, and callers must read it right after their own request.
    ''' </summary>
    Dim mStrResponse As String
    ''' <summary>
    ''' HTTP status of the most recent call, set by methodRequest. CheckStatusErr reads it, and the
    ''' error logs append it. It is 503 when no response arrived at all.
    ''' </summary>
    Dim mStatusCode As Integer
    ''' <summary>
    ''' Set by ProgramStop. RunWorkerCompleted reads it to decide whether to re-arm the timer, then
    ''' clears it for the next run.
    ''' </summary>
    Dim mError As Boolean
    ''' <summary>
    ''' Base service address built in Load from gIP; each endpoint field below is this base plus an
    ''' operation name.
    ''' </summary>
    Dim murl As String
    Dim mUrlGetComplaint As String
    Dim mUrlUpdateComplaint As String
    Dim mUrlGetCloseComplaints As String
    Dim mUrlCreateCustomers As String
    Dim mUrlDeleteCustomers As String
    Dim mUrlOfflineComplaints As String
    Dim mUrlCheckIn As String
    Dim mUrlUpdateCheckIn As String
    ''' <summary>
    ''' Timer period in milliseconds, set in Load as gInterval minutes times 60000 (15 minutes gives
    ''' 900000). Each sync step copies it into TimerAPI.Interval.
    ''' </summary>
    Dim mInterval As Integer

    ''' <summary>
    ''' Accepts a server certificate only when the TLS check reported no policy errors. Load
    ''' installs it process-wide through ServicePointManager.
    ''' </summary>
    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Applies the same rule as ValidateRemoteCertificate: true only when sslPolicyErrors is None.
    ''' </summary>
    Public Shared Function ServerCertificateValidationCallback(sender As Object, certificate As System.Security.Cryptography.X509Certificates.X509Certificate, chain As System.Security.Cryptography.X509Certificates.X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Also wired to the tray menu's Close item in Load. Closing runs FormClosing, which ends the
    ''' process.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinimize.Click
        ' Minimizing raises Resize, which hides the form and leaves only the tray icon.
        WindowState = FormWindowState.Minimized
    End Sub


    ''' <summary>
    ''' Restores the hidden form from the tray. Setting WindowState to Normal raises Resize, which
    ''' hides the tray icon again.
    ''' </summary>
    Private Sub NotifyIconAPI_MouseDoubleClick(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs) Handles NotifyIconAPI.MouseDoubleClick
        Me.Show()
        WindowState = Windows.Forms.FormWindowState.Normal
        Me.BringToFront()
    End Sub

    Private Sub NotifyIconAPI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIconAPI.DoubleClick
        Me.Show()
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Treats the network as available when a public web page can be opened. Opening the stream is
    ''' enough; nothing is read. Any exception, such as a DNS failure or timeout, gives False.
    ''' </summary>
    Public Function CheckForInternetConnection() As Boolean
        Try
            Using client = New WebClient()
                Using stream = client.OpenRead("http://www.google.com")
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The handler removes itself, so only the first activation minimizes the form. Calling Resize
    ''' directly then hides it to the tray at startup.
    ''' </summary>
    Private Sub frmSync_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        RemoveHandler Me.Activated, AddressOf frmSync_Activated
        WindowState = FormWindowState.Minimized
        frmSync_Resize(sender, e)
    End Sub

    ''' <summary>
    ''' Cleans up when the form is disposed. It drops the scratch customer table, closes db if it is
    ''' open, and cancels and disposes the worker.
    ''' </summary>
    Private Sub frmSync_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' The drop fails when the table doesn't exist, so the error is ignored.
            gda.InsertUpdateDeleteRecord("drop table zzTempCustomer")
        Catch ex As Exception

        End Try
        If db.State = ConnectionState.Open Then
            db.Close()
        End If
        BackgroundWorker1.CancelAsync()
        BackgroundWorker1.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Ends the process itself rather than relying on the normal shutdown.
    ''' </summary>
    Private Sub frmSync_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim lProcess() As Process = Process.GetProcessesByName("EsCustOLCImport")
            If lProcess.Length > 0 Then
                ' Picks this process's own entry out of all processes with this name and kills it.
                ' Other instances are left running; with no match, the ?. skips the call.
                Array.Find(lProcess, Function(p) p.Id = Process.GetCurrentProcess().Id)?.Kill()
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Registers the certificate rule, builds the tray menu, and stops a second instance. It then
    ''' sets the sync interval, checks connectivity, builds the service URLs and starts the timer.
    ''' </summary>
    Private Sub frmSync_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Every HttpWebRequest in the process, including those from methodRequest, now uses
        ' ValidateRemoteCertificate.
        ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateRemoteCertificate)

        ' Tray right-click menu with a single Close entry that reuses btnClose_Click.
        Dim mnu As MenuItem
        Dim ctxMenu As New ContextMenu()
        mnu = New MenuItem("Close")
        AddHandler mnu.Click, AddressOf btnClose_Click
        ctxMenu.MenuItems.Add(mnu)
        NotifyIconAPI.ContextMenu = ctxMenu

        Try
            ' This process counts as one entry, so more than one means another copy is already
            ' running, and this one closes.
            Dim lProcess() As Process = Process.GetProcessesByName("EsCustOLCImport")
            If lProcess.Length > 1 Then
                Me.Close()
            End If
        Catch ex As Exception
            Exit Try
        End Try

        ' Only a successful Connect sets mInterval. On failure the problem is logged to a file and
        ' startup carries on.
        If Connect() Then
            ' Converts minutes to milliseconds. For example, gInterval = 10 gives 600000.
            mInterval = gInterval * 60000
        Else
            Call CreateTextFile("Errlog_Connection.txt", "No Database Connectivity !!! Try later !")
        End If


        ' Without connectivity the URLs are never built and the timer never starts, so nothing
        ' syncs in this session.
        If Not CheckForInternetConnection() Then
            Call CreateTextFile("Errlog_Internet.txt", "No Internet Connectivity !!! Try later !")
        Else

            ' All endpoints share this base. For example, with gIP set to a server address, the
            ' complaint list URL is that address plus the service path plus "getcomplaints".
            murl = gIP & "//EsComplaintService//EsComplaintService.svc//"
            mUrlGetComplaint = murl & "getcomplaints"
            mUrlUpdateComplaint = murl & "updatecomplaintstatus"
            mUrlGetCloseComplaints = murl & "getclosecomplaints"
            mUrlCreateCustomers = murl & "createcustomers"
            mUrlOfflineComplaints = murl & "getofflinecomplaints"
            mUrlCheckIn = murl & "getcheckin"
            mUrlUpdateCheckIn = murl & "updatecheckin"
            mUrlDeleteCustomers = murl & "deletecustomers"

            ' Shows the green "Connected" state.
            Switch(True)
            Call ShowNotify("Connection Established for OLC Import ! ")
            ' The first sync starts 5 seconds after load. Each sync step then resets the interval
            ' to mInterval.
            TimerAPI.Interval = 5000
            TimerAPI.Start()

            Control.CheckForIllegalCrossThreadCalls = False

        End If

    End Sub

    ''' <summary>
    ''' Moves the window to the tray when minimized and removes the tray icon when restored.
    ''' </summary>
    Private Sub frmSync_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If WindowState = Windows.Forms.FormWindowState.Minimized Then
            Call ShowNotify("OLC Import minimized!!!")
            Me.Hide()
        Else
            NotifyIconAPI.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Makes the tray icon visible and shows a balloon with the given text. The 25000 passed to
    ''' ShowBalloonTip is the display timeout in milliseconds.
    ''' </summary>
    Public Sub ShowNotify(ByVal Msg As String)
        NotifyIconAPI.Visible = True
        NotifyIconAPI.BalloonTipTitle = "OLC Import"
        NotifyIconAPI.BalloonTipText = Msg
        NotifyIconAPI.ShowBalloonTip(25000)
    End Sub
    ''' <summary>
    ''' The IsBusy check stops a second sync from starting while one is still running.
    ''' </summary>
    Private Sub TimerAPI_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAPI.Tick
        If Not BackgroundWorker1.IsBusy Then
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Halts syncing after a fatal problem and shows the message in red on the restored form.
    ''' </summary>
    Public Sub ProgramStop(Optional ByVal lMessage As String = "")
        ' Set first, so RunWorkerCompleted will not re-enable the timer after the current run
        ' ends.
        mError = True
        ' When called from a worker thread, the same work is marshalled to the UI thread with the
        ' message.
        If Me.InvokeRequired Then
            Dim d As New ProgramStopDel(AddressOf ProgramStop)
            Me.Invoke(d, New Object() {lMessage})
        End If
        WindowState = FormWindowState.Normal
        Call Switch(False, lMessage)
        TimerAPI.Stop()
        BackgroundWorker1.CancelAsync()
        BackgroundWorker1.Dispose()
        ' Resets the progress bar so the next run starts from zero.
        ProgressBar1.Value = 0
        ProgressBar1.Visible = False
        Me.Show()
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Switches between the green connected state and the red state with a message.
    ''' </summary>
    Protected Sub Switch(ByVal lConnected As Boolean, Optional ByVal lMessage As String = "")
        ' Each label is checked separately; if any is owned by another thread, the whole call is
        ' replayed on that thread.
        If lblGreen.InvokeRequired Then
            Dim d As New SwitchDelegate(AddressOf Switch)
            lblGreen.Invoke(d, New Object() {lConnected, lMessage})
        End If
        If lblRed.InvokeRequired Then
            Dim d As New SwitchDelegate(AddressOf Switch)
            lblRed.Invoke(d, New Object() {lConnected, lMessage})
        End If
        If Label2.InvokeRequired Then
            Dim d As New SwitchDelegate(AddressOf Switch)
            Label2.Invoke(d, New Object() {lConnected, lMessage})
        End If
        ' False shows the red label and the caller's message; True shows the green label and
        ' "Connected".
        If Not lConnected Then
            lblRed.Visible = True
            lblGreen.Visible = False
            Label2.Text = lMessage
        Else
            lblRed.Visible = False
            lblGreen.Visible = True
            Label2.Text = "Connected"
        End If
    End Sub

    ''' <summary>
    ''' Returns True for any status of 400 or above and False otherwise, including for 2xx and 3xx
    ''' codes.
    ''' </summary>
    Public Function CheckStatusErr() As Boolean
        Select Case mStatusCode
            Case 400 To 401
                CheckStatusErr = True
            Case 403 To 405
                CheckStatusErr = True
            Case 412
                CheckStatusErr = True
        End Select
        ' Catches every code above 400 that the cases miss. For example, 503 (set when no response
        ' arrived) and 500 both return True here, while 302 falls through and returns False.
        If mStatusCode > 400 Then
            CheckStatusErr = True
        End If
    End Function

    ''' <summary>
    ''' Sends one request and returns the response body. It also stores the body in mStrResponse and
    ''' the numeric status in mStatusCode for CheckStatusErr. The method defaults to POST; callers
    ''' pass "GET" to read.
    ''' </summary>
    Public Function methodRequest(ByVal url As String, ByVal reqString As String, Optional ByVal lReqMethod As String = "POST") As String
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        request.Method = lReqMethod
        request.ContentType = "application/json;charset=UTF-8"
        request.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/43.0.2357.134 Safari/537.36"
        request.KeepAlive = True
        ' The body is written only when text is given. ContentLength must be set before the
        ' request stream is opened. GET calls pass "", so they send no body.
        If reqString <> "" Then
            ' The length is counted in UTF-8 bytes, not characters, so non-ASCII text is sized
            ' correctly.
            Dim byteData As Byte() = UTF8Encoding.UTF8.GetBytes(reqString)
            request.ContentLength = byteData.Length
            Using postStream As Stream = request.GetRequestStream()
                postStream.Write(byteData, 0, byteData.Length)
            End Using
        End If
        If IsDBNull(request) Then
            Throw New ArgumentNullException("request")
        End If
        Try
            ' A 2xx response lands here; the status and full body are read before the response is
            ' disposed.
            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                mStatusCode = CInt(response.StatusCode)
                Dim reader As New StreamReader(response.GetResponseStream())
                Try
                    mStrResponse = reader.ReadToEnd()
                Finally
                    reader.Close()
                End Try
            End Using
        Catch e As WebException When e.Response Is Nothing
            mStatusCode = HttpStatusCode.ServiceUnavailable
            mStrResponse = e.Message
        Catch e As WebException
            mStatusCode = CInt(DirectCast(e.Response, HttpWebResponse).StatusCode)
            Dim readerError As New StreamReader(e.Response.GetResponseStream())
            Try
                mStrResponse = readerError.ReadToEnd()
            Finally
                readerError.Close()
            End Try
        End Try
        Return mStrResponse
    End Function

    ''' <summary>
    ''' Manual sync, using the same overlap guard as the timer.
    ''' </summary>
    Private Sub btnSync_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSync.Click
        If Not BackgroundWorker1.IsBusy Then
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole sync on the worker thread in a fixed order. Each step logs failures in its
    ''' own main work to a file and returns, so the next step still runs.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Pauses the timer during the run; RunWorkerCompleted turns it back on.
        TimerAPI.Enabled = False

        CreateCustomers()
        DeleteCustomers()

        ImportComplaint()
        ImportCloseComplaints()
        CreateOfflineComplaints()
        ImportCheckIn()


        ' Closes db after all steps if it was left open.
        If db.State = ConnectionState.Open Then
            db.Close()
        End If
    End Sub


    ''' <summary>
    ''' Shows the bar once any progress is reported.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        If e.ProgressPercentage > 0 Then
            ProgressBar1.Visible = True
        End If
        ' Values above 100 are shown as 1. For example, the chunk steps call
        ' ReportProgress(lChunkCount) before their loop, so 150 chunks would set the bar to 1.
        If e.ProgressPercentage > 100 Then
            ProgressBar1.Value = 1
        Else
            ProgressBar1.Value = e.ProgressPercentage
        End If
    End Sub

    ''' <summary>
    ''' Hides the bar and re-arms the timer for the next interval unless ProgramStop set mError.
    ''' mError is then cleared either way.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ProgressBar1.Visible = False
        If Not mError Then
            TimerAPI.Enabled = True
        End If
        mError = False
    End Sub

    Private Sub CreateTextFile(lFileName As String, lErrMessage As String)
        ' WriteAllText replaces the file each time, so each log name keeps only its latest
        ' message.
        File.WriteAllText(My.Application.Info.DirectoryPath & "\" & lFileName, lErrMessage)
    End Sub

    ''' <summary>
    ''' Pulls open complaints from the service into Callreport and refreshes the matching customer's
    ''' details. It then reports each complaint back as "P" when the customer matched or "NA" when
    ''' it did not.
    ''' </summary>
    Private Sub ImportComplaint()
        Dim lComplaint As New Complaint
        Dim lDa As SqlClient.SqlDataReader
        Dim lArrayComplaints As JArray
        Dim lJObject As JObject
        Dim lAddons As Integer
        Dim lCustMaxUser As String
        Dim lDataSepTill As Integer
        Dim lInvName As String
        Dim lGstNo As String
        Dim lCustFound As Boolean
        Dim lsql As String
        Dim lCallStatus As String
        Dim lJson As String
        lInvName = ""
        lGstNo = ""
        lCustMaxUser = ""
        lDataSepTill = 0
        lCallStatus = ""
        lCustFound = False
        lAddons = 0
        Application.DoEvents()
        ' Resets the timer period so the next tick comes one full interval later.
        TimerAPI.Interval = mInterval
        Try
            ' Returns without syncing when the network check fails.
            If Not CheckForInternetConnection() Then Exit Sub
        Catch ex As Exception
            Call CreateTextFile("Errlog1.txt", ex.Message)
        End Try
        Try
            'Pick up Complaints
            mStrResponse = methodRequest(mUrlGetComplaint, "", "GET")

            ' An error status is logged but not treated as fatal. Parsing below then usually fails
            ' and is logged to Errlog4.
            If CheckStatusErr() Then
                Call CreateTextFile("Errlog2.txt", mStrResponse & " " & mStatusCode)
            End If

            lJObject = JObject.Parse(mStrResponse)
            ' The list sits under the getcomplaintsResult key. A missing key gives Nothing and the
            ' step ends quietly.
            lArrayComplaints = lJObject.GetValue("getcomplaintsResult")
            If Not lArrayComplaints Is Nothing Then

                ' Only a non-empty list with a 2xx status is processed. All four tests are
                ' evaluated because And does not short-circuit.
                If mStrResponse IsNot Nothing And lArrayComplaints.Count > 0 And mStatusCode >= 200 And mStatusCode < 300 Then
                    Dim lCallTime As String
                    Dim lCallAmPm As String
                    For i As Integer = 0 To lArrayComplaints.Count - 1
                        ' Spreads progress over the items. With 4 complaints, i = 0..3 gives 0,
                        ' 25, 50 and 75.
                        BackgroundWorker1.ReportProgress((100 / lArrayComplaints.Count) * i)

                        ' These per-customer values are reset for each complaint, so a match from
                        ' the previous item cannot leak into this one.
                        lGstNo = ""
                        lAddons = 0
                        lCustFound = False

                        lComplaint.ComplaintNo = lArrayComplaints(i).SelectToken("complaint_no")
                        lComplaint.ComplaintCode = lArrayComplaints(i).SelectToken("complaint_code")
                        lComplaint.Acno = lArrayComplaints(i).SelectToken("acno")
                        lComplaint.Remarks = CStr(lArrayComplaints(i).SelectToken("remarks"))
                        lComplaint.c_Date = CDate(lArrayComplaints(i).SelectToken("c_date"))
                        lComplaint.c_Time = CStr(lArrayComplaints(i).SelectToken("c_time"))
                        lComplaint.GSTNo = CStr(lArrayComplaints(i).SelectToken("gstin"))
                        lComplaint.Mobile1 = CStr(lArrayComplaints(i).SelectToken("mobile_1"))
                        lComplaint.Mobile2 = CStr(lArrayComplaints(i).SelectToken("mobile_2"))
                        lComplaint.EmailId = CStr(lArrayComplaints(i).SelectToken("email_id"))
                        lComplaint.Telephone = CStr(lArrayComplaints(i).SelectToken("telephone"))
                        lComplaint.Branch = CStr(lArrayComplaints(i).SelectToken("branch"))
                        lComplaint.Project_type = CStr(lArrayComplaints(i).SelectToken("project_type"))
                        lComplaint.Name = CStr(lArrayComplaints(i).SelectToken("name"))
                        lComplaint.Offline = CStr(lArrayComplaints(i).SelectToken("offline"))
                        lComplaint.Username = CStr(lArrayComplaints(i).SelectToken("username"))
                        lComplaint.EsVersion = CInt(lArrayComplaints(i).SelectToken("es_version"))
                        lComplaint.MaxUser = CStr(lArrayComplaints(i).SelectToken("custmaxuser"))
                        lComplaint.DataSep = CInt(lArrayComplaints(i).SelectToken("dataseptill"))
                        ' A complaint whose number already exists as a Srlno is not inserted
                        ' again; only its customer refresh and acknowledgement run.
                        lDa = gda.GetRecords("select * from Callreport where Srlno=" & lComplaint.ComplaintNo)
                        If Not lDa.HasRows Then
                            ' Splits the service time into clock and AM/PM parts. "10:30 AM" has
                            ' its colon at position 3, giving "10:30" and "AM". "9:05 PM" has it
                            ' at 2, giving "9:05" and "PM".
                            If InStr(lComplaint.c_Time, ":") > 2 Then
                                lCallTime = Mid(lComplaint.c_Time, 1, 5)
                            Else
                                lCallTime = Mid(lComplaint.c_Time, 1, 4)
                            End If
                            lCallAmPm = Strings.Right(lComplaint.c_Time, 2)
                            ' The service's complaint number becomes Srlno. The code is stored
                            ' both as ProblemType and as its text from GetComplaintName, with Slcd
                            ' 'CL' and CallType 0. Text values pass through SqlText so embedded
                            ' quotes are doubled.
                            lsql = "insert into Callreport(Srlno,ProblemType,ProblemDescription,Slcd,Acno,Remarks,CallDate,CallTime,CallAmPm,Mobile1,Mobile2,Branch,ProjectType,Name,Offline,CallType,UserName) values (" & lComplaint.ComplaintNo & "," & lComplaint.ComplaintCode & ",'" & GetComplaintName(lComplaint.ComplaintCode) & "','CL'," & lComplaint.Acno & ",'" & SqlText(lComplaint.Remarks) & "','" & lComplaint.c_Date & "','" & SqlText(lCallTime) & "','" & SqlText(lCallAmPm) & "','" & SqlText(lComplaint.Mobile1) & "','" & SqlText(lComplaint.Mobile2) & "','" & SqlText(lComplaint.Branch) & "','" & SqlText(lComplaint.Project_type) & "','" & SqlText(lComplaint.Name) & "','" & SqlText(lComplaint.Offline) & "',0,'" & SqlText(lComplaint.Username) & "')"
                            gda.InsertUpdateDeleteRecord(lsql)
                        End If

                        ' The customer must match on both code and name. A code match under a
                        ' different name counts as not found.
                        lDa = gda.GetRecords("select Gstno,code,Addons,InvName,CustMaxUser,DataSepTill from acm where slcd='CL' and code=" & lComplaint.Acno & " and name='" & SqlText(lComplaint.Name) & "'")
                        If lDa.HasRows Then
                            lDa.Read()
                            lInvName = lDa("InvName").ToString
                            lGstNo = lDa("Gstno").ToString
                            lAddons = CInt(lDa("Addons"))
                            lCustMaxUser = lDa("CustMaxUser").ToString
                            lDataSepTill = CInt(lDa("DataSepTill"))
                            lCustFound = True
                            ' "P" goes back to the service for a matched customer. "NA" goes back
                            ' when no match was found, and the cached customer values are cleared.
                            lCallStatus = "P"
                        Else
                            lCallStatus = "NA"
                            lInvName = ""
                            lCustMaxUser = ""
                            lDataSepTill = 0
                        End If
                        lDa.Close()
                        ' Customer details are refreshed only for a found customer whose Addons is
                        ' 0. Others keep their stored values.
                        If lCustFound = True And lAddons = 0 Then
                            ' The incoming GST number is written to Fathername only when it
                            ' differs from Gstno and InvName is empty.
                            If lGstNo <> lComplaint.GSTNo And lInvName = "" Then
                                gda.InsertUpdateDeleteRecord("update acm set Fathername='" & SqlText(lComplaint.GSTNo) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                            End If
                            ' Blank telephone and email values never overwrite stored ones, and an
                            ' email is saved only if MailAddress can parse it.
                            If lComplaint.Telephone <> "" Then
                                gda.InsertUpdateDeleteRecord("update acm set Telephone='" & SqlText(lComplaint.Telephone) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                            End If
                            If lComplaint.EmailId <> "" Then
                                If ValidateEmailAddress(lComplaint.EmailId) Then
                                    gda.InsertUpdateDeleteRecord("update acm set EMail='" & SqlText(lComplaint.EmailId) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                                End If
                            End If
                            ' Zero means no value, so EsVersion and DataSepTill are updated only
                            ' when non-zero and, where compared, different from the stored value.
                            If lComplaint.EsVersion <> 0 Then
                                gda.InsertUpdateDeleteRecord("update acm set EsVersion=" & lComplaint.EsVersion & " where slcd = 'CL' and code=" & lComplaint.Acno)
                            End If
                            If lComplaint.MaxUser <> "" And lComplaint.MaxUser <> lCustMaxUser Then
                                gda.InsertUpdateDeleteRecord("update acm set CustMaxUser='" & SqlText(lComplaint.MaxUser) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                            End If
                            If lComplaint.DataSep <> 0 And lComplaint.DataSep <> lDataSepTill Then
                                gda.InsertUpdateDeleteRecord("update acm set DataSepTill=" & lComplaint.DataSep & " where slcd = 'CL' and code=" & lComplaint.Acno)
                            End If

                            ' If no Regd.Mobile-1 contact holds the current number, any old one is
                            ' deleted and a row with Srlno -2 is inserted. That leaves exactly one
                            ' such row.
                            lDa = gda.GetRecords("select * from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-1" & "'" & " and acno=" & lComplaint.Acno & " and mobile='" & SqlText(lComplaint.Mobile1) & "'")
                            If Not lDa.HasRows Then
                                gda.InsertUpdateDeleteRecord("delete from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-1" & "'" & " and acno=" & lComplaint.Acno)
                                gda.InsertUpdateDeleteRecord("insert into acmcontact (Slcd,Acno,Name,Degn,Mobile,Division,mEmail,Srlno) values ('CL'," & lComplaint.Acno & ",'Regd.Mobile-1','','" & SqlText(lComplaint.Mobile1) & "','','',-2)")
                            End If
                            lDa.Close()

                            ' The Regd.Mobile-2 row is always deleted first, so it is rebuilt with
                            ' Srlno -1 when the complaint carries a second mobile and removed when
                            ' it doesn't.
                            gda.InsertUpdateDeleteRecord("delete from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-2" & "'" & " and acno=" & lComplaint.Acno)
                            If lComplaint.Mobile2 <> "" Then
                                lDa = gda.GetRecords("select * from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-2" & "'" & " and acno=" & lComplaint.Acno & " and mobile='" & SqlText(lComplaint.Mobile2) & "'")
                                If Not lDa.HasRows Then
                                    gda.InsertUpdateDeleteRecord("insert into acmcontact (Slcd,Acno,Name,Degn,Mobile,Division,mEmail,Srlno) values ('CL'," & lComplaint.Acno & ",'Regd.Mobile-2','','" & SqlText(lComplaint.Mobile2) & "','','',-1)")
                                End If
                                lDa.Close()
                            End If
                        End If

                        ' Runs for new and already-present complaints alike, setting CallStatus to
                        ' 0 for this Srlno.
                        gda.InsertUpdateDeleteRecord("update CallReport set CallStatus=0 where Srlno=" & lComplaint.ComplaintNo.ToString)

                        ' Acknowledgement body, for example {"lComplaintNo": "123","lStatus":
                        ' "P"}.
                        lJson = "{" & """lComplaintNo"": """ & lComplaint.ComplaintNo.ToString & """," & """lStatus"": """ & lCallStatus & """" & "}"
                        mStrResponse = methodRequest(mUrlUpdateComplaint, lJson, "POST")

                        ' A failed acknowledgement is logged and the loop moves on to the next
                        ' complaint.
                        If CheckStatusErr() Then
                            Call CreateTextFile("Errlog3.txt", mStrResponse & " " & mStatusCode)
                        End If
                    Next i

                End If
            End If
        Catch ex As Exception
            ' Parse, database and conversion errors end this step; complaints already processed
            ' stay processed.
            Call CreateTextFile("Errlog4.txt", ex.Message & " " & mStatusCode)
        End Try

    End Sub
    ''' <summary>
    ''' Pulls closed complaints into Callreport as finished records and refreshes customer details
    ''' only for newly inserted ones. Every returned complaint is acknowledged with status "E".
    ''' </summary>
    Private Sub ImportCloseComplaints()
        Dim lComplaint As New Complaint
        Dim lDa As SqlClient.SqlDataReader
        Dim lArrayComplaints As JArray
        Dim lJObject As JObject
        Dim lAddons As Integer
        Dim lCustMaxUser As String
        Dim lDataSepTill As Integer
        Dim lInvName As String
        Dim lGstNo As String
        Dim lCustFound As Boolean
        Dim lsql As String
        Dim lCallStatus As String
        Dim lJson As String
        lInvName = ""
        lGstNo = ""
        lCustMaxUser = ""
        lDataSepTill = 0
        lCustFound = False
        lAddons = 0
        Application.DoEvents()
        TimerAPI.Interval = mInterval
        Try
            If Not CheckForInternetConnection() Then Exit Sub
        Catch ex As Exception
            Call CreateTextFile("Errlog1.txt", ex.Message)
        End Try
        Try
            'Pick up Complaints
            mStrResponse = methodRequest(mUrlGetCloseComplaints, "", "GET")

            If CheckStatusErr() Then
                Call CreateTextFile("Errlog2.txt", mStrResponse & " " & mStatusCode)
            End If

            lJObject = JObject.Parse(mStrResponse)
            lArrayComplaints = lJObject.GetValue("getclosecomplaintsResult")
            If Not lArrayComplaints Is Nothing Then

                If mStrResponse IsNot Nothing And lArrayComplaints.Count > 0 And mStatusCode >= 200 And mStatusCode < 300 Then
                    Dim lCallTime As String
                    Dim lCallAmPm As String
                    For i As Integer = 0 To lArrayComplaints.Count - 1
                        ' Same progress spread as ImportComplaint: 100 / count for each item.
                        BackgroundWorker1.ReportProgress((100 / lArrayComplaints.Count) * i)

                        ' Only the found flag is reset per item. The other cached values change
                        ' only when a customer is found, and they are read only in that case.
                        lCustFound = False

                        lComplaint.ComplaintNo = lArrayComplaints(i).SelectToken("complaint_no")
                        lComplaint.ComplaintCode = lArrayComplaints(i).SelectToken("complaint_code")
                        lComplaint.Acno = lArrayComplaints(i).SelectToken("acno")
                        lComplaint.Remarks = CStr(lArrayComplaints(i).SelectToken("remarks"))
                        lComplaint.c_Date = CDate(lArrayComplaints(i).SelectToken("c_date"))
                        lComplaint.c_Time = CStr(lArrayComplaints(i).SelectToken("c_time"))
                        lComplaint.GSTNo = CStr(lArrayComplaints(i).SelectToken("gstin"))
                        lComplaint.Mobile1 = CStr(lArrayComplaints(i).SelectToken("mobile_1"))
                        lComplaint.Mobile2 = CStr(lArrayComplaints(i).SelectToken("mobile_2"))
                        lComplaint.EmailId = CStr(lArrayComplaints(i).SelectToken("email_id"))
                        lComplaint.Telephone = CStr(lArrayComplaints(i).SelectToken("telephone"))
                        lComplaint.Branch = CStr(lArrayComplaints(i).SelectToken("branch"))
                        lComplaint.Project_type = CStr(lArrayComplaints(i).SelectToken("project_type"))
                        lComplaint.Name = CStr(lArrayComplaints(i).SelectToken("name"))
                        lComplaint.Offline = CStr(lArrayComplaints(i).SelectToken("offline"))
                        ' The closing staff name and remark are extra fields used only by this
                        ' import.
                        lComplaint.StaffName = CStr(lArrayComplaints(i).SelectToken("closed_by"))
                        lComplaint.StaffRemarks = CStr(lArrayComplaints(i).SelectToken("staff_remark"))
                        lComplaint.EsVersion = CInt(lArrayComplaints(i).SelectToken("es_version"))
                        lComplaint.MaxUser = CStr(lArrayComplaints(i).SelectToken("custmaxuser"))
                        lComplaint.DataSep = CInt(lArrayComplaints(i).SelectToken("dataseptill"))
                        ' Only a complaint whose number is not yet a Srlno is inserted, and the
                        ' customer refresh below is nested inside that branch.
                        lDa = gda.GetRecords("select * from Callreport where Srlno=" & lComplaint.ComplaintNo)
                        If Not lDa.HasRows Then
                            ' Same time split as ImportComplaint: positions 1 to 5 when the colon
                            ' is past position 2, otherwise 1 to 4.
                            If InStr(lComplaint.c_Time, ":") > 2 Then
                                lCallTime = Mid(lComplaint.c_Time, 1, 5)
                            Else
                                lCallTime = Mid(lComplaint.c_Time, 1, 4)
                            End If
                            lCallAmPm = Strings.Right(lComplaint.c_Time, 2)
                            ' Stored as closed: CallType 2, CallStatus 1, closed_by as both
                            ' UserName and ExecutiveName, and staff_remark as ExecutiveRemark. The
                            ' call date and time are reused as the close date and time.
                            lsql = "insert into Callreport(Srlno,ProblemType,ProblemDescription,Slcd,Acno,ExecutiveRemark,CallDate,CallTime,CallAmPm,Mobile1,Mobile2,Branch,ProjectType,Name,Offline,CallType,UserName,ExecutiveName,CallStatus,CloseDate,CloseTime,CloseAmPm) " & _
                                   "values (" & lComplaint.ComplaintNo & "," & lComplaint.ComplaintCode & ",'" & GetComplaintName(lComplaint.ComplaintCode) & "','CL'," & lComplaint.Acno & ",'" & SqlText(lComplaint.StaffRemarks) & "','" & lComplaint.c_Date & "','" & SqlText(lCallTime) & "','" & SqlText(lCallAmPm) & "','" & SqlText(lComplaint.Mobile1) & "','" & SqlText(lComplaint.Mobile2) & "','" & SqlText(lComplaint.Branch) & "','" & SqlText(lComplaint.Project_type) & "','" & SqlText(lComplaint.Name) & "','" & SqlText(lComplaint.Offline) & "',2" & ",'" & SqlText(lComplaint.StaffName) & "','" & SqlText(lComplaint.StaffName) & "',1,'" & lComplaint.c_Date & "','" & SqlText(lCallTime) & "','" & SqlText(lCallAmPm) & "')"
                            gda.InsertUpdateDeleteRecord(lsql)
                            ' Unlike ImportComplaint, the customer is matched on code alone.
                            lDa = gda.GetRecords("select Gstno,code,Addons,InvName,CustMaxUser,DataSepTill from acm where slcd='CL' and code=" & lComplaint.Acno)
                            If lDa.HasRows Then
                                lDa.Read()
                                lInvName = lDa("InvName").ToString
                                lGstNo = lDa("Gstno").ToString
                                lAddons = CInt(lDa("Addons"))
                                lCustMaxUser = lDa("CustMaxUser").ToString
                                lDataSepTill = CInt(lDa("DataSepTill"))
                                lCustFound = True
                            End If
                            lDa.Close()
                            ' The refresh rules are the same as in ImportComplaint: only for a
                            ' found customer with Addons 0, and blank or zero values never
                            ' overwrite stored ones.
                            If lCustFound = True And lAddons = 0 Then
                                If lGstNo <> lComplaint.GSTNo And lInvName = "" Then
                                    gda.InsertUpdateDeleteRecord("update acm set Fathername='" & SqlText(lComplaint.GSTNo) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                                End If
                                If lComplaint.Telephone <> "" Then
                                    gda.InsertUpdateDeleteRecord("update acm set Telephone='" & SqlText(lComplaint.Telephone) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                                End If
                                If lComplaint.EmailId <> "" Then
                                    If ValidateEmailAddress(lComplaint.EmailId) Then
                                        gda.InsertUpdateDeleteRecord("update acm set EMail='" & SqlText(lComplaint.EmailId) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                                    End If
                                End If
                                If lComplaint.EsVersion <> 0 Then
                                    gda.InsertUpdateDeleteRecord("update acm set EsVersion=" & lComplaint.EsVersion & " where slcd = 'CL' and code=" & lComplaint.Acno)
                                End If
                                If lComplaint.MaxUser <> "" And lComplaint.MaxUser <> lCustMaxUser Then
                                    gda.InsertUpdateDeleteRecord("update acm set CustMaxUser='" & SqlText(lComplaint.MaxUser) & "' where slcd = 'CL' and code=" & lComplaint.Acno)
                                End If
                                If lComplaint.DataSep <> 0 And lComplaint.DataSep <> lDataSepTill Then
                                    gda.InsertUpdateDeleteRecord("update acm set DataSepTill=" & lComplaint.DataSep & " where slcd = 'CL' and code=" & lComplaint.Acno)
                                End If

                                lDa = gda.GetRecords("select * from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-1" & "'" & " and acno=" & lComplaint.Acno & " and mobile='" & SqlText(lComplaint.Mobile1) & "'")
                                If Not lDa.HasRows Then
                                    gda.InsertUpdateDeleteRecord("delete from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-1" & "'" & " and acno=" & lComplaint.Acno)
                                    gda.InsertUpdateDeleteRecord("insert into acmcontact (Slcd,Acno,Name,Degn,Mobile,Division,mEmail,Srlno) values ('CL'," & lComplaint.Acno & ",'Regd.Mobile-1','','" & SqlText(lComplaint.Mobile1) & "','','',-2)")
                                End If
                                lDa.Close()

                                gda.InsertUpdateDeleteRecord("delete from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-2" & "'" & " and acno=" & lComplaint.Acno)
                                If lComplaint.Mobile2 <> "" Then
                                    lDa = gda.GetRecords("select * from acmcontact where slcd='CL' and name = " & "'" & "Regd.Mobile-2" & "'" & " and acno=" & lComplaint.Acno & " and mobile='" & SqlText(lComplaint.Mobile2) & "'")
                                    If Not lDa.HasRows Then
                                        gda.InsertUpdateDeleteRecord("insert into acmcontact (Slcd,Acno,Name,Degn,Mobile,Division,mEmail,Srlno) values ('CL'," & lComplaint.Acno & ",'Regd.Mobile-2','','" & SqlText(lComplaint.Mobile2) & "','','',-1)")
                                    End If
                                    lDa.Close()
                                End If
                            End If
                        End If
                        ' "E" is sent for every returned complaint, whether it was inserted now or
                        ' already present.
                        lCallStatus = "E"

                        lJson = "{" & """lComplaintNo"": """ & lComplaint.ComplaintNo.ToString & """," & """lStatus"": """ & lCallStatus & """" & "}"
                        mStrResponse = methodRequest(mUrlUpdateComplaint, lJson, "POST")
                        If CheckStatusErr() Then
                            Call CreateTextFile("Errlog3.txt", mStrResponse & " " & mStatusCode)
                        End If
                    Next i

                End If
            End If
        Catch ex As Exception
            Call CreateTextFile("Errlog4.txt", ex.Message & " " & mStatusCode)
        End Try

    End Sub

    ''' <summary>
    ''' Uploads the codes and names of rows in AcmDeleted not yet marked '#', in batches of 100.
    ''' Each sent batch is marked, and every marked row is deleted once all batches are done.
    ''' </summary>
    Private Sub DeleteCustomers()



        Dim lDa As SqlClient.SqlDataReader
        Dim dt As New DataTable

        Application.DoEvents()
        TimerAPI.Interval = mInterval
        Dim lStartCode As Object
        Dim lChunkSize As Integer = 100
        Dim lChunkCount As Integer
        Dim lsql As String
        Dim lCustCodes As String
        Dim lRecordCount As Integer

        Try
            If Not CheckForInternetConnection() Then Exit Sub
        Catch ex As Exception
            Call CreateTextFile("Errlog_CustDel1.txt", ex.Message)
        End Try

        ' Counts only rows whose SyncMark is not '#', including NULL, so rows already sent are not
        ' counted again.
        lRecordCount = gda.GetRecordsCount("Select count(*) from AcmDeleted with (nolock) where (SyncMark <> '#' or SyncMark is null)")
        ' Integer assignment rounds, so the next test raises the count when rounding went down.
        ' 250 rows give 2.5, rounded to 2, raised to 3. 260 rows give 2.6, rounded to 3, kept at
        ' 3. Zero rows give 0.
        lChunkCount = lRecordCount / lChunkSize
        If lChunkCount < lRecordCount / lChunkSize Then
            lChunkCount = lChunkCount + 1
        End If
        lStartCode = 0

        Try
            ' Removes a scratch table left by an earlier run; an error when none exists is
            ' ignored.
            gda.InsertUpdateDeleteRecord("drop table zzTempDelCust")
        Catch ex As Exception

        End Try

        ' Nothing to send; the scratch table has already been dropped.
        If lRecordCount = 0 Then Exit Sub

        dt = Nothing
        dt = New DataTable
        dt.Columns.Add(New DataColumn("Code", GetType(String)))
        dt.Columns.Add(New DataColumn("Name", GetType(String)))
        Try

            ' Snapshots the pending rows into a scratch table, so the batches read a fixed set
            ' while AcmDeleted may change.
            gda.InsertUpdateDeleteRecord("select * into zzTempDelCust from AcmDeleted with (nolock) where (SyncMark <> '#' or SyncMark is null)")
            ' In the snapshot's names, each of " ] [ } { ; % \ and the single quote is replaced
            ' with a backtick before the JSON is built.
            gda.InsertUpdateDeleteRecord("update zzTempDelCust set name = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(Name,'""','`'),']','`'),'[','`'),'}','`'),'{','`'),';','`'),'%','`'),'\','`'),'''','`')")
            BackgroundWorker1.ReportProgress(lChunkCount)
            For ij As Integer = 1 To lChunkCount
                BackgroundWorker1.ReportProgress((100 / lChunkCount) * ij)
                mJsonStr = ""
                lCustCodes = ""
                dt.Rows.Clear()
                ' Keyset paging: each batch takes the next 100 codes above the last code read.
                ' Starting at 0, codes 1 to 100 come first, and the next batch starts above 100.
                lsql = "select Top " & lChunkSize & " a.Code,a.Name" & " from zzTempDelCust a where (a.SyncMark <> '#' or a.SyncMark is null) and a.code > " & lStartCode & " order by a.code"
                lDa = gda.GetRecords(lsql)
                If lDa.HasRows Then
                    Do While lDa.Read
                        ' A NULL name is sent as an empty string; other names are trimmed.
                        dt.Rows.Add(lDa("Code").ToString, IIf(IsDBNull(lDa("Name")), "", lDa("Name")).ToString.Trim)
                        lStartCode = lDa("code").ToString
                        ' Each code is put in front of the list. Codes 5 then 7 give "5," and then
                        ' "7,5,", which later becomes the IN list.
                        lCustCodes = lStartCode & "," & lCustCodes
                    Loop
                End If
                mJsonStr = CreateJson(dt)
                If mJsonStr <> "" Then
                    mStrResponse = methodRequest(mUrlDeleteCustomers, mJsonStr, "POST")
                    ' On an error status, the body is logged under a file name containing the
                    ' status, and the step stops. The batch is left unmarked, and the Finally
                    ' still drops the scratch table.
                    If CheckStatusErr() Then
                        Call CreateTextFile("Errlog_CustDel_2_" & mStatusCode.ToString & ".txt", mStrResponse)
                        lDa.Close()
                        Exit Sub
                    End If
                    ' Removes the trailing comma. For example, "7,5," becomes "7,5".
                    lCustCodes = Strings.Left(lCustCodes, Len(lCustCodes) - 1)

                    Dim lTrans As SqlClient.SqlTransaction = Nothing
                    Try
                        ' Marking is done only after the service accepted the batch. If it fails,
                        ' the transaction is rolled back and the error goes to the outer handler,
                        ' leaving the batch unmarked so it is sent again on a later run.
                        lTrans = db.BeginTransaction
                        gda.InsertUpdateDeleteRecord("update AcmDeleted set SyncMark = '#' where code in (" & lCustCodes & ")", lTrans)
                        lTrans.Commit()
                    Catch ex As Exception
                        If lTrans IsNot Nothing Then lTrans.Rollback()
                        Throw
                    End Try
                End If
                lDa.Close()
            Next
            ' Runs only after every batch has been sent and marked, and removes all rows marked
            ' '#'.
            gda.InsertUpdateDeleteRecord("Delete from AcmDeleted where SyncMark = '#'")
        Catch ex As Exception
            Call CreateTextFile("Errlog_CustDel_3.txt", ex.Message & " " & mStatusCode.ToString)
        Finally
            ' The scratch table is dropped whether the step finished, stopped early or failed.
            Try
                gda.InsertUpdateDeleteRecord("drop table zzTempDelCust")
            Catch ex As Exception

            End Try
        End Try



    End Sub

    ''' <summary>
    ''' Uploads local customers with Slcd 'CL' and a positive code whose ChqClearType is not yet
    ''' '#', in batches of 100. Each accepted batch is marked with '#' so it is not sent again.
    ''' </summary>
    Private Sub CreateCustomers()
        Dim lDa As SqlClient.SqlDataReader
        Dim dt As New DataTable

        Application.DoEvents()
        TimerAPI.Interval = mInterval
        Dim lStartCode As Object
        Dim lChunkSize As Integer = 100
        Dim lChunkCount As Integer
        Dim lsql As String
        Dim lCustCodes As String
        Dim lRecordCount As Integer

        Try
            If Not CheckForInternetConnection() Then Exit Sub
        Catch ex As Exception
            Call CreateTextFile("Errlog_Cust1.txt", ex.Message)
        End Try

        ' NULL ChqClearType counts as not yet sent; code 0 and below are excluded.
        lRecordCount = gda.GetRecordsCount("Select count(*) from acm with (nolock) where slcd = 'CL' and (ChqClearType <> '#' or ChqClearType is null) and code > 0 ")
        ' Rounds the chunk count up in the same way as DeleteCustomers; for example, 350 rows give
        ' 4 chunks.
        lChunkCount = lRecordCount / lChunkSize
        If lChunkCount < lRecordCount / lChunkSize Then
            lChunkCount = lChunkCount + 1
        End If
        lStartCode = 0

        Try
            gda.InsertUpdateDeleteRecord("drop table zzTempCustomer")
        Catch ex As Exception

        End Try

        If lRecordCount = 0 Then Exit Sub

        dt = Nothing
        dt = New DataTable
        dt.Columns.Add(New DataColumn("Code", GetType(String)))
        dt.Columns.Add(New DataColumn("Name", GetType(String)))
        Try

            ' Fixes the set of customers to send before the batches read it.
            gda.InsertUpdateDeleteRecord("select * into zzTempCustomer from acm with (nolock) where slcd = 'CL' and (ChqClearType <> '#' or ChqClearType is null) and code > 0")
            ' Replaces the same set of characters with backticks in the names, as DeleteCustomers
            ' does.
            gda.InsertUpdateDeleteRecord("update zzTempCustomer set name = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(Name,'""','`'),']','`'),'[','`'),'}','`'),'{','`'),';','`'),'%','`'),'\','`'),'''','`')")
            BackgroundWorker1.ReportProgress(lChunkCount)
            For ij As Integer = 1 To lChunkCount
                BackgroundWorker1.ReportProgress((100 / lChunkCount) * ij)
                mJsonStr = ""
                lCustCodes = ""
                dt.Rows.Clear()
                ' Keyset paging on code over the snapshot, in ascending order, 100 codes at a
                ' time.
                lsql = "select Top " & lChunkSize & " a.Code,a.Name" & " from zzTempCustomer a where (a.ChqClearType <> '#' or a.ChqClearType is null) and a.code > " & lStartCode & " order by a.code"
                lDa = gda.GetRecords(lsql)
                If lDa.HasRows Then
                    Do While lDa.Read
                        dt.Rows.Add(lDa("Code").ToString, IIf(IsDBNull(lDa("Name")), "", lDa("Name")).ToString.Trim)
                        lStartCode = lDa("code").ToString
                        lCustCodes = lStartCode & "," & lCustCodes
                    Loop
                End If
                mJsonStr = CreateJson(dt)
                If mJsonStr <> "" Then
                    mStrResponse = methodRequest(mUrlCreateCustomers, mJsonStr, "POST")
                    If CheckStatusErr() Then
                        ' Logs the error body under a file name containing the status and stops,
                        ' leaving this and later batches unmarked for the next run.
                        Call CreateTextFile("Errlog_Cust_3_" & mStatusCode.ToString & ".txt", mStrResponse)
                        lDa.Close()
                        Exit Sub
                    End If
                    lCustCodes = Strings.Left(lCustCodes, Len(lCustCodes) - 1)

                    Dim lTrans As SqlClient.SqlTransaction = Nothing
                    Try
                        lTrans = db.BeginTransaction
                        ' The mark is written to acm itself, not the snapshot, inside a
                        ' transaction that is rolled back if the update fails.
                        gda.InsertUpdateDeleteRecord("update acm set ChqClearType = '#' where slcd = 'CL' and code in (" & lCustCodes & ")", lTrans)
                        lTrans.Commit()
                    Catch ex As Exception
                        If lTrans IsNot Nothing Then lTrans.Rollback()
                        Throw
                    End Try
                End If
                lDa.Close()
            Next

        Catch ex As Exception
            ' The scratch table is left in place here. The next run drops it first, and so does
            ' the form's Disposed handler.
            Call CreateTextFile("Errlog_Cust_4.txt", ex.Message & " " & mStatusCode.ToString)

        End Try


    End Sub


    ''' <summary>
    ''' Uploads local closed complaints with a negative Srlno, together with their customer names,
    ''' in batches of 100. Each accepted batch has SyncTag set to '#' in CallReport.
    ''' </summary>
    Private Sub CreateOfflineComplaints()
        Dim lDa As SqlClient.SqlDataReader
        Dim dt As New DataTable

        Application.DoEvents()
        TimerAPI.Interval = mInterval
        Dim lStartCode As Integer = 0
        Dim lSrlno As Object = 0

        Dim lChunkSize As Integer = 100
        Dim lChunkCount As Integer
        Dim lSql As String
        Dim lSrlnos As String
        Dim lRecordCount As Integer
        Dim lFromTime As String, lToTime As String


        Try
            If Not CheckForInternetConnection() Then Exit Sub
        Catch ex As Exception
            Call CreateTextFile("Errlog_OFF.txt", ex.Message)
        End Try

        ' Selects rows with Srlno below zero, CallStatus 1 and a SyncTag that is not '#', counting
        ' NULL as not sent.
        lRecordCount = gda.GetRecordsCount("Select count(*) from CallReport with (nolock) where Srlno < 0 and CallStatus = 1 and (SyncTag <> '#' or SyncTag is null)")
        ' Rounds the chunk count up as in the customer steps; 101 rows give 1.01, rounded to 1,
        ' raised to 2.
        lChunkCount = lRecordCount / lChunkSize
        If lChunkCount < lRecordCount / lChunkSize Then
            lChunkCount = lChunkCount + 1
        End If
        Try
            gda.InsertUpdateDeleteRecord("drop table zzTempCallRep")
        Catch ex As Exception
        End Try
        If lRecordCount = 0 Then Exit Sub
        dt = Nothing
        dt = New DataTable
        dt.Columns.Add(New DataColumn("acno", GetType(String)))
        dt.Columns.Add(New DataColumn("complaint_no", GetType(String)))
        dt.Columns.Add(New DataColumn("remarks", GetType(String)))
        dt.Columns.Add(New DataColumn("c_date", GetType(String)))
        dt.Columns.Add(New DataColumn("c_time", GetType(String)))
        dt.Columns.Add(New DataColumn("r_date", GetType(String)))
        dt.Columns.Add(New DataColumn("r_time", GetType(String)))
        dt.Columns.Add(New DataColumn("name", GetType(String)))
        dt.Columns.Add(New DataColumn("closed_by", GetType(String)))
        dt.Columns.Add(New DataColumn("staff_remark", GetType(String)))
        Try

            ' Snapshots the pending rows. A later ALTER adds a sequential key to it.
            gda.InsertUpdateDeleteRecord("select * into zzTempCallRep from CallReport with (nolock) where Srlno < 0 and CallStatus = 1 and (SyncTag <> '#' or SyncTag is null)")
            ' The identity column gives the snapshot rows increasing keys 1, 2, 3 and so on, which
            ' the batches page over in place of the negative Srlno values.
            gda.InsertUpdateDeleteRecord("alter table zzTempCallRep add Recid integer identity")
            ' The three text columns have the same characters replaced with backticks as the
            ' customer names.
            gda.InsertUpdateDeleteRecord("update zzTempCallRep set ExecutiveRemark = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(ExecutiveRemark,'""','`'),']','`'),'[','`'),'}','`'),'{','`'),';','`'),'%','`'),'\','`'),'''','`')")
            gda.InsertUpdateDeleteRecord("update zzTempCallRep set ProblemDescription = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(ProblemDescription,'""','`'),']','`'),'[','`'),'}','`'),'{','`'),';','`'),'%','`'),'\','`'),'''','`')")
            gda.InsertUpdateDeleteRecord("update zzTempCallRep set ExecutiveName = REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(REPLACE(ExecutiveName,'""','`'),']','`'),'[','`'),'}','`'),'{','`'),';','`'),'%','`'),'\','`'),'''','`')")
            BackgroundWorker1.ReportProgress(lChunkCount)
            For ij As Integer = 1 To lChunkCount
                BackgroundWorker1.ReportProgress((100 / lChunkCount) * ij)
                mJsonStr = ""
                lSrlnos = ""
                lSrlno = 0
                dt.Rows.Clear()

                ' The inner join on acm supplies the customer name. A snapshot row whose acno has
                ' no 'CL' customer is skipped, yet paging still moves past it by Recid.
                lSql = "select Top " & lChunkSize & " c.*,a.name as custname " & " from zzTempCallRep c inner join acm a on (c.acno=a.code and a.slcd = 'CL') where (c.SyncTag <> '#' or c.SyncTag is null) and c.Recid > " & lStartCode & " order by c.Recid"
                lDa = gda.GetRecords(lSql)
                If lDa.HasRows Then
                    Do While lDa.Read
                        ' Rebuilds each time with its AM/PM part. A CallTime of "10:30" with
                        ' CallAmPm "AM" gives "10:30 AM"; "9:05" gives "9:05" plus its suffix.
                        If InStr(lDa("CallTime").ToString, ":") > 2 Then
                            lFromTime = Mid(lDa("CallTime").ToString, 1, 5)
                        Else
                            lFromTime = Mid(lDa("CallTime").ToString, 1, 4)
                        End If
                        lFromTime = lFromTime & " " & lDa("CallAmPm").ToString

                        If InStr(lDa("CloseTime").ToString, ":") > 2 Then
                            lToTime = Mid(lDa("CloseTime").ToString, 1, 5)
                        Else
                            lToTime = Mid(lDa("CloseTime").ToString, 1, 4)
                        End If
                        lToTime = lToTime & " " & lDa("CloseAmPm").ToString

                        ' Maps local columns to the service field names. Srlno becomes
                        ' complaint_no, ProblemDescription becomes remarks, and CloseDate and
                        ' CloseTime become r_date and r_time.
                        dt.Rows.Add(lDa("acno").ToString, lDa("Srlno").ToString, lDa("ProblemDescription").ToString, lDa("CallDate").ToString, lFromTime, lDa("CloseDate").ToString, lToTime, lDa("custname").ToString, lDa("ExecutiveName").ToString, lDa("ExecutiveRemark").ToString)
                        lStartCode = lDa("Recid").ToString
                        lSrlno = lDa("Srlno").ToString
                        lSrlnos = lSrlno & "," & lSrlnos
                    Loop
                    ' JSON is built only when rows were read, so an empty batch leaves mJsonStr
                    ' empty and no POST is made.
                    mJsonStr = CreateJson(dt)
                End If
                If mJsonStr <> "" Then
                    mStrResponse = methodRequest(mUrlOfflineComplaints, mJsonStr, "POST")
                    If CheckStatusErr() Then
                        ' Logs the error body and stops. This batch and later ones keep their
                        ' SyncTag for the next run.
                        Call CreateTextFile("Errlog_OFF_3_" & mStatusCode.ToString & ".txt", mStrResponse)
                        lDa.Close()
                        Exit Sub
                    End If
                    ' Removes the trailing comma from the negative Srlno list, for example
                    ' "-3,-4," becomes "-3,-4".
                    lSrlnos = Strings.Left(lSrlnos, Len(lSrlnos) - 1)

                    Dim lTrans As SqlClient.SqlTransaction = Nothing
                    Try
                        lTrans = db.BeginTransaction
                        ' Marks the original CallReport rows, not the snapshot, in a transaction
                        ' that is rolled back if the update fails.
                        gda.InsertUpdateDeleteRecord("update CallReport set SyncTag = '#' where Srlno in (" & lSrlnos & ")", lTrans)
                        lTrans.Commit()
                    Catch ex As Exception
                        If lTrans IsNot Nothing Then lTrans.Rollback()
                        Throw
                    End Try
                End If
                lDa.Close()
            Next

        Catch ex As Exception
            Call CreateTextFile("Errlog_OFF_4.txt", ex.Message & " " & mStatusCode.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Pulls staff check-ins from the service. For each one not already recorded for that staff
    ''' code and date, it writes a StaffCheckIn row and attendance rows, then acknowledges it with
    ''' status "X".
    ''' </summary>
    Private Sub ImportCheckIn()
        Dim lCheckIn As New CheckIn
        Dim lDa As SqlClient.SqlDataReader
        Dim lArrayCheckIns As JArray
        Dim lJObject As JObject
        Application.DoEvents()
        TimerAPI.Interval = mInterval
        Dim lSql As String
        Dim lJson As String
        Dim lCheckInStatus As String
        Try
            If Not CheckForInternetConnection() Then Exit Sub
        Catch ex As Exception
            Call CreateTextFile("Errlog1.txt", ex.Message)
        End Try
        Try
            mStrResponse = methodRequest(mUrlCheckIn, "", "GET")

            If CheckStatusErr() Then
                Call CreateTextFile("Errlog2.txt", mStrResponse & " " & mStatusCode)
            End If

            lJObject = JObject.Parse(mStrResponse)
            lArrayCheckIns = lJObject.GetValue("getcheckinResult")
            If Not lArrayCheckIns Is Nothing Then

                If mStrResponse IsNot Nothing And lArrayCheckIns.Count > 0 And mStatusCode >= 200 And mStatusCode < 300 Then

                    'Import Checkin
                    For i As Integer = 0 To lArrayCheckIns.Count - 1
                        ' Same progress spread as the complaint imports.
                        BackgroundWorker1.ReportProgress((100 / lArrayCheckIns.Count) * i)
                        lCheckIn.StaffCode = CStr(lArrayCheckIns(i).SelectToken("StaffCode"))
                        lCheckIn.Acno = lArrayCheckIns(i).SelectToken("Acno")
                        lCheckIn.s_Date = CDate(lArrayCheckIns(i).SelectToken("s_date"))
                        lCheckIn.s_Time = CStr(lArrayCheckIns(i).SelectToken("s_time"))

                        ' A check-in is treated as already recorded when StaffCheckIn has that
                        ' staff code on that date. It is also treated so when StaffAttendence has
                        ' that date for a customer whose Gstno equals the staff code. Either one
                        ' skips the item, including its acknowledgement.
                        lDa = gda.GetRecords("select StaffCode from StaffCheckIn where StaffCode='" & SqlText(lCheckIn.StaffCode) & "' and sDate='" & lCheckIn.s_Date & "' union " & _
                                             "select a.Gstno from StaffAttendence s inner join acm a on (s.Acno=a.Code) where a.gstno ='" & SqlText(lCheckIn.StaffCode) & "' and s.Vdt = '" & lCheckIn.s_Date & "'")
                        If Not lDa.HasRows Then
                            ' Records the raw check-in with its customer number, date and time.
                            lSql = "insert into StaffCheckIn(StaffCode,Acno,sDate,sTime) values ('" & SqlText(lCheckIn.StaffCode) & "'," & lCheckIn.Acno & ",'" & lCheckIn.s_Date & "','" & SqlText(lCheckIn.s_Time) & "')"
                            gda.InsertUpdateDeleteRecord(lSql)

                            ' Adds one present ('P') attendance row for each acm row with gltype
                            ' 'S' and a gstno equal to the staff code. The check-in's customer
                            ' number goes into CustCode; with no match, no row is added.
                            lSql = "insert into StaffAttendence(Acno,Vdt,Timing,Mark,CustCode) select code,'" & lCheckIn.s_Date & "','" & SqlText(lCheckIn.s_Time) & "','P'," & lCheckIn.Acno & " from acm where gltype = 'S' and gstno='" & SqlText(lCheckIn.StaffCode) & "'"
                            gda.InsertUpdateDeleteRecord(lSql)

                            lCheckInStatus = "X"
                            ' JsonConvert.ToString quotes and escapes the staff code, so quotes or
                            ' backslashes in it still give valid JSON.
                            lJson = "{" & """lStaffCode"": " & JsonConvert.ToString(lCheckIn.StaffCode) & "," & """lStatus"": """ & lCheckInStatus & """" & "}"
                            mStrResponse = methodRequest(mUrlUpdateCheckIn, lJson, "POST")
                            If CheckStatusErr() Then
                                Call CreateTextFile("Errlog3.txt", mStrResponse & " " & mStatusCode)
                            End If
                        End If
                    Next i

                End If
            End If
        Catch ex As Exception
            Call CreateTextFile("Errlog4.txt", ex.Message & " " & mStatusCode)
        End Try

    End Sub


    ''' <summary>
    ''' Turns each table row into a name-to-value dictionary and serializes the list as a JSON array
    ''' of objects keyed by column name. For example, one row with Code "12" and Name "A1" becomes
    ''' [{"Code":"12","Name":"A1"}]; an empty table gives "[]".
    ''' </summary>
    Private Function CreateJson(ByVal dt As DataTable) As String
        Dim js As New JavaScriptSerializer
        Dim rows As New List(Of Dictionary(Of String, Object))
        ' Raises the serializer's length limit so large batches are not rejected.
        js.MaxJsonLength = Int32.MaxValue
        For Each dr As DataRow In dt.Rows
            Dim row As New Dictionary(Of String, Object)
            For Each col As DataColumn In dt.Columns
                row.Add(col.ColumnName, dr(col))
            Next col
            rows.Add(row)
        Next dr
        Return js.Serialize(rows)
    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal; "it's" becomes
    ''' "it''s".
    ''' </summary>
    Private Function SqlText(ByVal lValue As String) As String
        Return Replace(lValue, "'", "''")
    End Function

    ''' <summary>
    ''' Maps complaint codes 1 to 8 to fixed descriptions. Code 9 returns an empty string, and any
    ''' other code returns Nothing, which concatenates as empty text in the insert.
    ''' </summary>
    Private Function GetComplaintName(ByVal lComplaintCode As Integer) As String
        If lComplaintCode = 1 Then
            Return "Billing Stopped"
        ElseIf lComplaintCode = 2 Then
            Return "Printer Problem"
        ElseIf lComplaintCode = 3 Then
            Return "Issue in Network PC"
        ElseIf lComplaintCode = 4 Then
            Return "GST Related Issue"
        ElseIf lComplaintCode = 5 Then
            Return "Invoice Setting"
        ElseIf lComplaintCode = 6 Then
            Return "Report Problem"
        ElseIf lComplaintCode = 7 Then
            Return "Accounting Related Query"
        ElseIf lComplaintCode = 8 Then
            Return "Version Update"
        ElseIf lComplaintCode = 9 Then
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Treats an address as valid when MailAddress can parse it. Any exception from the constructor
    ''' gives False.
    ''' </summary>
    Public Function ValidateEmailAddress(ByVal emailaddress As String) As Boolean
        Try
            Dim mailAddr As New System.Net.Mail.MailAddress(emailaddress)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


End Class
