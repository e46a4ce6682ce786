' Stand-in for the vendor's EsComplaintService, which can't be had here. Serves the operations both
' programs call, on this machine, with state in memory for the run. Any request that is not for the
' service (the programs' connectivity check, sent here through http_proxy) answers 200.
' Usage: ComplaintService.exe PORT     (the staff, "code,name" a line, come from Staff.txt beside it)
Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json.Linq

Public Module Program

    Public Customers As New Dictionary(Of Integer, String)
    Public Complaints As New List(Of JObject)
    Public OfflineComplaints As New List(Of JObject)
    Public CheckIns As New List(Of JObject)
    Private mLastComplaintNo As Integer

    Sub Main(ByVal args As String())
        Start(CInt(args(0)))
        Console.WriteLine("Complaint service stand-in on port " & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start(ByVal lPort As Integer)
        Dim lListener As New HttpListener
        lListener.Prefixes.Add("http://*:" & lPort & "/")
        lListener.Start()
        Dim lServe As New Thread(
            Sub()
                Do
                    Dim lContext = lListener.GetContext()
                    Try
                        Serve(lContext)
                    Catch ex As Exception
                        Reply(lContext, 500, New JObject From {{"Message", ex.Message}})
                    End Try
                Loop
            End Sub) With {.IsBackground = True}
        lServe.Start()
    End Sub

    Private Sub Reply(ByVal lContext As HttpListenerContext, ByVal lStatus As Integer, ByVal lBody As JToken)
        Dim lBytes = Text.Encoding.UTF8.GetBytes(lBody.ToString(Newtonsoft.Json.Formatting.None))
        lContext.Response.StatusCode = lStatus
        lContext.Response.ContentType = "application/json"
        lContext.Response.OutputStream.Write(lBytes, 0, lBytes.Length)
        lContext.Response.Close()
    End Sub

    Private Function Today() As String
        Return Format(Now, "dd-MMM-yyyy")
    End Function

    Private Function TimeNow() As String
        Return Format(Now, "hh:mm tt")
    End Function

    Private Function PendingOf(ByVal lAcno As Integer) As JObject
        Return Complaints.LastOrDefault(Function(c) CInt(c("acno")) = lAcno AndAlso CStr(c("status")) = "P")
    End Function

    Private Function Result(ByVal lName As String, ByVal lValue As JToken) As JObject
        Return New JObject From {{lName & "Result", lValue}}
    End Function

    Private Sub Serve(ByVal lContext As HttpListenerContext)
        Dim lSegments = lContext.Request.Url.AbsolutePath.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        Dim lAt = lSegments.IndexOf("EsComplaintService.svc")
        If lAt < 0 Then
            Reply(lContext, 200, New JObject)
            Return
        End If
        Dim lArgs = lSegments.Skip(lAt + 2).Select(AddressOf Uri.UnescapeDataString).ToList()
        Dim lRegCode = Val(lContext.Request.QueryString("regcode"))
        Dim lBody As JToken = Nothing
        If lContext.Request.HttpMethod = "POST" Then
            lBody = JToken.Parse(New StreamReader(lContext.Request.InputStream).ReadToEnd())
        End If
        Dim lNow = New JObject From {{"r_date", Today()}, {"r_time", TimeNow()}}

        Select Case If(lSegments.Count > lAt + 1, lSegments(lAt + 1), "")
            Case "checkregcode"
                Dim lName As String = ""
                Customers.TryGetValue(lRegCode, lName)
                Reply(lContext, 200, Result("checkregcode", If(lName, "")))
            Case "getlastcomplaint"
                Dim lLast = Complaints.LastOrDefault(Function(c) CInt(c("acno")) = Val(lArgs(0)) AndAlso (lArgs(1) = "NA" OrElse CStr(c("branch")) = lArgs(1)))
                Dim lList As New JArray
                If lLast IsNot Nothing Then lList.Add(lLast)
                Reply(lContext, 200, Result("getlastcomplaint", lList))
            Case "getstaffname"
                Dim lStaff = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Staff.txt")).
                    Select(Function(l) l.Split(","c)).FirstOrDefault(Function(s) s(0) = lArgs(0))
                Reply(lContext, 200, Result("getstaffname", If(lStaff Is Nothing, "", lStaff(1))))
            Case "registercomplaint"
                Dim lRow As JObject = lBody(0)
                Dim lPending = PendingOf(lRow("acno"))
                If lPending IsNot Nothing Then
                    Reply(lContext, 200, New JObject From {{"Serials", lPending("complaint_no")}, {"Statuscode", "999"}})
                    Return
                End If
                mLastComplaintNo += 1
                lRow("complaint_no") = mLastComplaintNo
                lRow("status") = "P"
                Complaints.Add(lRow)
                Reply(lContext, 200, New JObject From {{"Serials", mLastComplaintNo}, {"Statuscode", "200"}})
            Case "closecomplaint"
                Dim lRow As JObject = lBody(0)
                Dim lComplaint = PendingOf(lRow("acno"))
                If lComplaint Is Nothing Then
                    mLastComplaintNo += 1
                    lRow("complaint_no") = mLastComplaintNo
                    Complaints.Add(lRow)
                    lComplaint = lRow
                End If
                lComplaint.Merge(lNow)
                lComplaint("status") = "X"
                lComplaint("closed_by") = lRow("closed_by")
                lComplaint("staff_remark") = lRow("staff_remark")
                Reply(lContext, 200, New JObject From {{"Serials", lComplaint("complaint_no")}, {"Statuscode", "200"}})
            Case "getcomplainthistory"
                Dim lHistory As New JArray(Complaints.Concat(OfflineComplaints).Where(Function(c) CInt(c("acno")) = lRegCode).Select(
                    Function(c) New JObject({"complaint_no", "c_date", "c_time", "project_type", "remarks", "closed_by", "r_date", "r_time"}.
                                            Select(Function(k) New JProperty(k, If(c(k), ""))))))
                Reply(lContext, 200, Result("getcomplainthistory", lHistory))
            Case "markcheckin"
                CheckIns.Add(New JObject From {{"StaffCode", lBody("lStaffCode")}, {"Acno", CInt(lBody("lAcno"))}, {"s_date", Today()}, {"s_time", TimeNow()}})
                Reply(lContext, 200, Result("markcheckin", New JObject From {{"Statuscode", "200"}}))
            Case "getcomplaints"
                Reply(lContext, 200, Result("getcomplaints", New JArray(Complaints.Where(Function(c) c("imported") Is Nothing AndAlso CStr(c("status")) = "P"))))
            Case "getclosecomplaints"
                Reply(lContext, 200, Result("getclosecomplaints", New JArray(Complaints.Where(Function(c) c("closeimported") Is Nothing AndAlso CStr(c("status")) = "X"))))
            Case "updatecomplaintstatus"
                Dim lComplaint = Complaints.First(Function(c) CInt(c("complaint_no")) = CInt(lBody("lComplaintNo")))
                lComplaint(If(CStr(lBody("lStatus")) = "E", "closeimported", "imported")) = lBody("lStatus")
                Reply(lContext, 200, Result("updatecomplaintstatus", "200"))
            Case "createcustomers"
                For Each lCustomer In lBody
                    Customers(CInt(lCustomer("Code"))) = CStr(lCustomer("Name"))
                Next
                Reply(lContext, 200, Result("createcustomers", "200"))
            Case "deletecustomers"
                For Each lCustomer In lBody
                    Customers.Remove(CInt(lCustomer("Code")))
                Next
                Reply(lContext, 200, Result("deletecustomers", "200"))
            Case "getofflinecomplaints"
                OfflineComplaints.AddRange(lBody.Children(Of JObject)())
                Reply(lContext, 200, Result("getofflinecomplaints", "200"))
            Case "getcheckin"
                Reply(lContext, 200, Result("getcheckin", New JArray(CheckIns.Where(Function(c) c("imported") Is Nothing))))
            Case "updatecheckin"
                For Each lCheckIn In CheckIns.Where(Function(c) CStr(c("StaffCode")) = CStr(lBody("lStaffCode")))
                    lCheckIn("imported") = lBody("lStatus")
                Next
                Reply(lContext, 200, Result("updatecheckin", "200"))
            Case Else
                Reply(lContext, 404, New JObject From {{"Message", "Endpoint not found."}})
        End Select
    End Sub

End Module
