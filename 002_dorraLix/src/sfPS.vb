' Exposes to COM a single method that starts a program under another user's account and reports
' the outcome as a plain string.
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Diagnostics

<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDispatch)> _
<ProgId("sfSpk.sfPS")> _
Public Class sfPS
    ''' <summary>
    ''' Returns "OK" once the process has started, or the exception message if setup or start fails;
    ''' it does not wait for the program to exit.
    ''' </summary>
    Public Function Run(ByVal cFile As String, ByVal cArg As String, ByVal cUserName As String, Optional ByVal cPass As String = "") As String
        Try
            ' Disposing the Process object only releases its handle; the started program keeps
            ' running.
            Using myProcess As New Process()
                ' UserName and Password only take effect when UseShellExecute is False.
                myProcess.StartInfo.UseShellExecute = False
                myProcess.StartInfo.FileName = cFile
                myProcess.StartInfo.UserName = cUserName
                ' An empty or omitted password leaves Password unset, so the start uses the user
                ' name alone.
                If Not String.IsNullOrEmpty(cPass) Then
                    Dim secureStrPwd As System.Security.SecureString = (New Net.NetworkCredential("", cPass)).SecurePassword
                    myProcess.StartInfo.Password = secureStrPwd
                End If
                myProcess.StartInfo.Arguments = cArg
                myProcess.Start()
            End Using
        Catch ex As Exception
            Return ex.Message()
        End Try
        Return "OK"
    End Function
End Class
