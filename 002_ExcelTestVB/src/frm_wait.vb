''' <summary>
''' Delegates showing, updating, hiding and closing a wait display to waitThreadSubPart, and tracks
''' whether that display is open through IsDisposed. IsDisposed is true until Show runs, and Hide or
''' Close sets it back to true. StartWaiting only stores a message, which CustomView later copies
''' into Label1.
''' </summary>
Public Class frm_wait
    Public IsDisposed As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Show and Disply Waiting Form"

#Region "Form Decleration"

    Sub Hide() 'Hide the Forms
        waitThreadSubPart.Close(-1) : IsDisposed = True
    End Sub
    Sub Show(Optional strmsg As String = "") 'Show Wait Forms
        IsDisposed = False
        waitThreadSubPart.Show(strmsg, Nothing, Nothing)
    End Sub

    Sub UpdateValues(Optional strmsg As String = "") 'update message which will be shwon on Forms
        waitThreadSubPart.UpdateValues(strmsg)
    End Sub

    Sub Invalidate()
    End Sub
    Sub Close() 'Close Forms
        waitThreadSubPart.Close(-1) : IsDisposed = True
    End Sub
    Sub Refresh()
    End Sub
#End Region

#End Region

    Dim msg As String

    Sub StartWaiting(strMessage As String)
        msg = strMessage
    End Sub
    Sub Update()
    End Sub
    Sub CustomView()
        Label1.Text = msg
    End Sub

End Class
