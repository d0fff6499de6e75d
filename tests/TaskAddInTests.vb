''' <summary>
''' Each test drives TaskAddIn through OnCmd as the host would, with TaskVariables for the task's
''' variables and a Vault whose cache lies in a fresh temp folder, which Dispose deletes after each
''' test. RunTask writes a PdfInfo XML that sends both the PDFs and the log into that folder, adds
''' the drawings to the vault and sends TaskRun. Drawing writes the latest versions in a separate
''' folder, so the cache copy and the latest version can differ. PdfText reads a PDF back, where the
''' translator writes the drawing's file name and first line as text such as "(a.idw: Drawing A)".
''' </summary>
Public Class TaskAddInTests
    Implements IDisposable

    ''' <summary>
    ''' Runs for each test instance, and the random name keeps tests from sharing files.
    ''' </summary>
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub

    Private Shared Function Send(addIn As TaskAddIn, type As EdmCmdType, task As TaskVariables, Optional comment As String = Nothing,
                                 Optional vault As Vault = Nothing, Optional data As EdmCmdData() = Nothing) As EdmCmd
        Dim cmd As New EdmCmd With {.meCmdType = type, .mpoExtra = task, .mbsComment = comment, .mpoVault = vault}
        addIn.OnCmd(cmd, data)
        Return cmd
    End Function

    Private Function Drawing(name As String, firstLine As String) As String
        Dim latest = Path.Combine(Directory.CreateDirectory(Path.Combine(Dir, "latest")).FullName, name)
        File.WriteAllText(latest, firstLine & vbLf & "sheet data")
        Return latest
    End Function

    ''' <summary>Runs the task on the drawings as vault files, with a PdfInfo XML that prints into Dir.</summary>
    Private Function RunTask(latest As Boolean, ParamArray drawings As String()) As TaskVariables
        Dim xml = Path.Combine(Dir, "PdfInfo.xml")
        ' Latest is written in lower case because XmlSerializer reads booleans as "true" or
        ' "false" and rejects "True".
        File.WriteAllText(xml, "<PdfInfo><PDFLocation>" & Dir & "</PDFLocation><Latest>" & latest.ToString().ToLower() &
                          "</Latest><LogFile>" & Path.Combine(Dir, "log.txt") & "</LogFile></PdfInfo>")
        Dim vault As New Vault(Path.Combine(Dir, "cache"))
        Dim task As New TaskVariables()
        task.SetValEx("PathToXml", xml)
        ' AddFile runs inside the Select when ToArray builds the array, so the IDs are 1, 2 and so
        ' on, in the order GetObject indexes them.
        Send(New TaskAddIn(), EdmCmdType.EdmCmd_TaskRun, task, , vault,
             drawings.Select(Function(d) New EdmCmdData With {.mlObjectID1 = vault.AddFile(d), .mlObjectID2 = 1}).ToArray())
        Return task
    End Function

    Private Function PdfText(name As String) As String
        Return File.ReadAllText(Path.Combine(Dir, name & ".pdf"))
    End Function

    <Fact>
    Public Sub GetAddInInfoHooksTheTaskCommands()
        Dim info As New EdmAddInInfo()
        Dim cmdMgr As New CmdMgr()
        Call New TaskAddIn().GetAddInInfo(info, Nothing, cmdMgr)
        Assert.Equal(New EdmCmdType() {EdmCmdType.EdmCmd_TaskSetup, EdmCmdType.EdmCmd_TaskSetupButton, EdmCmdType.EdmCmd_TaskRun, EdmCmdType.EdmCmd_TaskDetails}, cmdMgr.Hooks.ToArray())
        Assert.NotEmpty(info.mbsAddInName)
    End Sub

    <Fact>
    Public Sub SetupShowsTheStoredPathAndStoresAnEditOnlyOnOK()
        Dim addIn As New TaskAddIn()
        Dim task As New TaskVariables()
        task.SetValEx("PathToXml", "old.xml")
        Send(addIn, EdmCmdType.EdmCmd_TaskSetup, task)
        Assert.Equal(EdmTaskFlag.EdmTask_SupportsInitExec Or EdmTaskFlag.EdmTask_SupportsDetails, task.TaskFlags)
        Dim page As Control = task.Pages.Single().mpoPageImpl
        ' The number handed to the host must lead back to the very same control.
        Assert.Same(page, Control.FromHandle(New IntPtr(task.Pages(0).mlPageHwnd)))
        Dim box = page.Controls("tbXmlPath")
        Assert.Equal("old.xml", box.Text)
        box.Text = "new.xml"
        ' Cancel first, to show that the edit in the box is kept only after OK.
        Send(addIn, EdmCmdType.EdmCmd_TaskSetupButton, task, "Cancel")
        Assert.Equal("old.xml", task.GetValEx("PathToXml"))
        Send(addIn, EdmCmdType.EdmCmd_TaskSetupButton, task, "OK")
        Assert.Equal("new.xml", task.GetValEx("PathToXml"))
    End Sub

    <Fact>
    Public Sub DetailsShowMsg1AndMsg2()
        Dim task As New TaskVariables()
        task.SetValEx("Msg1", "2 of 2 files were printed")
        task.SetValEx("Msg2", "no errors")
        Dim cmd = Send(New TaskAddIn(), EdmCmdType.EdmCmd_TaskDetails, task)
        Dim page = Control.FromHandle(New IntPtr(cmd.mlParentWnd))
        Assert.Equal("2 of 2 files were printed", page.Controls("tbMsg1").Text)
        Assert.Equal("no errors", page.Controls("tbMsg2").Text)
        Assert.NotEmpty(cmd.mbsComment)
    End Sub

    <Fact>
    Public Sub RunPrintsEachDrawingToPdfAndLogsIt()
        Dim task = RunTask(False, Drawing("a.idw", "Drawing A"), Drawing("b.idw", "Drawing B"))
        Assert.StartsWith("%PDF", PdfText("a"))
        Assert.Contains("(a.idw: Drawing A)", PdfText("a"))
        Assert.Contains("(b.idw: Drawing B)", PdfText("b"))
        Dim log = File.ReadAllLines(Path.Combine(Dir, "log.txt"))
        Assert.Equal(2, log.Length)
        ' A successful log line ends with the PDF path.
        Assert.EndsWith(Path.Combine(Dir, "b.pdf"), log(1))
        Assert.Equal("2 of 2 files were printed to " & Dir, task.GetValEx("Msg1"))
        Assert.Equal("", task.GetValEx("Msg2"))
        Assert.Equal(EdmTaskStatus.EdmTaskStat_DoneOK, task.Status)
    End Sub

    <Fact>
    Public Sub UnreadableXmlFailsTheTaskWithBothMessages()
        Dim task As New TaskVariables()
        task.SetValEx("PathToXml", Path.Combine(Dir, "missing.xml"))
        ' The single empty entry is never reached, because reading the XML fails first.
        Send(New TaskAddIn(), EdmCmdType.EdmCmd_TaskRun, task, , New Vault(Dir), {New EdmCmdData()})
        Assert.Equal(EdmTaskStatus.EdmTaskStat_DoneFailed, task.Status)
        Assert.NotEmpty(task.GetValEx("Msg1"))
        Assert.Contains("missing.xml", task.GetValEx("Msg2"))
    End Sub

    <Fact>
    Public Sub MissingDrawingIsReportedWhileTheOthersPrint()
        ' gone.idw has no file, so its open fails and its error joins Msg2, while b.idw still
        ' prints and both get a log line.
        Dim task = RunTask(False, Path.Combine(Dir, "gone.idw"), Drawing("b.idw", "Drawing B"))
        Assert.Contains("(b.idw: Drawing B)", PdfText("b"))
        Assert.Contains("gone.idw", task.GetValEx("Msg2"))
        Assert.StartsWith("1 of 2 files", task.GetValEx("Msg1"))
        Assert.Equal(EdmTaskStatus.EdmTaskStat_DoneFailed, task.Status)
        Assert.Equal(2, File.ReadAllLines(Path.Combine(Dir, "log.txt")).Length)
    End Sub

    <Fact>
    Public Sub LatestPrintsTheVaultsLatestVersionElseTheLocalCopy()
        Dim latest = Drawing("a.idw", "Rev 1")
        ' This first run makes the cache copy with Rev 1; without it, the next run would copy Rev
        ' 2 in, because a copy is made only when none exists yet.
        RunTask(False, latest)
        File.WriteAllText(latest, "Rev 2")
        RunTask(False, latest)
        Assert.Contains("(a.idw: Rev 1)", PdfText("a"))
        ' Latest copies Rev 2 over the cached Rev 1 before printing.
        RunTask(True, latest)
        Assert.Contains("(a.idw: Rev 2)", PdfText("a"))
    End Sub

    <Fact>
    Public Sub SaveAsSavesACopyOfTheOpenDrawing()
        Dim inventor As New InventorFunctions()
        Assert.Equal("", inventor.OpenInventor(Drawing("a.idw", "Drawing A")))
        Assert.Equal("", inventor.SaveAs(Path.Combine(Dir, "copy.idw")))
        Assert.StartsWith("Drawing A", File.ReadAllText(Path.Combine(Dir, "copy.idw")))
    End Sub
End Class
