' Stand-in for WMI's ManagementScope (System.Management), with only what EasyRegScan calls: the
' computer and namespace to reach, and the connection options. Every computer that the program
' reaches (it pings first) is served this machine's registry, so Connect has nothing to open.
Public Class ManagementScope
    Public ReadOnly Property Path As New ManagementPath
    Public ReadOnly Property Options As New ConnectionOptions

    Public Sub Connect()
    End Sub
End Class

Public Class ManagementPath
    Public Property Server As String
    Public Property NamespacePath As String
End Class

Public Class ConnectionOptions
    Public Property EnablePrivileges As Boolean
    Public Property Timeout As TimeSpan
End Class
