Imports ProjectBradeLin
Imports Service = ComplaintService.Program

' Online Complaint as the program joins it: frmComplaint, its buttons and keys, against the stand-ins.
Public Class OnlineComplaintTests
    Implements IDisposable

    ''' <summary>
    ''' Catalog built from ProjectBradeLin's tables; its single control row holds the customer
    ''' details the form shows and updates.
    ''' </summary>
    Private ReadOnly mCustomer As String
    Private mForm As frmComplaint

    Public Sub New()
        StandIns.Start()
        mCustomer = NewCatalog("ProjectBradeLin")
        ' Seeds one control row with registration code 101 and puts the same code and name on the
        ' service, so the registration check matches unless a test resets RegCode to 0.
        Execute(mCustomer, "insert into control (Compname1, Branch, Email, Tel, GSTNo, Mobile1, Mobile2, RegCode, Version, MaxUser, FinYear) " &
                "values (@p0, '', @p1, @p2, @p3, @p4, '', 101, '1.5', '5', 2026)", "Demo Traders", "desk@demo.in", "022-555", "27AAAPL1234C1Z5", "9800000001")
        Service.Customers(101) = "Demo Traders"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing Then mForm.Dispose()
        RemoveSettings()
    End Sub

    ' Online Complaint in a mode, with its settings files, as stubs/start writes them
    Private Sub StartProgram(ByVal lMode As String, ByVal lUser As String, ParamArray lAnswers() As String)
        ' ServerDetail.txt holds the user and password encrypted with mode E, a third line that
        ' StartAccess sets to A, and the service address; passing NA as the user is the offline
        ' case.
        WriteSetting(AppDomain.CurrentDomain.BaseDirectory, "ServerName.txt", SqlServerName, mCustomer)
        WriteSetting(Windows.Forms.Application.StartupPath, "ServerDetail.txt", Module1.EncryptPassword(lUser, "E"), Module1.EncryptPassword("sa", "E"), "", ServiceAddress)
        WriteSetting(AppDomain.CurrentDomain.BaseDirectory, "OnlineComp_Cred.txt", "101", "Demo Traders", "", "9800000005", "", "", lMode)
        ShowForm(lAnswers)
    End Sub

    ' Online Complaint with the kind A: ServerName.txt names the Access database file
    Private Sub StartAccess(ByVal lFile As String, ParamArray lAnswers() As String)
        WriteSetting(AppDomain.CurrentDomain.BaseDirectory, "ServerName.txt", lFile)
        WriteSetting(Windows.Forms.Application.StartupPath, "ServerDetail.txt", Module1.EncryptPassword("sa", "E"), Module1.EncryptPassword("sa", "E"), "A", ServiceAddress)
        ShowForm(lAnswers)
    End Sub

    ' the form, as the program starts it; lAnswers answer the dialogs on the way
    Private Sub ShowForm(ByVal lAnswers() As String)
        ' Answers are queued before the form exists, because dialogs raised while it loads need
        ' them.
        Dialogs.Answer(lAnswers)
        mForm = New frmComplaint
        mForm.Show()
    End Sub

    ''' <summary>
    ''' Answer also clears Said, so afterwards Said holds only the dialogs this click raised.
    ''' </summary>
    Private Sub Click(ByVal lButton As Windows.Forms.Button, ParamArray lAnswers() As String)
        Dialogs.Answer(lAnswers)
        lButton.PerformClick()
    End Sub

    ''' <summary>
    ''' The key handlers are private, so they are invoked by name through reflection with the given
    ''' sender and a KeyEventArgs for lKey.
    ''' </summary>
    Private Sub PressKey(ByVal lHandler As String, ByVal lControl As Windows.Forms.Control, ByVal lKey As Windows.Forms.Keys)
        GetType(frmComplaint).GetMethod(lHandler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(mForm, {lControl, New Windows.Forms.KeyEventArgs(lKey)})
    End Sub

    ''' <summary>
    ''' Reads one column of the control row; Single throws if the table holds more or fewer than one
    ''' row.
    ''' </summary>
    Private Function Control(ByVal lColumn As String) As String
        Return Rows(mCustomer, "select " & lColumn & " from control").Single()(0)
    End Function

    Private Function CredLines() As String()
        Return File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OnlineComp_Cred.txt"))
    End Function

    <Fact>
    Public Sub StartOnlineFillsTheFormAndShowsTheLastComplaint()
        Service.Complaints.Add(New JObject From {{"acno", "101"}, {"branch", ""}, {"complaint_no", 7}, {"c_date", "14-Dec-2026"},
                                                 {"remarks", "Printer jams"}, {"closed_by", "Ravi Kumar"}, {"status", "X"}})
        StartProgram("", "sa")
        ' An online start is expected to fill the form from control and show the last complaint,
        ' with status X displayed as Closed, without any dialog.
        Assert.Equal({"desk@demo.in", "022-555", "27AAAPL1234C1Z5", "9800000001", "Registration Code : 101"},
                     {mForm.txtEmail.Text, mForm.txtTelephone.Text, mForm.txtGSTIN.Text, mForm.txtMobile1.Text, mForm.lblRegCode.Text})
        Assert.Equal({"14-Dec-2026", "7", "Printer jams", "Ravi Kumar", "Closed"},
                     {mForm.lblLastDt.Text, mForm.lblLastNo.Text, mForm.lblLastRemarks.Text, mForm.lblClosedby.Text, mForm.lblLastStatus.Text})
        ' The credentials file is expected to be rewritten as seven lines, with the mobile and
        ' telephone taken from control and an empty mode last.
        Assert.Equal({"101", "Demo Traders", "", "9800000001", "", "022-555", ""}, CredLines())
        Assert.Empty(Dialogs.Said)
    End Sub

    <Fact>
    Public Sub StartWithAnAccessDatabaseFillsTheFormAndSavesTheRegistrationCode()
        ' RegCode 0 makes the form ask for registration: Yes, admin as the password, then 101 as
        ' the code; the Access path names the catalog's own .db file.
        Execute(mCustomer, "update control set RegCode = 0")
        StartAccess(Path.Combine(DataFolder, mCustomer & ".db"), "Yes", "admin", "101")
        Assert.Equal({"desk@demo.in", "9800000001", "Registration Code : 101"}, {mForm.txtEmail.Text, mForm.txtMobile1.Text, mForm.lblRegCode.Text})
        Assert.Equal("101", Control("RegCode"))
    End Sub

    <Fact>
    Public Sub AMissingAccessDatabaseGivesTheConnectionMessageAndIsLogged()
        StartAccess(Path.Combine(DataFolder, "Missing.mdb"))
        ' The first dialog should start with 5 and a line break, the error should be logged under
        ' ErrLog, the missing file must not be created, and the form should close.
        Assert.StartsWith("5" & vbCrLf, Dialogs.Said.First())
        Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrLog", "Errlog_Connection.txt")))
        Assert.False(File.Exists(Path.Combine(DataFolder, "Missing.mdb")))
        Assert.True(mForm.IsDisposed)
    End Sub

    <Fact>
    Public Sub FirstRegistrationSavesTheRegistrationCode()
        Execute(mCustomer, "update control set RegCode = 0")
        ' Three dialogs are expected: the confirmation, the password input and the code input.
        StartProgram("", "sa", "Yes", "admin", "101")
        Assert.Equal("101", Control("RegCode"))
        Assert.Equal("Registration Code : 101", mForm.lblRegCode.Text)
        Assert.Equal(3, Dialogs.Said.Count)
    End Sub

    <Fact>
    Public Sub RegistrationRefusesEachWrongAnswerAndCloses()
        Execute(mCustomer, "update control set RegCode = 0")
        Service.Customers(102) = "Other Traders"
        ' Each tuple pairs the answers with the start of the last dialog: No ends silently, and a
        ' wrong password, a non-numeric code, a code the service lacks, or code 102 whose name
        ' differs from control's each close the form; both admin and ADMIN pass the password
        ' check.
        For Each lRefusal In {({"No"}, ""), ({"Yes", "guest", "OK"}, "Incorrect Password !!!"), ({"Yes", "ADMIN", "abc", "OK"}, "Incorrect Registration Code !!!"),
                           ({"Yes", "ADMIN", "555", "OK"}, "Registration Code not Found !!!"), ({"Yes", "ADMIN", "102", "OK"}, "Wrong Registration Name.")}
            StartProgram("", "sa", lRefusal.Item1)
            Assert.StartsWith(lRefusal.Item2, Dialogs.Said.Last())
            Assert.True(mForm.IsDisposed)
        Next
        ' No refusal may store a code.
        Assert.Equal("0", Control("RegCode"))
    End Sub

    <Fact>
    Public Sub StartOfflineReadsTheCredentialsFileAndNoDatabase()
        WriteSetting(AppDomain.CurrentDomain.BaseDirectory, "ServerName.txt", SqlServerName, "NoSuchCatalog")
        ' With login NA the form is expected to take the code and mobile from OnlineComp_Cred.txt,
        ' leave the email empty and keep Module1.db closed.
        StartProgram("", "NA")
        Assert.Equal({"Registration Code : 101", "9800000005", ""}, {mForm.lblRegCode.Text, mForm.txtMobile1.Text, mForm.txtEmail.Text})
        Assert.Equal(ConnectionState.Closed, Module1.db.State)
    End Sub

    <Fact>
    Public Sub RegisterSendsTheComplaintAndUpdatesControl()
        StartProgram("", "sa")
        ' rb_02 selects complaint type 2, sent as complaint_code; the new Mobile2 is expected to
        ' be saved into control as well.
        mForm.rb_02.Checked = True
        mForm.txtCPerson.Text = "Ramesh"
        mForm.txtMobile2.Text = "9800000009"
        mForm.txtRemarks.Text = "Printer jams"
        ' Yes confirms, and OK dismisses the message with the new number; after that the form
        ' should be disposed.
        Click(mForm.btnRegister, "Yes", "OK")
        Dim lSent = Service.Complaints.Single()
        Assert.Contains("Your Complaint No. is    " & CStr(lSent("complaint_no")), Dialogs.Said.Last())
        Assert.Equal({"101", "2", "Demo Traders", "Printer jams", "9800000009", "Ramesh", "150", "P"},
                     {"acno", "complaint_code", "name", "remarks", "mobile_2", "username", "es_version", "status"}.Select(Function(k) CStr(lSent(k))).ToArray())
        Assert.Equal("9800000009", Control("Mobile2"))
        Assert.True(mForm.IsDisposed)
    End Sub

    <Fact>
    Public Sub RegisterChecksItsFieldsTheConfirmationAndAPendingComplaint()
        StartProgram("", "sa")
        ' A single space counts as an empty Mobile-1; each OK dismisses one message, and the
        ' checks come in order: Mobile-1, contact person, then a type or remarks.
        mForm.txtMobile1.Text = " "
        Click(mForm.btnRegister, "OK")
        Assert.Equal({"Mobile-1 Mandatory"}, Dialogs.Said)
        mForm.txtMobile1.Text = "9800000001"
        Click(mForm.btnRegister, "OK")
        Assert.Equal({"Contact Person Mandatory"}, Dialogs.Said)
        mForm.txtCPerson.Text = "Ramesh"
        Click(mForm.btnRegister, "OK")
        Assert.Equal({"Either select any Complaint type or enter remarks !"}, Dialogs.Said)
        mForm.txtRemarks.Text = "Screen frozen"
        ' No at the confirmation must send nothing.
        Click(mForm.btnRegister, "No")
        Assert.Empty(Service.Complaints)
        Click(mForm.btnRegister, "Yes", "OK")
        ' A second form for the same customer, while the first complaint is pending, should refuse
        ' with that complaint's number and add nothing.
        StartProgram("", "sa")
        mForm.txtCPerson.Text = "Ramesh"
        mForm.txtRemarks.Text = "Still frozen"
        Click(mForm.btnRegister, "Yes", "OK")
        Assert.Equal("Your Complaint is already pending with Complaint No.    " & CStr(Service.Complaints.Single()("complaint_no")), Dialogs.Said.Last())
        Assert.Single(Service.Complaints)
    End Sub

    <Fact>
    Public Sub HistoryShowsTheComplaintsAndExitGoesBackThenCloses()
        ' One online complaint and one offline call numbered -3; the grid is expected to list the
        ' online one first, show the offline number as (3), and show its closer in grCloseBy.
        Service.Complaints.Add(New JObject From {{"acno", "101"}, {"complaint_no", 4}, {"c_date", "14-Dec-2026"}, {"c_time", "10:30 AM"},
                                                 {"project_type", ""}, {"remarks", "Printer jams"}, {"closed_by", ""}, {"r_date", ""}, {"r_time", ""}})
        Service.OfflineComplaints.Add(New JObject From {{"acno", "101"}, {"complaint_no", "-3"}, {"c_date", "13-Dec-2026"}, {"c_time", "9:05 AM"},
                                                        {"remarks", "Billing Stopped"}, {"closed_by", "Ravi Kumar"}, {"r_date", "13-Dec-2026"}, {"r_time", "11:45 AM"}})
        StartProgram("", "sa")
        Click(mForm.btnViewHistory)
        Assert.True(mForm.gbCompHis.Visible)
        Assert.Equal({"4", "(3)"}, {mForm.gridcomp.Item("grSrno", 0).Value, mForm.gridcomp.Item("grSrno", 1).Value})
        Assert.Equal("Ravi Kumar", mForm.gridcomp.Item("grCloseBy", 1).Value)
        Assert.Equal("Total No. of Rec. : 2", mForm.lblTotCount.Text)
        ' The first Exit only hides the history box and brings Register back; the second closes
        ' the form.
        Click(mForm.btnExit)
        Assert.False(mForm.gbCompHis.Visible)
        Assert.True(mForm.btnRegister.Visible)
        Click(mForm.btnExit)
        Assert.True(mForm.IsDisposed)
    End Sub

    <Fact>
    Public Sub StaffClosesTheCallWithTheirPassword()
        ' STAFF mode shows btnCloseCall; a wrong password gives Invalid Password, STAFF1 fills the
        ' staff name, and closing sends the complaint with status X and project_type STAFF.
        StartProgram("STAFF", "sa")
        Assert.True(mForm.btnCloseCall.Visible)
        mForm.txtPwd.Text = "WRONG"
        ' Answer is called directly because a key press, not Click, raises this dialog.
        Dialogs.Answer("OK")
        PressKey("txtPwd_KeyDown", mForm.txtPwd, Windows.Forms.Keys.Enter)
        Assert.Equal({"Invalid Password"}, Dialogs.Said)
        mForm.txtPwd.Text = "STAFF1"
        PressKey("txtPwd_KeyDown", mForm.txtPwd, Windows.Forms.Keys.Enter)
        Assert.Equal("Ravi Kumar", mForm.lblStaffName.Text)
        mForm.txtRemarks.Text = "Driver reinstalled"
        Click(mForm.btnCloseCall, "Yes", "OK")
        Dim lClosed = Service.Complaints.Single()
        Assert.Equal("Complaint successfully Closed." & vbCrLf & vbCrLf & "Your Complaint No. is    " & CStr(lClosed("complaint_no")), Dialogs.Said.Last())
        Assert.Equal({"X", "Ravi Kumar", "Driver reinstalled", "STAFF"}, {"status", "closed_by", "staff_remark", "project_type"}.Select(Function(k) CStr(lClosed(k))).ToArray())
    End Sub

    <Fact>
    Public Sub CheckInMarksTheStaffArrival()
        StartProgram("CHECKIN", "sa")
        Assert.Equal("START CALL", mForm.btnCloseCall.Text)
        mForm.txtPwd.Text = "STAFF2"
        PressKey("txtPwd_KeyDown", mForm.txtPwd, Windows.Forms.Keys.Enter)
        Click(mForm.btnCloseCall, "OK")
        Assert.Equal({"Process Completed !!!"}, Dialogs.Said)
        Assert.Equal({"STAFF2", "101"}, {"StaffCode", "Acno"}.Select(Function(k) CStr(Service.CheckIns.Single()(k))).ToArray())
        Assert.Equal("CHECKIN", CredLines()(6))
    End Sub

    <Fact>
    Public Sub KeysMoveBetweenFieldsTurnNamesToProperCaseAndEscapeCloses()
        StartProgram("", "sa")
        mForm.txtRemarks.Text = "printer not WORKING"
        mForm.txtCPerson.Text = "ramesh kumar"
        ' ValidateChildren runs the Validating handlers, which are expected to turn remarks and
        ' contact person into proper case.
        mForm.ValidateChildren()
        Assert.Equal({"Printer Not Working", "Ramesh Kumar"}, {mForm.txtRemarks.Text, mForm.txtCPerson.Text})
        ' Focus moves only on the active form, so the test waits for activation;
        ' txtRemarks_KeyDown is expected to handle Enter, Up and Escape for the other boxes as
        ' well.
        mForm.Activate()
        WaitFor(Function() Windows.Forms.Form.ActiveForm Is mForm, 5)
        mForm.txtMobile1.Focus()
        PressKey("txtRemarks_KeyDown", mForm.txtMobile1, Windows.Forms.Keys.Enter)
        WaitFor(Function() mForm.txtMobile2.Focused, 5)
        PressKey("txtRemarks_KeyDown", mForm.txtMobile2, Windows.Forms.Keys.Up)
        WaitFor(Function() mForm.txtMobile1.Focused, 5)
        PressKey("txtRemarks_KeyDown", mForm.txtMobile1, Windows.Forms.Keys.Escape)
        WaitFor(Function() mForm.IsDisposed, 5)
    End Sub

    <Fact>
    Public Sub WhatOnlineComplaintDoesReachesOlcImportOnItsNextImport()
        ' End to end: a first import uploads customer 101, with the staff row already marked;
        ' Online Complaint then registers, closes a call as STAFF1, registers a new complaint and
        ' checks in, and a second import brings all of it into the office catalog.
        Dim lOffice = NewCatalog("ProjectEsCustOLCImport")
        Execute(lOffice, "insert into acm (Code, Name, Slcd) values (101, @p0, 'CL')", "Demo Traders")
        Execute(lOffice, "insert into acm (Code, Name, Slcd, GlType, Gstno, ChqClearType) values (50, 'Ravi Kumar', 'SF', 'S', 'STAFF1', '#')")
        ' Clears the entry the constructor added, so registration can succeed only if the first
        ' import uploaded customer 101.
        Service.Customers.Clear()
        Dim lSync = StartOlcImport(lOffice)
        Import(lSync)
        Execute(mCustomer, "update control set RegCode = 0")
        StartProgram("", "sa", "Yes", "ADMIN", "101")
        Assert.Equal("101", Control("RegCode"))
        StartProgram("STAFF", "sa")
        mForm.txtPwd.Text = "STAFF1"
        PressKey("txtPwd_KeyDown", mForm.txtPwd, Windows.Forms.Keys.Enter)
        mForm.txtRemarks.Text = "Driver reinstalled"
        Click(mForm.btnCloseCall, "Yes", "OK")
        StartProgram("", "sa")
        mForm.txtCPerson.Text = "Ramesh"
        mForm.txtRemarks.Text = "Printer jams"
        Click(mForm.btnRegister, "Yes", "OK")
        StartProgram("CHECKIN", "sa")
        mForm.txtPwd.Text = "STAFF1"
        PressKey("txtPwd_KeyDown", mForm.txtPwd, Windows.Forms.Keys.Enter)
        Click(mForm.btnCloseCall, "OK")
        Import(lSync)
        lSync.Dispose()
        ' Ordered by Srlno, the closed call with its executive comes first and the pending call,
        ' with a null ExecutiveName, second.
        Assert.Equal({"1|Ravi Kumar", "0|"}, Rows(lOffice, "select CallStatus || '|' || ifnull(ExecutiveName, '') from Callreport order by Srlno").Select(Function(r) r(0)).ToArray())
        Assert.Equal({"STAFF1", "101"}, Rows(lOffice, "select StaffCode, Acno from StaffCheckIn").Single())
    End Sub

End Class
