' Stand-in for WMI (System.Management) where there is none, as under Mono on Linux: only the
' members that PatchPrefs1 calls. It answers "select * from Win32_Process [where Name = "…" or …]"
' from this machine's own processes, read from /proc, with owners from /etc/passwd.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class ConnectionOptions
End Class

''' <summary>Only this machine is answered, whatever the path.</summary>
Public Class ManagementScope
    Public Sub New(ByVal path As String, ByVal options As ConnectionOptions)
    End Sub
End Class

Public Class ObjectQuery
    Friend ReadOnly QueryString As String

    Public Sub New(ByVal query As String)
        QueryString = query
    End Sub
End Class

Public Class ManagementObjectSearcher
    Inherits ComponentModel.Component
    Private ReadOnly m_oQuery As ObjectQuery

    Public Sub New(ByVal scope As ManagementScope, ByVal query As ObjectQuery)
        m_oQuery = query
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        Dim oQuery As Match = Regex.Match(m_oQuery.QueryString, "^\s*select\s+\*\s+from\s+Win32_Process(\s+where\s+(?<Bedingung>.+))?\s*$", RegexOptions.IgnoreCase)
        If Not oQuery.Success Then Throw New NotSupportedException("Nur ""select * from Win32_Process"" wird beantwortet.")

        ' Each term of the condition is Name = "…" or Name = '…'; names compare without case.
        Dim colNames As New List(Of String)
        If oQuery.Groups("Bedingung").Success Then
            For Each sTerm As String In Regex.Split(oQuery.Groups("Bedingung").Value, "\s+or\s+", RegexOptions.IgnoreCase)
                Dim oTerm As Match = Regex.Match(sTerm, "^\s*Name\s*=\s*([""'])(?<Name>.*)\1\s*$", RegexOptions.IgnoreCase)
                If Not oTerm.Success Then Throw New NotSupportedException("Bedingung nicht unterstützt: " & sTerm)
                colNames.Add(oTerm.Groups("Name").Value.ToLower)
            Next
        End If

        Dim colProcesses As New List(Of ManagementObject)
        Dim iProcessId As Integer
        For Each sFolder As String In Directory.GetDirectories("/proc")
            If Not Integer.TryParse(Path.GetFileName(sFolder), iProcessId) Then Continue For
            Dim sName As String
            Try
                sName = File.ReadAllText(Path.Combine(sFolder, "comm")).TrimEnd(ControlChars.Lf)
            Catch ex As IOException
                Continue For ' ended meanwhile
            End Try
            If colNames.Count = 0 OrElse colNames.Contains(sName.ToLower) Then colProcesses.Add(New ManagementObject(iProcessId))
        Next
        Return New ManagementObjectCollection(colProcesses)
    End Function
End Class

Public Class ManagementObjectCollection
    Inherits ObjectModel.ReadOnlyCollection(Of ManagementObject)
    Implements IDisposable

    Friend Sub New(ByVal Processes As IList(Of ManagementObject))
        MyBase.New(Processes)
    End Sub

    ''' <summary>Holds nothing that needs releasing.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ManagementObject
    Inherits ComponentModel.Component
    Private ReadOnly m_iProcessId As Integer

    Friend Sub New(ByVal ProcessId As Integer)
        m_iProcessId = ProcessId
    End Sub

    Public Function GetPropertyValue(ByVal propertyName As String) As Object
        If String.Compare(propertyName, "ProcessId", True) <> 0 Then Throw New NotSupportedException("Eigenschaft nicht unterstützt: " & propertyName)
        Return CUInt(m_iProcessId)
    End Function

    ''' <summary>
    ''' GetOwner puts the owner's user name into args(0) and the machine name into args(1) and
    ''' returns 0; 8 (unknown failure) when the owner's uid has no user name.
    ''' </summary>
    Public Function InvokeMethod(ByVal methodName As String, ByVal args As Object()) As Object
        If String.Compare(methodName, "GetOwner", True) <> 0 Then Throw New NotSupportedException("Methode nicht unterstützt: " & methodName)
        ' "Uid:" is followed by the real, effective, saved and file system uid.
        Dim sUid As String = File.ReadAllLines("/proc/" & m_iProcessId & "/status").First(Function(s) s.StartsWith("Uid:")).Split(New Char() {ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)(1)
        For Each sLine As String In File.ReadAllLines("/etc/passwd")
            Dim arrFields As String() = sLine.Split(":"c)
            If arrFields.Length > 2 AndAlso arrFields(2) = sUid Then
                args(0) = arrFields(0)
                args(1) = Environment.MachineName
                Return 0UI
            End If
        Next
        Return 8UI
    End Function
End Class
