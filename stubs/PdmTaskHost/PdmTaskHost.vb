' The start, a stand-in for SOLIDWORKS PDM's part and no more: loads InventorBatchPrint.dll from its
' own folder as PDM does, shows the task's setup, runs the task on its FILE arguments and shows the
' task's details. Its folder keeps the task's variables (task.txt) and the vault's local copies (cache).
Module PdmTaskHost
    Private ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly VariablesFile As String = Path.Combine(Folder, "task.txt")

    Sub Main(files As String())
        Dim addInType = Assembly.LoadFrom(Path.Combine(Folder, "InventorBatchPrint.dll")).GetTypes().First(Function(t) GetType(IEdmAddIn5).IsAssignableFrom(t))
        Dim addIn As IEdmAddIn5 = Activator.CreateInstance(addInType)
        Dim info As New EdmAddInInfo()
        Dim cmdMgr As New CmdMgr()
        ' Passes Nothing for the vault, where PDM passes the logged-in vault to GetAddInInfo.
        addIn.GetAddInInfo(info, Nothing, cmdMgr)
        Console.WriteLine(info.mbsAddInName & " hooks " & String.Join(", ", cmdMgr.Hooks))

        Dim task As New TaskVariables()
        If File.Exists(VariablesFile) Then
            For Each line In File.ReadAllLines(VariablesFile)
                task.SetValEx(line.Split(vbTab)(0), line.Split(vbTab)(1))
            Next
        End If

        Dim cmd As New EdmCmd With {.meCmdType = EdmCmdType.EdmCmd_TaskSetup, .mpoExtra = task}
        addIn.OnCmd(cmd, Nothing)
        Dim tabs As New TabControl With {.Size = New Drawing.Size(480, 360)}
        For Each page In task.Pages
            tabs.TabPages.Add(page.mbsPageName, page.mbsPageName)
            tabs.TabPages(page.mbsPageName).Controls.Add(page.mpoPageImpl)
        Next
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        cmd.meCmdType = EdmCmdType.EdmCmd_TaskSetupButton
        cmd.mbsComment = If(ShowWindow("Task properties", tabs, ok, cancel) = DialogResult.OK, "OK", "Cancel")
        addIn.OnCmd(cmd, Nothing)
        If cmd.mbsComment = "OK" Then File.WriteAllLines(VariablesFile, task.Vars.Select(Function(v) v.Key & vbTab & CStr(v.Value)))

        Dim vault As New Vault(Path.Combine(Folder, "cache"))
        Dim data = files.Select(Function(f) New EdmCmdData With {.mlObjectID1 = vault.AddFile(Path.GetFullPath(f)), .mlObjectID2 = 1}).ToArray()
        cmd = New EdmCmd With {.meCmdType = EdmCmdType.EdmCmd_TaskRun, .mpoExtra = task, .mpoVault = vault}
        addIn.OnCmd(cmd, data)
        Console.WriteLine(task.Status.ToString() & " " & task.StatusMsg)

        If (task.TaskFlags And EdmTaskFlag.EdmTask_SupportsDetails) <> 0 Then
            cmd.meCmdType = EdmCmdType.EdmCmd_TaskDetails
            addIn.OnCmd(cmd, data)
            ' PDM shows the details page inside its own dialog; here it gets a window of its own.
            ShowWindow(cmd.mbsComment, Control.FromHandle(New IntPtr(cmd.mlParentWnd)))
        End If
    End Sub

    Private Function ShowWindow(title As String, ParamArray controls As Control()) As DialogResult
        Dim window As New Form With {.Text = title, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
        Dim panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .AutoSize = True}
        panel.Controls.AddRange(controls)
        window.Controls.Add(panel)
        window.AcceptButton = controls.OfType(Of Button).FirstOrDefault()
        Return window.ShowDialog()
    End Function
End Module
