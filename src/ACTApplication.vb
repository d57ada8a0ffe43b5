' Finds a desktop application's install folder in the registry, reads its version from a DLL
' there, and locates its running process for the current Windows user through WMI so that its main
' window can be restored and brought to the front. IsInstalled and FileVersion both start from
' GetInstallationFolder. IsACTRunning and BringToFront both go through GetACTProcessID, which
' passes a fixed process-name condition to GetProcessID. GetProcessID runs a Win32_Process query
' via GetResultFromWMIQuery and picks the first process whose owner matches the user name. Errors
' in the process and WMI lookup are shown in message boxes and returned as 0 or Nothing.
#Region "Imports"
Imports System.IO
Imports System.Management
Imports Microsoft.Win32.Registry
#End Region ' Imports

Public Class ACTApplication
    Inherits BaseErrorMessage

#Region "Members"
    Private m_sACTSQLInstanceName As String
    Private m_sRemotingURL As String
#End Region ' Members

#Region "Constants"
    Private Const cACTSQLInstanceName As String = "ACT7"

    ''' <summary>
    ''' WQL condition matching any of three executable names; GetProcessID inserts it verbatim after
    ''' "where", so the doubled quotes become WQL string literals.
    ''' </summary>
    Private Const cACTProcessQueryCondition As String = "Name = ""act7.exe"" or Name = ""act8.exe"" or Name = ""actsage.exe"""

    ''' <summary>
    ''' Opened under HKEY_LOCAL_MACHINE; callers append a backslash and a file name to the
    ''' InstallPath value.
    ''' </summary>
    Private Const cACTInstallationRegKey As String = "SOFTWARE\ACT\Install"
    Private Const cACTInstallationRegValue As String = "InstallPath"

    ''' <summary>
    ''' IsInstalled checks for this file, while FileVersion reads cACTUIFileName, which differs only
    ''' in letter case.
    ''' </summary>
    Private Const cACTInstallationSampleFile As String = "act.ui.dll"
    Private Const cACTRemoteServerName As String = "ACTOptimum.ACTRemote"

    Private Const cACTRemoteRegistryKeyRemoteHostURL As String = "SOFTWARE\Jalnelia-Solsanor\Remoting\{0}"
    Private Const cACTRemoteRegistryValueRemoteHostURL As String = "RemotingURL"

    Private Const cACTUIFileName As String = "ACT.UI.dll"
#End Region ' Constants

#Region "Api-Definitionen"
    ''' <summary>
    ''' user32 functions used by BringToFront; each returns nonzero for true or success.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Private Declare Auto Function IsIconic Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Private Declare Auto Function OpenIcon Lib "user32" (ByVal hwnd As IntPtr) As Integer
#End Region

#Region "Constructors"
    ''' <summary>
    ''' The base constructor already leaves the error text empty, so ClearError only makes that
    ''' explicit here.
    ''' </summary>
    Public Sub New(Optional ByVal RemotingURL As String = "")
        m_sRemotingURL = RemotingURL
        ClearError()
    End Sub
#End Region ' Constructors

