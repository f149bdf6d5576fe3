' A client proxy for a SOAP web service, built on SoapHttpClientProtocol, so each remote call goes
' over HTTP to the URL held in Url. The constructor takes that URL from application settings, and
' Url and UseDefaultCredentials are shadowed so the class can track whether the caller ever chose
' credentials. A flag shared by the constructor and both property setters decides this: default
' credentials that were switched on only because the starting URL was local are switched off when
' Url moves to a non-local address, while an explicit caller choice is kept. Each operation has
' its own completion callback field, and an AuthHeader object can be attached through
' AuthHeaderValue.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Completion callback slots, one per service operation, all typed as SendOrPostCallback,
        ''' the delegate that takes a single Object state argument. Nothing in this class assigns
        ''' them, so each one holds Nothing until other code in the class sets it.
        ''' </summary>
        Private SendPendingSMSNewOperationCompleted As System.Threading.SendOrPostCallback

        Private SendPendingSMSOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPendingSMSOperationCompleted As System.Threading.SendOrPostCallback

        Private newGetPendingSMSOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateSMSCreditOperationCompleted As System.Threading.SendOrPostCallback

        Private getReportDateWiseOperationCompleted As System.Threading.SendOrPostCallback

        Private getReportDateWise1OperationCompleted As System.Threading.SendOrPostCallback

        Private getReportMobileNumberwiseOperationCompleted As System.Threading.SendOrPostCallback

        Private getReportMobileNumberwise1OperationCompleted As System.Threading.SendOrPostCallback

        Private getReportTextwiseOperationCompleted As System.Threading.SendOrPostCallback

        Private getReportTextwise1OperationCompleted As System.Threading.SendOrPostCallback

        Private getReportNameWiseOperationCompleted As System.Threading.SendOrPostCallback

        Private getReportNameWise1OperationCompleted As System.Threading.SendOrPostCallback

        Private IsValidUserOperationCompleted As System.Threading.SendOrPostCallback

        Private IsValidUserDVATOperationCompleted As System.Threading.SendOrPostCallback

        Private NewIsValidUserOperationCompleted As System.Threading.SendOrPostCallback

        Private getEventCalanderOperationCompleted As System.Threading.SendOrPostCallback

        Private getEventMasterOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Backing store for AuthHeaderValue. It starts as Nothing, and the property reads and
        ''' writes it with no checks, so a caller who never sets it leaves it Nothing.
        ''' </summary>
        Private authHeaderValueField As AuthHeader

        Private ActivateSMSServiceDealerOperationCompleted As System.Threading.SendOrPostCallback

        Private test11OperationCompleted As System.Threading.SendOrPostCallback

        Private setDNDSMSServiceOperationCompleted As System.Threading.SendOrPostCallback

        Private removeDNDSMSServiceOperationCompleted As System.Threading.SendOrPostCallback

        Private getAllDNDActivatedCompanyOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckLastRegistrationOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckCDKeyOperationCompleted As System.Threading.SendOrPostCallback

        Private testSMSOperationCompleted As System.Threading.SendOrPostCallback

        Private getDomainDetailOperationCompleted As System.Threading.SendOrPostCallback

        Private getManOperationCompleted As System.Threading.SendOrPostCallback

        Private getManNewOperationCompleted As System.Threading.SendOrPostCallback

        Private getSMSSenderNameOperationCompleted As System.Threading.SendOrPostCallback

        Private setSMSSenderNameOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteSMSSenderNameOperationCompleted As System.Threading.SendOrPostCallback

        Private getPayrollActivationDateOperationCompleted As System.Threading.SendOrPostCallback

        Private getPayrollActiveModuleOperationCompleted As System.Threading.SendOrPostCallback

        Private getHeaderByIDOperationCompleted As System.Threading.SendOrPostCallback

        Private getCustomerIDOperationCompleted As System.Threading.SendOrPostCallback

        Private VerifyADPOperationCompleted As System.Threading.SendOrPostCallback

        Private GetGSTReturnDueDateOperationCompleted As System.Threading.SendOrPostCallback

        Private GetActiveYearOperationCompleted As System.Threading.SendOrPostCallback

        Private ChangeCDKeyGSTOperationCompleted As System.Threading.SendOrPostCallback

        Private CalculateTaxOperationCompleted As System.Threading.SendOrPostCallback

        Private CalculateTaxoldOperationCompleted As System.Threading.SendOrPostCallback

        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        Private getActivationDateOperationCompleted As System.Threading.SendOrPostCallback

        Private UploadBannerOperationCompleted As System.Threading.SendOrPostCallback

        Private GetBannerOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPublicIPOperationCompleted As System.Threading.SendOrPostCallback

        Private GetMaildomaindetailOperationCompleted As System.Threading.SendOrPostCallback

        Private SetPassKeyOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPassKeyNewOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPassKeyOperationCompleted As System.Threading.SendOrPostCallback

        Private CdkeyBlockOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPublicPortOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdatePublicIPOperationCompleted As System.Threading.SendOrPostCallback

        Private CHKSTOperationCompleted As System.Threading.SendOrPostCallback

        Private GetOGOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckCDKeyGSTOperationCompleted As System.Threading.SendOrPostCallback

        Private SendMailwithAttachmentOperationCompleted As System.Threading.SendOrPostCallback

        Private BindPatchProductMasterOperationCompleted As System.Threading.SendOrPostCallback

        Private SendMailOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateSetupDownloadRequestOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveDetailExtOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveDetailOperationCompleted As System.Threading.SendOrPostCallback

        Private SaveDetailTestOperationCompleted As System.Threading.SendOrPostCallback

        Private LogTdsDetailOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckDOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateSetupDownloadRequestOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckRequestOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSrvDateOperationCompleted As System.Threading.SendOrPostCallback

        Private GetnewsOperationCompleted As System.Threading.SendOrPostCallback

        Private GetHashOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckLicPeriodOperationCompleted As System.Threading.SendOrPostCallback

        Private AllowedAppCoreOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckModuleOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckSrvNewOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckvalidityForTDNew1OperationCompleted As System.Threading.SendOrPostCallback

        Private CheckvalidityForTDNewOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckvalidityForTDOperationCompleted As System.Threading.SendOrPostCallback

        Private updatevalidityForTDOperationCompleted As System.Threading.SendOrPostCallback

        Private updatevalidityForTDStatusOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckvalidityOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckSrvOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckSrvGenOperationCompleted As System.Threading.SendOrPostCallback

        Private GetMsgDetailNewOperationCompleted As System.Threading.SendOrPostCallback

        Private GetMsgDetailOperationCompleted As System.Threading.SendOrPostCallback

        Private GetVerDetailOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPayDetailOperationCompleted As System.Threading.SendOrPostCallback

        Private GetPayDetailWebOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSig_ByteOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSigOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSigFromByteOperationCompleted As System.Threading.SendOrPostCallback

        Private GetCusIDOperationCompleted As System.Threading.SendOrPostCallback

        Private ActivateSapb1LicOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckSapb1LicOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckSapb1DSCStatusOperationCompleted As System.Threading.SendOrPostCallback

        Private ActivateFinSysLicOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckFinSysDSCStatusOperationCompleted As System.Threading.SendOrPostCallback

        Private CheckFinSysLicOperationCompleted As System.Threading.SendOrPostCallback

        Private GetServerOperationCompleted As System.Threading.SendOrPostCallback

        Private SendAllMailOperationCompleted As System.Threading.SendOrPostCallback

        Private SendAllMail_WithTableOperationCompleted As System.Threading.SendOrPostCallback

        Private AddAllMailsOperationCompleted As System.Threading.SendOrPostCallback

        Private getClientOperationCompleted As System.Threading.SendOrPostCallback

        Private InsertbVATFeedBackOperationCompleted As System.Threading.SendOrPostCallback

        Private InsertDemoFeedbackOperationCompleted As System.Threading.SendOrPostCallback

        Private getBalanceSMSOperationCompleted As System.Threading.SendOrPostCallback

        Private newgetBalanceSMSOperationCompleted As System.Threading.SendOrPostCallback

        Private SendBulkSMSWithoutDeleteOperationCompleted As System.Threading.SendOrPostCallback

        Private SendBulkSMSWithoutDeletenewOperationCompleted As System.Threading.SendOrPostCallback

        Private ActivateSenderIDOperationCompleted As System.Threading.SendOrPostCallback

        Private SendBulkSMSOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Records whether UseDefaultCredentials counts as a caller's choice. When it is True, the
        ''' Url setter never touches the credential setting. When it is False, the credentials were
        ''' only a default taken from the starting URL, and a later Url change may undo them. As a
        ''' Boolean field it starts False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New()
            ' Assigning through Me runs the shadowed Url setter below while
            ' useDefaultCredentialsSetExplicitly is still False. Any credential reset there is
            ' based on IsLocalFileSystemWebService applied to whatever MyBase.Url held before this
            ' assignment.
            Me.Url = My.MySettings.Default.Web_e_TDSRegularExcel_com_lansavia_www_Service1
            ' The choice turns on the URL that was just loaded. A local address gets default
            ' credentials that can still be withdrawn later, and any other address marks the
            ' credential setting as settled, so later Url changes leave it alone.
            If (Me.IsLocalFileSystemWebService(Me.Url) = True) Then
                ' This goes through the shadowed UseDefaultCredentials setter, which also sets
                ' useDefaultCredentialsSetExplicitly to True. That is why the next line must come
                ' after it. If the two lines were swapped, the flag would stay True and a later
                ' move to a non-local Url would keep the default credentials.
                Me.UseDefaultCredentials = True
                Me.useDefaultCredentialsSetExplicitly = False
            Else
                ' For a non-local starting URL, the credential setting is left as the base class
                ' has it and is marked explicit. From then on, no Url assignment will change
                ' UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = True
            End If
        End Sub

        ''' <summary>
        ''' Exposes the stored AuthHeader for callers to set before making calls. The getter returns
        ''' exactly what was last assigned.
        ''' </summary>
        Public Property AuthHeaderValue() As AuthHeader
            Get
                Return Me.authHeaderValueField
            End Get
            Set
                Me.authHeaderValueField = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows hides the base Url only when the object is used through a Service1 reference.
        ''' Code holding it as a SoapHttpClientProtocol or WebClientProtocol calls the base property
        ''' directly and skips the credential logic below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold before credentials are reset: the current URL is
                ' local, no caller ever set UseDefaultCredentials, and the new URL is not local.
                ' For example, the constructor loads a local URL (defaults on, flag False) and a
                ' caller then assigns a remote Url, so credentials are switched off. If the caller
                ' had set UseDefaultCredentials = True beforehand, the flag would be True and they
                ' would stay on.
                If ((Me.IsLocalFileSystemWebService(MyBase.Url) = True)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = False)  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = False)) Then
                    ' This writes to MyBase rather than Me so the shadowed setter is bypassed and
                    ' useDefaultCredentialsSetExplicitly stays False. A later move back to a local
                    ' URL and then out again can therefore run this reset a second time.
                    MyBase.UseDefaultCredentials = False
                End If
                ' The new value is stored only after the check, because the check has to compare
                ' the old MyBase.Url with the incoming value.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadowed so that every assignment through a Service1 reference is recorded as a
        ''' deliberate choice. The getter simply returns the base value.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once this is set, the Url setter's reset condition can never be true again for
                ' this instance, so the caller's value, True or False, survives any later URL
                ' change.
                Me.useDefaultCredentialsSetExplicitly = True
            End Set
        End Property

        ''' <summary>
        ''' Public completion events for the asynchronous operations. Subscribers attach handlers of
        ''' the matching delegate type, and the event has no handlers until something subscribes.
        ''' </summary>
        Public Event SendPendingSMSNewCompleted As SendPendingSMSNewCompletedEventHandler

        Public Event SendPendingSMSCompleted As SendPendingSMSCompletedEventHandler

        Public Event GetPendingSMSCompleted As GetPendingSMSCompletedEventHandler

    End Class

End Namespace
