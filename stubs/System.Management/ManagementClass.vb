Imports Microsoft.Win32

' Stand-in for WMI's ManagementClass (System.Management) bound to the StdRegProv class, with the
' two methods EasyRegScan calls. They read this machine's registry through Microsoft.Win32: hDefKey
' is the hive (&H80000002 is HKEY_LOCAL_MACHINE), as for the real StdRegProv.
Public Class ManagementClass
    Public Property Scope As ManagementScope

    Public Sub New(path As String)
    End Sub

    Public Function GetMethodParameters(methodName As String) As ManagementBaseObject
        Return New ManagementBaseObject
    End Function

    ''' <summary>
    ''' EnumKey gives the subkey names in sNames, GetStringValue the value in sValue; either is
    ''' Nothing where the key or the value is missing.
    ''' </summary>
    Public Function InvokeMethod(methodName As String, inParameters As ManagementBaseObject, options As Object) As ManagementBaseObject
        Dim hive As RegistryHive = CType(CInt(CLng(inParameters("hDefKey")) - &H100000000L), RegistryHive)
        Dim outParameters As New ManagementBaseObject
        Using key As RegistryKey = RegistryKey.OpenBaseKey(hive, RegistryView.Default).OpenSubKey(CStr(inParameters("sSubKeyName")))
            Select Case methodName
                Case "EnumKey"
                    outParameters.SetPropertyValue("sNames", key?.GetSubKeyNames())
                Case "GetStringValue"
                    outParameters.SetPropertyValue("sValue", TryCast(key?.GetValue(CStr(inParameters("sValueName"))), String))
                Case Else
                    Throw New NotSupportedException(methodName)
            End Select
        End Using
        Return outParameters
    End Function
End Class
