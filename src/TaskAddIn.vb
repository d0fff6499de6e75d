''' <summary>
''' The add-in class that PDM loads: hooks the task's commands, shows the setup and details pages
''' and prints each file of a task run to PDF through Inventor.
''' </summary>
Public Class TaskAddIn
    Implements IEdmAddIn5

    ''' <summary>
    ''' Holds the setup page from TaskSetup until TaskSetupButton, so a button command needs an
    ''' earlier TaskSetup on the same instance; StoreData reads the edits from this page.
    ''' </summary>
    Private Setup As SetupPage

    Public Sub GetAddInInfo(ByRef poInfo As EdmAddInInfo, ByVal poVault As IEdmVault5, ByVal poCmdMgr As IEdmCmdMgr5) Implements IEdmAddIn5.GetAddInInfo
        poInfo.mbsAddInName = "Inventor Batch Print"
        poInfo.mbsCompany = "InventorBatchPrint"
        poInfo.mbsDescription = "Prints Inventor drawings to PDF."
        poInfo.mlAddInVersion = 1
        poInfo.mlRequiredVersionMajor = 10
        poInfo.mlRequiredVersionMinor = 0

        ' OnCmd handles just these four command types, so a hook added here needs a matching Case
        ' there.
        poCmdMgr.AddHook(EdmCmdType.EdmCmd_TaskSetup)
        poCmdMgr.AddHook(EdmCmdType.EdmCmd_TaskSetupButton)
        poCmdMgr.AddHook(EdmCmdType.EdmCmd_TaskRun)
        poCmdMgr.AddHook(EdmCmdType.EdmCmd_TaskDetails)
    End Sub

    Public Sub OnCmd(ByRef poCmd As EdmCmd, ByRef ppoData As EdmCmdData()) Implements IEdmAddIn5.OnCmd
        Select Case poCmd.meCmdType
            Case EdmCmdType.EdmCmd_TaskSetup
                Dim props As IEdmTaskProperties = poCmd.mpoExtra
                ' The details flag is what makes a host send TaskDetails after a run.
                props.TaskFlags = EdmTaskFlag.EdmTask_SupportsInitExec Or EdmTaskFlag.EdmTask_SupportsDetails
                Setup = New SetupPage()
                Setup.LoadData(poCmd)
                Dim page As EdmTaskSetupPage
                page.mbsPageName = "Batch Print"
                ' Reading Handle creates the page's window, and the host finds the page again from
                ' this number.
                page.mlPageHwnd = Setup.Handle.ToInt32
                page.mpoPageImpl = Setup
                props.SetSetupPages({page})
            Case EdmCmdType.EdmCmd_TaskSetupButton
                ' Any comment but "OK" leaves the stored task variables unchanged.
                If poCmd.mbsComment = "OK" Then Setup.StoreData(poCmd)
            Case EdmCmdType.EdmCmd_TaskRun
                RunTask(poCmd, ppoData)
            Case EdmCmdType.EdmCmd_TaskDetails
                Dim details As New TaskDetailsPage()
                details.LoadData(poCmd.mpoExtra)
                ' The details page goes back through mlParentWnd as a window handle, with its
                ' title in mbsComment.
                poCmd.mlParentWnd = details.Handle.ToInt32
                poCmd.mbsComment = "Inventor Batch Print"
        End Select
    End Sub

    Private Sub RunTask(ByRef poCmd As EdmCmd, ByVal ppoData As EdmCmdData())
        Dim inst As IEdmTaskInstance = poCmd.mpoExtra
        Dim info As PdfInfo
        Try
            ' Any failure here, such as a missing file or a PathToXml that is not set, fails the
            ' whole task before any drawing is touched.
            Using reader As New StreamReader(CStr(inst.GetValEx("PathToXml")))
                info = New XmlSerializer(GetType(PdfInfo)).Deserialize(reader)
            End Using
        Catch ex As Exception
            inst.SetValEx("Msg1", "No files were printed.")
            inst.SetValEx("Msg2", "Cannot read the XML file " & inst.GetValEx("PathToXml") & ": " & ex.Message)
            inst.SetStatus(EdmTaskStatus.EdmTaskStat_DoneFailed, , inst.GetValEx("Msg2"))
            Return
        End Try

        Dim errors As String = ""
        Dim failed As Integer = 0
        ' Each file is tried on its own, so one failure only adds to failed and errors, and the
        ' loop goes on.
        For Each cmdData In ppoData
            Dim result As String
            Dim drawing As String = ""
            Dim pdf As String = ""
            Try
                Dim oFile As IEdmFile5 = poCmd.mpoVault.GetObject(EdmObjectType.EdmObject_File, cmdData.mlObjectID1)
                drawing = oFile.GetLocalPath(cmdData.mlObjectID2)
                ' With Latest the local copy is refreshed before printing; otherwise the copy
                ' already on disk is printed.
                If info.Latest Then oFile.GetFileCopy(0, 0, cmdData.mlObjectID2)
                ' C:\cache\a.idw with PDFLocation D:\Out gives D:\Out\a.pdf, so two drawings named
                ' a.idw and a.dwg write the same PDF and the later one is kept.
                pdf = Path.Combine(info.PDFLocation, Path.GetFileNameWithoutExtension(drawing) & ".pdf")
                Dim inventor As New InventorFunctions()
                result = inventor.OpenInventor(drawing)
                ' An empty string means success and any other text is the error; Inventor is
                ' closed only after opening succeeded.
                If result = "" Then
                    result = inventor.SaveAsAutodeskTranslator(pdf, False)
                    inventor.CloseInvetor()
                End If
            Catch ex As Exception
                result = ex.Message
            End Try
            If result <> "" Then
                failed += 1
                errors &= drawing & ": " & result & vbCrLf
            End If
            ' Each line holds time, drawing and PDF path, separated by tabs, or the error's first
            ' line instead of the path; if the file lookup failed, drawing is still empty.
            File.AppendAllText(info.LogFile, Now & vbTab & drawing & vbTab & If(result = "", pdf, Split(result, vbCrLf)(0)) & vbCrLf)
        Next

        ' With 3 files and 1 failure this reads "2 of 3 files were printed to D:\Out"; Msg2 stays
        ' empty when all succeed.
        inst.SetValEx("Msg1", ppoData.Length - failed & " of " & ppoData.Length & " files were printed to " & info.PDFLocation)
        inst.SetValEx("Msg2", errors)
        If failed = 0 Then
            inst.SetStatus(EdmTaskStatus.EdmTaskStat_DoneOK)
        Else
            inst.SetStatus(EdmTaskStatus.EdmTaskStat_DoneFailed, , failed & " of " & ppoData.Length & " files could not be printed.")
        End If
    End Sub
End Class
