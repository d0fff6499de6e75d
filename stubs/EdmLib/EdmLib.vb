' Stand-in for SOLIDWORKS PDM's EdmLib interop library: only the members that the add-in calls,
' and the host's side (task variables, task instance, command manager, vault) as plain classes.

Public Enum EdmCmdType
    EdmCmd_TaskSetup = 1
    EdmCmd_TaskSetupButton
    EdmCmd_TaskRun
    EdmCmd_TaskDetails
End Enum

Public Enum EdmTaskFlag
    EdmTask_SupportsInitExec = 1
    EdmTask_SupportsDetails = 2
End Enum

Public Enum EdmTaskStatus
    EdmTaskStat_DoneOK = 1
    EdmTaskStat_DoneFailed
End Enum

Public Enum EdmObjectType
    EdmObject_File = 1
End Enum

Public Structure EdmAddInInfo
    Public mbsAddInName, mbsCompany, mbsDescription As String
    Public mlAddInVersion, mlRequiredVersionMajor, mlRequiredVersionMinor As Integer
End Structure

Public Structure EdmCmd
    Public meCmdType As EdmCmdType
    Public mlParentWnd As Integer
    Public mpoVault As IEdmVault5
    Public mbsComment As String
    Public mpoExtra As Object
End Structure

Public Structure EdmCmdData
    Public mlObjectID1, mlObjectID2 As Integer
End Structure

Public Structure EdmTaskSetupPage
    Public mbsPageName As String
    Public mlPageHwnd As Integer
    Public mpoPageImpl As Object
End Structure

Public Interface IEdmAddIn5
    Sub GetAddInInfo(ByRef poInfo As EdmAddInInfo, ByVal poVault As IEdmVault5, ByVal poCmdMgr As IEdmCmdMgr5)
    Sub OnCmd(ByRef poCmd As EdmCmd, ByRef ppoData As EdmCmdData())
End Interface

Public Interface IEdmCmdMgr5
    Sub AddHook(eCmdType As EdmCmdType, Optional poUserData As Object = Nothing)
End Interface

Public Interface IEdmVault5
    Function GetObject(eType As EdmObjectType, lObjectID As Integer) As Object
End Interface

Public Interface IEdmFile5
    Sub GetFileCopy(lParentWnd As Integer, Optional oVersionNoOrRevisionName As Object = Nothing, Optional oPathOrFolderID As Object = Nothing)
    Function GetLocalPath(lFolderID As Integer) As String
End Interface

Public Interface IEdmTaskProperties
    Property TaskFlags As Integer
    Sub SetSetupPages(poPages As EdmTaskSetupPage())
    Function GetValEx(bsValName As String) As Object
    Sub SetValEx(bsValName As String, oValue As Object)
End Interface

Public Interface IEdmTaskInstance
    Function GetValEx(bsValName As String) As Object
    Sub SetValEx(bsValName As String, oValue As Object)
    Sub SetStatus(eStatus As EdmTaskStatus, Optional lHRESULT As Integer = 0, Optional bsCustomMsg As String = Nothing)
End Interface

' The host's side.

Public Class CmdMgr
    Implements IEdmCmdMgr5
    Public ReadOnly Hooks As New List(Of EdmCmdType)

    Public Sub AddHook(eCmdType As EdmCmdType, Optional poUserData As Object = Nothing) Implements IEdmCmdMgr5.AddHook
        Hooks.Add(eCmdType)
    End Sub
End Class

''' <summary>A task's variables by name, for setup and for each run.</summary>
Public Class TaskVariables
    Implements IEdmTaskProperties, IEdmTaskInstance
    Public ReadOnly Vars As New Dictionary(Of String, Object)
    Public Pages As EdmTaskSetupPage() = {}
    Public Status As EdmTaskStatus
    Public StatusMsg As String
    Public Property TaskFlags As Integer Implements IEdmTaskProperties.TaskFlags

    Public Sub SetSetupPages(poPages As EdmTaskSetupPage()) Implements IEdmTaskProperties.SetSetupPages
        Pages = poPages
    End Sub

    Public Function GetValEx(bsValName As String) As Object Implements IEdmTaskProperties.GetValEx, IEdmTaskInstance.GetValEx
        Dim value As Object = Nothing
        Vars.TryGetValue(bsValName, value)
        Return value
    End Function

    Public Sub SetValEx(bsValName As String, oValue As Object) Implements IEdmTaskProperties.SetValEx, IEdmTaskInstance.SetValEx
        Vars(bsValName) = oValue
    End Sub

    Public Sub SetStatus(eStatus As EdmTaskStatus, Optional lHRESULT As Integer = 0, Optional bsCustomMsg As String = Nothing) Implements IEdmTaskInstance.SetStatus
        Status = eStatus
        StatusMsg = bsCustomMsg
    End Sub
End Class

''' <summary>Files by ID, each with its latest version and a local copy in a cache folder.</summary>
Public Class Vault
    Implements IEdmVault5
    Public ReadOnly Files As New List(Of VaultFile)
    Public ReadOnly CacheFolder As String

    Public Sub New(cacheFolder As String)
        Me.CacheFolder = cacheFolder
        Directory.CreateDirectory(cacheFolder)
    End Sub

    ''' <summary>Adds the file whose latest version is latestPath; its local copy is made the first time. Returns its ID.</summary>
    Public Function AddFile(latestPath As String) As Integer
        Dim added As New VaultFile With {.LatestPath = latestPath, .LocalPath = Path.Combine(CacheFolder, Path.GetFileName(latestPath))}
        If File.Exists(latestPath) AndAlso Not File.Exists(added.LocalPath) Then added.GetFileCopy(0)
        Files.Add(added)
        Return Files.Count
    End Function

    Public Function GetObject(eType As EdmObjectType, lObjectID As Integer) As Object Implements IEdmVault5.GetObject
        ' Ignores eType and treats the ID as a 1-based index into Files, where PDM looks up an
        ' object of the given type by its database ID.
        Return Files(lObjectID - 1)
    End Function
End Class

Public Class VaultFile
    Implements IEdmFile5
    Public LatestPath, LocalPath As String

    Public Sub GetFileCopy(lParentWnd As Integer, Optional oVersionNoOrRevisionName As Object = Nothing, Optional oPathOrFolderID As Object = Nothing) Implements IEdmFile5.GetFileCopy
        ' Always copies the latest path and ignores the version and path arguments, where PDM's
        ' GetFileCopy gets the version they name.
        File.Copy(LatestPath, LocalPath, True)
    End Sub

    Public Function GetLocalPath(lFolderID As Integer) As String Implements IEdmFile5.GetLocalPath
        ' Returns the one cache path for any folder ID, where PDM gives the file's path in the
        ' folder with that ID.
        Return LocalPath
    End Function
End Class
