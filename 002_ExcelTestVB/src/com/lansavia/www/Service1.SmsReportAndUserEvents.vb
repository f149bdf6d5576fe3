' Adds a set of public events to the partial SOAP client class Service1, which derives from
' SoapHttpClientProtocol, each event typed by its own matching CompletedEventHandler delegate.
' Option Strict Off allows late binding and implicit narrowing conversions throughout this file,
' while Option Explicit On still requires every variable to be declared.
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each event takes its delegate's signature, so a handler attached with AddHandler or
        ''' Handles must match that specific EventHandler type.
        ''' </summary>
        Public Event newGetPendingSMSCompleted As newGetPendingSMSCompletedEventHandler
        
        Public Event UpdateSMSCreditCompleted As UpdateSMSCreditCompletedEventHandler
        
        Public Event getReportDateWiseCompleted As getReportDateWiseCompletedEventHandler
        
        ''' <summary>
        ''' This event is distinct from getReportDateWiseCompleted despite the similar name, so a
        ''' handler on one never receives the other's raises.
        ''' </summary>
        Public Event getReportDateWise1Completed As getReportDateWise1CompletedEventHandler
        
        Public Event getReportMobileNumberwiseCompleted As getReportMobileNumberwiseCompletedEventHandler
        
        Public Event getReportMobileNumberwise1Completed As getReportMobileNumberwise1CompletedEventHandler
        
        Public Event getReportTextwiseCompleted As getReportTextwiseCompletedEventHandler
        
        Public Event getReportTextwise1Completed As getReportTextwise1CompletedEventHandler
        
        Public Event getReportNameWiseCompleted As getReportNameWiseCompletedEventHandler
        
        Public Event getReportNameWise1Completed As getReportNameWise1CompletedEventHandler
        
        Public Event IsValidUserCompleted As IsValidUserCompletedEventHandler
        
        Public Event IsValidUserDVATCompleted As IsValidUserDVATCompletedEventHandler
        
        ''' <summary>
        ''' IsValidUser, IsValidUserDVAT and NewIsValidUser each have their own event, and
        ''' subscribing to one does not cover the others.
        ''' </summary>
        Public Event NewIsValidUserCompleted As NewIsValidUserCompletedEventHandler
        
        Public Event getEventCalanderCompleted As getEventCalanderCompletedEventHandler
        
        Public Event getEventMasterCompleted As getEventMasterCompletedEventHandler
        
        Public Event ActivateSMSServiceDealerCompleted As ActivateSMSServiceDealerCompletedEventHandler
        
        Public Event test11Completed As test11CompletedEventHandler
        
        Public Event setDNDSMSServiceCompleted As setDNDSMSServiceCompletedEventHandler
        
        Public Event removeDNDSMSServiceCompleted As removeDNDSMSServiceCompletedEventHandler
        
        Public Event getAllDNDActivatedCompanyCompleted As getAllDNDActivatedCompanyCompletedEventHandler
        
        Public Event CheckLastRegistrationCompleted As CheckLastRegistrationCompletedEventHandler
        
        Public Event CheckCDKeyCompleted As CheckCDKeyCompletedEventHandler
        
        ''' <summary>
        ''' In Visual Basic, RaiseEvent on an event with no handlers does nothing, so a handler must
        ''' be attached before the raise to be notified.
        ''' </summary>
        Public Event testSMSCompleted As testSMSCompletedEventHandler
        
    End Class
    
End Namespace
