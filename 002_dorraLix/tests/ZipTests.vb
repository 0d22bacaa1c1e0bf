' Covers sfZip's password zipping, extraction and saving behind a progress dialog, using DotNetZip
' to inspect archives and to build one by hand. ZipBoxes becomes the test thread's
' SynchronizationContext, so callbacks that async code posts wait in a queue until WaitFor runs
' them. Meanwhile a background thread watches for message boxes. Each ZipTests instance builds a
' data folder holding sub/a.txt and q?.txt under sfZip's temp folder, then deletes it in Dispose.
Imports System.IO
Imports System.Threading
Imports Ionic.Zip

''' <summary>Plays the host's UI thread: installed as this thread's context, it runs what is
''' posted to it while WaitFor pumps; closes the message boxes shown meanwhile (each once), keeping their texts.</summary>
Friend Class ZipBoxes
    Inherits SynchronizationContext
    Implements IDisposable
    Public ReadOnly Texts As New Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly oPosted As New Concurrent.ConcurrentQueue(Of Action)
    Private bStop As Boolean
    ''' <summary>
    ''' The set is shared by all ZipBoxes instances, so a box still open when a later instance
    ''' starts is not recorded twice.
    ''' </summary>
    Private Shared ReadOnly oSeen As New HashSet(Of Form)

    Sub New()
        SetSynchronizationContext(Me)
        Dim oThread As New Thread(Sub()
                                      Do Until bStop
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible AndAlso Seen(f) Then
                                                  ' The text comes from the box's private msgbox_text
                                                  ' field through reflection. BeginInvoke closes the
                                                  ' box on its own thread, because this scan runs on
                                                  ' another one.
                                                  Texts.Enqueue(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                                  f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                              End If
                                          Next
                                          Thread.Sleep(50)
                                      Loop
                                  End Sub)
        oThread.IsBackground = True
        oThread.Start()
    End Sub

    Private Shared Function Seen(ByVal f As Form) As Boolean
        SyncLock oSeen
            Return oSeen.Add(f)
        End SyncLock
    End Function

    Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
        ' Posted work is only queued here; it runs on whichever thread calls WaitFor.
        oPosted.Enqueue(Sub() d(state))
    End Sub

    ''' <summary>Pumps until bDone gives True (at most 30 s).</summary>
    Public Function WaitFor(ByVal bDone As Func(Of Boolean)) As Boolean
        Dim dEnd = DateTime.Now.AddSeconds(30)
        Dim a As Action = Nothing
        ' Each round drains every queued callback before DoEvents, so a callback queued by another
        ' callback runs in the same round. False means the time limit passed first.
        Do Until bDone()
            If DateTime.Now > dEnd Then Return False
            Do While oPosted.TryDequeue(a)
                a()
            Loop
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        bStop = True
    End Sub
End Class

<Collection("zip")>
Public Class ZipTests
    Implements IDisposable
    Private ReadOnly oZip As New sfZip
    Private ReadOnly cDir As String = Path.Combine(oZip.TempDirWin, "ziptest" & Guid.NewGuid().ToString("N"))
    Private ReadOnly cData As String = Path.Combine(cDir, "data")

    Sub New()
        Directory.CreateDirectory(Path.Combine(cData, "sub"))
        File.WriteAllText(Path.Combine(cData, "sub", "a.txt"), "alpha")
        File.WriteAllText(Path.Combine(cData, "q?.txt"), "quest")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(cDir, True)
    End Sub

    Private Function Names(ByVal cZip As String) As String()
        Using z = ZipFile.Read(cZip)
            ' Every entry must be encrypted, so Names also proves the password was applied.
            Assert.True(z.Entries.All(Function(e) e.UsesEncryption))
            Return z.EntryFileNames.OrderBy(Function(c) c).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub ZipAndUnzipWithPassword()
        Dim cZip = Path.Combine(cDir, "a.zip")
        oZip.Open()
        oZip.Password = "pw"
        oZip.AddFile(cData, Path.Combine(cData, "sub", "a.txt"))
        oZip.AddFile(cData, Path.Combine(cData, "q?.txt"), True)
        oZip.Save(cZip)
        ' Entry names are upper-cased and relative to cData; passing True keeps the DATA folder
        ' name on the entry.
        Assert.Equal({"DATA/Q?.TXT", "SUB/A.TXT"}, Names(cZip))

        Dim oUnzip As New sfZip
        oUnzip.Read(cZip)
        oUnzip.Password = "bad"
        Assert.ThrowsAny(Of ZipException)(Sub() oUnzip.Extract(Path.Combine(cDir, "bad")))
        oUnzip.Password = "pw"
        oUnzip.Extract(Path.Combine(cDir, "out"))
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(cDir, "out", "SUB", "A.TXT")))
        ' The "?" in the entry name is written to disk as "_".
        Assert.Equal("quest", File.ReadAllText(Path.Combine(cDir, "out", "DATA", "Q_.TXT")))
    End Sub

    <Fact>
    Public Sub ExtractSkipsEntryLeavingTarget()
        Dim cZip = Path.Combine(cDir, "evil.zip")
        Using z As New ZipFile
            z.AddEntry("ok.txt", "ok")
            ' This entry's path leads out of the target folder, so Extract must write only ok.txt.
            z.AddEntry("../x.txt", "evil")
            z.Save(cZip)
        End Using
        oZip.Read(cZip)
        oZip.Extract(Path.Combine(cDir, "out"))
        Assert.Equal({Path.Combine(cDir, "out", "ok.txt")}, Directory.GetFiles(Path.Combine(cDir, "out")))
        Assert.False(File.Exists(Path.Combine(cDir, "x.txt")))
    End Sub

    <Fact>
    Public Sub AddDirAndSaveWithWindowHandle()
        Dim cZip = Path.Combine(cDir, "dir.zip")
        Using oHost As New Form, oBoxes As New ZipBoxes
            oHost.Show()
            oZip.Open()
            oZip.Password = "pw"
            oZip.AddDir(cData)
            ' With a window handle, Save returns at once and clears oZip.oZip, then finishes
            ' behind a dlgProgressZip dialog.
            oZip.Save(cZip, oHost.Handle.ToInt32())
            Assert.Null(oZip.oZip)
            Dim dlg = Application.OpenForms.OfType(Of dlgProgressZip).Single()
            Dim nValue = 0
            ' The bar's value is read while the dialog closes, because the form is gone
            ' afterwards.
            AddHandler dlg.FormClosing, Sub() nValue = dlg.Controls.OfType(Of ProgressBar).Single().Value
            Assert.True(oBoxes.WaitFor(Function() Not Application.OpenForms.OfType(Of dlgProgressZip).Any()))
            Assert.Equal(100, nValue)
            Assert.Empty(oBoxes.Texts)
        End Using
        ' AddDir keeps the DATA folder name on every entry.
        Assert.Equal({"DATA/Q?.TXT", "DATA/SUB/A.TXT"}, Names(cZip))
    End Sub
End Class
