' Starts a local pyftpdlib FTP server as a python3 child process, shared by all tests in the
' class, and runs sfZip's FTP upload and download calls against it. The server's folder and each
' test's own folder are separate temp directories, so an uploaded file is checked by reading it
' straight from cRoot. A 30001-byte seeded random payload is the expected content of every
' transfer. ZipBoxes captures and closes any message boxes sfZip raises, and the tests also use it
' to wait for background transfers.
Imports System.IO
Imports System.Diagnostics

''' <summary>A pyftpdlib server on 127.0.0.1 (free port) over a temp folder. SIZE is answered in
''' ASCII mode too (FtpWebRequest asks so), one byte more than it sends for names holding "short".</summary>
Public Class ZipFtpServer
    Implements IDisposable
    Public ReadOnly cRoot As String = Path.Combine(Path.GetTempPath(), "zipftp" & Guid.NewGuid().ToString("N"))
    Public ReadOnly cAdr As String
    Private ReadOnly oProc As Process

    Private Const cScript As String =
"import sys" & vbLf &
"from pyftpdlib.authorizers import DummyAuthorizer" & vbLf &
"from pyftpdlib.handlers import FTPHandler" & vbLf &
"from pyftpdlib.servers import FTPServer" & vbLf &
"class H(FTPHandler):" & vbLf &
"    def ftp_SIZE(self, path):" & vbLf &
"        self.respond('213 %d' % (self.fs.getsize(path) + ('short' in path)))" & vbLf &
"H.authorizer = DummyAuthorizer()" & vbLf &
"H.authorizer.add_user('u', 'p', sys.argv[1], perm='elradfmw')" & vbLf &
"s = FTPServer(('127.0.0.1', 0), H)" & vbLf &
"print(s.address[1], flush=True)" & vbLf &
"s.serve_forever()"

    Sub New()
        Directory.CreateDirectory(cRoot)
        ' The script is passed through -c with its double quotes escaped, and the root folder
        ' becomes its sys.argv[1].
        Dim oInfo As New ProcessStartInfo(If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3"), "-c """ & cScript.Replace("""", "\""") & """ """ & cRoot & """")
        oInfo.UseShellExecute = False
        oInfo.RedirectStandardOutput = True
        oProc = Process.Start(oInfo)
        ' The script prints the port only after the server socket exists, so this blocking
        ' ReadLine makes the constructor wait until connections can be accepted.
        cAdr = "127.0.0.1:" & oProc.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oProc.Kill()
        oProc.WaitForExit()
        Directory.Delete(cRoot, True)
    End Sub
End Class

''' <summary>
''' Sharing the collection with ZipTests makes xUnit run the two classes one after the other rather
''' than in parallel.
''' </summary>
<Collection("zip")>
Public Class ZipFtpTests
    Implements IClassFixture(Of ZipFtpServer)
    Implements IDisposable
    Private ReadOnly oSrv As ZipFtpServer
    Private ReadOnly oZip As New sfZip
    Private ReadOnly cDir As String = Path.Combine(Path.GetTempPath(), "zipftp" & Guid.NewGuid().ToString("N"))
    Private ReadOnly aData(30000) As Byte

    Sub New(ByVal oSrv As ZipFtpServer)
        Me.oSrv = oSrv
        Directory.CreateDirectory(cDir)
        Call New Random(7).NextBytes(aData)
        File.WriteAllBytes(Path.Combine(cDir, "a.bin"), aData)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(cDir, True)
    End Sub

    Private Function Has(ByVal cFile As String) As Boolean
        Try
            Return File.ReadAllBytes(cFile).SequenceEqual(aData)
        Catch ex As IOException
            Return False
        End Try
    End Function

    <Fact>
    Public Sub PutAndGetSync()
        Using oHost As New Form, oBoxes As New ZipBoxes
            oHost.Show()
            oZip.PutFileToFtpS(oSrv.cAdr, "u", "p", "/sync.bin", Path.Combine(cDir, "a.bin"), oHost.Handle.ToInt32())
            Assert.True(oBoxes.WaitFor(Function() Has(Path.Combine(oSrv.cRoot, "sync.bin"))))
            ' The "new" folder does not exist yet, and the file is checked as soon as this call
            ' returns.
            oZip.GetFileFromFtpS(oSrv.cAdr, "u", "p", "/sync.bin", Path.Combine(cDir, "new", "b.bin"), 0)
            Assert.True(Has(Path.Combine(cDir, "new", "b.bin")))
            Assert.Empty(oBoxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub PutAndGetAsync()
        Using oBoxes As New ZipBoxes
            oZip.PutFileToFtp(oSrv.cAdr, "u", "p", "/async.bin", Path.Combine(cDir, "a.bin"), 0)
            Assert.True(oBoxes.WaitFor(Function() Has(Path.Combine(oSrv.cRoot, "async.bin"))))
            oZip.GetFileFromFtp(oSrv.cAdr, "u", "p", "/async.bin", Path.Combine(cDir, "c.bin"), 0)
            Assert.True(oBoxes.WaitFor(Function() Has(Path.Combine(cDir, "c.bin"))))
            Assert.Empty(oBoxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub ShortDownloadAndErrorsReported()
        File.WriteAllBytes(Path.Combine(oSrv.cRoot, "short.bin"), aData)
        Using oBoxes As New ZipBoxes
            ' The server announces one byte more than short.bin holds, so this download must be
            ' reported and must leave no s.bin behind. The wrong password next draws the server's
            ' 530 reply.
            oZip.GetFileFromFtpS(oSrv.cAdr, "u", "p", "/short.bin", Path.Combine(cDir, "s.bin"), 0)
            Assert.False(File.Exists(Path.Combine(cDir, "s.bin")))
            oZip.GetFileFromFtpS(oSrv.cAdr, "u", "bad", "/short.bin", Path.Combine(cDir, "e.bin"), 0)
            Assert.False(File.Exists(Path.Combine(cDir, "e.bin")))
            Assert.True(oBoxes.WaitFor(Function() oBoxes.Texts.Count = 2))
            Assert.Equal("Файл завантажено з помилками. Повторіть спробу!", oBoxes.Texts(0))
            Assert.Contains("530", oBoxes.Texts(1))
        End Using
    End Sub
End Class
