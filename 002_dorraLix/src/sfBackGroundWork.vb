' A COM-visible class runs two background workers that each wait until cmdWork holds a non-empty
' string, then raise DoWork on their own EventObjBG instance so COM clients can handle the work.
' RunWorker starts both workers and Run starts one. cmdWork is shared state that releases both
' workers, and each worker shows a message box when it completes.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDispatch)>
<ProgId("sfSpk.sfBackGroundWork")>
Public Class sfBackGroundWork
    Public cmdWork As String
    Public EventObjBG As New EventObjBG
    Public EventObjBG2 As New EventObjBG

    Public WithEvents oBW As New BackgroundWorker()
    Public WithEvents oBW2 As New BackgroundWorker()

    Sub RunWorker()
        Dim vec() = New Object() {oBW, oBW2}

        ' The lambda parameter shadows the oBW field, so each array element is started in turn
        ' through a late-bound call on Object.
        Array.ForEach(Of Object)(vec, Sub(oBW)

                                                                    oBW.RunWorkerAsync()

                                                                End Sub)


    End Sub

    ''' <summary>
    ''' Any value other than 1, including 0 or negatives, starts oBW2.
    ''' </summary>
    Sub Run(ByVal i As Integer)
        If i = 1 Then oBW.RunWorkerAsync() Else oBW2.RunWorkerAsync()

    End Sub

    Private Function SimulateIntensiveWork() As Integer

        'Simulating Some Intensive CPU task.
        Dim triple As Integer = 5000

        Threading.Thread.Sleep(triple)

        Return triple
    End Function

    Private Function DoWork() As Integer
        EventObjBG.OnDoWork()
        Return (1)

    End Function
    Private Function DoWork2() As Integer
        EventObjBG2.OnDoWork()
        Return (1)

    End Function


    Private Sub oBW_DoWork2(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles oBW2.DoWork
        ' Loops without sleeping until a caller assigns cmdWork; an empty string or Nothing keeps
        ' the worker here.
        Do While String.IsNullOrEmpty(cmdWork)

        Loop
        DoWork2()
    End Sub

    Private Sub oBW_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles oBW.DoWork
        Do While String.IsNullOrEmpty(cmdWork)

        Loop
        DoWork()
    End Sub

    Private Sub oBW_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles oBW.RunWorkerCompleted
        MessageBox.Show("End1")
    End Sub
    Private Sub oBW_RunWorkerCompleted2(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles oBW2.RunWorkerCompleted
        MessageBox.Show("End2")
    End Sub



    ''' <summary>
    ''' Offloads the five-second sleep to a task, then blocks on console input after it finishes.
    ''' </summary>
    Private Async Sub RunIntensiveWorkAsync()

        System.Console.WriteLine("Starting...")

        'Simulating Some Intensive CPU task.
        Dim result As Integer = Await System.Threading.Tasks.Task(Of Integer).Factory.StartNew(Function() SimulateIntensiveWork())

        System.Console.WriteLine("Finished")
        System.Console.ReadLine()

    End Sub
End Class
<System.Runtime.InteropServices.ComSourceInterfaces(GetType(IsfBackGroundWork))>
Public Class EventObjBG
    Public Delegate Sub delDoWork()
    Public Event DoWork As delDoWork

    ''' <summary>
    ''' Raises DoWork on the calling worker thread, so subscribers run there; DoWork and DoWork2
    ''' ignore the returned "OK".
    ''' </summary>
    Friend Function OnDoWork()

        RaiseEvent DoWork()
        Return "OK"
    End Function
End Class
