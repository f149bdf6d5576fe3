' Adds public events to the partial SOAP HTTP client class Service1, one per named operation, each
' typed by its own handler delegate. Callers subscribe with AddHandler, or with a WithEvents field
' and Handles. Only code inside Service1, in any of its partial parts, can raise these events with
' RaiseEvent. The events hold no state beyond their subscriber lists, and raising one with no
' subscribers does nothing.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Handlers run one after another in the order they were added, on whichever thread
        ''' executes the RaiseEvent.
        ''' </summary>
        Public Event AllowedAppCoreCompleted As AllowedAppCoreCompletedEventHandler
        
        Public Event CheckModuleCompleted As CheckModuleCompletedEventHandler
        
        Public Event CheckSrvNewCompleted As CheckSrvNewCompletedEventHandler
        
        ''' <summary>
        ''' The New1, New and plain variants are separate events, so a handler attached to one is
        ''' never called for the others.
        ''' </summary>
        Public Event CheckvalidityForTDNew1Completed As CheckvalidityForTDNew1CompletedEventHandler
        
        Public Event CheckvalidityForTDNewCompleted As CheckvalidityForTDNewCompletedEventHandler
        
        Public Event CheckvalidityForTDCompleted As CheckvalidityForTDCompletedEventHandler
        
        Public Event updatevalidityForTDCompleted As updatevalidityForTDCompletedEventHandler
        
        Public Event updatevalidityForTDStatusCompleted As updatevalidityForTDStatusCompletedEventHandler
        
        Public Event CheckvalidityCompleted As CheckvalidityCompletedEventHandler
        
        Public Event CheckSrvCompleted As CheckSrvCompletedEventHandler
        
        Public Event CheckSrvGenCompleted As CheckSrvGenCompletedEventHandler
        
        Public Event GetMsgDetailNewCompleted As GetMsgDetailNewCompletedEventHandler
        
        Public Event GetMsgDetailCompleted As GetMsgDetailCompletedEventHandler
        
        Public Event GetVerDetailCompleted As GetVerDetailCompletedEventHandler
        
        Public Event GetPayDetailCompleted As GetPayDetailCompletedEventHandler
        
        Public Event GetPayDetailWebCompleted As GetPayDetailWebCompletedEventHandler
        
        ''' <summary>
        ''' In the same way, each of these three signature events keeps its own subscriber list.
        ''' </summary>
        Public Event GetSig_ByteCompleted As GetSig_ByteCompletedEventHandler
        
        Public Event GetSigCompleted As GetSigCompletedEventHandler
        
        Public Event GetSigFromByteCompleted As GetSigFromByteCompletedEventHandler
        
        Public Event GetCusIDCompleted As GetCusIDCompletedEventHandler
        
        Public Event ActivateSapb1LicCompleted As ActivateSapb1LicCompletedEventHandler
        
        Public Event CheckSapb1LicCompleted As CheckSapb1LicCompletedEventHandler
        
        Public Event CheckSapb1DSCStatusCompleted As CheckSapb1DSCStatusCompletedEventHandler
    End Class
    
End Namespace
