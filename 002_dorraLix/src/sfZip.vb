' Gives COM callers a ZIP archive object built on DotNetZip, plus FTP upload and download helpers
' that show a progress dialog. Archive work follows a fixed order: Read then Extract to unpack, or
' Open, then AddFile or AddDir, then Save to build one. All of these share the oZip field, so
' Extract and AddFile fail on a Nothing archive unless Read or Open ran first, and Save clears it
' again. Entry names use code page 866 and are looked up case-insensitively. Each FTP method opens
' its own request, copies data in fixed-size blocks and updates a progress bar that can sit inside
' a caller-supplied window.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Net
Imports Ionic.Zip

<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDispatch)> _
<ProgId("sfSpk.sfZip")> _
Public Class sfZip
    ''' <summary>
    ''' Archive shared by every archive method; Read and Open replace it, Save sets it to Nothing.
    ''' </summary>
    Public oZip As ZipFile
    ''' <summary>
    ''' Backing field for Password; Extract passes it to encrypted entries and AddFile copies it to
    ''' the archive only when it is non-empty.
    ''' </summary>
    Public _Password As String
    Public ReadOnly _TempDirWin As String

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property


    ''' <summary>
    ''' Loads an existing archive from disk, replacing whatever oZip held; entry names are decoded
    ''' with code page 866.
    ''' </summary>
    Public Sub Read(ByVal cFileName As String)
        oZip = New ZipFile(cFileName, System.Text.Encoding.GetEncoding("cp866"))
        ' Name lookups on the archive ignore case.
        oZip.CaseSensitiveRetrieval = False
    End Sub

    ''' <summary>
    ''' Writes each entry that resolves inside cDest, silently overwriting existing files; an entry
    ''' whose path would land outside cDest is skipped without any error.
    ''' </summary>
    Public Sub Extract(ByVal cDest As String)
        Dim ZipEnt As ZipEntry
        Dim cName As String
        For nIndex = 0 To oZip.Count() - 1
            ZipEnt = oZip(nIndex)
            cName = ZipEnt.FileName
            ' The check uses the same "?"-to-"_" name the entry is written under, so it tests the
            ' real target path.
            If Not IsInsideDir(cDest, cName.Replace("?", "_")) Then Continue For
            ' The entry is renamed for the write because "?" is not allowed in Windows file names;
            ' "a?b.txt" lands on disk as "a_b.txt".
            ZipEnt.FileName = ZipEnt.FileName.Replace("?", "_")
            If ZipEnt.UsesEncryption Then
                ZipEnt.ExtractWithPassword(cDest, ExtractExistingFileAction.OverwriteSilently, Password)
            Else
                ZipEnt.Extract(cDest, ExtractExistingFileAction.OverwriteSilently)
            End If
            ' Restores the stored name so the archive object is left as it was read.
            ZipEnt.FileName = cName
        Next nIndex
    End Sub

    ''' <summary>
    ''' Resolves the entry against the full base path and accepts it only if the result still starts
    ''' with that base, which rejects names that climb out with "..".
    ''' </summary>
    Private Shared Function IsInsideDir(ByVal cBase As String, ByVal cEntryName As String) As Boolean
        ' An empty or Nothing base means the current directory.
        Dim cRoot As String = Path.GetFullPath(If(String.IsNullOrEmpty(cBase), ".", cBase))
        ' The trailing separator stops a sibling folder such as C:\out2 from passing as inside the
        ' base C:\out.
        If Not cRoot.EndsWith(Path.DirectorySeparatorChar.ToString()) Then cRoot += Path.DirectorySeparatorChar
        ' Leading slashes are trimmed so Path.Combine does not treat the entry as rooted and drop
        ' the base; base C:\out with entry "../x.txt" resolves to C:\x.txt and fails the test.
        Dim cTarget As String = Path.GetFullPath(Path.Combine(cRoot, cEntryName.TrimStart("/"c, "\"c)))
        ' Ordinal, case-insensitive comparison, matching how Windows treats path case.
        Return cTarget.StartsWith(cRoot, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Starts a new empty archive at maximum compression, ready for AddFile or AddDir and then
    ''' Save.
    ''' </summary>
    Public Sub Open()
        oZip = New ZipFile(Encoding.GetEncoding("cp866"))
        oZip.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
        oZip.CaseSensitiveRetrieval = False
    End Sub

    ''' <summary>
    ''' Places cFileName in the archive under its path relative to cMainDir, upper-cased. Example:
    ''' cMainDir "C:\Data" and file "C:\Data\Sub\a.txt" give "SUB\A.TXT"; with bInclBaseDir the last
    ''' folder of cMainDir is kept, giving "DATA\SUB\A.TXT".
    ''' </summary>
    Public Sub AddFile(ByVal cMainDir As String, ByVal cFileName As String, Optional ByVal bInclBaseDir As Boolean = False)
        Dim cRelativeFile As String
        Dim cDir As String
        Dim s As String = Path.DirectorySeparatorChar
        ' The directory is upper-cased here and cMainDir is upper-cased when it is removed below,
        ' so the prefix still matches whatever case the caller used.
        cDir = Path.GetDirectoryName(cFileName).ToUpper()
        ' Both paths end in a separator, so removing the base leaves a relative folder that ends
        ' in a separator, or an empty string for files directly in the base.
        cDir += IIf(cDir.EndsWith(s), "", s).ToString()
        cMainDir += IIf(cMainDir.EndsWith(s), "", s).ToString()
        If bInclBaseDir Then
            ' For "C:\Data\" the split gives "C:" and "Data"; removing "Data\" turns cMainDir into
            ' "C:\", so the base folder name stays in the relative path.
            Dim aDir() = Path.GetDirectoryName(cMainDir).Split(Path.DirectorySeparatorChar)
            cMainDir = cMainDir.Replace(aDir.Last() + s, "")
        End If
        cRelativeFile = cDir.Replace(cMainDir.ToUpper, "")
        ' A blank password is never copied to the archive.
        If Not String.IsNullOrEmpty(Password) Then
            oZip.Password = Password
        End If
        ' The second argument sets the folder inside the archive; the entry name is then replaced
        ' with that folder plus the upper-cased file name.
        oZip.AddFile(cFileName, cRelativeFile).FileName = cRelativeFile + Path.GetFileName(cFileName).ToUpper()
    End Sub

    ''' <summary>
    ''' Adds every file under cZipDir, recursively, with cZipDir's own name as the top folder:
    ''' C:\Data\x.txt becomes DATA\X.TXT.
    ''' </summary>
    Public Sub AddDir(ByVal cZipDir As String)
        For Each cFile In Directory.GetFiles(cZipDir, "*", SearchOption.AllDirectories)
            AddFile(cZipDir, cFile, True)
        Next
    End Sub

    ''' <summary>
    ''' With no window handle the archive is written at once and disposed. With one, a
    ''' dlgProgressZip inside that window saves it on a background worker. Either way this object
    ''' drops its archive, so Open or Read must run before any further archive call.
    ''' </summary>
    Public Sub Save(ByVal cFileName As String, Optional ByVal nHwnd As Integer = 0)
        If Not nHwnd = 0 Then
            Dim dlg As New dlgProgressZip(oZip, cFileName)
            ' Embeds the dialog's window in the caller's window, both given as 32-bit handles.
            SetParent(dlg.Handle.ToInt32, nHwnd)
            dlg.Show()
            dlg.BackgroundWorker.RunWorkerAsync()
        Else
            oZip.Save(cFileName)
        End If
        ' Only the synchronous path disposes here; in the dialog path the background save is still
        ' using the archive.
        If nHwnd = 0 Then oZip.Dispose()
        oZip = Nothing
        Me.Finalize()
    End Sub

    ''' <summary>
    ''' Reads the system temp folder on every call.
    ''' </summary>
    Public ReadOnly Property TempDirWin() As String
        Get
            Return Path.GetTempPath()
        End Get
    End Property


    ''' <summary>
    ''' Win32 SetParent declared with Integer handles, matching the Integer window handles callers
    ''' pass in.
    ''' </summary>
    <DllImport("user32")> _
    Public Shared Function SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Upload entry point that forwards to the asynchronous PutFileToFtpA, so it returns once that
    ''' method reaches its first incomplete await.
    ''' </summary>
    Public Sub PutFileToFtp(ByVal cFtpAdr As String, ByVal cFtpLogin As String, ByVal cFtpPasw As String, ByVal cFileName As String, ByVal cFile As String, ByVal nHwnd As Integer)
        Dim cOsName = System.Environment.OSVersion
        PutFileToFtpA(cFtpAdr, cFtpLogin, cFtpPasw, cFileName, cFile, nHwnd)
    End Sub

    Public Sub PutFileToFtpS(ByVal cFtpAdr As String, ByVal cFtpLogin As String, ByVal cFtpPasw As String, ByVal cFileName As String, ByVal cFile As String, ByVal nHwnd As Integer)
        Dim dlg As New dlgProgressBar
        If Not nHwnd = 0 Then
            SetParent(dlg.Handle.ToInt32, nHwnd)
        End If
        dlg.Show()
        Try
            'loading the file
            Dim ftp As FtpWebRequest = WebRequest.Create(String.Format("ftp://{0}{1}", cFtpAdr, cFileName))
            ftp.Credentials = New System.Net.NetworkCredential(cFtpLogin, cFtpPasw)
            ftp.Method = WebRequestMethods.Ftp.UploadFile

            Using stream = File.OpenRead(cFile)
                Using reqstream = ftp.GetRequestStream()
                    ' The progress maximum is the local file size, and the bar value follows
                    ' stream.Position after each block.
                    dlg.ProgressBar.Maximum = stream.Length
                    dlg.Show()
                    Dim read = 0
                    Do
                        ' VB array bounds are inclusive, so bytes(10240) holds 10241 bytes.
                        Dim bytes(10240) As Byte
                        read = stream.Read(bytes, 0, bytes.Length)
                        If read > 0 Then
                            reqstream.Write(bytes, 0, read)
                            dlg.ProgressBar.Value = stream.Position
                        End If
                    Loop While read > 0
                    stream.Close()
                    reqstream.Close()
                End Using
            End Using
        Catch ex As Exception
            ' Failures only appear in a message box; the caller gets no error back.
            MessageBox.Show(ex.Message)
        End Try
        ' Runs after both success and failure, closing the progress dialog.
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Download entry point that forwards to the asynchronous GetFileFromFtpA, returning at its
    ''' first incomplete await.
    ''' </summary>
    Public Sub GetFileFromFtp(ByVal cFtpAdr As String, ByVal cFtpLogin As String, ByVal cFtpPasw As String, ByVal cFileName As String, ByVal cFile As String, ByVal nHwnd As Integer)
        Dim cOsName = System.Environment.OSVersion
        GetFileFromFtpA(cFtpAdr, cFtpLogin, cFtpPasw, cFileName, cFile, nHwnd)
    End Sub

    ''' <summary>
    ''' Synchronous download in two requests: GetFileSize sets the expected length, then
    ''' DownloadFile streams the data into cFile, creating its folder first if needed.
    ''' </summary>
    Public Sub GetFileFromFtpS(ByVal cFtpAdr As String, ByVal cFtpLogin As String, ByVal cFtpPasw As String, ByVal cFileName As String, ByVal cFile As String, ByVal nHwnd As Integer)
        Dim dlg As New dlgProgressBar
        If Not nHwnd = 0 Then
            SetParent(dlg.Handle.ToInt32, nHwnd)
        End If
        dlg.Show()
        Try
            'getting file size
            Dim ftpR As FtpWebRequest = WebRequest.Create(String.Format("ftp://{0}{1}", cFtpAdr, cFileName))
            ftpR.Credentials = New System.Net.NetworkCredential(cFtpLogin, cFtpPasw)
            ftpR.Method = WebRequestMethods.Ftp.GetFileSize
            ' The reported size is both the progress maximum and the reference for the
            ' completeness check after the copy.
            dlg.ProgressBar.Maximum = ftpR.GetResponse().ContentLength

            'loading the file
            Dim ftp As FtpWebRequest = WebRequest.Create(String.Format("ftp://{0}{1}", cFtpAdr, cFileName))
            ftp.Credentials = New System.Net.NetworkCredential(cFtpLogin, cFtpPasw)
            ftp.Method = WebRequestMethods.Ftp.DownloadFile

            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(cFile)) Then _
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(cFile))

            Using webResponseStream = ftp.GetResponse().GetResponseStream()
                Using stream = File.Create(cFile)
                    Dim total = 0
                    Dim read = 0
                    Do
                        Dim bytes(10240) As Byte
                        read = webResponseStream.Read(bytes, 0, bytes.Length)
                        If read > 0 Then
                            stream.Write(bytes, 0, read)
                            total += read
                            dlg.ProgressBar.Value = total
                        End If
                    Loop While read > 0
                    stream.Close()
                    webResponseStream.Close()
                    ' The message reads "File downloaded with errors. Try again!"; for example, if
                    ' 5000 bytes were reported but 4096 arrived, the partial file is deleted.
                    If dlg.ProgressBar.Maximum <> total Then
                        MessageBox.Show("Файл завантажено з помилками. Повторіть спробу!")
                        If System.IO.File.Exists(cFile) Then System.IO.File.Delete(cFile)
                    End If
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as GetFileFromFtpS, except that each network read is awaited, letting the UI
    ''' thread handle messages between blocks; the size query, the connection and the file writes
    ''' still block. As an Async Sub it cannot be awaited, and all its errors end in a message box.
    ''' </summary>
    Public Async Sub GetFileFromFtpA(ByVal cFtpAdr As String, ByVal cFtpLogin As String, ByVal cFtpPasw As String, ByVal cFileName As String, ByVal cFile As String, ByVal nHwnd As Integer)
        Dim dlg As New dlgProgressBar
        If Not nHwnd = 0 Then
            SetParent(dlg.Handle.ToInt32, nHwnd)
        End If
        dlg.Show()
        Try
            'getting file size
            Dim ftpR As FtpWebRequest = WebRequest.Create(String.Format("ftp://{0}{1}", cFtpAdr, cFileName))
            ftpR.Credentials = New System.Net.NetworkCredential(cFtpLogin, cFtpPasw)
            ftpR.Method = WebRequestMethods.Ftp.GetFileSize
            dlg.ProgressBar.Maximum = ftpR.GetResponse().ContentLength

            'loading the file
            Dim ftp As FtpWebRequest = WebRequest.Create(String.Format("ftp://{0}{1}", cFtpAdr, cFileName))
            ftp.Credentials = New System.Net.NetworkCredential(cFtpLogin, cFtpPasw)
            ftp.Method = WebRequestMethods.Ftp.DownloadFile

            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(cFile)) Then _
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(cFile))

            Using webResponseStream = ftp.GetResponse().GetResponseStream()
                Using stream = File.Create(cFile)
                    Dim total = 0
                    Dim read = 0
                    Do
                        Dim bytes(10240) As Byte
                        ' Only this read yields to the caller; the write to disk that follows is
                        ' synchronous.
                        read = Await webResponseStream.ReadAsync(bytes, 0, bytes.Length)
                        If read > 0 Then
                            stream.Write(bytes, 0, read)
                            total += read
                            dlg.ProgressBar.Value = total
                        End If
                    Loop While read > 0
                    stream.Close()
                    webResponseStream.Close()
                    ' Same completeness check as the synchronous download: if the byte count
                    ' differs from the reported size, the partial file is removed.
                    If dlg.ProgressBar.Maximum <> total Then
                        MessageBox.Show("Файл завантажено з помилками. Повторіть спробу!")
                        If System.IO.File.Exists(cFile) Then System.IO.File.Delete(cFile)
                    End If
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Asynchronous upload: the local read stays synchronous, and only the network write is awaited
    ''' between progress updates.
    ''' </summary>
    Public Async Sub PutFileToFtpA(ByVal cFtpAdr As String, ByVal cFtpLogin As String, ByVal cFtpPasw As String, ByVal cFileName As String, ByVal cFile As String, ByVal nHwnd As Integer)
        Dim dlg As New dlgProgressBar
        If Not nHwnd = 0 Then
            SetParent(dlg.Handle.ToInt32, nHwnd)
        End If
        dlg.Show()
        Try
            'loading the file
            Dim ftp As FtpWebRequest = WebRequest.Create(String.Format("ftp://{0}{1}", cFtpAdr, cFileName))
            ftp.Credentials = New System.Net.NetworkCredential(cFtpLogin, cFtpPasw)
            ftp.Method = WebRequestMethods.Ftp.UploadFile

            Using stream = File.OpenRead(cFile)
                Using reqstream = ftp.GetRequestStream()
                    dlg.ProgressBar.Maximum = stream.Length
                    dlg.Show()
                    Dim read = 0
                    Do
                        Dim bytes(10240) As Byte
                        read = stream.Read(bytes, 0, bytes.Length)
                        If read > 0 Then
                            ' The progress bar moves only after each awaited write completes.
                            Await reqstream.WriteAsync(bytes, 0, read)
                            dlg.ProgressBar.Value = stream.Position
                        End If
                    Loop While read > 0
                    stream.Close()
                    reqstream.Close()
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        dlg.Dispose()
    End Sub


End Class
