' Saves a zip archive on a background worker while a progress bar follows the entries written,
' then closes the dialog. The constructor only stores the archive and the target path. DoWork
' subscribes to the archive's save events, saves the archive and disposes it. Each written entry
' is reported as a whole percentage, and ProgressChanged moves the bar on the UI thread.
' RunWorkerCompleted shows any error message and then closes the dialog.
Imports Ionic.Zip

''' <summary>
''' Saves oZip to cFileName on BackgroundWorker, shows the save progress and closes itself when
''' done. The archive is disposed after the save.
''' </summary>
Public Class dlgProgressZip
    Private oZip As ZipFile
    Private cFileName As String

    Public Sub New(ByVal oZip As ZipFile, ByVal cFileName As String)
        InitializeComponent()
        Me.oZip = oZip
        Me.cFileName = cFileName
    End Sub

    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        AddHandler oZip.SaveProgress, AddressOf oZip_SaveProgress
        oZip.Save(cFileName)
        oZip.Dispose()
    End Sub

    Private Sub oZip_SaveProgress(ByVal sender As Object, ByVal e As SaveProgressEventArgs)
        If e.EventType = ZipProgressEventType.Saving_AfterWriteEntry Then
            ' Integer division gives whole percentages: 3 of 8 entries saved reports 300 \ 8 = 37.
            BackgroundWorker.ReportProgress(e.EntriesSaved * 100 \ e.EntriesTotal)
        End If
    End Sub

    Private Sub BackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        ProgressBar.Value = e.ProgressPercentage
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then MessageBox.Show(e.Error.Message)
        Me.Close()
    End Sub
End Class
