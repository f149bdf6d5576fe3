' Calls the remote SOAP web service's operations, each in a blocking form and an event-based
' asynchronous form. Each blocking method packs its arguments into an object array in signature
' order and passes it, with the operation name, to the inherited Invoke. It then converts element
' 0 of the returned array to the declared return type. Each pair of Async overloads lazily caches
' a completion delegate in a field for that operation and starts InvokeAsync with the same
' arguments. When the call finishes, that delegate's handler turns the library's completion data
' into a typed Completed event. The SoapHeader attribute on each blocking method sends whatever
' the member named AuthHeaderValue holds at call time as a SOAP header.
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
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSrvDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSrvDate() As String
            ' New Object(-1) {} is a zero-length array, because the operation takes no parameters.
            ' Invoke finds this method's SOAP metadata by the name string, so the string must
            ' match a method of this class. It serializes the request, blocks until the response
            ' arrives and returns an array of the return value and any out values. A SOAP fault
            ' comes back as an exception thrown from this call.
            Dim results() As Object = Me.Invoke("GetSrvDate", New Object(-1) {})
            ' Element 0 holds the operation's return value. If the response carries none, CType
            ' gives Nothing for a String rather than throwing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSrvDateAsync()
            ' Passes Nothing as the user state, so the GetSrvDateCompleted event will report
            ' Nothing in its UserState.
            Me.GetSrvDateAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSrvDateAsync(ByVal userState As Object)
            ' The callback delegate is built on the first asynchronous call and then reused for
            ' every later call.
            If (Me.GetSrvDateOperationCompleted Is Nothing) Then
                Me.GetSrvDateOperationCompleted = AddressOf Me.OnGetSrvDateOperationCompleted
            End If
            ' InvokeAsync returns at once with nothing; the result only ever arrives through the
            ' cached callback. The library normally runs that callback on the synchronization
            ' context captured when the call started, so handlers in a UI thread may touch
            ' controls. userState passes through untouched and lets a handler tell overlapping
            ' calls apart.
            Me.InvokeAsync("GetSrvDate", New Object(-1) {}, Me.GetSrvDateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion data typed as Object and republishes it as the
        ''' GetSrvDateCompleted event, with this proxy as the sender.
        ''' </summary>
        Private Sub OnGetSrvDateOperationCompleted(ByVal arg As Object)
            ' GetSrvDateCompletedEvent is the hidden backing delegate that VB creates for the
            ' GetSrvDateCompleted event. It is Nothing while no handler is attached, and then the
            ' outcome of the call is silently dropped.
            If (Not (Me.GetSrvDateCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an InvokeCompletedEventArgs, so this narrowing
                ' cast matches what the library supplies.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded as they are. A failed or
                ' cancelled call still raises the event, with Error or Cancelled set, so handlers
                ' need to check those before reading the result.
                RaiseEvent GetSrvDateCompleted(Me, New GetSrvDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Getnews", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Getnews(ByVal productid As Short) As String
            ' productid is boxed as a Short. With the wrapped style it becomes one child element
            ' of the request wrapper, named after the parameter, so renaming the parameter changes
            ' what goes on the wire.
            Dim results() As Object = Me.Invoke("Getnews", New Object() {productid})
            ' The single String result is taken from element 0; an absent value becomes Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetnewsAsync(ByVal productid As Short)
            ' Passes a Nothing user state through to the full overload.
            Me.GetnewsAsync(productid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetnewsAsync(ByVal productid As Short, ByVal userState As Object)
            ' The delegate is created lazily once and shared by all later GetnewsAsync calls on
            ' this proxy instance.
            If (Me.GetnewsOperationCompleted Is Nothing) Then
                Me.GetnewsOperationCompleted = AddressOf Me.OnGetnewsOperationCompleted
            End If
            ' The argument array must list productid exactly as the blocking Getnews does.
            ' InvokeAsync looks up the same method metadata by the name string to serialize it.
            Me.InvokeAsync("Getnews", New Object() {productid}, Me.GetnewsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Adapts the untyped completion callback into the typed GetnewsCompleted event.
        ''' </summary>
        Private Sub OnGetnewsOperationCompleted(ByVal arg As Object)
            ' When no handler has subscribed to GetnewsCompleted, the backing field is Nothing and
            ' nothing is raised.
            If (Not (Me.GetnewsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The result array is handed over unread, so any conversion of the response to
                ' String happens inside GetnewsCompletedEventArgs.
                RaiseEvent GetnewsCompleted(Me, New GetnewsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHash", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHash(ByVal Year As String) As String
            ' Year is declared as a String and is sent as text, not as a number, in a single
            ' wrapped element.
            Dim results() As Object = Me.Invoke("GetHash", New Object() {Year})
            ' Returns the String result; a missing value yields Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetHashAsync(ByVal Year As String)
            ' Forwards to the full overload with no user state.
            Me.GetHashAsync(Year, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetHashAsync(ByVal Year As String, ByVal userState As Object)
            ' The lazily filled delegate field keeps one callback instance for every GetHashAsync
            ' call.
            If (Me.GetHashOperationCompleted Is Nothing) Then
                Me.GetHashOperationCompleted = AddressOf Me.OnGetHashOperationCompleted
            End If
            ' Starts the call and returns immediately. The outcome is delivered later through
            ' OnGetHashOperationCompleted.
            Me.InvokeAsync("GetHash", New Object() {Year}, Me.GetHashOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHashOperationCompleted(ByVal arg As Object)
            ' Skips building event arguments when the GetHashCompleted event has no subscribers.
            If (Not (Me.GetHashCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel with the results, so a failure surfaces here rather
                ' than as an exception from GetHashAsync.
                RaiseEvent GetHashCompleted(Me, New GetHashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckLicPeriod", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckLicPeriod(ByVal Key As String) As String
            ' Key goes out as a single string element of the wrapped request.
            Dim results() As Object = Me.Invoke("CheckLicPeriod", New Object() {Key})
            ' The result is converted to String; Nothing stays Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckLicPeriodAsync(ByVal Key As String)
            ' A Nothing user state is passed, which the completion event reports back unchanged.
            Me.CheckLicPeriodAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckLicPeriodAsync(ByVal Key As String, ByVal userState As Object)
            ' The callback field is set only if it is still Nothing, so repeated calls reuse it.
            If (Me.CheckLicPeriodOperationCompleted Is Nothing) Then
                Me.CheckLicPeriodOperationCompleted = AddressOf Me.OnCheckLicPeriodOperationCompleted
            End If
            ' Same operation name and argument order as CheckLicPeriod, which InvokeAsync relies
            ' on to find the serialization metadata.
            Me.InvokeAsync("CheckLicPeriod", New Object() {Key}, Me.CheckLicPeriodOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckLicPeriodOperationCompleted(ByVal arg As Object)
            ' Only raises CheckLicPeriodCompleted when at least one handler is attached.
            If (Not (Me.CheckLicPeriodCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the typed event arguments from the raw completion data, copying error,
                ' cancellation and user state along with the results.
                RaiseEvent CheckLicPeriodCompleted(Me, New CheckLicPeriodCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AllowedAppCore", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AllowedAppCore(ByVal Key As String) As String
            ' Sends Key to AllowedAppCore and blocks until the String reply arrives.
            Dim results() As Object = Me.Invoke("AllowedAppCore", New Object() {Key})
            ' Element 0 is the return value; no other out values are declared for this operation.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AllowedAppCoreAsync(ByVal Key As String)
            ' Convenience overload that passes no user state.
            Me.AllowedAppCoreAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AllowedAppCoreAsync(ByVal Key As String, ByVal userState As Object)
            ' The first asynchronous call creates the delegate; every later call finds it already
            ' set.
            If (Me.AllowedAppCoreOperationCompleted Is Nothing) Then
                Me.AllowedAppCoreOperationCompleted = AddressOf Me.OnAllowedAppCoreOperationCompleted
            End If
            ' Completion is routed to OnAllowedAppCoreOperationCompleted through the cached
            ' delegate.
            Me.InvokeAsync("AllowedAppCore", New Object() {Key}, Me.AllowedAppCoreOperationCompleted, userState)
        End Sub
        
        Private Sub OnAllowedAppCoreOperationCompleted(ByVal arg As Object)
            ' The backing field of AllowedAppCoreCompleted is Nothing when unsubscribed, so
            ' completion is then ignored.
            If (Not (Me.AllowedAppCoreCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises the typed event with this proxy as the sender and the original user
                ' state.
                RaiseEvent AllowedAppCoreCompleted(Me, New AllowedAppCoreCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckModule", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckModule(ByVal Key As String) As Integer
            ' Unlike its neighbours, CheckModule has an Integer return, though it still sends a
            ' single string Key.
            Dim results() As Object = Me.Invoke("CheckModule", New Object() {Key})
            ' The boxed result is unboxed to Integer. Under VB rules CType turns Nothing into 0,
            ' so a missing value would read as 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckModuleAsync(ByVal Key As String)
            ' Passes Nothing as user state to the full overload.
            Me.CheckModuleAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckModuleAsync(ByVal Key As String, ByVal userState As Object)
            ' The delegate is cached in its own field, one per operation, so each Async method
            ' completes through its own handler.
            If (Me.CheckModuleOperationCompleted Is Nothing) Then
                Me.CheckModuleOperationCompleted = AddressOf Me.OnCheckModuleOperationCompleted
            End If
            ' Returns immediately; the Integer result is only available later through
            ' CheckModuleCompleted.
            Me.InvokeAsync("CheckModule", New Object() {Key}, Me.CheckModuleOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckModuleOperationCompleted(ByVal arg As Object)
            ' Completion is dropped when CheckModuleCompleted has no handlers.
            If (Not (Me.CheckModuleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results are handed to CheckModuleCompletedEventArgs, which is where the
                ' Integer is read from them.
                RaiseEvent CheckModuleCompleted(Me, New CheckModuleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckSrvNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSrvNew(ByVal Key As String) As String
            ' CheckSrvNew sends a string Key and expects a string back, the same shape as CheckSrv
            ' and CheckSrvGen but under its own operation name.
            Dim results() As Object = Me.Invoke("CheckSrvNew", New Object() {Key})
            ' A missing return value yields Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSrvNewAsync(ByVal Key As String)
            ' Forwards with a Nothing user state.
            Me.CheckSrvNewAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSrvNewAsync(ByVal Key As String, ByVal userState As Object)
            ' The delegate is created once per proxy instance and reused.
            If (Me.CheckSrvNewOperationCompleted Is Nothing) Then
                Me.CheckSrvNewOperationCompleted = AddressOf Me.OnCheckSrvNewOperationCompleted
            End If
            ' The operation name string must match CheckSrvNew exactly, or the library cannot find
            ' the metadata for it.
            Me.InvokeAsync("CheckSrvNew", New Object() {Key}, Me.CheckSrvNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckSrvNewOperationCompleted(ByVal arg As Object)
            ' Without subscribers to CheckSrvNewCompleted the result is discarded.
            If (Not (Me.CheckSrvNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies results, error, cancellation flag and user state into the typed event
                ' arguments.
                RaiseEvent CheckSrvNewCompleted(Me, New CheckSrvNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckvalidityForTDNew1", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckvalidityForTDNew1(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Key() As Byte) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The base64Binary data type makes the serializer write Key as base64 text, so bytes
            ' 1, 2, 3 are sent as AQID. The returned element is decoded the same way back into
            ' bytes.
            Dim results() As Object = Me.Invoke("CheckvalidityForTDNew1", New Object() {Key})
            ' CType to Byte() matches the array the serializer builds from the base64 reply; an
            ' absent value gives Nothing.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityForTDNew1Async(ByVal Key() As Byte)
            ' Passes a Nothing user state.
            Me.CheckvalidityForTDNew1Async(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityForTDNew1Async(ByVal Key() As Byte, ByVal userState As Object)
            ' Lazily creates the callback that every CheckvalidityForTDNew1Async call shares.
            If (Me.CheckvalidityForTDNew1OperationCompleted Is Nothing) Then
                Me.CheckvalidityForTDNew1OperationCompleted = AddressOf Me.OnCheckvalidityForTDNew1OperationCompleted
            End If
            ' The Byte array is wrapped as the single element of the argument array. InvokeAsync
            ' reads the base64 attributes from the blocking CheckvalidityForTDNew1 method, found
            ' by this name.
            Me.InvokeAsync("CheckvalidityForTDNew1", New Object() {Key}, Me.CheckvalidityForTDNew1OperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckvalidityForTDNew1OperationCompleted(ByVal arg As Object)
            ' No event is raised when CheckvalidityForTDNew1Completed has no handler.
            If (Not (Me.CheckvalidityForTDNew1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The byte result stays inside the raw results array until
                ' CheckvalidityForTDNew1CompletedEventArgs reads it.
                RaiseEvent CheckvalidityForTDNew1Completed(Me, New CheckvalidityForTDNew1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckvalidityForTDNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckvalidityForTDNew(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Key() As Byte) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Same byte-in, byte-out shape as CheckvalidityForTDNew1, but calls the
            ' CheckvalidityForTDNew operation.
            Dim results() As Object = Me.Invoke("CheckvalidityForTDNew", New Object() {Key})
            ' Returns the decoded bytes of element 0, or Nothing if the reply has no value.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityForTDNewAsync(ByVal Key() As Byte)
            ' Forwards with no user state.
            Me.CheckvalidityForTDNewAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityForTDNewAsync(ByVal Key() As Byte, ByVal userState As Object)
            ' The callback delegate is built on first use only.
            If (Me.CheckvalidityForTDNewOperationCompleted Is Nothing) Then
                Me.CheckvalidityForTDNewOperationCompleted = AddressOf Me.OnCheckvalidityForTDNewOperationCompleted
            End If
            ' Starts the exchange without waiting; completion goes to
            ' OnCheckvalidityForTDNewOperationCompleted.
            Me.InvokeAsync("CheckvalidityForTDNew", New Object() {Key}, Me.CheckvalidityForTDNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckvalidityForTDNewOperationCompleted(ByVal arg As Object)
            ' Checks the hidden event backing field so unsubscribed completions cost nothing.
            If (Not (Me.CheckvalidityForTDNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed along for the handler to inspect before using the
                ' bytes.
                RaiseEvent CheckvalidityForTDNewCompleted(Me, New CheckvalidityForTDNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckvalidityForTD", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckvalidityForTD(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Key() As Byte) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Sends Key as base64 to CheckvalidityForTD and waits for a base64 reply.
            Dim results() As Object = Me.Invoke("CheckvalidityForTD", New Object() {Key})
            ' The reply is decoded into a Byte array by the serializer and cast here.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityForTDAsync(ByVal Key() As Byte)
            ' Passes Nothing as user state.
            Me.CheckvalidityForTDAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityForTDAsync(ByVal Key() As Byte, ByVal userState As Object)
            ' The delegate field is shared by all CheckvalidityForTDAsync calls on this instance.
            If (Me.CheckvalidityForTDOperationCompleted Is Nothing) Then
                Me.CheckvalidityForTDOperationCompleted = AddressOf Me.OnCheckvalidityForTDOperationCompleted
            End If
            ' The argument array carries the single Byte array, matching the blocking method's
            ' signature.
            Me.InvokeAsync("CheckvalidityForTD", New Object() {Key}, Me.CheckvalidityForTDOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckvalidityForTDOperationCompleted(ByVal arg As Object)
            ' Completion is ignored if CheckvalidityForTDCompleted has no handler.
            If (Not (Me.CheckvalidityForTDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw completion data in the typed event arguments.
                RaiseEvent CheckvalidityForTDCompleted(Me, New CheckvalidityForTDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/updatevalidityForTD", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function updatevalidityForTD(ByVal pNO As String, ByVal AssName As String) As Object
            ' pNO and AssName are placed in signature order; each becomes a string element named
            ' after its parameter inside the request wrapper.
            Dim results() As Object = Me.Invoke("updatevalidityForTD", New Object() {pNO, AssName})
            ' With a declared return of Object, element 0 is returned without any cast. Its
            ' runtime type is whatever the serializer produced for the reply, so callers must
            ' inspect it themselves.
            Return results(0)
        End Function
        
        '''<remarks/>
        Public Overloads Sub updatevalidityForTDAsync(ByVal pNO As String, ByVal AssName As String)
            ' Forwards both strings with a Nothing user state.
            Me.updatevalidityForTDAsync(pNO, AssName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub updatevalidityForTDAsync(ByVal pNO As String, ByVal AssName As String, ByVal userState As Object)
            ' The callback is created once and kept for later updatevalidityForTDAsync calls.
            If (Me.updatevalidityForTDOperationCompleted Is Nothing) Then
                Me.updatevalidityForTDOperationCompleted = AddressOf Me.OnupdatevalidityForTDOperationCompleted
            End If
            ' The two-element argument array must keep pNO before AssName, as in the blocking
            ' method.
            Me.InvokeAsync("updatevalidityForTD", New Object() {pNO, AssName}, Me.updatevalidityForTDOperationCompleted, userState)
        End Sub
        
        Private Sub OnupdatevalidityForTDOperationCompleted(ByVal arg As Object)
            ' No handler on updatevalidityForTDCompleted means the result is dropped.
            If (Not (Me.updatevalidityForTDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the untyped results together with error, cancellation and user state.
                RaiseEvent updatevalidityForTDCompleted(Me, New updatevalidityForTDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/updatevalidityForTDStatus", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function updatevalidityForTDStatus(ByVal pNO As String, ByVal AssName As String, ByVal status As Integer) As Object
            ' The third value, status, is boxed as an Integer and serialized after pNO and
            ' AssName.
            Dim results() As Object = Me.Invoke("updatevalidityForTDStatus", New Object() {pNO, AssName, status})
            ' The result is returned as an untyped Object, exactly as received in element 0.
            Return results(0)
        End Function
        
        '''<remarks/>
        Public Overloads Sub updatevalidityForTDStatusAsync(ByVal pNO As String, ByVal AssName As String, ByVal status As Integer)
            ' Passes all three values on with a Nothing user state.
            Me.updatevalidityForTDStatusAsync(pNO, AssName, status, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub updatevalidityForTDStatusAsync(ByVal pNO As String, ByVal AssName As String, ByVal status As Integer, ByVal userState As Object)
            ' The lazily created delegate is shared by every call of this operation.
            If (Me.updatevalidityForTDStatusOperationCompleted Is Nothing) Then
                Me.updatevalidityForTDStatusOperationCompleted = AddressOf Me.OnupdatevalidityForTDStatusOperationCompleted
            End If
            ' Keeps the three arguments in signature order, since the library maps them to
            ' parameters by position.
            Me.InvokeAsync("updatevalidityForTDStatus", New Object() {pNO, AssName, status}, Me.updatevalidityForTDStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnupdatevalidityForTDStatusOperationCompleted(ByVal arg As Object)
            ' Raises nothing when updatevalidityForTDStatusCompleted has no subscribers.
            If (Not (Me.updatevalidityForTDStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed event carries the raw results plus error and cancellation state.
                RaiseEvent updatevalidityForTDStatusCompleted(Me, New updatevalidityForTDStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Checkvalidity", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Checkvalidity(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Key() As Byte) As Object
            ' Sends Key as base64 bytes, but unlike the CheckvalidityForTD family it declares an
            ' Object return.
            Dim results() As Object = Me.Invoke("Checkvalidity", New Object() {Key})
            ' Element 0 is returned as is, with no conversion.
            Return results(0)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityAsync(ByVal Key() As Byte)
            ' Forwards with a Nothing user state.
            Me.CheckvalidityAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckvalidityAsync(ByVal Key() As Byte, ByVal userState As Object)
            ' The callback delegate is created on first use and then reused.
            If (Me.CheckvalidityOperationCompleted Is Nothing) Then
                Me.CheckvalidityOperationCompleted = AddressOf Me.OnCheckvalidityOperationCompleted
            End If
            ' Starts the Checkvalidity call without blocking; the result arrives through
            ' CheckvalidityCompleted.
            Me.InvokeAsync("Checkvalidity", New Object() {Key}, Me.CheckvalidityOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckvalidityOperationCompleted(ByVal arg As Object)
            ' The completion is discarded unless CheckvalidityCompleted has a handler.
            If (Not (Me.CheckvalidityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds CheckvalidityCompletedEventArgs from the library's completion data.
                RaiseEvent CheckvalidityCompleted(Me, New CheckvalidityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckSrv", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSrv(ByVal Key As String) As String
            ' Sends a single string Key to CheckSrv and blocks for its String reply.
            Dim results() As Object = Me.Invoke("CheckSrv", New Object() {Key})
            ' Returns element 0 as String; Nothing when absent.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSrvAsync(ByVal Key As String)
            ' Passes no user state.
            Me.CheckSrvAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSrvAsync(ByVal Key As String, ByVal userState As Object)
            ' The delegate is stored so that all CheckSrvAsync calls complete through the same
            ' handler.
            If (Me.CheckSrvOperationCompleted Is Nothing) Then
                Me.CheckSrvOperationCompleted = AddressOf Me.OnCheckSrvOperationCompleted
            End If
            ' Returns immediately; the outcome arrives through OnCheckSrvOperationCompleted.
            Me.InvokeAsync("CheckSrv", New Object() {Key}, Me.CheckSrvOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckSrvOperationCompleted(ByVal arg As Object)
            ' Skips raising CheckSrvCompleted when nobody listens.
            If (Not (Me.CheckSrvCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are copied so handlers can detect a failed call.
                RaiseEvent CheckSrvCompleted(Me, New CheckSrvCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckSrvGen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSrvGen(ByVal Key As String) As String
            ' CheckSrvGen has the same string-in, string-out shape as CheckSrv under a different
            ' operation name.
            Dim results() As Object = Me.Invoke("CheckSrvGen", New Object() {Key})
            ' A missing reply value becomes Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSrvGenAsync(ByVal Key As String)
            ' Forwards with a Nothing user state.
            Me.CheckSrvGenAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSrvGenAsync(ByVal Key As String, ByVal userState As Object)
            ' The callback delegate is created once per proxy instance.
            If (Me.CheckSrvGenOperationCompleted Is Nothing) Then
                Me.CheckSrvGenOperationCompleted = AddressOf Me.OnCheckSrvGenOperationCompleted
            End If
            ' Starts the call asynchronously and routes completion to the cached delegate.
            Me.InvokeAsync("CheckSrvGen", New Object() {Key}, Me.CheckSrvGenOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckSrvGenOperationCompleted(ByVal arg As Object)
            ' Raises the event only if CheckSrvGenCompleted has subscribers.
            If (Not (Me.CheckSrvGenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the raw results to CheckSrvGenCompletedEventArgs along with the call's
                ' status.
                RaiseEvent CheckSrvGenCompleted(Me, New CheckSrvGenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMsgDetailNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMsgDetailNew(ByVal str() As String, ByVal TemplateId As Integer) As Boolean
            ' str is written by the serializer as one parameter element holding a child element
            ' per array entry, followed by TemplateId as an integer element.
            Dim results() As Object = Me.Invoke("GetMsgDetailNew", New Object() {str, TemplateId})
            ' Unboxes the Boolean reply; under VB rules CType turns Nothing into False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetMsgDetailNewAsync(ByVal str() As String, ByVal TemplateId As Integer)
            ' Forwards the array and TemplateId with a Nothing user state.
            Me.GetMsgDetailNewAsync(str, TemplateId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetMsgDetailNewAsync(ByVal str() As String, ByVal TemplateId As Integer, ByVal userState As Object)
            ' The delegate field is filled on first use and shared afterwards.
            If (Me.GetMsgDetailNewOperationCompleted Is Nothing) Then
                Me.GetMsgDetailNewOperationCompleted = AddressOf Me.OnGetMsgDetailNewOperationCompleted
            End If
            ' The argument order, str then TemplateId, must match the blocking GetMsgDetailNew
            ' signature.
            Me.InvokeAsync("GetMsgDetailNew", New Object() {str, TemplateId}, Me.GetMsgDetailNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMsgDetailNewOperationCompleted(ByVal arg As Object)
            ' Without a handler on GetMsgDetailNewCompleted the result is ignored.
            If (Not (Me.GetMsgDetailNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed event carries results, error, cancellation flag and user state.
                RaiseEvent GetMsgDetailNewCompleted(Me, New GetMsgDetailNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMsgDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMsgDetail(ByVal str() As String) As Boolean
            ' Sends the string array alone, without the TemplateId that GetMsgDetailNew adds.
            Dim results() As Object = Me.Invoke("GetMsgDetail", New Object() {str})
            ' The reply is unboxed to Boolean; a missing value would read as False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetMsgDetailAsync(ByVal str() As String)
            ' Passes a Nothing user state to the full overload.
            Me.GetMsgDetailAsync(str, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetMsgDetailAsync(ByVal str() As String, ByVal userState As Object)
            ' The completion delegate is created lazily, as for every other operation in this
            ' class.
            If (Me.GetMsgDetailOperationCompleted Is Nothing) Then
                Me.GetMsgDetailOperationCompleted = AddressOf Me.OnGetMsgDetailOperationCompleted
            End If
            ' Starts GetMsgDetail without blocking; the completion data goes to the cached
            ' callback.
            Me.InvokeAsync("GetMsgDetail", New Object() {str}, Me.GetMsgDetailOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
