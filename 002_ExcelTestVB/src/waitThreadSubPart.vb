' Shows "please wait" windows (frmProcess) on their own threads and tracks each one by an
' increasing integer id. Show first closes every listed window, then creates a new window, records
' it in the shared lists and starts a thread to display it. Close, removeWait and cancelUser take
' entries out by id. Activating a caller-supplied form brings the wait windows forward, and
' disposing a wait window brings the application's main window to the front.
Imports System.Threading
Imports System.Windows.Forms

Public Class waitThreadSubPart
    Private Declare Function SetForegroundWindow Lib "User32.dll" ( _
    ByVal hWnd As IntPtr) As IntPtr
    Private Declare Function ShowWindow Lib "User32.dll" ( _
    ByVal hWnd As IntPtr, _
    ByVal nCmdShow As Integer) As IntPtr
    Private Shared messages As New List(Of String)
    ''' <summary>
    ''' Holds the display threads that have been started; Show drops the finished ones before adding
    ''' each new one, so the list stays short.
    ''' </summary>
    Private Shared t As New List(Of Thread)
    Private Shared f As New List(Of frmProcess)
    Private Shared fobject As New List(Of formObject)
    ''' <summary>
    ''' Last id handed out; it is incremented before use, so the first Show returns 1 and Close's
    ''' default of -1 never matches an entry.
    ''' </summary>
    Private Shared fid As Integer = 0
    ''' <summary>
    ''' Links an id to its wait window and to the optional owner form, so that Close can remove the
    ''' owner's Activated handler.
    ''' </summary>
    Class formObject
        Public id As Integer = 0
        Public frmwait As frmProcess = Nothing
        Public thread As Thread = Nothing
        Public meForm As Form = Nothing
    End Class
    ''' <summary>
    ''' Calls Close() with no id first, so when this returns only the new entry is listed; the
    ''' returned id is the key for Close(id).
    ''' </summary>
    Public Shared Function Show(Optional message As String = Nothing, Optional form As Form = Nothing, Optional callback As Form = Nothing) As Integer
        Close()
        Try

            If message Is Nothing Then message = "Please Wait.."
            fid += 1
            Dim frmobj = New formObject
            Dim frm As New frmProcess
            frmobj.frmwait = frm
            frm.TopMost = False
            frmobj.meForm = form
            ' A callback form only decides the window's mode here; it is not stored.
            If callback Is Nothing Then frm.SetSimpleWait()
            If form IsNot Nothing Then
                AddHandler frmobj.meForm.Activated, AddressOf formActivated
            End If
            frmobj.id = fid
            frm.id = fid
            fobject.Add(frmobj)
            ' Runs after a wait window is disposed.
            AddHandler frm.Disposed, AddressOf formDisposed
            ' The new thread is handed the message together with this entry's wait window.
            Dim t = New Thread(New ParameterizedThreadStart(AddressOf showForm))
            waitThreadSubPart.t.RemoveAll(Function(x) Not x.IsAlive)
            waitThreadSubPart.t.Add(t)
            t.Start(New Object() {message, frm})
        Catch ex As Exception

        End Try
        Return fid
    End Function
    ''' <summary>
    ''' Sends the text to every listed window, each inside its own Try, so one failing window does
    ''' not stop the rest.
    ''' </summary>
    Public Shared Sub UpdateValues(ByVal Mensaje As String)
        Try

            Dim frmobj As formObject = Nothing
            If fobject.Count > 0 Then
                For Each frmobj In fobject
                    If frmobj IsNot Nothing Then
                        If frmobj.frmwait IsNot Nothing Then
                            Try
                                frmobj.frmwait.UpdateValues(Mensaje)
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Shared Sub formActivated(Sender As Object, e As EventArgs)
        FrontWindow()
    End Sub
    ''' <summary>
    ''' If any entry has no wait window, the exception ends the loop early and is swallowed.
    ''' </summary>
    Public Shared Sub FrontWindow()
        Try
            For i = 0 To fobject.Count - 1
                fobject(i).frmwait.BringToFront()
                fobject(i).frmwait.Activate()
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Shared Sub formDisposed(Sender As Object, e As EventArgs)
        Try
            Dim pro() As Process = Process.GetProcessesByName(My.Application.Info.AssemblyName)
            ' This acts only when exactly one process with this assembly name is running and it has
            ' a main window.
            If pro.Length = 1 AndAlso pro(0).MainWindowHandle <> IntPtr.Zero Then

                SetForegroundWindow(pro(0).MainWindowHandle)

                ' In Win32, command 8 (SW_SHOWNA) shows the window in its current state without
                ' activating it.
                ShowWindow(pro(0).MainWindowHandle, 8)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Like removeWait, this only unlists the entry; it neither closes the window nor removes the
    ''' Activated handler.
    ''' </summary>
    Public Shared Sub cancelUser(id As Integer)

        Dim frmob As formObject = getForm(id)
        If frmob IsNot Nothing Then
            fobject.Remove(frmob)
        End If
    End Sub
    Public Shared Sub removeWait(id As Integer)
        Dim frmob As formObject = getForm(id)
        If frmob IsNot Nothing Then
            fobject.Remove(frmob)
        End If
    End Sub
    ''' <summary>
    ''' Scans the whole list and keeps the last match, or returns Nothing; ids do not repeat because
    ''' fid only increases.
    ''' </summary>
    Private Shared Function getForm(id As Integer) As formObject
        Dim frm As formObject = Nothing
        For i = 0 To fobject.Count - 1
            If fobject(i).id = id Then frm = fobject(i)
        Next
        Return frm
    End Function
    Public Shared Sub Close(Optional id As Integer = -1)
        Try

            Dim meFormObject As formObject = Nothing
            If fobject.Count > 0 Then
                If id = -1 Then
                    ' Loops over a copy because entries are removed inside the loop, which would
                    ' break an enumerator over the live list.
                    For Each meFormObject In fobject.ToArray()
                        If meFormObject IsNot Nothing Then
                            If meFormObject.meForm IsNot Nothing Then RemoveHandler meFormObject.meForm.Activated, AddressOf formActivated
                            If meFormObject.frmwait IsNot Nothing Then
                                Try
                                    ' Turns the window's timer off before asking it to close.
                                    meFormObject.frmwait.TIMERON = False
                                    meFormObject.frmwait.closeForm()
                                    fobject.Remove(meFormObject)
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    Next
                Else
                    Dim frmob As formObject = getForm(id)
                    If frmob IsNot Nothing Then
                        If frmob.meForm IsNot Nothing Then
                            RemoveHandler frmob.meForm.Activated, AddressOf formActivated
                            ' Closing a single id also restores the owner form as maximized and
                            ' visible, which Close with no id does not do.
                            frmob.meForm.WindowState = FormWindowState.Maximized
                            frmob.meForm.Visible = True
                        End If
                        frmob.frmwait.TIMERON = False
                        frmob.frmwait.closeForm()
                        fobject.Remove(frmob)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Function HasMethod(objectToCheck As Object, methodName As String) As Boolean
        Return objectToCheck.GetType().GetMethod(methodName) IsNot Nothing
    End Function
    ''' <summary>
    ''' Runs on the thread started by Show and unpacks the array built there: the message first,
    ''' then the window.
    ''' </summary>
    Private Shared Sub showForm(ByVal msg As Object)

        Dim args As Object() = DirectCast(msg, Object())
        Dim mensaje As String = args(0)
        Dim frmwait As frmProcess = DirectCast(args(1), frmProcess)
        Try
            ' A Nothing message or window leaves nothing shown on this thread.
            If mensaje IsNot Nothing Then
                If frmwait IsNot Nothing Then
                    frmwait.ShowDialog(mensaje)
                    frmwait.Refresh()
                    frmwait.Invalidate()
                    frmwait.Update()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
