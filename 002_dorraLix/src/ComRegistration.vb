Imports Microsoft.Win32
Imports System.Runtime.InteropServices

''' <summary>
''' Writes and removes the per-user registry keys (HKCU\Software\Classes, merged into HKCR) that
''' mark a COM class as an ActiveX control and map its ProgId to its CLSID.
''' </summary>
Public Class ComRegistration

    Public Shared Function Clsid(ByVal t As Type) As String
        ' Mono gives no generated GUID for a class without a Guid attribute; one is then made from
        ' the class name, so the same class always gets the same CLSID.
        Dim oGuid As Guid = t.GUID
        If oGuid = Guid.Empty Then oGuid = New Guid(Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(t.FullName)))
        Return oGuid.ToString("B").ToUpper()
    End Function

    Public Shared Sub RegisterControl(ByVal t As Type)
        Dim cProgId As String = Marshal.GenerateProgIdForType(t)
        Using oKey = Registry.CurrentUser.CreateSubKey("Software\Classes\CLSID\" & Clsid(t))
            oKey.SetValue("", t.FullName)
            oKey.CreateSubKey("Control").Close()
            oKey.CreateSubKey("MiscStatus").SetValue("", "131457")
            oKey.CreateSubKey("ProgID").SetValue("", cProgId)
            oKey.CreateSubKey("Version").SetValue("", t.Assembly.GetName().Version.ToString(2))
            oKey.CreateSubKey("InprocServer32").SetValue("CodeBase", t.Assembly.CodeBase)
        End Using
        Registry.CurrentUser.CreateSubKey("Software\Classes\" & cProgId & "\CLSID").SetValue("", Clsid(t))
    End Sub

    Public Shared Sub UnregisterControl(ByVal t As Type)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\CLSID\" & Clsid(t), False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\" & Marshal.GenerateProgIdForType(t), False)
    End Sub

End Class
