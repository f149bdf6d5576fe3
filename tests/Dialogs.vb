Imports System.Reflection

' Answers the windows a job opens while its modal loop runs, as a user would: a form named in
' Answer gets its answer once it shows on top; a message box is recorded and closed with OK. Answers are
' posted to the form, so a dialog they open runs in the job's own loop.
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly answered As New HashSet(Of Form)
    Private WithEvents ticker As New Timer With {.Interval = 200}

    Public Sub New()
        ticker.Start()
    End Sub

    Public Sub Answer(formName As String, act As Action(Of Form))
        answers(formName) = act
    End Sub

    ' Only the window on top (the last one shown) is answered: the one a modal loop waits on.
    Private Sub ticker_Tick(sender As Object, e As EventArgs) Handles ticker.Tick
        Dim form As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If form Is Nothing OrElse Not answered.Add(form) Then Exit Sub
        If form.GetType().Name = "MessageBoxForm" Then
            Messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
            form.DialogResult = DialogResult.OK
        ElseIf answers.ContainsKey(form.Name) Then
            Dim act As Action(Of Form) = answers(form.Name)
            form.BeginInvoke(Sub() act(form))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ticker.Dispose()
    End Sub
End Class
