' Stand-in for the WScript.Shell COM object on builds that are not Windows, where there is no
' COM: CreateObject("WScript.Shell") finds this class by its ProgId.
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell")>
Public NotInheritable Class WScriptShell
    Public Function ExpandEnvironmentStrings(text As String) As String
        Return Environment.ExpandEnvironmentVariables(text)
    End Function
End Class
