Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs tests on one Windows Forms thread and answers every message box that opens there (Yes to
''' a question), recording its text, so that the product's modal dialogs don't block the tests. Mono posts
''' every asynchronous completion to the thread that first made a WindowsFormsSynchronizationContext,
''' so all the tests share that thread.
''' </summary>
Friend Module Dialogs
    Public ReadOnly Shown As New List(Of String)
    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private formsThread As Thread

    Public Sub OnFormsThread(body As Action)
        If formsThread Is Nothing Then
            formsThread = New Thread(
                Sub()
                    SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                    For Each item In work.GetConsumingEnumerable()
                        item()
                    Next
                End Sub) With {.IsBackground = True}
            formsThread.SetApartmentState(ApartmentState.STA)
            formsThread.Start()
        End If
        Dim failure As Exception = Nothing
        Using finished As New ManualResetEventSlim()
            Shown.Clear()
            work.Add(
                Sub()
                    Using answering As New Windows.Forms.Timer With {.Interval = 50}
                        AddHandler answering.Tick, AddressOf AnswerOpenBoxes
                        answering.Start()
                        Try
                            body()
                        Catch ex As Exception
                            failure = ex
                        End Try
                    End Using
                    finished.Set()
                End Sub)
            finished.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Lets the thread's messages run until done is true or the seconds pass.</summary>
    Public Sub PumpUntil(done As Func(Of Boolean), seconds As Integer)
        Dim deadline = Date.Now.AddSeconds(seconds)
        Do Until done() OrElse Date.Now > deadline
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Private Sub AnswerOpenBoxes(sender As Object, e As EventArgs)
        For Each box In Application.OpenForms.Cast(Of Form)().ToArray()
            If box.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim textField = box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            Shown.Add(CStr(textField.GetValue(box)))
            Dim buttons = CType(box.GetType().GetField("msgbox_buttons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box), MessageBoxButtons)
            box.DialogResult = If(buttons = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
        Next
    End Sub
End Module
