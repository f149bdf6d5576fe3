Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The SendAllMail_WithTableCompleted event is raised only from
        ''' OnSendAllMail_WithTableOperationCompleted, and only while a handler is attached. Its
        ''' args carry Error, Cancelled and UserState but no result value.
        ''' </summary>
        Public Event SendAllMail_WithTableCompleted As SendAllMail_WithTableCompletedEventHandler
        
        ''' <summary>
        ''' AddAllMailsCompleted fires once for each AddAllMailsAsync call, after success, failure
        ''' or cancellation alike. A handler therefore has to branch on Error and Cancelled before
        ''' it assumes the mails were added.
        ''' </summary>
        Public Event AddAllMailsCompleted As AddAllMailsCompletedEventHandler
        
        ''' <summary>
        ''' Handlers of getClientCompleted receive getClientCompletedEventArgs built from the raw
        ''' Results array. That is the only way the string that getClient returns reaches an
        ''' asynchronous caller.
        ''' </summary>
        Public Event getClientCompleted As getClientCompletedEventHandler
        
        ''' <summary>
        ''' InsertbVATFeedBackCompleted reports only the outcome of the call, because the operation
        ''' returns nothing.
        ''' </summary>
        Public Event InsertbVATFeedBackCompleted As InsertbVATFeedBackCompletedEventHandler
        
        ''' <summary>
        ''' InsertDemoFeedbackCompleted likewise reports only Error, Cancelled and UserState for
        ''' InsertDemoFeedbackAsync calls.
        ''' </summary>
        Public Event InsertDemoFeedbackCompleted As InsertDemoFeedbackCompletedEventHandler
        
        ''' <summary>
        ''' getBalanceSMSCompleted delivers the Double balance through its own args type, built from
        ''' Results in OngetBalanceSMSOperationCompleted.
        ''' </summary>
        Public Event getBalanceSMSCompleted As getBalanceSMSCompletedEventHandler
        
        ''' <summary>
        ''' newgetBalanceSMSCompleted is a separate event from getBalanceSMSCompleted, so a handler
        ''' attached to one never sees completions of the other operation.
        ''' </summary>
        Public Event newgetBalanceSMSCompleted As newgetBalanceSMSCompletedEventHandler
        
        ''' <summary>
        ''' SendBulkSMSWithoutDeleteCompleted and SendBulkSMSWithoutDeletenewCompleted are distinct
        ''' events, although both operations send the same seven values in the same order.
        ''' </summary>
        Public Event SendBulkSMSWithoutDeleteCompleted As SendBulkSMSWithoutDeleteCompletedEventHandler
        
        Public Event SendBulkSMSWithoutDeletenewCompleted As SendBulkSMSWithoutDeletenewCompletedEventHandler
        
        ''' <summary>
        ''' ActivateSenderIDCompleted hands the server's returned string to handlers through
        ''' ActivateSenderIDCompletedEventArgs.
        ''' </summary>
        Public Event ActivateSenderIDCompleted As ActivateSenderIDCompletedEventHandler
        
        ''' <summary>
        ''' SendBulkSMSCompleted carries no result, only the outcome fields.
        ''' </summary>
        Public Event SendBulkSMSCompleted As SendBulkSMSCompletedEventHandler
        
        ''' <summary>
        ''' Callback for the SendAllMail_WithTable operation. Like every On...OperationCompleted
        ''' method below, it converts the base class's InvokeCompletedEventArgs into the public
        ''' event's args.
        ''' </summary>
        Private Sub OnSendAllMail_WithTableOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendAllMail_WithTableCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to these callbacks, so
                ' this cast holds for every operation.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event's sender is this proxy instance, so one handler shared by several
                ' proxies can tell which proxy finished.
                RaiseEvent SendAllMail_WithTableCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action URI and both namespaces must match the service's description exactly, or the
        ''' server will not route the request. With Wrapped, each parameter name becomes a child
        ''' element name, so renaming alist_Emails or ProductID changes the XML the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddAllMails", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddAllMails(ByVal alist_Emails As String, ByVal ProductID As Double)
            ' Invoke finds this proxy method by the name string, so the string must equal the
            ' method name. The array must list arguments in parameter order. The call blocks until
            ' a response or a SOAP fault arrives, which freezes a form if it runs on the UI
            ' thread.
            Me.Invoke("AddAllMails", New Object() {alist_Emails, ProductID})
        End Sub
        
        ''' <summary>
        ''' This convenience overload forwards with userState Nothing, so the completed event's
        ''' UserState is Nothing and concurrent AddAllMails calls cannot be told apart by it.
        ''' </summary>
        Public Overloads Sub AddAllMailsAsync(ByVal alist_Emails As String, ByVal ProductID As Double)
            Me.AddAllMailsAsync(alist_Emails, ProductID, Nothing)
        End Sub
        
        Public Overloads Sub AddAllMailsAsync(ByVal alist_Emails As String, ByVal ProductID As Double, ByVal userState As Object)
            ' The callback delegate is built on the first async call and reused afterwards, so
            ' later calls do not create a new one.
            If (Me.AddAllMailsOperationCompleted Is Nothing) Then
                ' AddressOf Me binds the callback to this proxy, so a completion is raised on the
                ' instance that started the call and not on another Service1 object.
                Me.AddAllMailsOperationCompleted = AddressOf Me.OnAddAllMailsOperationCompleted
            End If
            ' InvokeAsync returns at once. userState comes back in the completed event and is the
            ' key CancelAsync matches against. Starting a second call with a userState that is
            ' still pending throws InvalidOperationException.
            Me.InvokeAsync("AddAllMails", New Object() {alist_Emails, ProductID}, Me.AddAllMailsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class posts this callback through the synchronization context captured when the
        ''' async call began. A call started from a form therefore completes on its UI thread.
        ''' </summary>
        Private Sub OnAddAllMailsOperationCompleted(ByVal arg As Object)
            ' AddAllMailsCompletedEvent is the hidden field Visual Basic declares for the event.
            ' It is Nothing while no handler is attached, and then the outcome is dropped without
            ' building event args.
            If (Not (Me.AddAllMailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This operation returns nothing, so AsyncCompletedEventArgs carries only Error,
                ' Cancelled and UserState. Failures do not throw here, so a handler has to check
                ' Error itself.
                RaiseEvent AddAllMailsCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' getClient sends CDKEY and then publicToken as two string child elements and expects one
        ''' string back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getClient", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClient(ByVal CDKEY As String, ByVal publicToken As String) As String
            ' For a wrapped response, results holds one entry per return value. Here it holds only
            ' the returned string.
            Dim results() As Object = Me.Invoke("getClient", New Object() {CDKEY, publicToken})
            ' Option Strict Off leaves this conversion to run time, so a type mismatch in the
            ' response surfaces as an exception only when the call returns.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing, in the same way as every two-level Async overload in
        ''' this class.
        ''' </summary>
        Public Overloads Sub getClientAsync(ByVal CDKEY As String, ByVal publicToken As String)
            Me.getClientAsync(CDKEY, publicToken, Nothing)
        End Sub
        
        Public Overloads Sub getClientAsync(ByVal CDKEY As String, ByVal publicToken As String, ByVal userState As Object)
            ' One delegate serves all concurrent getClient calls. They are distinguished only by
            ' the UserState carried inside arg.
            If (Me.getClientOperationCompleted Is Nothing) Then
                Me.getClientOperationCompleted = AddressOf Me.OngetClientOperationCompleted
            End If
            ' The base class matches array values to parameter elements by position, so swapping
            ' CDKEY and publicToken in this array would send each value under the other element's
            ' name.
            Me.InvokeAsync("getClient", New Object() {CDKEY, publicToken}, Me.getClientOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each completed getClientAsync call and builds the typed args only when a
        ''' handler is attached.
        ''' </summary>
        Private Sub OngetClientOperationCompleted(ByVal arg As Object)
            If (Not (Me.getClientCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed through so the handler can read the returned string. The
                ' handler should look at Error and Cancelled before reading it.
                RaiseEvent getClientCompleted(Me, New getClientCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Six strings are sent in this order. The element names come from the parameter names, so
        ''' they must not be renamed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertbVATFeedBack", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub InsertbVATFeedBack(ByVal Name As String, ByVal CompanyName As String, ByVal Address As String, ByVal Phone As String, ByVal Mobile As String, ByVal Email As String)
            ' Success here means only that Invoke returned without throwing. A SOAP fault surfaces
            ' as SoapException and a transport failure as WebException, and neither is caught in
            ' this method.
            Me.Invoke("InsertbVATFeedBack", New Object() {Name, CompanyName, Address, Phone, Mobile, Email})
        End Sub
        
        ''' <summary>
        ''' Starts InsertbVATFeedBack without a userState. The six strings go out in the same order
        ''' as in the blocking call.
        ''' </summary>
        Public Overloads Sub InsertbVATFeedBackAsync(ByVal Name As String, ByVal CompanyName As String, ByVal Address As String, ByVal Phone As String, ByVal Mobile As String, ByVal Email As String)
            Me.InsertbVATFeedBackAsync(Name, CompanyName, Address, Phone, Mobile, Email, Nothing)
        End Sub
        
        Public Overloads Sub InsertbVATFeedBackAsync(ByVal Name As String, ByVal CompanyName As String, ByVal Address As String, ByVal Phone As String, ByVal Mobile As String, ByVal Email As String, ByVal userState As Object)
            ' Same lazy delegate creation as in AddAllMailsAsync, kept in a field of its own for
            ' this operation.
            If (Me.InsertbVATFeedBackOperationCompleted Is Nothing) Then
                Me.InsertbVATFeedBackOperationCompleted = AddressOf Me.OnInsertbVATFeedBackOperationCompleted
            End If
            ' The array order here must stay identical to the one in InsertbVATFeedBack, because
            ' position decides which element each value is written to.
            Me.InvokeAsync("InsertbVATFeedBack", New Object() {Name, CompanyName, Address, Phone, Mobile, Email}, Me.InsertbVATFeedBackOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises InsertbVATFeedBackCompleted with outcome-only args, because the operation returns
        ''' nothing.
        ''' </summary>
        Private Sub OnInsertbVATFeedBackOperationCompleted(ByVal arg As Object)
            If (Not (Me.InsertbVATFeedBackCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InsertbVATFeedBackCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' InsertDemoFeedback sends ten values. ExistingCustomer is the only non-string one and is
        ''' written as an xs:double, so an Integer passed by a caller widens to Double without loss.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertDemoFeedback", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub InsertDemoFeedback(ByVal ContactPerson As String, ByVal CompanyName As String, ByVal Address As String, ByVal Phone As String, ByVal Mobile As String, ByVal Email As String, ByVal Product As String, ByVal ExistingCustomer As Double, ByVal ExecutiveName As String, ByVal DemoFor As String)
            ' Ten values in parameter order. Inserting a parameter in the signature also requires
            ' inserting its value at the same position here and in InsertDemoFeedbackAsync.
            Me.Invoke("InsertDemoFeedback", New Object() {ContactPerson, CompanyName, Address, Phone, Mobile, Email, Product, ExistingCustomer, ExecutiveName, DemoFor})
        End Sub
        
        Public Overloads Sub InsertDemoFeedbackAsync(ByVal ContactPerson As String, ByVal CompanyName As String, ByVal Address As String, ByVal Phone As String, ByVal Mobile As String, ByVal Email As String, ByVal Product As String, ByVal ExistingCustomer As Double, ByVal ExecutiveName As String, ByVal DemoFor As String)
            ' Forwards all ten values plus a Nothing userState to the full overload.
            Me.InsertDemoFeedbackAsync(ContactPerson, CompanyName, Address, Phone, Mobile, Email, Product, ExistingCustomer, ExecutiveName, DemoFor, Nothing)
        End Sub
        
        Public Overloads Sub InsertDemoFeedbackAsync(ByVal ContactPerson As String, ByVal CompanyName As String, ByVal Address As String, ByVal Phone As String, ByVal Mobile As String, ByVal Email As String, ByVal Product As String, ByVal ExistingCustomer As Double, ByVal ExecutiveName As String, ByVal DemoFor As String, ByVal userState As Object)
            If (Me.InsertDemoFeedbackOperationCompleted Is Nothing) Then
                ' The delegate is created once per proxy and reused for every later
                ' InsertDemoFeedbackAsync call.
                Me.InsertDemoFeedbackOperationCompleted = AddressOf Me.OnInsertDemoFeedbackOperationCompleted
            End If
            ' The array must match the order in InsertDemoFeedback exactly, or values land under
            ' the wrong element names.
            Me.InvokeAsync("InsertDemoFeedback", New Object() {ContactPerson, CompanyName, Address, Phone, Mobile, Email, Product, ExistingCustomer, ExecutiveName, DemoFor}, Me.InsertDemoFeedbackOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Outcome-only completion, because InsertDemoFeedback returns nothing.
        ''' </summary>
        Private Sub OnInsertDemoFeedbackOperationCompleted(ByVal arg As Object)
            If (Not (Me.InsertDemoFeedbackCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InsertDemoFeedbackCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CompanyID is a Short. Under Option Strict Off an Integer argument converts implicitly,
        ''' and one outside -32768 to 32767 throws OverflowException at the call site before any
        ''' request is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getBalanceSMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getBalanceSMS(ByVal CompanyID As Short) As Double
            ' CompanyID is boxed as a Short and written as an xs:short element.
            Dim results() As Object = Me.Invoke("getBalanceSMS", New Object() {CompanyID})
            ' The balance arrives as xs:double and is unboxed here.
            Return CType(results(0),Double)
        End Function
        
        Public Overloads Sub getBalanceSMSAsync(ByVal CompanyID As Short)
            ' Forwards with a Nothing userState.
            Me.getBalanceSMSAsync(CompanyID, Nothing)
        End Sub
        
        Public Overloads Sub getBalanceSMSAsync(ByVal CompanyID As Short, ByVal userState As Object)
            If (Me.getBalanceSMSOperationCompleted Is Nothing) Then
                ' Same lazy delegate creation as in the other Async methods, kept in a field of
                ' its own.
                Me.getBalanceSMSOperationCompleted = AddressOf Me.OngetBalanceSMSOperationCompleted
            End If
            ' Returns at once, and the balance arrives later through getBalanceSMSCompleted.
            Me.InvokeAsync("getBalanceSMS", New Object() {CompanyID}, Me.getBalanceSMSOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds getBalanceSMSCompletedEventArgs from Results only when a handler is attached.
        ''' </summary>
        Private Sub OngetBalanceSMSOperationCompleted(ByVal arg As Object)
            If (Not (Me.getBalanceSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This event args type receives Results so the handler can read the Double
                ' balance.
                RaiseEvent getBalanceSMSCompleted(Me, New getBalanceSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' newgetBalanceSMS adds Place, a second Short, after CompanyID. Both have the same range
        ''' limit, and both go out in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/newgetBalanceSMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function newgetBalanceSMS(ByVal CompanyID As Short, ByVal Place As Short) As Double
            ' The two Shorts are boxed in parameter order, CompanyID first and Place second.
            Dim results() As Object = Me.Invoke("newgetBalanceSMS", New Object() {CompanyID, Place})
            ' The same unboxing as in getBalanceSMS. The Double is returned as received, so a
            ' balance of 12.5 comes back as 12.5 with no rounding.
            Return CType(results(0),Double)
        End Function
        
        Public Overloads Sub newgetBalanceSMSAsync(ByVal CompanyID As Short, ByVal Place As Short)
            ' Forwards with a Nothing userState.
            Me.newgetBalanceSMSAsync(CompanyID, Place, Nothing)
        End Sub
        
        Public Overloads Sub newgetBalanceSMSAsync(ByVal CompanyID As Short, ByVal Place As Short, ByVal userState As Object)
            If (Me.newgetBalanceSMSOperationCompleted Is Nothing) Then
                ' Lazy delegate for newgetBalanceSMS, separate from the one used by getBalanceSMS.
                Me.newgetBalanceSMSOperationCompleted = AddressOf Me.OnnewgetBalanceSMSOperationCompleted
            End If
            ' The array order must match the synchronous call: CompanyID, then Place.
            Me.InvokeAsync("newgetBalanceSMS", New Object() {CompanyID, Place}, Me.newgetBalanceSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnnewgetBalanceSMSOperationCompleted(ByVal arg As Object)
            ' Results is passed on so the handler can read the Double balance.
            If (Not (Me.newgetBalanceSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent newgetBalanceSMSCompleted(Me, New newgetBalanceSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Here MobileDetail is a plain String, unlike the SMSDetail object taken by
        ''' SendBulkSMSWithoutDeletenew. The parameter named sender is the SOAP element sender and
        ''' has nothing to do with the sender argument of event handlers.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendBulkSMSWithoutDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendBulkSMSWithoutDelete(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String)
            ' Seven values in parameter order. CompanyID goes out as xs:short and AdminId as
            ' xs:double.
            Me.Invoke("SendBulkSMSWithoutDelete", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation})
        End Sub
        
        Public Overloads Sub SendBulkSMSWithoutDeleteAsync(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String)
            ' Forwards with a Nothing userState.
            Me.SendBulkSMSWithoutDeleteAsync(CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation, Nothing)
        End Sub
        
        Public Overloads Sub SendBulkSMSWithoutDeleteAsync(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String, ByVal userState As Object)
            If (Me.SendBulkSMSWithoutDeleteOperationCompleted Is Nothing) Then
                ' Lazy delegate for this operation only.
                Me.SendBulkSMSWithoutDeleteOperationCompleted = AddressOf Me.OnSendBulkSMSWithoutDeleteOperationCompleted
            End If
            ' The array order must match SendBulkSMSWithoutDelete exactly.
            Me.InvokeAsync("SendBulkSMSWithoutDelete", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation}, Me.SendBulkSMSWithoutDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendBulkSMSWithoutDeleteOperationCompleted(ByVal arg As Object)
            ' Outcome-only completion, because the operation returns nothing.
            If (Not (Me.SendBulkSMSWithoutDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendBulkSMSWithoutDeleteCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The MobileDetail element here holds a nested SMSDetail whose Mobiledetail property
        ''' becomes a child element. The server therefore receives a different XML shape under the
        ''' same element name as in SendBulkSMSWithoutDelete.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendBulkSMSWithoutDeletenew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendBulkSMSWithoutDeletenew(ByVal CompanyID As Short, ByVal MobileDetail As SMSDetail, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String)
            ' The SMSDetail instance is serialized with its properties at the moment Invoke runs,
            ' so changes made to it after the call returns do not affect the request.
            Me.Invoke("SendBulkSMSWithoutDeletenew", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation})
        End Sub
        
        Public Overloads Sub SendBulkSMSWithoutDeletenewAsync(ByVal CompanyID As Short, ByVal MobileDetail As SMSDetail, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String)
            ' Forwards with a Nothing userState.
            Me.SendBulkSMSWithoutDeletenewAsync(CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation, Nothing)
        End Sub
        
        Public Overloads Sub SendBulkSMSWithoutDeletenewAsync(ByVal CompanyID As Short, ByVal MobileDetail As SMSDetail, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String, ByVal userState As Object)
            If (Me.SendBulkSMSWithoutDeletenewOperationCompleted Is Nothing) Then
                ' Lazy delegate for the ...new variant, separate from SendBulkSMSWithoutDelete's.
                Me.SendBulkSMSWithoutDeletenewOperationCompleted = AddressOf Me.OnSendBulkSMSWithoutDeletenewOperationCompleted
            End If
            ' InvokeAsync serializes MobileDetail some time after this method returns, so changing
            ' the SMSDetail before completion may alter what is sent.
            Me.InvokeAsync("SendBulkSMSWithoutDeletenew", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation}, Me.SendBulkSMSWithoutDeletenewOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendBulkSMSWithoutDeletenewOperationCompleted(ByVal arg As Object)
            ' Outcome-only completion for the ...new variant.
            If (Not (Me.SendBulkSMSWithoutDeletenewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendBulkSMSWithoutDeletenewCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ActivateSenderID sends one string, SenderName, and expects one string back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateSenderID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateSenderID(ByVal SenderName As String) As String
            Dim results() As Object = Me.Invoke("ActivateSenderID", New Object() {SenderName})
            ' If the returned element is nil, results(0) is Nothing and CType to String gives
            ' Nothing, so a caller must handle a Nothing result.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ActivateSenderIDAsync(ByVal SenderName As String)
            ' Forwards with a Nothing userState.
            Me.ActivateSenderIDAsync(SenderName, Nothing)
        End Sub
        
        Public Overloads Sub ActivateSenderIDAsync(ByVal SenderName As String, ByVal userState As Object)
            If (Me.ActivateSenderIDOperationCompleted Is Nothing) Then
                ' Lazy delegate for ActivateSenderID.
                Me.ActivateSenderIDOperationCompleted = AddressOf Me.OnActivateSenderIDOperationCompleted
            End If
            ' A single-value array, because the operation has only SenderName.
            Me.InvokeAsync("ActivateSenderID", New Object() {SenderName}, Me.ActivateSenderIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateSenderIDOperationCompleted(ByVal arg As Object)
            ' Results is passed through so the handler can read the returned string.
            If (Not (Me.ActivateSenderIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateSenderIDCompleted(Me, New ActivateSenderIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SendBulkSMS takes the same seven parameters as SendBulkSMSWithoutDelete but uses its own
        ''' action URI, so the server routes it to a separate operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendBulkSMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendBulkSMS(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String)
            ' Seven values in parameter order. MobileDetail is a String here as well.
            Me.Invoke("SendBulkSMS", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation})
        End Sub
        
        Public Overloads Sub SendBulkSMSAsync(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String)
            ' Forwards with a Nothing userState.
            Me.SendBulkSMSAsync(CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation, Nothing)
        End Sub
        
        Public Overloads Sub SendBulkSMSAsync(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String, ByVal userState As Object)
            If (Me.SendBulkSMSOperationCompleted Is Nothing) Then
                ' Lazy delegate for SendBulkSMS.
                Me.SendBulkSMSOperationCompleted = AddressOf Me.OnSendBulkSMSOperationCompleted
            End If
            ' The array order must match SendBulkSMS exactly.
            Me.InvokeAsync("SendBulkSMS", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation}, Me.SendBulkSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendBulkSMSOperationCompleted(ByVal arg As Object)
            ' Outcome-only completion, because SendBulkSMS returns nothing.
            If (Not (Me.SendBulkSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendBulkSMSCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base CancelAsync is Protected, and Shadows republishes it as Public. It cancels the
        ''' pending call started with the same userState, and that call's completed event then fires
        ''' with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The same userState given to an ...Async call must be passed here, because the base
            ' class looks up the pending call by that object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides from a URL string whether it names a non-privileged port on the host localhost.
        ''' For example, host LocalHost with port 8080 returns True, because the host comparison
        ''' ignores case and 8080 is at least 1024.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty instance itself, returns False before parsing. Any
            ' other string must be an absolute URI, or the Uri constructor throws
            ' UriFormatException.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Parsing here fixes Host and Port. For a URI written without a port, Port takes the
            ' scheme default, which is 80 for http.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Every URL that reaches this point failed the host or port test.
            Return false
        End Function
        
    End Class
    
    ''' <summary>
    ''' IsNullable false means a Nothing instance is not written as an xsi:nil root element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class AuthHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Serialized as the UserName child element of the header.
        ''' </summary>
        Private userNameField As String
        
        ''' <summary>
        ''' Serialized as the Password child element, in the order the properties are declared.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' Backing field for AnyAttr. It stays Nothing unless extra attributes were read or
        ''' assigned.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' The property name is the XML element name, so renaming it changes the header the server
        ''' receives.
        ''' </summary>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Password is declared after UserName, so its element follows UserName's in the header.
        ''' </summary>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Collects attributes on the header element that map to no property, so they survive a
        ''' read and a rewrite. It is Nothing when there are none.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' SMSDetail wraps one string so it can be sent as a nested element, as
    ''' SendBulkSMSWithoutDeletenew does.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class SMSDetail
        
        ''' <summary>
        ''' Backing field for Mobiledetail. It is Nothing until set.
        ''' </summary>
        Private mobiledetailField As String
        
        ''' <summary>
        ''' The element name is Mobiledetail, exactly as spelled. XML names are case-sensitive, so
        ''' renaming it to MobileDetail would produce a different element.
        ''' </summary>
        Public Property Mobiledetail() As String
            Get
                Return Me.mobiledetailField
            End Get
            Set
                Me.mobiledetailField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' TDSData maps one complex type in the service namespace. Its properties are written in
    ''' declaration order and must keep that order to match the sequence the server expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class TDSData
        
        ''' <summary>
        ''' Backing field for CDKey. String fields stay Nothing when their element is absent.
        ''' </summary>
        Private cDKeyField As String
        
        ''' <summary>
        ''' Backing field for the lower-case name property.
        ''' </summary>
        Private nameField As String
        
        Private tanField As String
        
        Private tdsreturnField As String
        
        ''' <summary>
        ''' Integer fields default to 0 when the element is absent from the XML, so a missing value
        ''' and a real 0 look the same.
        ''' </summary>
        Private quarterField As Integer
        
        Private rowcountField As Integer
        
        Private yearField As Integer
        
        ''' <summary>
        ''' The element name is CDKey, spelled exactly as the property.
        ''' </summary>
        Public Property CDKey() As String
            Get
                Return Me.cDKeyField
            End Get
            Set
                Me.cDKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The lower-case property names in this class are the element names, so changing name to
        ''' Name changes the XML.
        ''' </summary>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' tan is carried as a string with no format check in this class.
        ''' </summary>
        Public Property tan() As String
            Get
                Return Me.tanField
            End Get
            Set
                Me.tanField = value
            End Set
        End Property
        
        ''' <summary>
        ''' tdsreturn is a plain string, and its element name keeps the lower-case spelling.
        ''' </summary>
        Public Property tdsreturn() As String
            Get
                Return Me.tdsreturnField
            End Get
            Set
                Me.tdsreturnField = value
            End Set
        End Property
        
        ''' <summary>
        ''' quarter is a plain Integer with no range check in this class.
        ''' </summary>
        Public Property quarter() As Integer
            Get
                Return Me.quarterField
            End Get
            Set
                Me.quarterField = value
            End Set
        End Property
        
        ''' <summary>
        ''' rowcount is an Integer, so it cannot hold a value above 2147483647.
        ''' </summary>
        Public Property rowcount() As Integer
            Get
                Return Me.rowcountField
            End Get
            Set
                Me.rowcountField = value
            End Set
        End Property
        
        ''' <summary>
        ''' year is an Integer here, while ActData's _Year is a Double.
        ''' </summary>
        Public Property year() As Integer
            Get
                Return Me.yearField
            End Get
            Set
                Me.yearField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' softwareinfo mixes String, Double and Decimal members. Each is written in the XML form of
    ''' its declared type, in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class softwareinfo
        
        ''' <summary>
        ''' Backing field for CDKey. It is Nothing when the element is absent.
        ''' </summary>
        Private cDKeyField As String
        
        ''' <summary>
        ''' LoginDate is a Double, not a DateTime, so the value is carried as a plain number and the
        ''' serializer applies no date conversion.
        ''' </summary>
        Private loginDateField As Double
        
        ''' <summary>
        ''' RevNo is a Decimal, so it keeps exact decimal digits. The Double fields beside it may
        ''' round.
        ''' </summary>
        Private revNoField As Decimal
        
        ''' <summary>
        ''' CdKeyFirst is a Double and defaults to 0 when its element is absent.
        ''' </summary>
        Private cdKeyFirstField As Double
        
        ''' <summary>
        ''' LoginTime is a String, so its text passes through unparsed, unlike the numeric
        ''' LoginDate.
        ''' </summary>
        Private loginTimeField As String
        
        ''' <summary>
        ''' TotalAssessee is a Double, so a count such as 150 is sent as a double value.
        ''' </summary>
        Private totalAssesseeField As Double
        
        ''' <summary>
        ''' Backing field for CompName.
        ''' </summary>
        Private compNameField As String
        
        Public Property CDKey() As String
            Get
                Return Me.cDKeyField
            End Get
            Set
                Me.cDKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Whatever number is set here is sent unchanged.
        ''' </summary>
        Public Property LoginDate() As Double
            Get
                Return Me.loginDateField
            End Get
            Set
                Me.loginDateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sent as xs:decimal, so a value such as 2.10 keeps its digits exactly.
        ''' </summary>
        Public Property RevNo() As Decimal
            Get
                Return Me.revNoField
            End Get
            Set
                Me.revNoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sent as xs:double.
        ''' </summary>
        Public Property CdKeyFirst() As Double
            Get
                Return Me.cdKeyFirstField
            End Get
            Set
                Me.cdKeyFirstField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name LoginTime.
        ''' </summary>
        Public Property LoginTime() As String
            Get
                Return Me.loginTimeField
            End Get
            Set
                Me.loginTimeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Defaults to 0 when absent, so a missing total and a real 0 cannot be told apart.
        ''' </summary>
        Public Property TotalAssessee() As Double
            Get
                Return Me.totalAssesseeField
            End Get
            Set
                Me.totalAssesseeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name CompName.
        ''' </summary>
        Public Property CompName() As String
            Get
                Return Me.compNameField
            End Get
            Set
                Me.compNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' SoftwareInfo_Ext repeats CDKey and CdKeyFirst from softwareinfo but is a separate type with
    ''' its own element sequence.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class SoftwareInfo_Ext
        
        ''' <summary>
        ''' Backing field for CDKey.
        ''' </summary>
        Private cDKeyField As String
        
        ''' <summary>
        ''' Bit is a String, so no numeric check applies to it in this class.
        ''' </summary>
        Private bitField As String
        
        ''' <summary>
        ''' OS is carried as free text.
        ''' </summary>
        Private osField As String
        
        ''' <summary>
        ''' RAM is a Double, so it is sent as an xs:double number.
        ''' </summary>
        Private rAMField As Double
        
        ''' <summary>
        ''' A Double that defaults to 0 when absent.
        ''' </summary>
        Private cdKeyFirstField As Double
        
        ''' <summary>
        ''' FrameWork is carried as free text.
        ''' </summary>
        Private frameWorkField As String
        
        Public Property CDKey() As String
            Get
                Return Me.cDKeyField
            End Get
            Set
                Me.cDKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name Bit.
        ''' </summary>
        Public Property Bit() As String
            Get
                Return Me.bitField
            End Get
            Set
                Me.bitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name OS, in upper case.
        ''' </summary>
        Public Property OS() As String
            Get
                Return Me.osField
            End Get
            Set
                Me.osField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sent as an xs:double. A value such as 4 is written as a double.
        ''' </summary>
        Public Property RAM() As Double
            Get
                Return Me.rAMField
            End Get
            Set
                Me.rAMField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same element name and type as softwareinfo's CdKeyFirst, but it belongs to this type.
        ''' </summary>
        Public Property CdKeyFirst() As Double
            Get
                Return Me.cdKeyFirstField
            End Get
            Set
                Me.cdKeyFirstField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name FrameWork, with its capital W.
        ''' </summary>
        Public Property FrameWork() As String
            Get
                Return Me.frameWorkField
            End Get
            Set
                Me.frameWorkField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' BannerDetail holds two Boolean flags, three strings and an Integer id, serialized in
    ''' declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class BannerDetail
        
        ''' <summary>
        ''' Boolean fields default to False when the element is absent, so an unset Status or
        ''' ShowBanner reads as False.
        ''' </summary>
        Private statusField As Boolean
        
        ''' <summary>
        ''' Message is Nothing when its element is absent.
        ''' </summary>
        Private messageField As String
        
        ''' <summary>
        ''' Banner is carried as a plain string.
        ''' </summary>
        Private bannerField As String
        
        ''' <summary>
        ''' BannerLink is carried as a plain string and is not parsed as a Uri in this class.
        ''' </summary>
        Private bannerLinkField As String
        
        ''' <summary>
        ''' ProductId here is an Integer, while AddAllMails takes its ProductID as a Double.
        ''' </summary>
        Private productIdField As Integer
        
        ''' <summary>
        ''' Defaults to False like Status, so an absent element reads as hide.
        ''' </summary>
        Private showBannerField As Boolean
        
        ''' <summary>
        ''' Element name Status.
        ''' </summary>
        Public Property Status() As Boolean
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name Message.
        ''' </summary>
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name Banner.
        ''' </summary>
        Public Property Banner() As String
            Get
                Return Me.bannerField
            End Get
            Set
                Me.bannerField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name BannerLink.
        ''' </summary>
        Public Property BannerLink() As String
            Get
                Return Me.bannerLinkField
            End Get
            Set
                Me.bannerLinkField = value
            End Set
        End Property
        
        ''' <summary>
        ''' An Integer, so a caller holding AddAllMails' Double ProductID has to narrow it. A value
        ''' such as 3.7 rounds to 4 when converted with CInt.
        ''' </summary>
        Public Property ProductId() As Integer
            Get
                Return Me.productIdField
            End Get
            Set
                Me.productIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element name ShowBanner.
        ''' </summary>
        Public Property ShowBanner() As Boolean
            Get
                Return Me.showBannerField
            End Get
            Set
                Me.showBannerField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' ActData's property names begin with an underscore, and the XML element names keep it, for
    ''' example _cdKey.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ActData
        
        ''' <summary>
        ''' Backing field for _cdKey.
        ''' </summary>
        Private _cdKeyField As String
        
        ''' <summary>
        ''' Backing field for _regKey.
        ''' </summary>
        Private _regKeyField As String
        
        ''' <summary>
        ''' A Double, unlike TDSData's Integer year.
        ''' </summary>
        Private _YearField As Double
        
        ''' <summary>
        ''' An Integer that defaults to 0 when absent.
        ''' </summary>
        Private _NoOfUserField As Integer
        
        ''' <summary>
        ''' The element name is _cdKey, with the underscore and lower-case c.
        ''' </summary>
        Public Property _cdKey() As String
            Get
                Return Me._cdKeyField
            End Get
            Set
                Me._cdKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is _regKey.
        ''' </summary>
        Public Property _regKey() As String
            Get
                Return Me._regKeyField
            End Get
            Set
                Me._regKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sent as an xs:double.
        ''' </summary>
        Public Property _Year() As Double
            Get
                Return Me._YearField
            End Get
            Set
                Me._YearField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sent as an xs:int.
        ''' </summary>
        Public Property _NoOfUser() As Integer
            Get
                Return Me._NoOfUserField
            End Get
            Set
                Me._NoOfUserField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class todo
        
        ''' <summary>
        ''' Backing field for rlri. It is Nothing when absent.
        ''' </summary>
        Private rlriField As String
        
        ''' <summary>
        ''' Backing field for rlai.
        ''' </summary>
        Private rlaiField As String
        
        ''' <summary>
        ''' nou defaults to 0 when absent, like the other Integer fields.
        ''' </summary>
        Private nouField As Integer
        
        ''' <summary>
        ''' The element name is rlri, exactly as spelled.
        ''' </summary>
        Public Property rlri() As String
            Get
                Return Me.rlriField
            End Get
            Set
                Me.rlriField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is rlai.
        ''' </summary>
        Public Property rlai() As String
            Get
                Return Me.rlaiField
            End Get
            Set
                Me.rlaiField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is nou, and it is sent as an xs:int.
        ''' </summary>
        Public Property nou() As Integer
            Get
                Return Me.nouField
            End Get
            Set
                Me.nouField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' DomainDetails pairs a numeric CompID with a Place value of type Places, in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class DomainDetails
        
        ''' <summary>
        ''' CompID is a Double here, while the SMS operations take their CompanyID as a Short.
        ''' </summary>
        Private compIDField As Double
        
        ''' <summary>
        ''' Place is serialized according to the Places type, under the element name Place.
        ''' </summary>
        Private placeField As Places
        
        ''' <summary>
        ''' Sent as an xs:double. A caller passing it to the SMS operations must narrow it to a
        ''' Short, which throws OverflowException above 32767.
        ''' </summary>
        Public Property CompID() As Double
            Get
                Return Me.compIDField
            End Get
            Set
                Me.compIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The value is written under the element name Place, in the form the Places type defines.
        ''' </summary>
        Public Property Place() As Places
            Get
                Return Me.placeField
            End Get
            Set
                Me.placeField = value
            End Set
        End Property
    End Class
    
End Namespace
