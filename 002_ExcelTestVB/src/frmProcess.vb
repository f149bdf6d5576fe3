''' <summary>
''' The wait window that waitThreadSubPart shows on its own thread. Other threads only set
''' fields here; the timer, running on the window's thread, shows the message and closes it.
''' Mono draws every window through one X connection that is not safe for two threads drawing
''' at once, so a wait window shows only after the one before it has gone, and closeForm
''' returns once its window has gone.
''' </summary>
Public Class frmProcess
    Public id As Integer = 0
    Public TIMERON As Boolean = True
    Private message As String = ""
    Private closeRequested As Boolean = False
    Private Shared ReadOnly oneAtATime As New Object
    Private ReadOnly gone As New Threading.ManualResetEvent(False)

    Public Sub SetSimpleWait()
        ProgressBar1.Style = ProgressBarStyle.Marquee
    End Sub

    Public Overloads Sub ShowDialog(ByVal message As String)
        Me.message = message
        lblMessage.Text = message
        Try
            SyncLock oneAtATime
                ' Started here, so that it ticks on the window's thread.
                Timer1.Start()
                If Not closeRequested Then MyBase.ShowDialog()
            End SyncLock
        Finally
            gone.Set()
        End Try
    End Sub

    Public Sub UpdateValues(ByVal message As String)
        Me.message = message
    End Sub

    Public Sub closeForm()
        closeRequested = True
        gone.WaitOne(5000)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If closeRequested Then
            Timer1.Enabled = False
            Me.Close()
        ElseIf lblMessage.Text <> message Then
            lblMessage.Text = message
        End If
    End Sub
End Class
