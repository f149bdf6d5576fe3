''' <summary>
''' The wait window that waitThreadSubPart shows from a thread of its own. Other threads only set
''' fields here; the timer shows the message and closes it. Mono's windowing is not safe with
''' windows on two threads, so the window lives on the thread that made it (the caller's): the
''' waiting thread hands it over there and waits, in the background, until it is gone.
''' </summary>
Public Class frmProcess
    Public id As Integer = 0
    Public TIMERON As Boolean = True
    Private message As String = ""
    Private closeRequested As Boolean = False
    Private ReadOnly home As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
    Private ReadOnly gone As New Threading.ManualResetEvent(False)

    Public Sub SetSimpleWait()
        ProgressBar1.Style = ProgressBarStyle.Marquee
    End Sub

    Public Overloads Sub ShowDialog(ByVal message As String)
        Me.message = message
        Threading.Thread.CurrentThread.IsBackground = True
        home.Post(AddressOf Open, Nothing)
        gone.WaitOne()
    End Sub

    Private Sub Open(state As Object)
        lblMessage.Text = message
        If closeRequested Then
            Finish()
        Else
            Show()
        End If
    End Sub

    Private Sub Finish()
        Dispose()
        gone.Set()
    End Sub

    Public Sub UpdateValues(ByVal message As String)
        Me.message = message
    End Sub

    Public Sub closeForm()
        closeRequested = True
    End Sub

    ' Started once the window exists, so that it ticks on the window's thread.
    Private Sub frmProcess_Load(sender As Object, e As EventArgs) Handles Me.Load
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If closeRequested Then
            Timer1.Enabled = False
            Finish()
        ElseIf lblMessage.Text <> message Then
            lblMessage.Text = message
        End If
    End Sub
End Class
