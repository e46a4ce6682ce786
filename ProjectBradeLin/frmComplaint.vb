Imports System.Data.OleDb
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Shows a form where a registered customer raises an online support complaint, and where staff
''' close a complaint or mark a check-in, by calling a JSON web service whose base address is gIP.
''' On load it builds the service URLs. It then reads the customer's details from the control table
''' of the local database, or, when gServerUserID is "NA", from a credentials text file that an
''' earlier database run wrote. Depending on gProjectType it then shows the last complaint or
''' switches to the staff layout. Every network call goes through methodRequest or methodRequestGet,
''' which leave the HTTP status in mStatusCode and the body in mStrResponse, so CheckStatusErr is
''' only meaningful right after a request. Register and close both build a one-row DataTable with
''' CreateTable, serialize it with CreateJson and post it.
''' </summary>
Public Class frmComplaint

    ''' <summary>
    ''' HTTP status of the most recent request. methodRequest and methodRequestGet set it, and
    ''' CheckStatusErr and the 2xx checks read it, so it always describes the latest call only.
    ''' </summary>
    Dim mStatusCode As Integer
    ''' <summary>
    ''' Body of the most recent response, also returned by the request methods and parsed as JSON by
    ''' each caller.
    ''' </summary>
    Dim mStrResponse As String
    Dim mJsonStr As String

    ''' <summary>
    ''' Service endpoints built in frmComplaint_Load from gIP. Those ending in "//" or "regcode="
    ''' expect the caller to append a value (registration code, branch or staff password).
    ''' </summary>
    Dim mUrlRegister As String
    Dim mUrlLastComplaint As String
    Dim mUrlStaffName As String
    Dim mUrlCloseComplaint As String
    Dim mUrlComplaintHistory As String
    Dim mUrlCheckRegCode As String
    Dim mUrlMarkCheckIn As String

    Dim mStrSql As String
    ''' <summary>
    ''' One-row table rebuilt by CreateTable for each register or close request, then disposed and
    ''' set to Nothing in that handler's Finally block.
    ''' </summary>
    Dim mdt As New DataTable

    ''' <summary>
    ''' Customer registration code. 0 means not registered, which PickBillDetails and
    ''' btnViewHistory_Click treat as a reason to stop.
    ''' </summary>
    Dim mRegCode As Integer
    Dim mComplainCode As Integer
    Dim mCompName As String
    ''' <summary>
    ''' Version from the control table times 100, so a stored 2.5 becomes 250. It is 0 when the
    ''' field is null.
    ''' </summary>
    Dim mEsVersion As Integer
    Dim mMaxUser As String
    ''' <summary>
    ''' FinYear from the control table, sent to the service in the dataseptill column.
    ''' </summary>
    Dim mDataSep As Integer

    ''' <summary>
    ''' Assigned to ServicePointManager in frmComplaint_Load, so it applies to every HTTPS request
    ''' the process makes, not only to this form's.
    ''' </summary>
    Public Shared Function ValidateRemoteCertificate(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        ' accept the certificate only when the platform's chain and name checks pass
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Applies the same test as ValidateRemoteCertificate: it returns True only when no SSL policy
    ''' error was reported.
    ''' </summary>
    Public Shared Function ServerCertificateValidationCallback(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' While the history panel is open, the first press hides it and restores the customer buttons.
    ''' Only a press with the panel hidden closes the form.
    ''' </summary>
    Private Sub btnExit_Click(sender As System.Object, e As System.EventArgs) Handles btnExit.Click
        If gbCompHis.Visible = True Then
            gbCompHis.Visible = False
            btnViewHistory.Visible = True
            btnRegister.Visible = True
            lblTotCount.Visible = False
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns the name the service holds for mRegCode. When offline, on an HTTP error status or on
    ''' an exception, the function result is never assigned and stays Nothing, which Trim turns into
    ''' "" so that PickBillDetails reports "not found".
    ''' </summary>
    Private Function CheckRegCode() As String

        Dim v_NewJsonText As JObject
        Dim v_jvItem As JValue

        Try
            If CheckForInternetConnection() = False Then
                ClearLables()
                Exit Function
            End If
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

        Try
            ' Builds a GET by appending the code to the query string, so code 1234 requests
            ' ...checkregcode?regcode=1234.
            mStrResponse = methodRequest(mUrlCheckRegCode & mRegCode, "", "GET")
            v_NewJsonText = JObject.Parse(mStrResponse)
            v_jvItem = v_NewJsonText.GetValue("checkregcodeResult")

            If CheckStatusErr() Then
                ' Saves the raw error body under the ErrLog folder in a file named after the
                ' status, for example GetComplaint_Errlog404.txt for a 404.
                CreateTextFile("GetComplaint_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
            Else
                CheckRegCode = v_jvItem.ToString
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Function

    ''' <summary>
    ''' Loads contact details and licence values from the control table into the form. If no
    ''' registration code is stored, it runs an interactive registration. It ends by writing the
    ''' credentials file that GetOfflineDetails reads on runs without a database.
    ''' </summary>
    Private Sub PickBillDetails()

        Dim rsTmp As OleDbDataReader
        Dim mRegName As String

        Try
            mStrSql = "Select * from control"

            rsTmp = gda.GetRecords(mStrSql)
            If rsTmp.HasRows Then
                ' Each row read overwrites the same fields, so when control holds several rows the
                ' last one wins.
                Do While rsTmp.Read
                    txtEmail.Text = IIf(IsDBNull(rsTmp.Item("Email")) = True, "", rsTmp.Item("Email"))
                    txtTelephone.Text = IIf(IsDBNull(rsTmp.Item("Tel")) = True, "", rsTmp.Item("Tel"))
                    txtGSTIN.Text = IIf(IsDBNull(rsTmp.Item("GSTNo")) = True, "", rsTmp.Item("GSTNo"))
                    txtMobile1.Text = IIf(IsDBNull(rsTmp.Item("Mobile1")) = True, "", rsTmp.Item("Mobile1"))
                    txtMobile2.Text = IIf(IsDBNull(rsTmp.Item("Mobile2")) = True, "", rsTmp.Item("Mobile2"))
                    ' Val turns the stored value into a number, and a null gives 0, which sends
                    ' the user into the registration path below.
                    mRegCode = IIf(IsDBNull(rsTmp.Item("RegCode")) = True, 0, Val(rsTmp.Item("RegCode")))
                    lblBranch.Text = IIf(IsDBNull(rsTmp.Item("Branch")) = True, "", rsTmp.Item("Branch"))
                    mCompName = IIf(IsDBNull(rsTmp.Item("Compname1")) = True, "", rsTmp.Item("Compname1"))
                    mEsVersion = IIf(IsDBNull(rsTmp.Item("Version")) = True, 0, Val(rsTmp.Item("Version")) * 100)
                    mMaxUser = IIf(IsDBNull(rsTmp.Item("MaxUser")) = True, "", rsTmp.Item("MaxUser"))
                    mDataSep = IIf(IsDBNull(rsTmp.Item("FinYear")) = True, 0, rsTmp.Item("FinYear"))
                Loop
            End If
            rsTmp.Close()

            ' Registration requires a Yes answer, then a password whose upper-cased form equals a
            ' fixed value, then a nonzero code whose service name matches the company name. Any
            ' refusal or failure closes the form and leaves the method.
            If mRegCode = 0 Then
                If MessageBox.Show("You are not Registered for Online Complaint. Do you want to Register ?", "DorreTra", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                    Dim mPassword As String = UCase(InputBox("Enter Password", "DorreTra"))

                    If mPassword = "ADMIN" Then
                        ' Val returns 0 for non-numeric input, so text such as "abc" falls to the
                        ' "Incorrect Registration Code" branch.
                        mRegCode = Val(InputBox("Enter your Registration Code", "DorreTra"))
                        If mRegCode <> 0 Then
                            mRegName = CheckRegCode()
                            If Trim(mRegName) = "" Then
                                MessageBox.Show("Registration Code not Found !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Me.Close()
                                Exit Sub
                            ElseIf Strings.Left(Trim(mRegName), 25) <> Strings.Left(Trim(mCompName), 25) Then
                                MessageBox.Show("Wrong Registration Name." & vbCrLf & vbCrLf & "[ " & mRegName & " ]", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Me.Close()
                                Exit Sub
                            Else
                                ' The update has no WHERE clause, so every row of control receives
                                ' the new code.
                                gda.InsertUpdateDeleteRecord("update control set RegCode=" & mRegCode)
                            End If
                        Else
                            MessageBox.Show("Incorrect Registration Code !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Me.Close()
                            Exit Sub
                        End If
                    Else
                        MessageBox.Show("Incorrect Password !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.Close()
                        Exit Sub
                    End If

                Else
                    Me.Close()
                    Exit Sub
                End If
            End If

            If mRegCode <> 0 Then
                lblRegCode.Text = "Registration Code : " & mRegCode
            Else
                Me.Close()
            End If

            ' Runs after every successful load from the database, so the file always matches the
            ' latest database values, including the project type.
            CreateOnlineCredTxt()

        Catch ex As Exception
            MsgBox(ex.Message())
            ' Any database or dialog error closes the form.
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' db is the shared connection opened in frmComplaint_Load. It is closed here only when it is
    ''' still open.
    ''' </summary>
    Private Sub frmComplaint_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If db.State = ConnectionState.Open Then
            db.Close()
        End If
    End Sub


    Private Sub frmComplaint_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim mConnected As Boolean

        ' Installed before any HTTPS call below so that certificate checking is already in force
        ' for the first request.
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateRemoteCertificate
        ' Called before the URLs below are built, since each of them begins with gIP.
        Call CheckServerDetail()

        ' The parts of each URL are joined with doubled slashes.
        mUrlRegister = gIP & "//EsComplaintService//EsComplaintService.svc//registercomplaint"
        mUrlLastComplaint = gIP & "//EsComplaintService//EsComplaintService.svc//getlastcomplaint//"
        mUrlStaffName = gIP & "//EsComplaintService//EsComplaintService.svc//getstaffname//"
        mUrlCloseComplaint = gIP & "//EsComplaintService//EsComplaintService.svc//closecomplaint"
        mUrlComplaintHistory = gIP & "//EsComplaintService//EsComplaintService.svc//getcomplainthistory?regcode="
        mUrlCheckRegCode = gIP & "//EsComplaintService//EsComplaintService.svc//checkregcode?regcode="
        mUrlMarkCheckIn = gIP & "//EsComplaintService//EsComplaintService.svc//markcheckin"

        Call ClearLables()

        Call PickProjectType()

        ' "NA" marks a run without database access. The details then come from the text file that
        ' CreateOnlineCredTxt wrote on an earlier database run.
        If gServerUserID = "NA" Then
            GetOfflineDetails()
        Else
            If db.State = ConnectionState.Closed Then
                ' gDbType "A" selects ConnectAccess. Any other value uses Connect.
                If gDbType = "A" Then
                    mConnected = ConnectAccess()
                Else
                    mConnected = Connect()
                End If

                If mConnected = True Then
                Else
                    ' A failed connection is only logged, to ErrLog\Errlog_Connection.txt. Loading
                    ' still continues into PickBillDetails.
                    CreateTextFile("Errlog_Connection.txt", "No Database Connectivity !!! Try later !")
                End If
            End If

            Call PickBillDetails()

        End If

        ' Staff and check-in users get the password panel and the close button at fixed positions,
        ' and the customer-only controls are hidden. Customers instead see their last complaint.
        If gProjectType = "STAFF" Or gProjectType = "CHECKIN" Then
            btnViewHistory.Visible = False
            gbLastComplaint.Visible = False
            gbMandatory.Visible = False
            btnRegister.Visible = False
            btnCloseCall.Visible = True

            btnCloseCall.Location = New Point(704, 13)
            gbPwd.Location = New Point(274, 299)
            gbPwd.Width = 418
            gbPwd.Height = 86
            gbPwd.Visible = True

            lblStaffName.Text = ""
            txtPwd.Text = ""

            txtCPerson.Visible = False
            Label18.Visible = False
            Label19.Visible = False

            ' Check-in hides the complaint fields as well and relabels the button.
            ' btnCloseCall_Click sends this mode to MarkCheckIn.
            If gProjectType = "CHECKIN" Then
                GroupBox1.Visible = False
                gbInfo.Visible = False
                Label6.Visible = False
                Label1.Visible = False
                txtRemarks.Visible = False
                btnCloseCall.Text = "START CALL"
            End If
        Else
            Call GetLastComplaint()
        End If

        txtRemarks.Focus()

    End Sub

    ''' <summary>
    ''' Reads the credentials file in the order CreateOnlineCredTxt writes it: code, company,
    ''' branch, mobile 1, mobile 2, telephone. The seventh line, the project type, is not read.
    ''' </summary>
    Private Sub GetOfflineDetails()

        Dim mInputFile As StreamReader = Nothing

        Try

            mInputFile = My.Computer.FileSystem.OpenTextFileReader(My.Application.Info.DirectoryPath & "\OnlineComp_Cred.txt")

            ' The text line is converted implicitly to Integer. A missing line converts to 0, and
            ' non-numeric text throws, which the general handler below reports.
            mRegCode = mInputFile.ReadLine()
            lblRegCode.Text = "Registration Code : " & mRegCode
            mCompName = mInputFile.ReadLine()
            lblBranch.Text = mInputFile.ReadLine()
            txtMobile1.Text = mInputFile.ReadLine()
            txtMobile2.Text = mInputFile.ReadLine()
            txtTelephone.Text = mInputFile.ReadLine()

        Catch FileNotFoundEx As System.IO.FileNotFoundException
            ' Without the file there is no registration code, so the form is closed.
            MessageBox.Show("Credentials not available for Online Complaint Registration !!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message())
        Finally
            If mInputFile IsNot Nothing Then
                ' Closed in Finally so the file is released whether or not reading succeeded.
                mInputFile.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Empties the last-complaint labels. Used when the connectivity check fails so that no stale
    ''' values stay on screen.
    ''' </summary>
    Private Sub ClearLables()
        lblLastDt.Text = ""
        lblLastNo.Text = ""
        lblLastRemarks.Text = ""
        lblLastStatus.Text = ""
        lblClosedby.Text = ""
    End Sub
    ''' <summary>
    ''' Fetches the customer's most recent complaint for this branch and shows date, number,
    ''' remarks, closer and status.
    ''' </summary>
    Private Sub GetLastComplaint()

        Dim v_NewJsonText As JObject
        Dim v_jvArray As JArray
        Dim v_Branch As String = ""

        Try
            If CheckForInternetConnection() = False Then
                ClearLables()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

        Try

            ' A blank branch is sent as "NA", so code 1234 with no branch requests
            ' ...getlastcomplaint//1234//NA.
            v_Branch = IIf(Trim(lblBranch.Text) = "", "NA", Trim(lblBranch.Text))

            mStrResponse = methodRequest(mUrlLastComplaint & mRegCode & "//" & v_Branch, "", "GET")
            v_NewJsonText = JObject.Parse(mStrResponse)
            v_jvArray = v_NewJsonText.GetValue("getlastcomplaintResult")

            ' The labels are filled only for a 2xx status with a non-empty result, and only from
            ' the first element of the array.
            If Not mStrResponse Is Nothing And v_jvArray.Count > 0 And mStatusCode >= 200 And mStatusCode < 300 Then
                ' c_date is reformatted as day, abbreviated month name and four-digit year.
                lblLastDt.Text = Format(CDate(v_NewJsonText("getlastcomplaintResult")(0)("c_date")), "dd-MMM-yyyy")
                lblLastNo.Text = CInt(v_NewJsonText("getlastcomplaintResult")(0)("complaint_no"))
                lblLastRemarks.Text = v_NewJsonText("getlastcomplaintResult")(0)("remarks")
                lblClosedby.Text = v_NewJsonText("getlastcomplaintResult")(0)("closed_by")
                ' Only the status "X" counts as closed. Every other value is shown as Pending.
                If v_NewJsonText("getlastcomplaintResult")(0)("status") = "X" Then
                    lblLastStatus.Text = "Closed"
                Else
                    lblLastStatus.Text = "Pending"
                End If
            End If

            If CheckStatusErr() Then
                CreateTextFile("GetComplaint_Errlog" & mStatusCode.ToString & ".txt", mStrResponse, "ErrLog")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Writes lErrMessage to a file in the subfolder lFlag of the application folder, creating the
    ''' folder when needed. WriteAllText replaces an existing file, so each file name keeps only its
    ''' latest message.
    ''' </summary>
    Private Sub CreateTextFile(ByVal lFileName As String, ByVal lErrMessage As String, Optional ByVal lFlag As String = "ErrLog")
        Dim strPath As String = My.Application.Info.DirectoryPath
        Dim OurTextFile As String

        If IO.Directory.Exists(strPath & "\" & lFlag) = False Then
            IO.Directory.CreateDirectory(strPath & "\" & lFlag)
        End If

        OurTextFile = strPath & "\" & lFlag & "\" & lFileName
        IO.File.WriteAllText(OurTextFile, lErrMessage)

    End Sub

    ''' <summary>
    ''' Treats the network as available only when a fixed public web address can be opened. Any
    ''' exception, such as a DNS failure, a timeout or an HTTP error, returns False.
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
    ''' Sends a JSON request with the given method and returns the response body. It also stores the
    ''' status and body in mStatusCode and mStrResponse. For an HTTP error that carries a response
    ''' (for example 404 or 500), the error body and status are captured instead of thrown, so
    ''' callers can inspect them. A WebException without a response, such as a timeout, is rethrown
    ''' to the caller's Catch.
    ''' </summary>
    Public Function methodRequest(ByVal url As String, ByVal reqString As String, Optional ByVal lReqMethod As String = "POST") As String
        Dim request As HttpWebRequest = WebRequest.Create(url)
        request.Method = lReqMethod
        request.ContentType = "application/json"
        request.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64) AppleWebKit/537.36 (KHTML, like Gecko) Chrome/43.0.2357.134 Safari/537.36"
        request.KeepAlive = True


        ' GET callers pass "", so no body is written. ContentLength is the UTF-8 byte count, not
        ' the character count: "é" counts as 2.
        If Not reqString = "" Then
            Dim bytes = System.Text.Encoding.UTF8.GetBytes(reqString)

            request.ContentLength = bytes.Length

            Using requestStream = request.GetRequestStream()
                requestStream.Write(bytes, 0, bytes.Length)
            End Using
        End If

        If IsDBNull(request) Then
            Throw New ArgumentNullException("request")
        End If
        Try
            Using response As WebResponse = request.GetResponse()
                ' The status is stored before the body is read so that it is set even if reading
                ' fails.
                mStatusCode = CType(response, HttpWebResponse).StatusCode
                Using responseStream = New StreamReader(response.GetResponseStream())
                    Try
                        mStrResponse = responseStream.ReadToEnd()
                    Finally
                        responseStream.Close()
                    End Try
                End Using
            End Using
        Catch W As WebException
            If W.Response Is Nothing Then Throw
            mStatusCode = CType(W.Response, HttpWebResponse).StatusCode
            Using responseStream = New StreamReader(W.Response.GetResponseStream())
                Try
                    mStrResponse = responseStream.ReadToEnd()
                Finally
                    responseStream.Close()
                End Try
            End Using
        End Try
        Return mStrResponse
    End Function

    ''' <summary>
    ''' Plain GET with no JSON content type or user agent, used only for the history request. Errors
    ''' are handled as in methodRequest.
    ''' </summary>
    Public Function methodRequestGet(ByVal url As String) As String
        Try
            Dim request As HttpWebRequest = WebRequest.Create(url)

            Using response As WebResponse = request.GetResponse()
                mStatusCode = CType(response, HttpWebResponse).StatusCode
                Using responseStream = New StreamReader(response.GetResponseStream())
                    Try
                        mStrResponse = responseStream.ReadToEnd()
                    Catch ex As Exception

                    Finally
                        responseStream.Close()
                    End Try
                End Using
            End Using
        Catch W As WebException
            If W.Response Is Nothing Then Throw
            mStatusCode = CType(W.Response, HttpWebResponse).StatusCode
            Using responseStream = New StreamReader(W.Response.GetResponseStream())
                mStrResponse = responseStream.ReadToEnd()
            End Using
        End Try
        Return mStrResponse
    End Function

    ''' <summary>
    ''' Turns each row into a column-name-to-value dictionary and serializes the list. For example,
    ''' a one-row table gives [{"acno":"1234","complaint_code":"3",...}]. MaxJsonLength is raised to
    ''' Int32.MaxValue so that long remarks are not rejected by the serializer's size limit.
    ''' </summary>
    Private Function CreateJson(ByVal dt As DataTable) As String

        Dim jsSerializer = New JavaScriptSerializer

        Dim ListDatarow As New List(Of Dictionary(Of String, Object))
        Dim DatarowDic As Dictionary(Of String, Object)
        jsSerializer.MaxJsonLength = Int32.MaxValue

        For Each datarow As DataRow In dt.Rows
            DatarowDic = New Dictionary(Of String, Object)
            For Each col As DataColumn In dt.Columns
                DatarowDic.Add(col.ColumnName, datarow(col))
            Next
            ListDatarow.Add(DatarowDic)
        Next

        Return jsSerializer.Serialize(ListDatarow)

    End Function

    ''' <summary>
    ''' Returns True for 400 and for every status above 400. The listed cases 401 to 412 are
    ''' therefore also covered by the final test. Codes below 400, such as 200 or 302, return False.
    ''' </summary>
    Public Function CheckStatusErr() As Boolean
        CheckStatusErr = False

        Select Case mStatusCode
            Case 400
                CheckStatusErr = True
            Case 401
                CheckStatusErr = True
            Case 403
                CheckStatusErr = True
            Case 404
                CheckStatusErr = True
            Case 405
                CheckStatusErr = True
            Case 412
                CheckStatusErr = True
        End Select

        If mStatusCode > 400 Then
            CheckStatusErr = True
        End If

    End Function

    ''' <summary>
    ''' Twenty string columns whose names become the JSON keys the service reads. Their order must
    ''' match the positional values passed to Rows.Add in btnRegister_Click and btnCloseCall_Click.
    ''' Integer values added later are stored as strings.
    ''' </summary>
    Private Sub CreateTable()

        mdt = New DataTable
        mdt.Columns.Add(New DataColumn("acno", GetType(String)))
        mdt.Columns.Add(New DataColumn("complaint_code", GetType(String)))
        mdt.Columns.Add(New DataColumn("gstin", GetType(String)))
        mdt.Columns.Add(New DataColumn("name", GetType(String)))
        mdt.Columns.Add(New DataColumn("remarks", GetType(String)))
        mdt.Columns.Add(New DataColumn("c_date", GetType(String)))
        mdt.Columns.Add(New DataColumn("c_time", GetType(String)))
        mdt.Columns.Add(New DataColumn("mobile_1", GetType(String)))
        mdt.Columns.Add(New DataColumn("mobile_2", GetType(String)))
        mdt.Columns.Add(New DataColumn("email_id", GetType(String)))
        mdt.Columns.Add(New DataColumn("telephone", GetType(String)))
        mdt.Columns.Add(New DataColumn("branch", GetType(String)))
        mdt.Columns.Add(New DataColumn("project_type", GetType(String)))
        mdt.Columns.Add(New DataColumn("offline", GetType(String)))
        mdt.Columns.Add(New DataColumn("closed_by", GetType(String)))
        mdt.Columns.Add(New DataColumn("staff_remark", GetType(String)))
        mdt.Columns.Add(New DataColumn("username", GetType(String)))
        mdt.Columns.Add(New DataColumn("es_version", GetType(String)))
        mdt.Columns.Add(New DataColumn("custmaxuser", GetType(String)))
        mdt.Columns.Add(New DataColumn("dataseptill", GetType(String)))

    End Sub

    ''' <summary>
    ''' Validates the form, confirms with the user and checks connectivity before it posts the
    ''' complaint row to the register endpoint. It then reports from the Statuscode inside the body:
    ''' "200" means registered, "999" means a complaint is already pending, and Serials holds the
    ''' complaint number in both cases. On success with database access, the edited contact numbers
    ''' are saved back to control. Apart from the early validation exits and the HTTP-error exit,
    ''' the form closes at the end, also after an exception.
    ''' </summary>
    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click

        Dim v_NewJsonText As New JObject
        Dim v_jvSerial As JValue
        Dim v_jvStatus As JValue
        Dim mAcNo As String
        Dim mCDate As String
        Dim mCTime As String
        Dim mComplaintCode As String
        Dim mGstin As String
        Dim mRemarks As String
        Dim mEmail As String
        Dim mMobile1 As String
        Dim mMobile2 As String
        Dim mTele As String
        Dim mBranch As String
        Dim mOffline As String
        Dim mCPerson As String

        If mRegCode = 0 Then
            MessageBox.Show("Registration code not available", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If Trim(txtMobile1.Text) = "" Then
            MessageBox.Show("Mobile-1 Mandatory", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtMobile1.Focus()
            Exit Sub
        End If

        If Trim(txtCPerson.Text) = "" Then
            MessageBox.Show("Contact Person Mandatory", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtCPerson.Focus()
            Exit Sub
        End If


        ' Type 9 alone is not enough: it needs remarks. Any other type may be sent without
        ' remarks.
        If rb_09.Checked = True And Trim(txtRemarks.Text) = "" Then
            MessageBox.Show("Either select any Complaint type or enter remarks !", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtRemarks.Focus()
            Exit Sub
        End If

        If MessageBox.Show("Do you want to Register Online Complaint ?", "DorreTra", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
            txtRemarks.Focus()
            Exit Sub
        End If

        Try
            If CheckForInternetConnection() = False Then
                MsgBox("No Internet Connectivity !!!, Try Later")
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

        Try
            CreateTable()

            mAcNo = mRegCode
            mComplaintCode = GetComplaintCode()
            mGstin = Trim(txtGSTIN.Text)
            mRemarks = Trim(txtRemarks.Text)
            ' The date is sent as day, abbreviated month and year, and the time in 12-hour form
            ' with AM or PM.
            mCDate = Format(Now(), "dd-MMM-yyyy")
            mCTime = Format(Now(), "hh:mm tt")
            mMobile1 = Trim(txtMobile1.Text)
            mMobile2 = Trim(txtMobile2.Text)
            mEmail = Trim(txtEmail.Text)
            mTele = Trim(txtTelephone.Text)
            mBranch = Trim(lblBranch.Text)
            mOffline = "N"
            mCPerson = Trim(txtCPerson.Text)

            ' The values follow CreateTable's order. The name column gets the company name,
            ' closed_by and staff_remark stay empty, and username carries the contact person.
            mdt.Rows.Add(mAcNo, mComplaintCode, mGstin, mCompName, mRemarks, mCDate, mCTime, mMobile1, mMobile2, mEmail, mTele, mBranch, gProjectType, mOffline, "", "", mCPerson, mEsVersion, mMaxUser, mDataSep)

            mJsonStr = CreateJson(mdt)

            mStrResponse = methodRequest(mUrlRegister, mJsonStr)

            v_NewJsonText = JObject.Parse(mStrResponse)

            v_jvSerial = v_NewJsonText.GetValue("Serials")
            v_jvStatus = v_NewJsonText.GetValue("Statuscode")

            ' Statuscode is a value in the response body and is separate from the HTTP status,
            ' which is checked afterwards. On an HTTP error both the body-based message and the
            ' one below can appear.
            If v_jvStatus = "200" Then
                MessageBox.Show("Complaint successfully registered." & vbCrLf & vbCrLf & "Your Complaint No. is    " & v_jvSerial.ToString, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf v_jvStatus = "999" Then
                MessageBox.Show("Your Complaint is already pending with Complaint No.    " & v_jvSerial.ToString, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Can't register. Please try after Sometime", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If CheckStatusErr() = True Then
                MessageBox.Show("Can't register. Please try after Sometime", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else

                If gServerUserID <> "NA" Then
                    If v_jvStatus = "200" Then
                        ' Single quotes are doubled to fit inside the SQL string literals. With no
                        ' WHERE clause, every control row is updated.
                        gda.InsertUpdateDeleteRecord("update control set Mobile1='" & Replace(mMobile1, "'", "''") & "',Mobile2='" & Replace(mMobile2, "'", "''") & "',Tel='" & Replace(mTele, "'", "''") & "',email='" & Replace(mEmail, "'", "''") & "'")
                    End If
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message())
        Finally
            ' Released here whatever the outcome. CreateTable builds a fresh table for the next
            ' request.
            mdt.Dispose()
            mdt = Nothing
        End Try

        Me.Close()

    End Sub

    ''' <summary>
    ''' Enter acts as Tab, except in the remarks box, where it jumps to the staff password box in
    ''' STAFF mode and to the register button otherwise. Up acts as Shift+Tab. Escape is re-sent as
    ''' a key press.
    ''' </summary>
    Private Sub txtRemarks_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRemarks.KeyDown, txtMobile1.KeyDown, txtMobile2.KeyDown, txtEmail.KeyDown, txtTelephone.KeyDown, txtCPerson.KeyDown

        If e.KeyCode = Keys.Enter Then
            If sender.name = "txtRemarks" Then
                If gProjectType = "STAFF" Then
                    txtPwd.Focus()
                Else
                    btnRegister.Focus()
                End If
            Else
                SendKeys.Send("{tab}")
            End If
        ElseIf e.KeyCode = Keys.Up Then
            SendKeys.Send("+{tab}")
        ElseIf e.KeyCode = Keys.Escape Then
            SendKeys.Send("{Escape}")
        End If
    End Sub

    ''' <summary>
    ''' Same keyboard navigation for the nine complaint-type radio buttons.
    ''' </summary>
    Private Sub rb_01_KeyDown(sender As Object, e As KeyEventArgs) Handles rb_05.KeyDown, rb_03.KeyDown, rb_02.KeyDown, rb_08.KeyDown, rb_01.KeyDown, rb_09.KeyDown, rb_04.KeyDown, rb_07.KeyDown, rb_06.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{tab}")
        ElseIf e.KeyCode = Keys.Up Then
            SendKeys.Send("+{tab}")
        ElseIf e.KeyCode = Keys.Escape Then
            SendKeys.Send("{Escape}")
        End If
    End Sub

    ''' <summary>
    ''' Maps the checked button rb_01 to rb_09 to the codes 1 to 9. With none checked, the function
    ''' result is never assigned and stays 0.
    ''' </summary>
    Private Function GetComplaintCode() As Integer

        If rb_01.Checked = True Then
            GetComplaintCode = 1
        ElseIf rb_02.Checked = True Then
            GetComplaintCode = 2
        ElseIf rb_03.Checked = True Then
            GetComplaintCode = 3
        ElseIf rb_04.Checked = True Then
            GetComplaintCode = 4
        ElseIf rb_05.Checked = True Then
            GetComplaintCode = 5
        ElseIf rb_06.Checked = True Then
            GetComplaintCode = 6
        ElseIf rb_07.Checked = True Then
            GetComplaintCode = 7
        ElseIf rb_08.Checked = True Then
            GetComplaintCode = 8
        ElseIf rb_09.Checked = True Then
            GetComplaintCode = 9
        End If

    End Function

    ''' <summary>
    ''' Overwrites the credentials file (append is False) with seven lines. The first six must stay
    ''' in the order GetOfflineDetails reads them.
    ''' </summary>
    Private Sub CreateOnlineCredTxt()

        Dim mFileName As String
        Dim mOutputFile As StreamWriter = Nothing

        Try

            mFileName = My.Application.Info.DirectoryPath & "\OnlineComp_Cred.txt"
            mOutputFile = My.Computer.FileSystem.OpenTextFileWriter(mFileName, False)
            mOutputFile.WriteLine(mRegCode)
            mOutputFile.WriteLine(mCompName)
            mOutputFile.WriteLine(lblBranch.Text)
            mOutputFile.WriteLine(txtMobile1.Text)
            mOutputFile.WriteLine(txtMobile2.Text)
            mOutputFile.WriteLine(txtTelephone.Text)
            mOutputFile.WriteLine(gProjectType)

        Catch ex As Exception
            MsgBox(ex.Message())
        Finally
            If mOutputFile IsNot Nothing Then
                mOutputFile.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Converts the text to proper case when the control loses focus, so "printer not working"
    ''' becomes "Printer Not Working".
    ''' </summary>
    Private Sub txtRemarks_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtRemarks.Validating, txtCPerson.Validating
        sender.Text = StrConv(sender.Text, VbStrConv.ProperCase)
    End Sub
    ''' <summary>
    ''' Enter with a non-blank password looks up the staff name. Focus moves to the action button
    ''' only when a name came back.
    ''' </summary>
    Private Sub txtPwd_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPwd.KeyDown
        If Trim(txtPwd.Text) <> "" Then
            If e.KeyCode = Keys.Enter Then
                Call GetStaffName()

                If lblStaffName.Text <> "" Then
                    btnCloseCall.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the trimmed password to the staff-name URL and shows the returned name.
    ''' btnCloseCall_Click treats a non-blank lblStaffName as a successful login. The label is
    ''' overwritten only on a 2xx response, so otherwise a name from an earlier lookup stays.
    ''' </summary>
    Private Sub GetStaffName()

        Dim v_NewJsonText As JObject

        Try
            If CheckForInternetConnection() = False Then
                ClearLables()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

        Try
            mStrResponse = methodRequest(mUrlStaffName & Trim(txtPwd.Text), "", "GET")

            v_NewJsonText = JObject.Parse(mStrResponse)

            If Not mStrResponse Is Nothing And mStatusCode >= 200 And mStatusCode < 300 Then
                ' An empty result leaves the label blank, which triggers the "Invalid Password"
                ' message below.
                lblStaffName.Text = v_NewJsonText.GetValue("getstaffnameResult")
            End If

            If lblStaffName.Text = "" Then
                MessageBox.Show("Invalid Password", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If CheckStatusErr() = True Then
                MessageBox.Show(mStrResponse, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


    End Sub

    ''' <summary>
    ''' Posts the staff code, account code and an empty status to the check-in endpoint. It reads
    ''' Statuscode from inside the markcheckinResult object, then closes the form.
    ''' </summary>
    Private Sub MarkCheckIn()

        Dim v_NewJsonText As New JObject
        Dim v_jvStatus As JValue


        Try
            If CheckForInternetConnection() = False Then
                MsgBox("No Internet Connectivity !!!, Try Later")
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

        Try
            ' JsonConvert.ToString adds quotes and escapes the password text. The registration
            ' code is quoted by hand, so the body looks like {"lStaffCode": "S01","lAcno":
            ' "1234","lStatus": ""}.
            mJsonStr = "{""lStaffCode"": " & Newtonsoft.Json.JsonConvert.ToString(Trim(txtPwd.Text)) & ",""lAcno"": """ & mRegCode.ToString & """,""lStatus"": """"}"

            mStrResponse = methodRequest(mUrlMarkCheckIn, mJsonStr)

            v_NewJsonText = JObject.Parse(mStrResponse)
            ' Replaces the outer object with the nested result object, which holds Statuscode.
            v_NewJsonText = v_NewJsonText.GetValue("markcheckinResult")
            v_jvStatus = v_NewJsonText.GetValue("Statuscode")

            If v_jvStatus = "200" Then
                MessageBox.Show("Process Completed !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Something went wrong. Please try after Sometime", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If CheckStatusErr() = True Then
                MessageBox.Show("Something went wrong. Please try after Sometime", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message())
        Finally
            v_NewJsonText = Nothing
            v_jvStatus = Nothing
        End Try

        Me.Close()

    End Sub

    ''' <summary>
    ''' Requires a staff name from GetStaffName. Check-in mode goes to MarkCheckIn instead.
    ''' Otherwise the handler validates, confirms, checks connectivity and re-reads Version from
    ''' control before it posts the closing row to the close endpoint.
    ''' </summary>
    Private Sub btnCloseCall_Click(sender As Object, e As EventArgs) Handles btnCloseCall.Click

        Dim rsTmp As OleDbDataReader
        Dim v_NewJsonText As New JObject
        Dim v_jvSerial As JValue
        Dim v_jvStatus As JValue
        Dim mAcNo As String
        Dim mCDate As String
        Dim mCTime As String
        Dim mComplaintCode As String
        Dim mGstin As String
        Dim mRemarks As String
        Dim mEmail As String
        Dim mMobile1 As String
        Dim mMobile2 As String
        Dim mTele As String
        Dim mBranch As String
        Dim mOffline As String

        If Trim(lblStaffName.Text) = "" Then
            MessageBox.Show("Invalid Password", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            txtPwd.Focus()
            Exit Sub
        End If

        If gProjectType = "CHECKIN" Then
            MarkCheckIn()
            Exit Sub
        End If

        If rb_09.Checked = True And Trim(txtRemarks.Text) = "" Then
            MessageBox.Show("Either select any Complaint type or enter remarks !", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtRemarks.Focus()
            Exit Sub
        End If

        If MessageBox.Show("Do you want to Close Complaint ?", "DorreTra", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
            txtRemarks.Focus()
            Exit Sub
        End If

        Try
            If CheckForInternetConnection() = False Then
                MsgBox("No Internet Connectivity !!!, Try Later")
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

        mStrSql = "Select * from control"

        ' This read is outside the Try block, so a database error here is not caught by this
        ' handler.
        rsTmp = gda.GetRecords(mStrSql)
        If rsTmp.HasRows Then
            Do While rsTmp.Read
                mEsVersion = IIf(IsDBNull(rsTmp.Item("Version")) = True, 0, Val(rsTmp.Item("Version")) * 100)
            Loop
        End If
        rsTmp.Close()


        Try
            CreateTable()

            mAcNo = mRegCode
            mComplaintCode = GetComplaintCode()
            mRemarks = Trim(txtRemarks.Text)
            mCDate = Format(Now(), "dd-MMM-yyyy")
            mCTime = Format(Now(), "hh:mm tt")
            mBranch = Trim(lblBranch.Text)
            mGstin = Trim(txtGSTIN.Text)
            mMobile1 = Trim(txtMobile1.Text)
            mMobile2 = Trim(txtMobile2.Text)
            mEmail = Trim(txtEmail.Text)
            mTele = Trim(txtTelephone.Text)
            mOffline = "N"

            ' Unlike registration, the customer remarks column is sent empty. The staff name goes
            ' into closed_by, the typed remarks into staff_remark, and username is empty.
            mdt.Rows.Add(mAcNo, mComplaintCode, mGstin, mCompName, "", mCDate, mCTime, mMobile1, mMobile2, mEmail, mTele, mBranch, gProjectType, mOffline, Trim(lblStaffName.Text), mRemarks, "", mEsVersion, mMaxUser, mDataSep)

            mJsonStr = CreateJson(mdt)

            mStrResponse = methodRequest(mUrlCloseComplaint, mJsonStr)

            v_NewJsonText = JObject.Parse(mStrResponse)

            v_jvSerial = v_NewJsonText.GetValue("Serials")
            v_jvStatus = v_NewJsonText.GetValue("Statuscode")

            If v_jvStatus = "200" Then
                MessageBox.Show("Complaint successfully Closed." & vbCrLf & vbCrLf & "Your Complaint No. is    " & v_jvSerial.ToString, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Can't Close.Please try after Sometime", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If CheckStatusErr() = True Then
                MessageBox.Show("Can't Close.Please try after Sometime", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message())
        Finally
            mdt.Dispose()
            mdt = Nothing
        End Try

        Me.Close()

    End Sub

    ''' <summary>
    ''' After a complaint type is picked, focus goes to the contact person box while it is blank,
    ''' except in STAFF mode, where it goes straight to remarks.
    ''' </summary>
    Private Sub rb_01_Click(sender As Object, e As EventArgs) Handles rb_01.Click, rb_02.Click, rb_03.Click, rb_04.Click, rb_05.Click, rb_06.Click, rb_07.Click, rb_08.Click, rb_09.Click
        If Trim(txtCPerson.Text) = "" And gProjectType <> "STAFF" Then
            txtCPerson.Focus()
        Else
            txtRemarks.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enlarges the history panel, fetches all complaints for mRegCode with methodRequestGet and
    ''' fills the grid. On an HTTP error or an exception the panel is hidden again and the buttons
    ''' are restored.
    ''' </summary>
    Private Sub btnViewHistory_Click(sender As Object, e As EventArgs) Handles btnViewHistory.Click

        Dim lCount As Long
        Dim v_NewJsonText As JObject
        Dim v_jvArray As JArray

        btnViewHistory.Cursor = Cursors.WaitCursor
        lblTotCount.Text = ""
        gbCompHis.Width = 935
        gbCompHis.Height = 530
        gbCompHis.Location = New Point(4, 7)
        gridcomp.Width = 920
        gridcomp.Height = 511
        lblTotCount.Visible = True

        Try
            If CheckForInternetConnection() = False Then
                ClearLables()
                btnViewHistory.Cursor = Cursors.Default
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

        Try

            If mRegCode = 0 Then
                MessageBox.Show("Incorrect Registration Code !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                btnViewHistory.Cursor = Cursors.Default
                Exit Sub
            End If

            mStrResponse = methodRequestGet(mUrlComplaintHistory & mRegCode)

            If CheckStatusErr() Then
                ' The raw response body is shown as the error message.
                MessageBox.Show(mStrResponse, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                gbCompHis.Visible = False
                btnViewHistory.Visible = True
                btnCloseCall.Visible = True
                btnRegister.Visible = True
                btnViewHistory.Cursor = Cursors.Default
                Exit Sub
            End If

            gbCompHis.Visible = True
            btnViewHistory.Visible = False
            btnCloseCall.Visible = False
            btnRegister.Visible = False

            v_NewJsonText = JObject.Parse(mStrResponse)
            v_jvArray = v_NewJsonText.GetValue("getcomplainthistoryResult")

            Dim i As Integer


            gridcomp.Rows.Clear()
            ' 23 blank rows are preset. Whenever the loop reaches the last row, one more is added,
            ' so 30 entries leave the grid with 31 rows and a spare blank row at the end.
            gridcomp.RowCount = 23
            If Not mStrResponse Is Nothing And v_jvArray.Count > 0 And mStatusCode >= 200 And mStatusCode < 300 Then
                For i = 0 To v_jvArray.Count - 1
                    If i = gridcomp.RowCount - 1 Then
                        gridcomp.RowCount = gridcomp.RowCount + 1
                    End If
                    ' The text is compared with 0 numerically. A negative number is shown without
                    ' its sign in parentheses, so -15 appears as "(15)".
                    If v_jvArray(i)("complaint_no").ToString < 0 Then
                        gridcomp.Item("grSrno", i).Value = "(" & Math.Abs(Convert.ToDouble(v_jvArray(i)("complaint_no").ToString)) & ")"
                    Else
                        gridcomp.Item("grSrno", i).Value = v_jvArray(i)("complaint_no").ToString
                    End If
                    gridcomp.Item("grDate", i).Value = v_jvArray(i)("c_date").ToString
                    gridcomp.Item("grTime", i).Value = v_jvArray(i)("c_time").ToString
                    gridcomp.Item("grProbDesc", i).Value = v_jvArray(i)("project_type").ToString
                    gridcomp.Item("grRemarks", i).Value = v_jvArray(i)("remarks").ToString
                    gridcomp.Item("grCloseBy", i).Value = v_jvArray(i)("closed_by").ToString
                    gridcomp.Item("grCloseDate", i).Value = v_jvArray(i)("r_date").ToString
                    gridcomp.Item("grCloseTime", i).Value = v_jvArray(i)("r_time").ToString
                    gridcomp.ClearSelection()
                    ' Selection moves to each filled row in turn, so the last filled row ends up
                    ' selected.
                    gridcomp.Rows(i).Selected = True
                    lCount = i + 1
                Next
            End If
            gridcomp.Columns("grSrno").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter


            ' The total is shown only when at least one entry was loaded.
            If Not lCount = 0 Then
                lblTotCount.Text = "Total No. of Rec. : " & lCount
            End If

            gridcomp.Focus()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            gbCompHis.Visible = False
            btnViewHistory.Visible = True
            btnCloseCall.Visible = True
            btnRegister.Visible = True
        End Try

        btnViewHistory.Cursor = Cursors.Default

    End Sub

End Class