#Region "General Methods"
    ''' <summary>
    ''' Returns the InstallPath value, or an empty string when the key or the value is missing;
    ''' Using skips disposal when the key is Nothing and disposes it on the early Return.
    ''' </summary>
    Public Function GetInstallationFolder() As String
        Dim oRegistryKey As Microsoft.Win32.RegistryKey
        oRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(cACTInstallationRegKey)

        Using oRegistryKey
            If Not oRegistryKey Is Nothing Then Return CStr(oRegistryKey.GetValue(cACTInstallationRegValue, ""))
        End Using

        Return ""
    End Function

    ''' <summary>
    ''' All three checks must pass; an InstallPath that points to a removed folder yields False, and
    ''' AndAlso keeps Directory.Exists from being called with an empty path.
    ''' </summary>
    Public Function IsInstalled() As Boolean
        Dim sInstallationFolder As String
        sInstallationFolder = GetInstallationFolder()
        If ((sInstallationFolder <> "") AndAlso _
            Directory.Exists(sInstallationFolder) AndAlso _
            File.Exists(sInstallationFolder & "\" & cACTInstallationSampleFile)) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' 0 is GetProcessID's not-found result, so a failed WMI lookup also reads as not running.
    ''' </summary>
    Public Function IsACTRunning() As Boolean
        Return GetACTProcessID() <> 0
    End Function

    ''' <summary>
    ''' Does nothing when no matching process is found; a minimized window is restored with OpenIcon
    ''' before SetForegroundWindow activates it.
    ''' </summary>
    Public Sub BringToFront()

        Dim objCurrentProcess As Process = Me.GetACTProcess()
        If objCurrentProcess Is Nothing Then Return

        Dim hWnd As IntPtr = objCurrentProcess.MainWindowHandle
        Dim Result As Integer

        ' IsIconic returns an Integer, and any nonzero value is treated as True.
        If IsIconic(hWnd) Then
            Result = OpenIcon(hWnd)
            If Result = 0 Then
            End If
        End If
        Result = SetForegroundWindow(hWnd)
        If Result = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the installation check fails or the DLL is missing, so callers must
    ''' test for Nothing; the registry is read once inside IsInstalled and again here.
    ''' </summary>
    Public ReadOnly Property FileVersion() As System.Diagnostics.FileVersionInfo
        Get
            If IsInstalled() Then
                Dim sFilePath As String
                sFilePath = GetInstallationFolder() + "\" + cACTUIFileName
                If File.Exists(sFilePath) Then
                    Return Diagnostics.FileVersionInfo.GetVersionInfo(sFilePath)
                Else
                    ' File does not exist
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Substitutes the NotInstalled resource text whenever FileVersion is Nothing.
    ''' </summary>
    Public ReadOnly Property Version() As String
        Get
            Dim fvi As Diagnostics.FileVersionInfo
            fvi = Me.FileVersion
            If fvi Is Nothing Then
                Return ACTApplicationRes.NotInstalled
            Else
                Return fvi.FileVersion
            End If
        End Get
    End Property
#End Region ' General Methods

#Region "ACT Process"
    ''' <summary>
    ''' Only processes owned by the current user count; the owner's user name is compared without
    ''' its domain, so another user's instance on the same machine is ignored.
    ''' </summary>
    Private Function GetACTProcessID() As Integer
        Return GetProcessID(cACTProcessQueryCondition, Environment.UserName)
    End Function

    ''' <summary>
    ''' Turns the WMI process ID into a Process; each failing step shows a message box and returns
    ''' Nothing, which BringToFront treats as nothing to do.
    ''' </summary>
    Private Function GetACTProcess() As Process

        ' Get ACT! Process ID
        Dim iACTProcessID As Integer
        iACTProcessID = Me.GetACTProcessID()
        If iACTProcessID = 0 Then Return Nothing

        ' Get process
        Dim objACTProcess As Process
        Dim sProcessName As String
        Try
            objACTProcess = Process.GetProcessById(iACTProcessID)
        Catch ex As Exception
            MsgBox(String.Format("Fehler beim Zugriff auf ACT!-Prozess mit der ID {0}.", iACTProcessID) & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            Return Nothing
        End Try
        If objACTProcess Is Nothing Then
            MsgBox(String.Format("Der ACT!-Prozess mit der ID {0} wurde nicht gefunden.", iACTProcessID), MsgBoxStyle.Exclamation)
            Return Nothing
        End If

        ' Reading ProcessName tests whether the process can be queried; on failure the message
        ' suggests a Windows group membership for terminal servers.
        Try
            sProcessName = objACTProcess.ProcessName
        Catch ex As Exception
            MsgBox(String.Format("Fehler beim Zugriff auf den ACT!-Prozess mit der ID {0}.", iACTProcessID) & vbCrLf & ex.Message & vbCrLf & vbCrLf & _
                   String.Format("Auf einem Terminal-Server kann es helfen, den Windows-Benutzer '{0}' der Windows-Benutzergruppe 'Systemmonitorbenutzer' hinzuzufügen.", Environment.UserName), MsgBoxStyle.Information)
            Return Nothing
        End Try

        Return objACTProcess

    End Function
#End Region ' ACT Process

#Region "WMI Query"
    ''' <summary>
    ''' Queries WMI on the local machine with default connection options; returns Nothing after a
    ''' message box if building or starting the query throws.
    ''' </summary>
    Private Function GetResultFromWMIQuery(ByVal WMIQuery As String) As ManagementObjectCollection
        Dim oConnectionOptions As New ConnectionOptions
        Dim objMScope As ManagementScope
        Dim oObjectQuery As ObjectQuery
        Dim oMOSearcher As ManagementObjectSearcher
        Dim objMProcesses As ManagementObjectCollection

        Try
            objMScope = New ManagementScope("\\localhost", oConnectionOptions)
            oObjectQuery = New ObjectQuery(WMIQuery)
            oMOSearcher = New ManagementObjectSearcher(objMScope, oObjectQuery)
            Using oMOSearcher
                objMProcesses = oMOSearcher.Get
            End Using
        Catch Ex As Exception
            MsgBox(String.Format("Es ist ein Fehler bei der WMI-Abfrage '{0}' aufgetreten.", WMIQuery) & vbCrLf & Ex.Message, MsgBoxStyle.Exclamation)
            Return Nothing
        End Try

        ' Errors while enumerating the collection can surface later, and GetProcessID catches
        ' them.
        GetResultFromWMIQuery = objMProcesses
    End Function

    ''' <summary>
    ''' Returns the ProcessId of the first result whose owner matches UserName case-insensitively,
    ''' or 0 when none matches or the query fails.
    ''' </summary>
    Private Function GetProcessID(ByVal sWhereClause As String, ByVal UserName As String) As Integer
        Dim sQuery As String
        Dim colMProcesses As ManagementObjectCollection

        sQuery = "select * from Win32_Process where {0}"

        colMProcesses = Me.GetResultFromWMIQuery(String.Format(sQuery, sWhereClause))
        If colMProcesses Is Nothing Then Return 0

        Dim arrArgs(2) As String
        Dim objManageObject As ManagementObject

        Using colMProcesses
            Try
                For Each objManageObject In colMProcesses
                    Using objManageObject
                        Try
                            ' GetOwner fills the owner's user name into arrArgs(0) and the domain
                            ' into arrArgs(1).
                            objManageObject.InvokeMethod("GetOwner", arrArgs)
                        Catch Ex As Exception
                            MsgBox("Fehler bei Methode GetProcessID (GetOwner):" & vbCrLf & Ex.Message, MsgBoxStyle.Exclamation)
                        End Try
                        ' Nulls become empty strings so that ToLower below cannot fail.
                        If arrArgs(0) Is Nothing Then
                            arrArgs(0) = ""
                        End If
                        If arrArgs(1) Is Nothing Then
                            arrArgs(1) = ""
                        End If
                        ' The length test stops an empty owner from matching an empty UserName;
                        ' for example, owner "ADMIN" matches user "admin". Returning here still
                        ' disposes the current object and the collection through the Using blocks.
                        If (arrArgs(0).ToLower = UserName.ToLower) And (arrArgs(0).Length > 0) Then
                            Return Convert.ToInt32(objManageObject.GetPropertyValue("ProcessId"))
                        End If
                    End Using
                Next
            Catch Ex As Exception
                MsgBox("Fehler bei Methode GetProcessID (colMProcesses):" & vbCrLf & Ex.Message & vbCrLf & "Query: " & String.Format(sQuery, sWhereClause), MsgBoxStyle.Exclamation)
            End Try
        End Using

        Return 0

    End Function

    ''' <summary>
    ''' True when GetProcessID finds a matching process, that is, when it returns nonzero.
    ''' </summary>
    Private Function ProcessExist(ByVal sWhereClause As String, ByVal UserName As String) As Boolean
        Return GetProcessID(sWhereClause, UserName) <> 0
    End Function

#End Region ' WMI Query

End Class
