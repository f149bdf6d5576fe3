Imports System.Reflection
Imports ExcelTestVB

' Answers the windows a job opens while its modal loop runs, as a user would: a form named in
' Answer gets its answer once it shows on top; a message box is recorded and closed with OK (or
' MessageAnswer). A timer of its own looks for them; each answer is posted to the window's
' thread, so a dialog it opens runs in the job's own loop. The windows answered are disposed at
' the end: Mono would otherwise dispose them on its finalizer thread, which crashes.
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public MessageAnswer As DialogResult = DialogResult.OK
    Private ReadOnly answers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly answered As New HashSet(Of Form)
    Private ReadOnly ticker As Threading.Timer

    Public Sub New()
        ticker = New Threading.Timer(AddressOf Look, Nothing, 200, 200)
    End Sub

    Public Sub Answer(formName As String, act As Action(Of Form))
        answers(formName) = act
    End Sub

    ' Only the window on top (the last one shown, wait windows aside) is answered: the one a modal
    ' loop waits on.
    Private Sub Look(state As Object)
        SyncLock answered
            Dim form As Form
            Try
                form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso TypeOf f IsNot frmProcess)
            Catch ex As InvalidOperationException
                Exit Sub ' the list changed while read; next time
            End Try
            If form Is Nothing OrElse Not form.IsHandleCreated Then Exit Sub
            Dim shownNow As Boolean = answered.Add(form)
            Try
                If form.GetType().Name = "MessageBoxForm" Then
                    ' Closed again while it stays open: an OK given before its loop ran is lost.
                    If shownNow Then Messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
                    form.BeginInvoke(Sub() form.DialogResult = MessageAnswer)
                ElseIf shownNow AndAlso answers.ContainsKey(form.Name) Then
                    Dim act As Action(Of Form) = answers(form.Name)
                    form.BeginInvoke(Sub() act(form))
                End If
            Catch ex As Exception When TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                ' closed meanwhile
            End Try
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ticker.Dispose()
        SyncLock answered
            For Each form As Form In answered
                form.Dispose()
            Next
        End SyncLock
    End Sub
End Class

' Each test of a class so marked runs as a job of the program does: on a thread whose posts go
' to its own window loop (the WinForms context that the main form's loop installs; xunit's own
' would run them on another thread). Before and after it, Mono's finalizer frees the fonts and
' windows that earlier jobs left while nothing else draws: run beside drawing, libgdiplus can
' free a font twice and crash the test host.
<AttributeUsage(AttributeTargets.Class)>
Friend Class SettledAttribute
    Inherits Sdk.BeforeAfterTestAttribute
    Private runnerContext As Threading.SynchronizationContext

    Private Shared Sub Settle()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Public Overrides Sub Before(methodUnderTest As MethodInfo)
        Settle()
        runnerContext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    Public Overrides Sub After(methodUnderTest As MethodInfo)
        Threading.SynchronizationContext.SetSynchronizationContext(runnerContext)
        Settle()
    End Sub
End Class
