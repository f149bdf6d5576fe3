Imports System.IO
Imports System.Xml

Partial Module mdlregistrationcheck
    ' Rows buffered by FillDeductee26Q_Data since its last flush to TmpCSVExcel.csv.
    Public i As Integer
    ' Set by Frm_ChallanDetails before the web app's challan list is read, so that only challans
    ' with an unconsumed-balance update are taken.
    Public UpdateDtUnconsumedval As Boolean

    ''' <summary>
    ''' Reads Settings\proxySetting.xml under path (root/name, root/port, root/username,
    ''' root/password). A missing file or element gives empty values and port 0.
    ''' </summary>
    Public Sub getproxySetting(ByVal path As String, ByRef name As String, ByRef port As Integer, Optional ByRef uname As String = "", Optional ByRef pwd As String = "")
        name = ""
        port = 0
        uname = ""
        pwd = ""
        Try
            If File.Exists(path & "\Settings\proxySetting.xml") Then
                Dim xml As New XmlDocument
                xml.Load(path & "\Settings\proxySetting.xml")
                If xml.SelectSingleNode("root/name") IsNot Nothing Then name = xml.SelectSingleNode("root/name").InnerText
                If xml.SelectSingleNode("root/port") IsNot Nothing Then port = Val(xml.SelectSingleNode("root/port").InnerText)
                If xml.SelectSingleNode("root/username") IsNot Nothing Then uname = xml.SelectSingleNode("root/username").InnerText
                If xml.SelectSingleNode("root/password") IsNot Nothing Then pwd = xml.SelectSingleNode("root/password").InnerText
            End If
        Catch ex As Exception
            CreateLog(ex.Message, "mdlregistrationcheck", "getproxySetting")
        End Try
    End Sub

    ''' <summary>
    ''' Reports a large return (name, quarter, form, row count) to the licence service, whose
    ''' answer says whether this client may process it as a premium client. No answer means no.
    ''' </summary>
    Public Function PostDeducteeDetails(ByVal name As String, ByVal quarter As String, ByVal formName As String, ByVal rowCount As Double) As Boolean
        Dim regserv As New com.lansavia.www.Service1
        Dim auth As New com.lansavia.www.AuthHeader
        Try
            auth.UserName = "YOUR_SERVICE_USERNAME"
            auth.Password = "YOUR_SERVICE_PASSWORD"
            regserv.AuthHeaderValue = auth
            Dim proxyaddress As String = ""
            Dim proxyPort As Integer = 0
            getproxySetting(Application.StartupPath, proxyaddress, proxyPort)
            If proxyaddress.Length > 0 And proxyPort > 0 Then
                regserv.Proxy = New System.Net.WebProxy("http://" & proxyaddress & ":" & proxyPort)
            End If
            Dim info As New com.lansavia.www.TDSData
            info.CDKey = GetCDKey
            info.name = name
            info.tan = Global_TANNo
            info.tdsreturn = formName
            info.quarter = Val(quarter)
            info.rowcount = rowCount
            info.year = Val(AccYear)
            Dim errorMsg As String = ""
            Dim result As Object = regserv.LogTdsDetail(info, errorMsg)
            Return result IsNot Nothing AndAlso Convert.ToBoolean(result)
        Catch ex As Exception
            CreateLog("Exception = " & ex.Message, "mdlregistrationcheck", "PostDeducteeDetails")
            Return False
        End Try
    End Function

    ' The activation-key algorithm belongs to the licence and is not part of this program: no
    ' activated year is ever derived and no key can be checked, so every check fed by these
    ' refuses.
    Public Sub RectifyActivatedYear(ByRef FYear As Integer, ByVal CDKey As String, ByVal RegNo As String)
        FYear = 0
    End Sub

    Private Function NoKeyAlgorithm() As String
        Throw New NotSupportedException("The activation key cannot be checked by this program.")
    End Function

    Public Function getScramblekeyNew6(ByVal key As Object, ByVal first As Object, ByVal second As Object) As String
        Return NoKeyAlgorithm()
    End Function

    Public Function getScramblekeyNew_2018(ByVal key As Object, ByVal first As Object, ByVal second As Object) As String
        Return NoKeyAlgorithm()
    End Function

    Public Function getScramblekeyGST_2018(ByVal key As Object, ByVal first As Object, ByVal second As Object) As String
        Return NoKeyAlgorithm()
    End Function

    Public Function generatingKey6(ByVal value As Object, ByVal key As Object) As String
        Return NoKeyAlgorithm()
    End Function

    Public Function generatingKey6Combo(ByVal value As Object, ByVal key As Object) As String
        Return NoKeyAlgorithm()
    End Function

    Public Function generatingKey6Combo_2018(ByVal value As Object, ByVal key As Object) As String
        Return NoKeyAlgorithm()
    End Function

    Public Function generatingKeyGST2018(ByVal value As Object, ByVal key As Object) As String
        Return NoKeyAlgorithm()
    End Function

    Private Function RegistrySettings2010(ByVal TDSPath As String) As Boolean
        Return False
    End Function

    Private Function RegistrySettingsCombo2011(ByVal TDSPath As String) As Boolean
        Return False
    End Function

    Private Function RegistrySettingsCombo2014(ByVal TDSPath As String) As Boolean
        Return False
    End Function

    Private Function RegistrySettingsCombo2016(ByVal TDSPath As String) As Boolean
        Return False
    End Function

    Private Function RegistrySettingsCombo2022(ByVal TDSPath As String, ByRef RegNo As String, ByRef CDNo As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The path file on the system drive (TdsPath.txt, else TdsPath.ini) must name ospath on its
    ''' first line; another path there is replaced.
    ''' </summary>
    Public Sub CheckPathInTdsFile(ByVal drive As String, ByVal ospath As String)
        Try
            Dim pathFile As String = If(File.Exists(drive & "\TdsPath.txt"), drive & "\TdsPath.txt", drive & "\TdsPath.ini")
            If Not File.Exists(pathFile) OrElse Trim(File.ReadAllLines(pathFile).FirstOrDefault()) <> ospath Then
                File.WriteAllText(pathFile, ospath & vbCrLf)
            End If
        Catch ex As Exception
            CreateLog(ex.Message, "mdlregistrationcheck", "CheckPathInTdsFile")
        End Try
    End Sub

    Public Sub CreateTdsFilePath(ByVal drive As String, ByVal ospath As String)
        Try
            File.WriteAllText(drive & "\TdsPath.txt", ospath & vbCrLf)
        Catch ex As Exception
            CreateLog(ex.Message, "mdlregistrationcheck", "CreateTdsFilePath")
        End Try
    End Sub
End Module
