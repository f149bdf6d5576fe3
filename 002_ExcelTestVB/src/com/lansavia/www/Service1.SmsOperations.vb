' Calls a remote SOAP web service for SMS work: sending pending messages, counting pending
' messages, and crediting an SMS balance. Every operation has three parts that work together. A
' blocking method calls Invoke. A pair of Async overloads calls InvokeAsync with a completion
' delegate that is created lazily and stored. A private handler turns the raw completion argument
' into event arguments and raises the matching Completed event. Option Strict Off lets the CType
' casts on returned values be narrowing conversions that are checked at run time.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Event ActivateFinSysLicCompleted As ActivateFinSysLicCompletedEventHandler
        
        Public Event CheckFinSysDSCStatusCompleted As CheckFinSysDSCStatusCompletedEventHandler
        
        Public Event CheckFinSysLicCompleted As CheckFinSysLicCompletedEventHandler
        
        Public Event GetServerCompleted As GetServerCompletedEventHandler
        
        Public Event SendAllMailCompleted As SendAllMailCompletedEventHandler
        
        ''' <summary>
        ''' The attribute sets the SOAP action and the request and response namespaces. In literal
        ''' wrapped style the operation name becomes the wrapping element and each argument becomes
        ''' a child element named after its parameter, so renaming CompanyID or Place changes the
        ''' message on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendPendingSMSNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendPendingSMSNew(ByVal CompanyID As Short, ByVal Place As Short)
            ' Invoke blocks until the reply arrives and raises a SOAP fault as an exception. The
            ' result array is discarded because this operation returns nothing.
            Me.Invoke("SendPendingSMSNew", New Object() {CompanyID, Place})
        End Sub
        
        ''' <summary>
        ''' Passing Nothing as the user state means the completion event cannot tell overlapping
        ''' calls apart, so callers that run several calls at once should use the other overload.
        ''' </summary>
        Public Overloads Sub SendPendingSMSNewAsync(ByVal CompanyID As Short, ByVal Place As Short)
            Me.SendPendingSMSNewAsync(CompanyID, Place, Nothing)
        End Sub
        
        Public Overloads Sub SendPendingSMSNewAsync(ByVal CompanyID As Short, ByVal Place As Short, ByVal userState As Object)
            ' The delegate is built on the first asynchronous call and reused afterwards, so every
            ' call of this operation completes through the same handler.
            If (Me.SendPendingSMSNewOperationCompleted Is Nothing) Then
                Me.SendPendingSMSNewOperationCompleted = AddressOf Me.OnSendPendingSMSNewOperationCompleted
            End If
            ' The array order must follow the parameter order of the method named by the string,
            ' because InvokeAsync reads that method's attribute and parameters to build the
            ' request.
            Me.InvokeAsync("SendPendingSMSNew", New Object() {CompanyID, Place}, Me.SendPendingSMSNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPendingSMSNewOperationCompleted(ByVal arg As Object)
            ' The event's backing field is Nothing while no handler is attached. In that case the
            ' completion, including any Error, is dropped without notice.
            If (Not (Me.SendPendingSMSNewCompletedEvent) Is Nothing) Then
                ' InvokeAsync always hands its callback an InvokeCompletedEventArgs, so this cast
                ' holds for completions started here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No Results are forwarded because the operation returns nothing. Handlers should
                ' check Error and Cancelled before they assume the send succeeded.
                RaiseEvent SendPendingSMSNewCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendPendingSMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendPendingSMS(ByVal CompanyID As Short)
            Me.Invoke("SendPendingSMS", New Object() {CompanyID})
        End Sub
        
        Public Overloads Sub SendPendingSMSAsync(ByVal CompanyID As Short)
            ' Forwards Nothing as the user state. This has the same effect as the
            ' SendPendingSMSNew overload.
            Me.SendPendingSMSAsync(CompanyID, Nothing)
        End Sub
        
        Public Overloads Sub SendPendingSMSAsync(ByVal CompanyID As Short, ByVal userState As Object)
            If (Me.SendPendingSMSOperationCompleted Is Nothing) Then
                Me.SendPendingSMSOperationCompleted = AddressOf Me.OnSendPendingSMSOperationCompleted
            End If
            ' There is a single CompanyID argument because this operation has no Place element,
            ' unlike SendPendingSMSNew.
            Me.InvokeAsync("SendPendingSMS", New Object() {CompanyID}, Me.SendPendingSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendPendingSMSOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached, so an unobserved failure is
            ' lost.
            If (Not (Me.SendPendingSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendPendingSMSCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CompanyID is Decimal here but Short in the send operations, so it is serialized as a
        ''' decimal element. Callers holding a Short get a widening conversion.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPendingSMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPendingSMS(ByVal CompanyID As Decimal) As Short
            Dim results() As Object = Me.Invoke("GetPendingSMS", New Object() {CompanyID})
            ' results(0) holds the only return element of the wrapped response. For example, a
            ' reply value of 3 arrives as results(0) = 3, and CType yields the Short 3.
            Return CType(results(0),Short)
        End Function
        
        Public Overloads Sub GetPendingSMSAsync(ByVal CompanyID As Decimal)
            Me.GetPendingSMSAsync(CompanyID, Nothing)
        End Sub
        
        Public Overloads Sub GetPendingSMSAsync(ByVal CompanyID As Decimal, ByVal userState As Object)
            If (Me.GetPendingSMSOperationCompleted Is Nothing) Then
                Me.GetPendingSMSOperationCompleted = AddressOf Me.OnGetPendingSMSOperationCompleted
            End If
            ' The completion delegate is stored in its own field, so finishing this operation
            ' never triggers the handlers of other operations.
            Me.InvokeAsync("GetPendingSMS", New Object() {CompanyID}, Me.GetPendingSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPendingSMSOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPendingSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results is passed on so that handlers can read the returned count
                ' through the typed event arguments instead of the raw object array.
                RaiseEvent GetPendingSMSCompleted(Me, New GetPendingSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes the same CompanyID as GetPendingSMS plus a Place argument, and
        ''' sends place as a second element after CompanyID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/newGetPendingSMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function newGetPendingSMS(ByVal CompanyID As Decimal, ByVal place As Short) As Short
            Dim results() As Object = Me.Invoke("newGetPendingSMS", New Object() {CompanyID, place})
            ' The count comes back in results(0) and is converted to Short, just as in
            ' GetPendingSMS.
            Return CType(results(0),Short)
        End Function
        
        Public Overloads Sub newGetPendingSMSAsync(ByVal CompanyID As Decimal, ByVal place As Short)
            Me.newGetPendingSMSAsync(CompanyID, place, Nothing)
        End Sub
        
        Public Overloads Sub newGetPendingSMSAsync(ByVal CompanyID As Decimal, ByVal place As Short, ByVal userState As Object)
            If (Me.newGetPendingSMSOperationCompleted Is Nothing) Then
                Me.newGetPendingSMSOperationCompleted = AddressOf Me.OnnewGetPendingSMSOperationCompleted
            End If
            ' CompanyID and place keep their positions from the synchronous signature. Swapping
            ' them would send the values under the wrong element names.
            Me.InvokeAsync("newGetPendingSMS", New Object() {CompanyID, place}, Me.newGetPendingSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnnewGetPendingSMSOperationCompleted(ByVal arg As Object)
            If (Not (Me.newGetPendingSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is wrapped in newGetPendingSMSCompletedEventArgs so that
                ' subscribers get the Short count along with Error, Cancelled and UserState.
                RaiseEvent newGetPendingSMSCompleted(Me, New newGetPendingSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request has three elements: CompanyID, CreditedValue as a double and CreditedBy as a
        ''' string. The reply carries a single Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateSMSCredit", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateSMSCredit(ByVal CompanyID As Short, ByVal CreditedValue As Double, ByVal CreditedBy As String) As Boolean
            Dim results() As Object = Me.Invoke("UpdateSMSCredit", New Object() {CompanyID, CreditedValue, CreditedBy})
            ' The Boolean in results(0) is the service's own answer. A transport failure or SOAP
            ' fault throws from Invoke rather than returning False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub UpdateSMSCreditAsync(ByVal CompanyID As Short, ByVal CreditedValue As Double, ByVal CreditedBy As String)
            Me.UpdateSMSCreditAsync(CompanyID, CreditedValue, CreditedBy, Nothing)
        End Sub
        
        Public Overloads Sub UpdateSMSCreditAsync(ByVal CompanyID As Short, ByVal CreditedValue As Double, ByVal CreditedBy As String, ByVal userState As Object)
            If (Me.UpdateSMSCreditOperationCompleted Is Nothing) Then
                Me.UpdateSMSCreditOperationCompleted = AddressOf Me.OnUpdateSMSCreditOperationCompleted
            End If
            ' CreditedBy is sent exactly as passed. The user state goes back unchanged in the
            ' completion event.
            Me.InvokeAsync("UpdateSMSCredit", New Object() {CompanyID, CreditedValue, CreditedBy}, Me.UpdateSMSCreditOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateSMSCreditOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateSMSCreditCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied alongside Results, so a handler can
                ' tell a failed call apart from a returned False.
                RaiseEvent UpdateSMSCreditCompleted(Me, New UpdateSMSCreditCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
