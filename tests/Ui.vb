Imports System.Reflection
Imports System.Threading

' Drives the program's forms on an STA thread of their own and answers its modal dialogs there:
' each message box with Yes (or OK), its text recorded in Messages; any other dialog with the first
' queued handler for its type.
Public Class Ui
    Public Shared Messages As New List(Of String)
    Private Shared ReadOnly handlers As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private Shared ReadOnly answered As New HashSet(Of Form)

    ' Answers the next dialog of type T with handle.
    Public Shared Sub OnDialog(Of T As Form)(ByVal handle As Action(Of T))
        handlers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) handle(DirectCast(f, T))))
    End Sub

    ' Answers the next dialog of type T by typing text into its TextBox1 and pressing its OK_Button.
    Public Shared Sub Enter(Of T As Form)(ByVal text As String)
        OnDialog(Of T)(Sub(d)
                           d.Controls.Find("TextBox1", True).Single().Text = text
                           DirectCast(d.Controls.Find("OK_Button", True).Single(), Button).PerformClick()
                       End Sub)
    End Sub

    ' Answers the next folder browser with folder, as a user choosing it would.
    Public Shared Sub ChooseFolder(ByVal folder As String)
        Dim formType As Type = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic)
        handlers.Add(New KeyValuePair(Of Type, Action(Of Form))(formType,
            Sub(f)
                Dim dialog As FolderBrowserDialog = formType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                dialog.SelectedPath = folder
                f.DialogResult = DialogResult.OK
            End Sub))
    End Sub

    ' Mono's Windows Forms keeps to the thread that first used it, so every test's forms run on
    ' this one STA thread, one body at a time.
    Private Shared ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private Shared ReadOnly uiThread As Thread = StartUiThread()

    Private Shared Function StartUiThread() As Thread
        Dim t As New Thread(Sub()
                                For Each body As Action In work.GetConsumingEnumerable()
                                    body()
                                Next
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Return t
    End Function

    ' Runs body with a fresh main window, the program's own default Form1, on the forms' thread.
    Public Shared Sub Run(ByVal body As Action(Of FILE_BACKUP.Form1))
        Messages.Clear()
        handlers.Clear()
        answered.Clear()
        Dim failure As Exception = Nothing
        Dim finished As New ManualResetEventSlim()
        Dim onError As ThreadExceptionEventHandler = Sub(s, e) failure = If(failure, e.Exception)
        work.Add(Sub()
                     Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                     AddHandler timer.Tick, AddressOf Poll
                     ' An exception in a form's event handler reaches here instead of the caller.
                     AddHandler Application.ThreadException, onError
                     timer.Start()
                     Try
                         body(FILE_BACKUP.My.MyProject.Forms.Form1)
                     Catch ex As Exception
                         failure = If(failure, ex)
                     Finally
                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                             f.Close()
                         Next
                         timer.Stop()
                         timer.Dispose()
                         RemoveHandler Application.ThreadException, onError
                         finished.Set()
                     End Try
                 End Sub)
        If Not finished.Wait(60000) Then Throw New TimeoutException("the forms did not finish; messages: " & String.Join(" / ", Messages))
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ' Starts the main window as the program does: Form1_Load runs on its first Show.
    Public Shared Function Start() As FILE_BACKUP.Form1
        Dim main As FILE_BACKUP.Form1 = FILE_BACKUP.My.MyProject.Forms.Form1
        main.Show()
        Return main
    End Function

    Private Shared Sub Poll(ByVal sender As Object, ByVal e As EventArgs)
        Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso Not answered.Contains(f)).ToList()
        For Each f As Form In open
            If f.GetType().Name = "MessageBoxForm" Then
                answered.Add(f)
                Dim text As String = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                Messages.Add(text)
                f.DialogResult = DialogResult.Yes
                Return
            End If
            Dim index As Integer = handlers.FindIndex(Function(h) h.Key.IsInstanceOfType(f))
            If index >= 0 Then
                Dim handle As Action(Of Form) = handlers(index).Value
                handlers.RemoveAt(index)
                answered.Add(f)
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    handle(f)
                                                    answered.Remove(f)
                                                End Sub))
                Return
            End If
        Next
    End Sub

    ' Waits, pumping messages, until done() holds.
    Public Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        While Not done()
            If DateTime.Now > until Then Throw New TimeoutException("condition not met")
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ' Raises a control's protected event method, such as OnDoubleClick, as a user's action would.
    Public Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub
End Class
