Imports ProjectEsCustOLCImport
Imports Service = ComplaintService.Program

' OLC Import as the program joins it: frmSync, its Import button, its timer and its worker, against the stand-ins.
Public Class OlcImportTests
    Implements IDisposable

    ''' <summary>
    ''' Name of the fresh catalog each test gets from NewCatalog; every Execute and Rows call in
    ''' this class works on it, and StartOlcImport writes it into ServerName.txt.
    ''' </summary>
    Private ReadOnly mOffice As String
    ''' <summary>
    ''' Set only by StartProgram, so it stays Nothing in a test that never starts the form, which is
    ''' why Dispose checks it first.
    ''' </summary>
    Private mForm As frmSync

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test clears the service's lists through
    ''' StandIns.Start and gets its own numbered catalog rather than one another test filled.
    ''' </summary>
    Public Sub New()
        StandIns.Start()
        mOffice = NewCatalog("ProjectEsCustOLCImport")
    End Sub

    ''' <summary>
    ''' Disposes the form before deleting the settings files StartOlcImport wrote, so the next
    ''' test's form reads only the files that test writes.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If mForm IsNot Nothing Then mForm.Dispose()
        RemoveSettings()
    End Sub

    ''' <summary>
    ''' lService becomes the second line of SyncDetail.txt; tests pass a path the service does not
    ''' serve, or an address with no listener, to drive the error paths.
    ''' </summary>
    Private Sub StartProgram(Optional ByVal lService As String = ServiceAddress)
        mForm = StartOlcImport(mOffice, lService)
    End Sub

    ''' <summary>
    ''' Clicks the Import button and pumps messages until BackgroundWorker1 is idle, so the
    ''' assertions that follow see a finished run.
    ''' </summary>
    Private Sub Import()
        StandIns.Import(mForm)
    End Sub

    ''' <summary>
    ''' Slcd defaults to CL, and ChqClearType stays null until an import marks the row with #; a row
    ''' with SP is expected to be neither uploaded nor marked.
    ''' </summary>
    Private Sub AddCustomer(ByVal lCode As Integer, ByVal lName As String, Optional ByVal lSlcd As String = "CL")
        Execute(mOffice, "insert into acm (Code, Name, Slcd) values (@p0, @p1, @p2)", lCode, lName, lSlcd)
    End Sub

    ' a complaint as Online Complaint registers it, with the number the service gave it
    Private Function Complaint(ByVal lNo As Integer, ByVal lAcno As Integer, ByVal lName As String, Optional ByVal lEmail As String = "desk@demo.in") As JObject
        ' Builds the JSON of a registered complaint and returns it, so a test can change status or
        ' closed_by before the import or read the flags after it.
        Dim lComplaint As New JObject From {
            {"complaint_no", lNo}, {"complaint_code", "2"}, {"acno", lAcno.ToString}, {"gstin", "27AAAPL1234C1Z5"}, {"name", lName},
            {"remarks", "Printer jams"}, {"c_date", "15-Dec-2026"}, {"c_time", "10:30 AM"}, {"mobile_1", "9800000001"},
            {"mobile_2", "9800000002"}, {"email_id", lEmail}, {"telephone", "022-555"}, {"branch", ""}, {"project_type", ""},
            {"offline", "N"}, {"closed_by", ""}, {"staff_remark", ""}, {"username", "Asha"}, {"es_version", "150"},
            {"custmaxuser", "5"}, {"dataseptill", "2026"}, {"status", "P"}}
        ' The list holds this same object, so after an import the imported and closeimported marks
        ' can be read back from the returned value.
        Service.Complaints.Add(lComplaint)
        Return lComplaint
    End Function

    <Fact>
    Public Sub StartConnectsAndGoesToTheTray()
        ' Start alone, with no Import click, is expected to open Module1.db, set Label2 to
        ' Connected and show the tray icon.
        StartProgram()
        Assert.Equal("Connected", mForm.Label2.Text)
        Assert.True(mForm.NotifyIconAPI.Visible)
        Assert.Equal(ConnectionState.Open, Module1.db.State)
    End Sub

    <Fact>
    Public Sub StartWithNoNetworkWritesItsErrlogAndDoesNotConnect()
        ' The log sits in the test host's base folder; the test reads it and then deletes it so
        ' later tests start without it.
        Dim lErrlog = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Errlog_Internet.txt")
        ' A proxy on loopback port 9, where nothing answers, makes the program's connectivity
        ' check fail; Finally restores the proxy StandIns.Start set, even if StartProgram throws.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:9")
        Try
            StartProgram()
        Finally
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy(ServiceAddress)
        End Try
        Assert.Equal("No Internet Connectivity !!! Try later !", File.ReadAllText(lErrlog))
        File.Delete(lErrlog)
        Assert.NotEqual("Connected", mForm.Label2.Text)
        ' With no network the timer is expected to stay off, so no import starts by itself.
        Assert.False(mForm.TimerAPI.Enabled)
    End Sub

    <Fact>
    Public Sub TheTrayRestoresTheWindowMinimizeGoesBackAndItsMenuClosesThisInstanceAlone()
        ' another instance, as the process list names it
        Dim lOther = Path.Combine(DataFolder, "EsCustOLCImport")
        ' Copies /bin/sleep under the program's own name, giving a second process with that name
        ' for 20 seconds; HasExited later shows the menu's close ended only this form.
        File.Copy("/bin/sleep", lOther)
        Dim lRunning = Diagnostics.Process.Start(lOther, "20")
        Try
            StartProgram()
            ' Starting is expected to hide the form into the tray, so the test waits for that
            ' before restoring it.
            WaitFor(Function() Not mForm.Visible, 5)
            Dim lActivated, lClosed As Boolean
            AddHandler mForm.Activated, Sub() lActivated = True
            ' NotifyIcon raises its double-click events only from its protected On methods, so
            ' both are invoked through reflection with a left-button, two-click MouseEventArgs.
            For Each lEvent In {"OnDoubleClick", "OnMouseDoubleClick"}
                GetType(Windows.Forms.NotifyIcon).GetMethod(lEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(mForm.NotifyIconAPI, {New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 2, 0, 0, 0)})
            Next
            ' Activated shows the window came back; it is then expected to be Normal with the tray
            ' icon hidden.
            WaitFor(Function() lActivated, 5)
            Assert.Equal(Windows.Forms.FormWindowState.Normal, mForm.WindowState)
            Assert.False(mForm.NotifyIconAPI.Visible)
            ' under Mono, Show on the minimized form raises Resize, whose handler hides it again: shown once more here
            mForm.Show()
            ' Minimize is expected to hide the form again and bring the tray icon back.
            mForm.btnMinimize.PerformClick()
            WaitFor(Function() Not mForm.Visible, 5)
            Assert.True(mForm.NotifyIconAPI.Visible)
            AddHandler mForm.FormClosed, Sub() lClosed = True
            ' The first context menu item is expected to close the form; FormClosed sets lClosed,
            ' and the copied process must still be running afterwards.
            mForm.NotifyIconAPI.ContextMenu.MenuItems(0).PerformClick()
            WaitFor(Function() lClosed, 5)
            Assert.False(lRunning.HasExited)
        Finally
            ' Kills the copied process whatever the assertions did, so it cannot outlive the test.
            If Not lRunning.HasExited Then lRunning.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub CreateCustomersUploadsTheUnmarkedClientsAndMarksThem()
        AddCustomer(1, "Alpha Stores")
        AddCustomer(2, "Beta Mart")
        ' Customer 2 is already marked # and customer 3 has Slcd SP, so only customer 1 should
        ' reach the service; afterwards the two CL rows carry # and the SP row stays null, read as
        ' an empty string.
        Execute(mOffice, "update acm set ChqClearType = '#' where Code = 2")
        AddCustomer(3, "Gamma Supplier", "SP")
        StartProgram()
        Import()
        Assert.Equal({1}, Service.Customers.Keys.ToArray())
        Assert.Equal("Alpha Stores", Service.Customers(1))
        Assert.Equal({"#", "#", ""}, Rows(mOffice, "select ChqClearType from acm order by Code").Select(Function(r) r(0)).ToArray())
    End Sub

    <Fact>
    Public Sub DeleteCustomersRemovesThemFromTheServiceAndTheTable()
        ' Codes 5 and 6 are already on the service, but only 5 is listed in AcmDeleted; the import
        ' should remove 5 from the service and empty the table while keeping 6.
        Service.Customers(5) = "Old Shop"
        Service.Customers(6) = "Kept Shop"
        Execute(mOffice, "insert into AcmDeleted (Code, Name) values (5, @p0)", "Old Shop")
        StartProgram()
        Import()
        Assert.Equal({6}, Service.Customers.Keys.ToArray())
        Assert.Empty(Rows(mOffice, "select * from AcmDeleted"))
    End Sub

    <Fact>
    Public Sub ImportComplaintAddsTheCallAndUpdatesTheCustomer()
        AddCustomer(7, "Delta Traders")
        ' Marking every acm row # leaves the customer upload nothing to send, so the run only has
        ' the complaint to import.
        Execute(mOffice, "update acm set ChqClearType = '#'")
        Dim lComplaint = Complaint(41, 7, "Delta Traders")
        StartProgram()
        Import()
        ' Expected mapping: complaint_code 2 gives ProblemType 2 with the description Printer
        ' Problem, c_time 10:30 AM splits into CallTime and CallAmPm, and a pending complaint gets
        ' CallStatus 0.
        Assert.Equal({"41", "2", "Printer Problem", "7", "Printer jams", "10:30", "AM", "9800000001", "0", "Asha"},
                     Rows(mOffice, "select Srlno, ProblemType, ProblemDescription, Acno, Remarks, CallTime, CallAmPm, Mobile1, CallStatus, UserName from Callreport").Single())
        ' gstin is expected in Fathername, while telephone, email_id, es_version, custmaxuser and
        ' dataseptill update the customer's acm row.
        Assert.Equal({"27AAAPL1234C1Z5", "022-555", "desk@demo.in", "150", "5", "2026"},
                     Rows(mOffice, "select Fathername, Telephone, EMail, EsVersion, CustMaxUser, DataSepTill from acm").Single())
        ' Each mobile number is expected as an acmcontact row named Regd.Mobile-1 or Regd.Mobile-2
        ' with Srlno -2 and -1; ordering by Name puts Mobile-1 first.
        Assert.Equal({"Regd.Mobile-1|9800000001|-2", "Regd.Mobile-2|9800000002|-1"},
                     Rows(mOffice, "select Name || '|' || Mobile || '|' || Srlno from acmcontact where Acno = 7 order by Name").Select(Function(r) r(0)).ToArray())
        ' P is the mark the import is expected to leave on a complaint it took in.
        Assert.Equal("P", CStr(lComplaint("imported")))
    End Sub

    <Fact>
    Public Sub ImportCloseComplaintsAddsTheClosedCall()
        AddCustomer(8, "Epsilon Foods")
        ' Clears InvName, Gstno and CustMaxUser on the customer before the import reads that row.
        Execute(mOffice, "update acm set ChqClearType = '#', InvName = null, Gstno = null, CustMaxUser = null")
        Dim lComplaint = Complaint(42, 8, "Epsilon Foods")
        ' Status X together with imported already P sends the complaint down the closing path: the
        ' call is expected with CallStatus 1, CallType 2, the closer and the remark, and the
        ' complaint marked closeimported E.
        lComplaint("status") = "X"
        lComplaint("closed_by") = "Ravi Kumar"
        lComplaint("staff_remark") = "Driver reinstalled"
        lComplaint("imported") = "P"
        StartProgram()
        Import()
        Assert.Equal({"42", "1", "2", "Ravi Kumar", "Driver reinstalled", "10:30", "AM"},
                     Rows(mOffice, "select Srlno, CallStatus, CallType, ExecutiveName, ExecutiveRemark, CloseTime, CloseAmPm from Callreport").Single())
        Assert.Equal("E", CStr(lComplaint("closeimported")))
    End Sub

    <Fact>
    Public Sub CreateOfflineComplaintsSendsTheClosedOfflineCallsAndMarksThem()
        AddCustomer(9, "Zeta Pharma")
        Execute(mOffice, "update acm set ChqClearType = '#'")
        ' Srlno -3 is a closed offline call (CallStatus 1) and -4 an open one (CallStatus 0); only
        ' -3 should be sent, with time and AM/PM joined as 9:05 AM, the name taken from acm, and
        ' the square brackets in its remark turned into backquotes.
        Execute(mOffice, "insert into Callreport (Srlno, Acno, ProblemDescription, CallDate, CallTime, CallAmPm, CloseDate, CloseTime, CloseAmPm, ExecutiveName, ExecutiveRemark, CallStatus) " &
                "values (-3, 9, 'Billing Stopped', '14-Dec-2026', '9:05', 'AM', '14-Dec-2026', '11:45', 'AM', 'Ravi Kumar', @p0, 1)", "Restarted [server]")
        Execute(mOffice, "insert into Callreport (Srlno, Acno, CallStatus) values (-4, 9, 0)")
        StartProgram()
        Import()
        Dim lSent = Service.OfflineComplaints.Single()
        Assert.Equal({"9", "-3", "Billing Stopped", "9:05 AM", "11:45 AM", "Zeta Pharma", "Ravi Kumar", "Restarted `server`"},
                     {"acno", "complaint_no", "remarks", "c_time", "r_time", "name", "closed_by", "staff_remark"}.Select(Function(k) CStr(lSent(k))).ToArray())
        ' After the run only the sent call carries SyncTag #; the open call keeps null, read
        ' through ifnull as empty.
        Assert.Equal({"-4|", "-3|#"}, Rows(mOffice, "select Srlno || '|' || ifnull(SyncTag, '') from Callreport order by Srlno").Select(Function(r) r(0)).ToArray())
    End Sub

    <Fact>
    Public Sub ImportCheckInAddsTheStaffAttendance()
        AddCustomer(9, "Zeta Pharma")
        ' A staff row (Slcd SF, GlType S) whose Gstno matches the check-in's StaffCode; its Code
        ' 50 is expected as Acno in StaffAttendence, the visited customer 9 as CustCode, and the
        ' check-in is marked imported X.
        Execute(mOffice, "insert into acm (Code, Name, Slcd, GlType, Gstno, ChqClearType) values (50, 'Ravi Kumar', 'SF', 'S', 'STAFF1', '#')")
        Execute(mOffice, "update acm set ChqClearType = '#'")
        Dim lCheckIn As New JObject From {{"StaffCode", "STAFF1"}, {"Acno", 9}, {"s_date", "15-Dec-2026"}, {"s_time", "10:30 AM"}}
        Service.CheckIns.Add(lCheckIn)
        StartProgram()
        Import()
        Assert.Equal({"STAFF1", "9", "10:30 AM"}, Rows(mOffice, "select StaffCode, Acno, sTime from StaffCheckIn").Single())
        Assert.Equal({"50", "10:30 AM", "P", "9"}, Rows(mOffice, "select Acno, Timing, Mark, CustCode from StaffAttendence").Single())
        Assert.Equal("X", CStr(lCheckIn("imported")))
    End Sub

    <Fact>
    Public Sub TheTimerImportsAndTheNextImportOpensTheConnectionAgain()
        AddCustomer(1, "Alpha Stores")
        StartProgram()
        ' There is no Import click here, so the timer is expected to start a run by itself; the
        ' wait ends once customer 1 is on the service and the worker is idle, and the connection
        ' should then be closed.
        WaitFor(Function() Service.Customers.ContainsKey(1) AndAlso Not mForm.BackgroundWorker1.IsBusy)
        Assert.Equal(ConnectionState.Closed, Module1.db.State)
        AddCustomer(2, "Beta Mart")
        ' The next click must open the connection again and upload only the new customer 2.
        Import()
        Assert.Equal({1, 2}, Service.Customers.Keys.ToArray())
    End Sub

    <Fact>
    Public Sub CustomersGoInChunksOfAHundredWithTheirNamesCleaned()
        ' 150 customers make one chunk of 100 and one of 50; all 150 must arrive and every row
        ' must be marked.
        For lCode = 1 To 150
            AddCustomer(lCode, "Shop " & lCode)
        Next
        ' Worked example: Sam's "Shop" [1]; 100% becomes Sam`s `Shop` `1`` 100`, with each
        ' apostrophe, double quote, square bracket, semicolon and percent sign turned into a
        ' backquote.
        Execute(mOffice, "update acm set Name = @p0 where Code = 150", "Sam's ""Shop"" [1]; 100%")
        StartProgram()
        Import()
        Assert.Equal(150, Service.Customers.Count)
        Assert.Equal("Sam`s `Shop` `1`` 100`", Service.Customers(150))
        Assert.Empty(Rows(mOffice, "select Code from acm where ChqClearType is null"))
    End Sub

    <Fact>
    Public Sub ImportComplaintTakesNullCustomerFieldsMarksAnUnknownCustomerNAAndLeavesAnInvalidEmailOut()
        AddCustomer(7, "Delta Traders")
        ' Customer 7 starts with an EMail value and with InvName, Gstno and CustMaxUser null.
        Execute(mOffice, "update acm set ChqClearType = '#', EMail = 'old@demo.in', InvName = null, Gstno = null, CustMaxUser = null")
        ' lKnown carries an email the import should reject, so acm keeps its old EMail while
        ' Telephone still updates; lUnknown gives a different name for the same Acno and should be
        ' marked NA, yet both calls are expected in Callreport.
        Dim lKnown = Complaint(43, 7, "Delta Traders", "not an email")
        Dim lUnknown = Complaint(44, 7, "Someone Else")
        StartProgram()
        Import()
        Assert.Equal("P", CStr(lKnown("imported")))
        Assert.Equal("NA", CStr(lUnknown("imported")))
        Assert.Equal({"old@demo.in", "022-555"}, Rows(mOffice, "select EMail, Telephone from acm").Single())
        Assert.Equal(2, Rows(mOffice, "select * from Callreport").Count)
    End Sub

    <Fact>
    Public Sub AServiceErrorOrNoAnswerIsWrittenToItsErrlogAndNothingIsMarked()
        AddCustomer(1, "Alpha Stores")
        ' A path the service does not serve: the failure is expected in Errlog_Cust_3_404.txt,
        ' with nothing uploaded and the row left unmarked.
        StartProgram(ServiceAddress & "/EsComplaintService.svc/retired")
        Import()
        Dim lErrlog = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Errlog_Cust_3_404.txt")
        Assert.Contains("Endpoint not found", File.ReadAllText(lErrlog))
        File.Delete(lErrlog)
        Assert.Empty(Service.Customers)
        Assert.Equal("", Rows(mOffice, "select ifnull(ChqClearType, '') from acm").Single()(0))
        ' nothing answers at all: the request's failure is logged, not a null reference
        lErrlog = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Errlog2.txt")
        ' Deleted first so a leftover file cannot satisfy the assertion below.
        File.Delete(lErrlog)
        ' The first form is disposed before a second starts against an address with no listener;
        ' that failure is expected in Errlog2.txt ending with 503, and the row must still be
        ' unmarked.
        mForm.Dispose()
        StartProgram("http://127.0.0.1:9")
        Import()
        Assert.EndsWith(" 503", File.ReadAllText(lErrlog))
        File.Delete(lErrlog)
        Assert.Equal("", Rows(mOffice, "select ifnull(ChqClearType, '') from acm").Single()(0))
    End Sub

End Class
