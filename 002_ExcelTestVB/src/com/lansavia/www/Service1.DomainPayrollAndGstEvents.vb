' Declares completion events on a partial SOAP client proxy class, one for each remote operation:
' domain details, SMS sender names, payroll activation, GST return dates, tax calculation, banners
' and public IP. Callers subscribe to an event before starting the matching asynchronous request,
' and read the result from the arguments its handler receives. Option Strict Off lets this file
' use late binding and implicit narrowing conversions.
Option Strict Off
Option Explicit On

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each event uses its own delegate type, named after its operation, which fixes the
        ''' arguments its handlers receive.
        ''' </summary>
        Public Event getDomainDetailCompleted As getDomainDetailCompletedEventHandler
        
        Public Event getManCompleted As getManCompletedEventHandler
        
        ''' <summary>
        ''' This event is separate from getManCompleted, so a subscriber to one is not notified when
        ''' the other operation finishes.
        ''' </summary>
        Public Event getManNewCompleted As getManNewCompletedEventHandler
        
        Public Event getSMSSenderNameCompleted As getSMSSenderNameCompletedEventHandler
        
        Public Event setSMSSenderNameCompleted As setSMSSenderNameCompletedEventHandler
        
        ''' <summary>
        ''' Setting and deleting a sender name report through separate events.
        ''' </summary>
        Public Event DeleteSMSSenderNameCompleted As DeleteSMSSenderNameCompletedEventHandler
        
        Public Event getPayrollActivationDateCompleted As getPayrollActivationDateCompletedEventHandler
        
        Public Event getPayrollActiveModuleCompleted As getPayrollActiveModuleCompletedEventHandler
        
        Public Event getHeaderByIDCompleted As getHeaderByIDCompletedEventHandler
        
        Public Event getCustomerIDCompleted As getCustomerIDCompletedEventHandler
        
        Public Event VerifyADPCompleted As VerifyADPCompletedEventHandler
        
        Public Event GetGSTReturnDueDateCompleted As GetGSTReturnDueDateCompletedEventHandler
        
        Public Event GetActiveYearCompleted As GetActiveYearCompletedEventHandler
        
        Public Event ChangeCDKeyGSTCompleted As ChangeCDKeyGSTCompletedEventHandler
        
        Public Event CalculateTaxCompleted As CalculateTaxCompletedEventHandler
        
        ''' <summary>
        ''' This event is distinct from CalculateTaxCompleted, so callers that use both tax
        ''' calculations must subscribe to both events.
        ''' </summary>
        Public Event CalculateTaxoldCompleted As CalculateTaxoldCompletedEventHandler
        
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event getActivationDateCompleted As getActivationDateCompletedEventHandler
        
        Public Event UploadBannerCompleted As UploadBannerCompletedEventHandler
        
        Public Event GetBannerCompleted As GetBannerCompletedEventHandler
        
        Public Event GetPublicIPCompleted As GetPublicIPCompletedEventHandler
        
        Public Event GetMaildomaindetailCompleted As GetMaildomaindetailCompletedEventHandler
        
        Public Event SetPassKeyCompleted As SetPassKeyCompletedEventHandler
        
    End Class
    
End Namespace
