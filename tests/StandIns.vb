Imports System.Threading
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The stand-ins both programs reach, started once in this process, and the helpers the tests share.
Public Module StandIns
    Public Const SqlServerName As String = "127.0.0.1,14339"
    Public Const ServiceAddress As String = "http://127.0.0.1:8089"
    Public ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "complaint-tests-" & Guid.NewGuid().ToString("N"))
    Private mStarted As Boolean
    Private mCatalogs As Integer

    Public Sub Start()
        If Not mStarted Then
            SqlServer.Program.Start(14339, DataFolder)
            ComplaintService.Program.Start(8089)
            ' what http_proxy does for the programs' connectivity check when they run alone
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy(ServiceAddress)
            mStarted = True
        End If
        ComplaintService.Program.Customers.Clear()
        ComplaintService.Program.Complaints.Clear()
        ComplaintService.Program.OfflineComplaints.Clear()
        ComplaintService.Program.CheckIns.Clear()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    ' a new catalog holding the tables of a program's Tables.sql
    Public Function NewCatalog(ByVal lProgram As String) As String
        mCatalogs += 1
        Dim lName = "Catalog" & mCatalogs
        Execute(lName, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", lProgram, "Tables.sql")))
        Return lName
    End Function

    Private Function Command(ByVal lCatalog As String, ByVal lSql As String, ByVal lValues As Object()) As Data.Common.DbCommand
        Dim lCmd = SqlServer.Program.OpenCatalog(lCatalog).CreateCommand()
        lCmd.CommandText = lSql
        For i = 0 To lValues.Length - 1
            Dim lParameter = lCmd.CreateParameter()
            lParameter.ParameterName = "@p" & i
            lParameter.Value = lValues(i)
            lCmd.Parameters.Add(lParameter)
        Next
        Return lCmd
    End Function

    ' runs SQL on a catalog's SQLite file; values go in as @p0, @p1, …
    Public Sub Execute(ByVal lCatalog As String, ByVal lSql As String, ParamArray lValues() As Object)
        Using lCmd = Command(lCatalog, lSql, lValues), lDb = lCmd.Connection
            lCmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Rows(ByVal lCatalog As String, ByVal lSql As String, ParamArray lValues() As Object) As List(Of String())
        Dim lRows As New List(Of String())
        Using lCmd = Command(lCatalog, lSql, lValues), lDb = lCmd.Connection, lReader = lCmd.ExecuteReader()
            While lReader.Read()
                lRows.Add(Enumerable.Range(0, lReader.FieldCount).Select(Function(i) Convert.ToString(lReader(i))).ToArray())
            End While
        End Using
        Return lRows
    End Function

    Private ReadOnly mSettings As New List(Of String)

    Public Sub WriteSetting(ByVal lFolder As String, ByVal lName As String, ParamArray lLines() As String)
        mSettings.Add(Path.Combine(lFolder, lName))
        File.WriteAllLines(mSettings.Last(), lLines)
    End Sub

    ' the settings files go again, for Application.StartupPath is the test host's folder
    Public Sub RemoveSettings()
        mSettings.ForEach(AddressOf File.Delete)
        mSettings.Clear()
    End Sub

    ' OLC Import with its settings files, as stubs/start writes them
    Public Function StartOlcImport(ByVal lOffice As String, Optional ByVal lService As String = ServiceAddress) As ProjectEsCustOLCImport.frmSync
        Dim lLogin = ProjectEsCustOLCImport.Module1.EncryptPassword("sa", "E")
        WriteSetting(AppDomain.CurrentDomain.BaseDirectory, "ServerName.txt", SqlServerName, lOffice)
        WriteSetting(Application.StartupPath, "ServerDetail.txt", lLogin, lLogin)
        WriteSetting(Application.StartupPath, "SyncDetail.txt", "1", lService)
        Dim lForm As New ProjectEsCustOLCImport.frmSync
        lForm.Show()
        Return lForm
    End Function

    ' OLC Import's Import button, until its worker is done; clicked even while the form sits in the tray
    Public Sub Import(ByVal lForm As ProjectEsCustOLCImport.frmSync)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lForm.btnSync, {EventArgs.Empty})
        WaitFor(Function() Not lForm.BackgroundWorker1.IsBusy)
    End Sub

    ' pumps the form's messages until lDone holds
    Public Sub WaitFor(ByVal lDone As Func(Of Boolean), Optional ByVal lSeconds As Integer = 30)
        Dim lUntil = Now.AddSeconds(lSeconds)
        While Not lDone() AndAlso Now < lUntil
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Assert.True(lDone(), "timed out")
    End Sub

End Module

' Answers the modal dialogs a form opens, in order: a button's text, or the text typed into an InputBox.
' Said keeps what each dialog said.
Public Class Dialogs
    Public Shared Said As New List(Of String)
    Private Shared mAnswers As New Queue(Of String)
    Private Shared WithEvents mTimer As Windows.Forms.Timer

    Public Shared Sub Answer(ParamArray lAnswers() As String)
        Said.Clear()
        mAnswers = New Queue(Of String)(lAnswers)
        If mTimer IsNot Nothing Then mTimer.Dispose()
        mTimer = New Windows.Forms.Timer With {.Interval = 50}
        mTimer.Start()
    End Sub

    Private Shared Sub Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each lForm In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            Dim lText = lForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Said.Add(If(lText Is Nothing, String.Join(" ", lForm.Controls.OfType(Of Label).Select(Function(l) l.Text)), lText.GetValue(lForm)))
            Dim lAnswer = If(mAnswers.Count > 0, mAnswers.Dequeue(), "OK")
            Dim lInput = lForm.Controls.OfType(Of TextBox).FirstOrDefault()
            If lInput IsNot Nothing Then
                lInput.Text = lAnswer
                lAnswer = "OK"
            End If
            Dim lButtons = lForm.Controls.OfType(Of Button)()
            Call If(lButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = lAnswer), lButtons.First()).PerformClick()
        Next
    End Sub
End Class
