' Client-side SOAP calls for the remote service's DND SMS, registration key, SMS sender name,
' domain and payroll operations, each offered as a blocking call, an asynchronous call and a
' private completion handler. A blocking call passes the operation name and a positional argument
' array to SoapHttpClientProtocol.Invoke, then casts element 0 of the reply array to its declared
' return type. An asynchronous call stores a per-operation callback delegate in a field the first
' time it runs, then starts InvokeAsync with the same name, arguments and optional caller token.
' When the reply arrives, the matching On...Completed handler wraps the framework's
' InvokeCompletedEventArgs in the operation's own event args and raises the Completed event. Every
' operation except testSMS sends the AuthHeaderValue member as a SOAP header.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Passing Nothing as userState means the caller gets no token back in the Completed event,
        ''' so it cannot tell overlapping setDNDSMSService calls apart or cancel one by token.
        ''' </summary>
        Public Overloads Sub setDNDSMSServiceAsync(ByVal CompanyID As Double, ByVal UserName As String)
            Me.setDNDSMSServiceAsync(CompanyID, UserName, Nothing)
        End Sub
        
        ''' <summary>
        ''' The string "setDNDSMSService" must match a method on this proxy that carries the SOAP
        ''' attributes, because InvokeAsync reads the action, namespaces and header binding from
        ''' that method's metadata.
        ''' </summary>
        Public Overloads Sub setDNDSMSServiceAsync(ByVal CompanyID As Double, ByVal UserName As String, ByVal userState As Object)
            ' The delegate is created once and then reused for every later setDNDSMSService call
            ' on this instance, so repeated calls add no new allocations.
            If (Me.setDNDSMSServiceOperationCompleted Is Nothing) Then
                Me.setDNDSMSServiceOperationCompleted = AddressOf Me.OnsetDNDSMSServiceOperationCompleted
            End If
            ' Arguments are positional: CompanyID is boxed as a Double and UserName as a String,
            ' in the same order as the target method's parameters, and that order fixes the order
            ' of the wrapped request elements.
            Me.InvokeAsync("setDNDSMSService", New Object() {CompanyID, UserName}, Me.setDNDSMSServiceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync runs this handler through the SynchronizationContext it captured when the
        ''' call started, so in a UI app subscribers run on the thread that started the call.
        ''' </summary>
        Private Sub OnsetDNDSMSServiceOperationCompleted(ByVal arg As Object)
            ' Reading the hidden backing field first means the event args are only built when
            ' someone has subscribed.
            If (Not (Me.setDNDSMSServiceCompletedEvent) Is Nothing) Then
                ' The reply values, any fault, the cancel flag and the caller's token all come
                ' from the framework's args and are handed over unchanged.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent setDNDSMSServiceCompleted(Me, New setDNDSMSServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SoapHeader binds the AuthHeaderValue member to the request header, and the wrapped
        ''' literal style puts CompanyID and UserName inside a removeDNDSMSService element under the
        ''' tempuri.org namespace, so renaming a parameter changes the XML element the server sees.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/removeDNDSMSService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Overloads Function removeDNDSMSService(ByVal CompanyID As Double, ByVal UserName As String) As Boolean
            ' Invoke blocks until the reply arrives and throws on a SOAP fault or transport error
            ' instead of returning, so nothing below runs on failure.
            Dim results() As Object = Me.Invoke("removeDNDSMSService", New Object() {CompanyID, UserName})
            ' If the reply element is empty, results(0) is Nothing, and CType(Nothing, Boolean)
            ' gives False, so an empty reply cannot be told apart from a real False.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' This is the token-less form of the removeDNDSMSService async call; the result arrives
        ''' only through the removeDNDSMSServiceCompleted event.
        ''' </summary>
        Public Overloads Sub removeDNDSMSServiceAsync(ByVal CompanyID As Double, ByVal UserName As String)
            Me.removeDNDSMSServiceAsync(CompanyID, UserName, Nothing)
        End Sub
        
        ''' <summary>
        ''' For several removeDNDSMSService calls in flight at once, give each its own userState;
        ''' CancelAsync also takes that same object to pick which call to cancel.
        ''' </summary>
        Public Overloads Sub removeDNDSMSServiceAsync(ByVal CompanyID As Double, ByVal UserName As String, ByVal userState As Object)
            If (Me.removeDNDSMSServiceOperationCompleted Is Nothing) Then
                Me.removeDNDSMSServiceOperationCompleted = AddressOf Me.OnremoveDNDSMSServiceOperationCompleted
            End If
            ' The two-element array {CompanyID, UserName} must stay in step with the parameter
            ' list of the removeDNDSMSService method above.
            Me.InvokeAsync("removeDNDSMSService", New Object() {CompanyID, UserName}, Me.removeDNDSMSServiceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The Results array passed on here holds the Boolean reply at index 0 on success and comes
        ''' from the same reply shape that the blocking call reads.
        ''' </summary>
        Private Sub OnremoveDNDSMSServiceOperationCompleted(ByVal arg As Object)
            If (Not (Me.removeDNDSMSServiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent removeDNDSMSServiceCompleted(Me, New removeDNDSMSServiceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes no arguments, so the wrapped request element is sent with no
        ''' children, while the AuthHeaderValue header is still attached.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getAllDNDActivatedCompany", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getAllDNDActivatedCompany() As System.Data.DataSet
            ' New Object(-1) {} makes a zero-length array, since -1 is the upper bound; it has to
            ' match the method's empty parameter list.
            Dim results() As Object = Me.Invoke("getAllDNDActivatedCompany", New Object(-1) {})
            ' The DataSet comes back deserialized from the reply and belongs to the caller; it is
            ' Nothing if the server returned no dataset element.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token, so getAllDNDActivatedCompanyCompleted handlers receive
        ''' UserState = Nothing.
        ''' </summary>
        Public Overloads Sub getAllDNDActivatedCompanyAsync()
            Me.getAllDNDActivatedCompanyAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The token is taken as given and handed back unchanged in the completion args; nothing in
        ''' this class reads it.
        ''' </summary>
        Public Overloads Sub getAllDNDActivatedCompanyAsync(ByVal userState As Object)
            If (Me.getAllDNDActivatedCompanyOperationCompleted Is Nothing) Then
                Me.getAllDNDActivatedCompanyOperationCompleted = AddressOf Me.OngetAllDNDActivatedCompanyOperationCompleted
            End If
            ' The same empty argument array as the blocking call is used here, because both paths
            ' serialize against the one method signature.
            Me.InvokeAsync("getAllDNDActivatedCompany", New Object(-1) {}, Me.getAllDNDActivatedCompanyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The dataset reaches subscribers inside Results at index 0; if Error is set, that array
        ''' is not a usable reply.
        ''' </summary>
        Private Sub OngetAllDNDActivatedCompanyOperationCompleted(ByVal arg As Object)
            If (Not (Me.getAllDNDActivatedCompanyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getAllDNDActivatedCompanyCompleted(Me, New getAllDNDActivatedCompanyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both keys travel as string elements named CdKey and RegKey inside the wrapped
        ''' CheckLastRegistration request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckLastRegistration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Overloads Function CheckLastRegistration(ByVal CdKey As String, ByVal RegKey As String) As Boolean
            ' The array order {CdKey, RegKey} matches the parameter order; swapping them would
            ' send each value under the other's element name.
            Dim results() As Object = Me.Invoke("CheckLastRegistration", New Object() {CdKey, RegKey})
            ' A missing reply value becomes False through CType, so False covers both a real
            ' negative answer and an empty reply.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' With no token, concurrent CheckLastRegistration calls complete with identical UserState
        ''' values and can only be told apart by order of arrival, which is not guaranteed.
        ''' </summary>
        Public Overloads Sub CheckLastRegistrationAsync(ByVal CdKey As String, ByVal RegKey As String)
            Me.CheckLastRegistrationAsync(CdKey, RegKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' The two-argument array matches CheckLastRegistration's two string parameters, and the
        ''' callback field is filled on first use.
        ''' </summary>
        Public Overloads Sub CheckLastRegistrationAsync(ByVal CdKey As String, ByVal RegKey As String, ByVal userState As Object)
            If (Me.CheckLastRegistrationOperationCompleted Is Nothing) Then
                Me.CheckLastRegistrationOperationCompleted = AddressOf Me.OnCheckLastRegistrationOperationCompleted
            End If
            Me.InvokeAsync("CheckLastRegistration", New Object() {CdKey, RegKey}, Me.CheckLastRegistrationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handlers receive the same three inputs as the other operations, Results, Error and
        ''' Cancelled, plus the caller's token, all wrapped in
        ''' CheckLastRegistrationCompletedEventArgs.
        ''' </summary>
        Private Sub OnCheckLastRegistrationOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckLastRegistrationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckLastRegistrationCompleted(Me, New CheckLastRegistrationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is a single-argument check that is sent as a CdKey element under the
        ''' AuthHeaderValue header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckCDKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Overloads Function CheckCDKey(ByVal CdKey As String) As Boolean
            Dim results() As Object = Me.Invoke("CheckCDKey", New Object() {CdKey})
            ' As with the other Boolean replies, Nothing converts to False here, so a server that
            ' sends no value reads as a rejected key.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Delegates to the token-taking overload with Nothing; the reply is delivered only through
        ''' CheckCDKeyCompleted.
        ''' </summary>
        Public Overloads Sub CheckCDKeyAsync(ByVal CdKey As String)
            Me.CheckCDKeyAsync(CdKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback field is checked for Nothing on each call, but only the first call on this
        ''' instance assigns it.
        ''' </summary>
        Public Overloads Sub CheckCDKeyAsync(ByVal CdKey As String, ByVal userState As Object)
            If (Me.CheckCDKeyOperationCompleted Is Nothing) Then
                Me.CheckCDKeyOperationCompleted = AddressOf Me.OnCheckCDKeyOperationCompleted
            End If
            Me.InvokeAsync("CheckCDKey", New Object() {CdKey}, Me.CheckCDKeyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' If no handler is attached when the reply arrives, the result is dropped; the call itself
        ''' has still run on the server.
        ''' </summary>
        Private Sub OnCheckCDKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckCDKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckCDKeyCompleted(Me, New CheckCDKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike every other operation here, this one has no SoapHeader attribute, so
        ''' AuthHeaderValue is not sent with testSMS requests.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/testSMS", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function testSMS(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String) As String
            ' Seven values are packed in parameter order; CompanyID goes as a Short and AdminId as
            ' a Double, and the element types on the wire follow those CLR types.
            Dim results() As Object = Me.Invoke("testSMS", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation})
            ' A missing reply string stays Nothing after the cast, so callers should expect
            ' Nothing as well as text.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all seven arguments unchanged and adds a Nothing token as the eighth.
        ''' </summary>
        Public Overloads Sub testSMSAsync(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String)
            Me.testSMSAsync(CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument array must list the seven values in the same order as the testSMS function,
        ''' because positions, not names, map values to request elements.
        ''' </summary>
        Public Overloads Sub testSMSAsync(ByVal CompanyID As Short, ByVal MobileDetail As String, ByVal AdminId As Double, ByVal TextMsg As String, ByVal sender As String, ByVal RelianceSenderNo As String, ByVal Salutation As String, ByVal userState As Object)
            If (Me.testSMSOperationCompleted Is Nothing) Then
                Me.testSMSOperationCompleted = AddressOf Me.OntestSMSOperationCompleted
            End If
            Me.InvokeAsync("testSMS", New Object() {CompanyID, MobileDetail, AdminId, TextMsg, sender, RelianceSenderNo, Salutation}, Me.testSMSOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The String reply, when present, is at Results index 0 of the args handed to
        ''' testSMSCompleted subscribers.
        ''' </summary>
        Private Sub OntestSMSOperationCompleted(ByVal arg As Object)
            If (Not (Me.testSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent testSMSCompleted(Me, New testSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The reply is deserialized into a DomainDetails instance by the XML serializer, using
        ''' that type's public members and attributes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getDomainDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getDomainDetail(ByVal DomainName As String) As DomainDetails
            Dim results() As Object = Me.Invoke("getDomainDetail", New Object() {DomainName})
            ' CType fails with an InvalidCastException if element 0 is not a DomainDetails; an
            ' empty reply gives Nothing.
            Return CType(results(0),DomainDetails)
        End Function
        
        ''' <summary>
        ''' Omitting the token means getDomainDetailCompleted handlers see UserState = Nothing.
        ''' </summary>
        Public Overloads Sub getDomainDetailAsync(ByVal DomainName As String)
            Me.getDomainDetailAsync(DomainName, Nothing)
        End Sub
        
        ''' <summary>
        ''' DomainName is sent as the only element of the wrapped request, in the same way as the
        ''' blocking call.
        ''' </summary>
        Public Overloads Sub getDomainDetailAsync(ByVal DomainName As String, ByVal userState As Object)
            If (Me.getDomainDetailOperationCompleted Is Nothing) Then
                Me.getDomainDetailOperationCompleted = AddressOf Me.OngetDomainDetailOperationCompleted
            End If
            Me.InvokeAsync("getDomainDetail", New Object() {DomainName}, Me.getDomainDetailOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The handler casts arg without checking it, relying on InvokeAsync always passing
        ''' InvokeCompletedEventArgs to this callback.
        ''' </summary>
        Private Sub OngetDomainDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.getDomainDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getDomainDetailCompleted(Me, New getDomainDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getMan", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getMan(ByVal txt As String) As todo
            Dim results() As Object = Me.Invoke("getMan", New Object() {txt})
            Return CType(results(0),todo)
        End Function
        
        ''' <summary>
        ''' The token-less overload; results come only through getManCompleted.
        ''' </summary>
        Public Overloads Sub getManAsync(ByVal txt As String)
            Me.getManAsync(txt, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback field for this operation is separate from getManNew's, so each operation
        ''' raises only its own event.
        ''' </summary>
        Public Overloads Sub getManAsync(ByVal txt As String, ByVal userState As Object)
            If (Me.getManOperationCompleted Is Nothing) Then
                Me.getManOperationCompleted = AddressOf Me.OngetManOperationCompleted
            End If
            Me.InvokeAsync("getMan", New Object() {txt}, Me.getManOperationCompleted, userState)
        End Sub
        
        Private Sub OngetManOperationCompleted(ByVal arg As Object)
            If (Not (Me.getManCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getManCompleted(Me, New getManCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This has the same signature and return type as getMan, but the SOAP action and wrapper
        ''' element are getManNew, so the server treats it as a separate operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getManNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getManNew(ByVal txt As String) As todo
            Dim results() As Object = Me.Invoke("getManNew", New Object() {txt})
            ' The cast works the same way as in getMan: Nothing passes through and any other type
            ' throws.
            Return CType(results(0),todo)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token, so getManNewCompleted handlers receive UserState =
        ''' Nothing.
        ''' </summary>
        Public Overloads Sub getManNewAsync(ByVal txt As String)
            Me.getManNewAsync(txt, Nothing)
        End Sub
        
        ''' <summary>
        ''' The name string "getManNew" picks the operation; a typo here would make InvokeAsync fail
        ''' to find the method metadata.
        ''' </summary>
        Public Overloads Sub getManNewAsync(ByVal txt As String, ByVal userState As Object)
            If (Me.getManNewOperationCompleted Is Nothing) Then
                Me.getManNewOperationCompleted = AddressOf Me.OngetManNewOperationCompleted
            End If
            Me.InvokeAsync("getManNew", New Object() {txt}, Me.getManNewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getManNewCompleted only when subscribers exist, otherwise the reply is discarded.
        ''' </summary>
        Private Sub OngetManNewOperationCompleted(ByVal arg As Object)
            If (Not (Me.getManNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getManNewCompleted(Me, New getManNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both Short arguments are sent as short elements named CompanyID and Place.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getSMSSenderName", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getSMSSenderName(ByVal CompanyID As Short, ByVal Place As Short) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("getSMSSenderName", New Object() {CompanyID, Place})
            ' The returned DataSet is Nothing when the server sends no dataset element.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' The token-less form; it passes Nothing through as userState.
        ''' </summary>
        Public Overloads Sub getSMSSenderNameAsync(ByVal CompanyID As Short, ByVal Place As Short)
            Me.getSMSSenderNameAsync(CompanyID, Place, Nothing)
        End Sub
        
        ''' <summary>
        ''' The order is {CompanyID, Place}; the set and delete operations below use the same pair,
        ''' placed after their own leading arguments.
        ''' </summary>
        Public Overloads Sub getSMSSenderNameAsync(ByVal CompanyID As Short, ByVal Place As Short, ByVal userState As Object)
            If (Me.getSMSSenderNameOperationCompleted Is Nothing) Then
                Me.getSMSSenderNameOperationCompleted = AddressOf Me.OngetSMSSenderNameOperationCompleted
            End If
            Me.InvokeAsync("getSMSSenderName", New Object() {CompanyID, Place}, Me.getSMSSenderNameOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The DataSet reply travels in Results(0) of getSMSSenderNameCompletedEventArgs.
        ''' </summary>
        Private Sub OngetSMSSenderNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.getSMSSenderNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getSMSSenderNameCompleted(Me, New getSMSSenderNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This sends four values, two strings followed by CompanyID and Place as Shorts, and
        ''' returns a Boolean result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/setSMSSenderName", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function setSMSSenderName(ByVal SenderName As String, ByVal MobileNumber As String, ByVal CompanyID As Short, ByVal Place As Short) As Boolean
            ' The element order in the request follows this array: SenderName, MobileNumber,
            ' CompanyID, Place.
            Dim results() As Object = Me.Invoke("setSMSSenderName", New Object() {SenderName, MobileNumber, CompanyID, Place})
            ' An empty reply converts to False here as well.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Appends Nothing as the fifth, userState argument and otherwise forwards unchanged.
        ''' </summary>
        Public Overloads Sub setSMSSenderNameAsync(ByVal SenderName As String, ByVal MobileNumber As String, ByVal CompanyID As Short, ByVal Place As Short)
            Me.setSMSSenderNameAsync(SenderName, MobileNumber, CompanyID, Place, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback delegate is shared by every setSMSSenderName async call on this instance;
        ''' calls are told apart only by their userState.
        ''' </summary>
        Public Overloads Sub setSMSSenderNameAsync(ByVal SenderName As String, ByVal MobileNumber As String, ByVal CompanyID As Short, ByVal Place As Short, ByVal userState As Object)
            If (Me.setSMSSenderNameOperationCompleted Is Nothing) Then
                Me.setSMSSenderNameOperationCompleted = AddressOf Me.OnsetSMSSenderNameOperationCompleted
            End If
            Me.InvokeAsync("setSMSSenderName", New Object() {SenderName, MobileNumber, CompanyID, Place}, Me.setSMSSenderNameOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The Cancelled flag and the caller's token are copied straight from the framework's args
        ''' into setSMSSenderNameCompletedEventArgs.
        ''' </summary>
        Private Sub OnsetSMSSenderNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.setSMSSenderNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent setSMSSenderNameCompleted(Me, New setSMSSenderNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SenderID goes as a Double, while CompanyID and Place are Shorts, matching the types used
        ''' by getSMSSenderName.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteSMSSenderName", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteSMSSenderName(ByVal SenderID As Double, ByVal CompanyID As Short, ByVal Place As Short) As Boolean
            ' Three values in parameter order; a CLR type change here would change the XML type
            ' sent for that element.
            Dim results() As Object = Me.Invoke("DeleteSMSSenderName", New Object() {SenderID, CompanyID, Place})
            ' A missing reply is read as False, the same value as a failed delete.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as the token.
        ''' </summary>
        Public Overloads Sub DeleteSMSSenderNameAsync(ByVal SenderID As Double, ByVal CompanyID As Short, ByVal Place As Short)
            Me.DeleteSMSSenderNameAsync(SenderID, CompanyID, Place, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same three positional arguments as the blocking call, plus the caller's token.
        ''' </summary>
        Public Overloads Sub DeleteSMSSenderNameAsync(ByVal SenderID As Double, ByVal CompanyID As Short, ByVal Place As Short, ByVal userState As Object)
            If (Me.DeleteSMSSenderNameOperationCompleted Is Nothing) Then
                Me.DeleteSMSSenderNameOperationCompleted = AddressOf Me.OnDeleteSMSSenderNameOperationCompleted
            End If
            Me.InvokeAsync("DeleteSMSSenderName", New Object() {SenderID, CompanyID, Place}, Me.DeleteSMSSenderNameOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the reply in DeleteSMSSenderNameCompletedEventArgs and raises the event only for
        ''' attached handlers.
        ''' </summary>
        Private Sub OnDeleteSMSSenderNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteSMSSenderNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteSMSSenderNameCompleted(Me, New DeleteSMSSenderNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Although the name mentions a date, the declared reply type is Integer, so the value
        ''' reaches the caller as a plain number.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getPayrollActivationDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getPayrollActivationDate(ByVal CDKey As String) As Integer
            Dim results() As Object = Me.Invoke("getPayrollActivationDate", New Object() {CDKey})
            ' If the reply is empty, CType(Nothing, Integer) gives 0, which cannot be told apart
            ' from a real 0 returned by the server.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' The token-less form; the Integer arrives only through getPayrollActivationDateCompleted.
        ''' </summary>
        Public Overloads Sub getPayrollActivationDateAsync(ByVal CDKey As String)
            Me.getPayrollActivationDateAsync(CDKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' CDKey is the only argument, as in the blocking call.
        ''' </summary>
        Public Overloads Sub getPayrollActivationDateAsync(ByVal CDKey As String, ByVal userState As Object)
            If (Me.getPayrollActivationDateOperationCompleted Is Nothing) Then
                Me.getPayrollActivationDateOperationCompleted = AddressOf Me.OngetPayrollActivationDateOperationCompleted
            End If
            Me.InvokeAsync("getPayrollActivationDate", New Object() {CDKey}, Me.getPayrollActivationDateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The Integer reply is at Results index 0 when Error is Nothing.
        ''' </summary>
        Private Sub OngetPayrollActivationDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.getPayrollActivationDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getPayrollActivationDateCompleted(Me, New getPayrollActivationDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This takes the same single CDKey argument as the other payroll lookups but returns a
        ''' DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getPayrollActiveModule", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getPayrollActiveModule(ByVal CDKey As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("getPayrollActiveModule", New Object() {CDKey})
            ' The DataSet is Nothing if the server sends no content.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub getPayrollActiveModuleAsync(ByVal CDKey As String)
            Me.getPayrollActiveModuleAsync(CDKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback field is assigned once and reused, like the other operations in this class.
        ''' </summary>
        Public Overloads Sub getPayrollActiveModuleAsync(ByVal CDKey As String, ByVal userState As Object)
            If (Me.getPayrollActiveModuleOperationCompleted Is Nothing) Then
                Me.getPayrollActiveModuleOperationCompleted = AddressOf Me.OngetPayrollActiveModuleOperationCompleted
            End If
            Me.InvokeAsync("getPayrollActiveModule", New Object() {CDKey}, Me.getPayrollActiveModuleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Hands the DataSet reply to subscribers in getPayrollActiveModuleCompletedEventArgs.
        ''' </summary>
        Private Sub OngetPayrollActiveModuleOperationCompleted(ByVal arg As Object)
            If (Not (Me.getPayrollActiveModuleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getPayrollActiveModuleCompleted(Me, New getPayrollActiveModuleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' compid is sent as a string element, even though other operations pass CompanyID as a
        ''' number.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getHeaderByID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getHeaderByID(ByVal compid As String) As String
            Dim results() As Object = Me.Invoke("getHeaderByID", New Object() {compid})
            ' A missing reply gives Nothing rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The token-less form of getHeaderByID.
        ''' </summary>
        Public Overloads Sub getHeaderByIDAsync(ByVal compid As String)
            Me.getHeaderByIDAsync(compid, Nothing)
        End Sub
        
        ''' <summary>
        ''' The element name on the wire is compid, taken from this parameter name under the wrapped
        ''' style.
        ''' </summary>
        Public Overloads Sub getHeaderByIDAsync(ByVal compid As String, ByVal userState As Object)
            If (Me.getHeaderByIDOperationCompleted Is Nothing) Then
                Me.getHeaderByIDOperationCompleted = AddressOf Me.OngetHeaderByIDOperationCompleted
            End If
            Me.InvokeAsync("getHeaderByID", New Object() {compid}, Me.getHeaderByIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The String reply reaches handlers at Results(0) of getHeaderByIDCompletedEventArgs.
        ''' </summary>
        Private Sub OngetHeaderByIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.getHeaderByIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getHeaderByIDCompleted(Me, New getHeaderByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is a CDKey lookup that returns a String reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getCustomerID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getCustomerID(ByVal CDKey As String) As String
            Dim results() As Object = Me.Invoke("getCustomerID", New Object() {CDKey})
            ' As with getHeaderByID, an empty reply yields Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub getCustomerIDAsync(ByVal CDKey As String)
            Me.getCustomerIDAsync(CDKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' This uses the same one-element argument shape as the other CDKey operations.
        ''' </summary>
        Public Overloads Sub getCustomerIDAsync(ByVal CDKey As String, ByVal userState As Object)
            If (Me.getCustomerIDOperationCompleted Is Nothing) Then
                Me.getCustomerIDOperationCompleted = AddressOf Me.OngetCustomerIDOperationCompleted
            End If
            Me.InvokeAsync("getCustomerID", New Object() {CDKey}, Me.getCustomerIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getCustomerIDCompleted only when handlers are attached.
        ''' </summary>
        Private Sub OngetCustomerIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.getCustomerIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getCustomerIDCompleted(Me, New getCustomerIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This is a CDKey lookup whose reply is deserialized into a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerifyADP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerifyADP(ByVal CDKey As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("VerifyADP", New Object() {CDKey})
            ' The cast gives Nothing when the reply holds no dataset.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        Public Overloads Sub VerifyADPAsync(ByVal CDKey As String)
            Me.VerifyADPAsync(CDKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' The async form passes its reply to whatever the VerifyADPOperationCompleted field points
        ''' to after it has been set.
        ''' </summary>
        Public Overloads Sub VerifyADPAsync(ByVal CDKey As String, ByVal userState As Object)
            If (Me.VerifyADPOperationCompleted Is Nothing) Then
                Me.VerifyADPOperationCompleted = AddressOf Me.OnVerifyADPOperationCompleted
            End If
            ' The assignment above happens before this call, so InvokeAsync always receives a
            ' delegate and never Nothing.
            Me.InvokeAsync("VerifyADP", New Object() {CDKey}, Me.VerifyADPOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
