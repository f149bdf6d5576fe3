''' <summary>
''' Dialog that stores the chosen e-verification mode in the public field Everifyoption: "aadhar",
''' "dsc" or "later" when button1 is pressed, or "close" when the form is shut any other way.
''' </summary>
Public Class frm_EVerifyOption
    ''' <summary>
    ''' Starts empty so FormClosing can tell a dismissal apart from a button choice.
    ''' </summary>
    Public Everifyoption As String = ""


    Private Sub button1_Click(sender As Object, e As EventArgs) Handles button1.Click
        If radio_VerifyAadMobile.Checked = True Then
            Everifyoption = "aadhar"
        ElseIf radio_VerifyRegDSC.Checked = True Then
            Everifyoption = "dsc"
        Else
            Everifyoption = "later"
        End If
        Me.Close()
    End Sub


    Private Sub frm_EVerifyOption_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' button1 sets a value before calling Close, so only other ways of closing reach "close".
        If String.IsNullOrEmpty(Everifyoption.Trim) = True Then
            Everifyoption = "close"
        End If
    End Sub

    ''' <summary>
    ''' With only the DSC option shown and checked, button1 yields "dsc" unless other code changes
    ''' the radios.
    ''' </summary>
    Private Sub frm_EVerifyOption_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        radio_VerifyLater.Visible = False
        radio_VerifyAadMobile.Visible = False
        radio_VerifyRegDSC.Visible = True
        radio_VerifyLater.Enabled = False
        radio_VerifyAadMobile.Enabled = False
        radio_VerifyLater.Checked = False
        radio_VerifyAadMobile.Checked = False
        radio_VerifyRegDSC.Checked = True
    End Sub
End Class
