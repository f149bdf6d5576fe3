' Wraps a set of remote SOAP operations as methods on a client proxy: report queries by date,
' mobile number, text and name, user validation checks, event lookups, and dealer and SMS service
' calls. Each operation follows the same path. A blocking method packs its arguments into an
' object array in signature order and hands it to the base-class Invoke, which sends the request
' described by the method's SOAP attributes and returns the decoded response in element 0. The
' Async overloads pass the same array to InvokeAsync with a completion delegate that is created
' once per operation and kept in a field; its handler turns the base-class completion data into an
' operation-specific event. Report operations come in pairs of overloads, with and without a Place
' argument, which reach different request elements and are told apart on the client by a
' MessageName alias.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www
    
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/newgetReportDateWise", RequestElementName:="newgetReportDateWise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="newgetReportDateWiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportDateWise(ByVal CompanyID As Double, ByVal Fromdate As Double, ByVal Todate As Double, ByVal Place As Short) As <System.Xml.Serialization.XmlElementAttribute("newgetReportDateWiseResult")> String
            ' Invoke finds the proxy method named by this string and uses its SoapDocumentMethod
            ' attribute, so the request element sent is newgetReportDateWise. The array must list
            ' the arguments in the same order as the parameters, because they are matched by
            ' position, not by name.
            Dim results() As Object = Me.Invoke("getReportDateWise", New Object() {CompanyID, Fromdate, Todate, Place})
            ' Element 0 of the results holds the deserialized newgetReportDateWiseResult element.
            ' The cast only converts the boxed value; it does not parse or check the report text.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportDateWiseAsync(ByVal CompanyID As Double, ByVal Fromdate As Double, ByVal Todate As Double, ByVal Place As Short)
            ' Forwards with a Nothing userState, so completion args from calls made this way carry
            ' no state to tell overlapping calls apart.
            Me.getReportDateWiseAsync(CompanyID, Fromdate, Todate, Place, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportDateWiseAsync(ByVal CompanyID As Double, ByVal Fromdate As Double, ByVal Todate As Double, ByVal Place As Short, ByVal userState As Object)
            ' The completion delegate is built on first use and stored in a field, so later calls
            ' reuse one delegate instead of allocating a new one per request.
            If (Me.getReportDateWiseOperationCompleted Is Nothing) Then
                Me.getReportDateWiseOperationCompleted = AddressOf Me.OngetReportDateWiseOperationCompleted
            End If
            ' InvokeAsync returns at once. When the response arrives, the base class calls the
            ' stored delegate with an InvokeCompletedEventArgs. The userState given here is what
            ' that args object reports back, and it is the value CancelAsync takes to cancel this
            ' call.
            Me.InvokeAsync("getReportDateWise", New Object() {CompanyID, Fromdate, Todate, Place}, Me.getReportDateWiseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback shared by both getReportDateWiseAsync overloads; arg is the
        ''' InvokeCompletedEventArgs built by the base class for the finished request.
        ''' </summary>
        Private Sub OngetReportDateWiseOperationCompleted(ByVal arg As Object)
            ' getReportDateWiseCompletedEvent is the backing field Visual Basic creates for the
            ' getReportDateWiseCompleted event. Testing it for Nothing skips building the args
            ' object when no handler is attached.
            If (Not (Me.getReportDateWiseCompletedEvent) Is Nothing) Then
                ' The cast reaches the Results, Error, Cancelled and UserState members that the
                ' plain Object parameter does not expose.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are passed on unchanged, so a failed or cancelled
                ' call still raises the event; a handler must check Error and Cancelled before
                ' relying on the result.
                RaiseEvent getReportDateWiseCompleted(Me, New getReportDateWiseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.WebMethodAttribute(MessageName:="getReportDateWise1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getReportDateWise", RequestElementName:="getReportDateWise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="getReportDateWiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportDateWise(ByVal CompanyID As Double, ByVal Fromdate As Double, ByVal Todate As Double) As <System.Xml.Serialization.XmlElementAttribute("getReportDateWiseResult")> String
            ' Invoke is given the MessageName alias getReportDateWise1 because the two
            ' getReportDateWise overloads share one method name, and the alias is what selects
            ' this overload's attributes. For example, getReportDateWise(5, a, b) sends the
            ' getReportDateWise element with three values, while getReportDateWise(5, a, b, 1)
            ' sends newgetReportDateWise with four.
            Dim results() As Object = Me.Invoke("getReportDateWise1", New Object() {CompanyID, Fromdate, Todate})
            ' The value comes from the getReportDateWiseResult element, not the
            ' newgetReportDateWiseResult element read by the overload that takes Place.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportDateWise1Async(ByVal CompanyID As Double, ByVal Fromdate As Double, ByVal Todate As Double)
            ' The async pair is named after the alias rather than the overloaded name. Without
            ' that, a three-Double call with a userState would clash with the Place overload of
            ' getReportDateWiseAsync, whose first three parameters are the same.
            Me.getReportDateWise1Async(CompanyID, Fromdate, Todate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportDateWise1Async(ByVal CompanyID As Double, ByVal Fromdate As Double, ByVal Todate As Double, ByVal userState As Object)
            ' Uses its own delegate field, separate from the one for the Place overload, so each
            ' operation raises only its own completion event.
            If (Me.getReportDateWise1OperationCompleted Is Nothing) Then
                Me.getReportDateWise1OperationCompleted = AddressOf Me.OngetReportDateWise1OperationCompleted
            End If
            ' The string must match the one used by the blocking three-argument overload, since it
            ' picks the same attributes and so the same request element.
            Me.InvokeAsync("getReportDateWise1", New Object() {CompanyID, Fromdate, Todate}, Me.getReportDateWise1OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Mirrors the handler for the Place overload but raises getReportDateWise1Completed, so
        ''' subscribers to one event never see results of the other operation.
        ''' </summary>
        Private Sub OngetReportDateWise1OperationCompleted(ByVal arg As Object)
            ' No subscriber means no args object is built and the result is dropped.
            If (Not (Me.getReportDateWise1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args keep Results as an array; the string result is the first element,
                ' just as in the blocking overload.
                RaiseEvent getReportDateWise1Completed(Me, New getReportDateWise1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/newgetReportMobileNumberwise", RequestElementName:="newgetReportMobileNumberwise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="newgetReportMobileNumberwiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportMobileNumberwise(ByVal CompanyID As Double, ByVal MobileNumber As String, ByVal Place As Short) As <System.Xml.Serialization.XmlElementAttribute("newgetReportMobileNumberwiseResult")> String
            ' Sends newgetReportMobileNumberwise. MobileNumber goes out as the string given, with
            ' no trimming or formatting applied by the proxy.
            Dim results() As Object = Me.Invoke("getReportMobileNumberwise", New Object() {CompanyID, MobileNumber, Place})
            ' If element 0 is Nothing, CType yields Nothing rather than an empty string, so
            ' callers should allow for a Nothing report.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportMobileNumberwiseAsync(ByVal CompanyID As Double, ByVal MobileNumber As String, ByVal Place As Short)
            ' Same forwarding as the other async wrappers: the userState defaults to Nothing.
            Me.getReportMobileNumberwiseAsync(CompanyID, MobileNumber, Place, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportMobileNumberwiseAsync(ByVal CompanyID As Double, ByVal MobileNumber As String, ByVal Place As Short, ByVal userState As Object)
            ' Lazily stores the delegate for this operation only; the field stays set for the life
            ' of the proxy instance.
            If (Me.getReportMobileNumberwiseOperationCompleted Is Nothing) Then
                Me.getReportMobileNumberwiseOperationCompleted = AddressOf Me.OngetReportMobileNumberwiseOperationCompleted
            End If
            ' The three values go in the same order as in the blocking call, so both paths send
            ' identical request bodies.
            Me.InvokeAsync("getReportMobileNumberwise", New Object() {CompanyID, MobileNumber, Place}, Me.getReportMobileNumberwiseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for getReportMobileNumberwiseAsync, run when InvokeAsync completes,
        ''' successfully or not.
        ''' </summary>
        Private Sub OngetReportMobileNumberwiseOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field so nothing is allocated when the event has no
            ' handlers.
            If (Not (Me.getReportMobileNumberwiseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel with the results, so a handler can tell a failed
                ' lookup from an empty one.
                RaiseEvent getReportMobileNumberwiseCompleted(Me, New getReportMobileNumberwiseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.WebMethodAttribute(MessageName:="getReportMobileNumberwise1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oldgetReportMobileNumberwise", RequestElementName:="oldgetReportMobileNumberwise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="oldgetReportMobileNumberwiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportMobileNumberwise(ByVal CompanyID As Double, ByVal MobileNumber As String) As <System.Xml.Serialization.XmlElementAttribute("oldgetReportMobileNumberwiseResult")> String
            ' The alias getReportMobileNumberwise1 must equal the MessageName on this overload's
            ' attribute, or Invoke cannot find the method. That attribute names the
            ' oldgetReportMobileNumberwise request element, so the two-argument call reaches a
            ' different server operation from the three-argument one.
            Dim results() As Object = Me.Invoke("getReportMobileNumberwise1", New Object() {CompanyID, MobileNumber})
            ' Reads oldgetReportMobileNumberwiseResult, the response element paired with the old
            ' request element.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportMobileNumberwise1Async(ByVal CompanyID As Double, ByVal MobileNumber As String)
            ' Calls the userState overload with Nothing, matching the pattern of every other
            ' parameterless-state wrapper here.
            Me.getReportMobileNumberwise1Async(CompanyID, MobileNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportMobileNumberwise1Async(ByVal CompanyID As Double, ByVal MobileNumber As String, ByVal userState As Object)
            ' A separate field from the Place overload's delegate, so the two mobile-number
            ' operations complete independently.
            If (Me.getReportMobileNumberwise1OperationCompleted Is Nothing) Then
                Me.getReportMobileNumberwise1OperationCompleted = AddressOf Me.OngetReportMobileNumberwise1OperationCompleted
            End If
            ' Only CompanyID and MobileNumber are sent, because the old operation takes no Place
            ' value.
            Me.InvokeAsync("getReportMobileNumberwise1", New Object() {CompanyID, MobileNumber}, Me.getReportMobileNumberwise1OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getReportMobileNumberwise1Completed, not the event of the newer three-argument
        ''' operation.
        ''' </summary>
        Private Sub OngetReportMobileNumberwise1OperationCompleted(ByVal arg As Object)
            ' Skip path when no handler is attached: the completion is ignored.
            If (Not (Me.getReportMobileNumberwise1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is copied through so a caller that started several lookups can match
                ' this result to its request.
                RaiseEvent getReportMobileNumberwise1Completed(Me, New getReportMobileNumberwise1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/newgetReportTextwise", RequestElementName:="newgetReportTextwise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="newgetReportTextwiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportTextwise(ByVal CompanyID As Double, ByVal Text As String, ByVal Place As Short) As <System.Xml.Serialization.XmlElementAttribute("newgetReportTextwiseResult")> String
            ' Sends newgetReportTextwise with CompanyID, Text and Place in that order; Text is
            ' passed as given.
            Dim results() As Object = Me.Invoke("getReportTextwise", New Object() {CompanyID, Text, Place})
            ' The cast returns the text of newgetReportTextwiseResult. If element 0 is Nothing,
            ' CType yields Nothing.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportTextwiseAsync(ByVal CompanyID As Double, ByVal Text As String, ByVal Place As Short)
            ' Defaults userState to Nothing for callers that do not need to tell calls apart.
            Me.getReportTextwiseAsync(CompanyID, Text, Place, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportTextwiseAsync(ByVal CompanyID As Double, ByVal Text As String, ByVal Place As Short, ByVal userState As Object)
            ' Creates the delegate only once; repeated async calls share it.
            If (Me.getReportTextwiseOperationCompleted Is Nothing) Then
                Me.getReportTextwiseOperationCompleted = AddressOf Me.OngetReportTextwiseOperationCompleted
            End If
            ' Same operation string as the blocking call, so both reach newgetReportTextwise.
            Me.InvokeAsync("getReportTextwise", New Object() {CompanyID, Text, Place}, Me.getReportTextwiseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for getReportTextwiseAsync; it adapts the base-class args into
        ''' getReportTextwiseCompletedEventArgs.
        ''' </summary>
        Private Sub OngetReportTextwiseOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is not delivered anywhere.
            If (Not (Me.getReportTextwiseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised on whatever context InvokeAsync uses for its callback, not
                ' necessarily the thread that made the call.
                RaiseEvent getReportTextwiseCompleted(Me, New getReportTextwiseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.WebMethodAttribute(MessageName:="getReportTextwise1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oldgetReportTextwise", RequestElementName:="oldgetReportTextwise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="oldgetReportTextwiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportTextwise(ByVal CompanyID As Double, ByVal Text As String) As <System.Xml.Serialization.XmlElementAttribute("oldgetReportTextwiseResult")> String
            ' The alias getReportTextwise1 selects the two-argument overload, whose attribute
            ' targets oldgetReportTextwise. The same Text with no Place therefore goes to a
            ' different server operation.
            Dim results() As Object = Me.Invoke("getReportTextwise1", New Object() {CompanyID, Text})
            ' Reads the oldgetReportTextwiseResult element declared on this overload's return
            ' value.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportTextwise1Async(ByVal CompanyID As Double, ByVal Text As String)
            ' Forwards with Nothing as userState.
            Me.getReportTextwise1Async(CompanyID, Text, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportTextwise1Async(ByVal CompanyID As Double, ByVal Text As String, ByVal userState As Object)
            ' Own delegate field, kept apart from the Place overload's field.
            If (Me.getReportTextwise1OperationCompleted Is Nothing) Then
                Me.getReportTextwise1OperationCompleted = AddressOf Me.OngetReportTextwise1OperationCompleted
            End If
            ' Two values are sent; their order must match the parameter order of the two-argument
            ' getReportTextwise.
            Me.InvokeAsync("getReportTextwise1", New Object() {CompanyID, Text}, Me.getReportTextwise1OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getReportTextwise1Completed for results of the old text operation.
        ''' </summary>
        Private Sub OngetReportTextwise1OperationCompleted(ByVal arg As Object)
            ' No handlers means no args object.
            If (Not (Me.getReportTextwise1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled come through unchanged, so handlers must check them first.
                RaiseEvent getReportTextwise1Completed(Me, New getReportTextwise1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/newgetReportNamewise", RequestElementName:="newgetReportNamewise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="newgetReportNamewiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportNameWise(ByVal CompanyID As Double, ByVal Name As String, ByVal Place As Short) As <System.Xml.Serialization.XmlElementAttribute("newgetReportNamewiseResult")> String
            ' getReportNameWise, with a capital W, is the method name Invoke looks up, while the
            ' element sent is newgetReportNamewise with a lowercase w. The two are linked only
            ' through the attribute, so renaming the method means changing this string too.
            Dim results() As Object = Me.Invoke("getReportNameWise", New Object() {CompanyID, Name, Place})
            ' Returns the newgetReportNamewiseResult text.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportNameWiseAsync(ByVal CompanyID As Double, ByVal Name As String, ByVal Place As Short)
            ' Defaults userState to Nothing.
            Me.getReportNameWiseAsync(CompanyID, Name, Place, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportNameWiseAsync(ByVal CompanyID As Double, ByVal Name As String, ByVal Place As Short, ByVal userState As Object)
            ' Builds the name-report delegate on first use only.
            If (Me.getReportNameWiseOperationCompleted Is Nothing) Then
                Me.getReportNameWiseOperationCompleted = AddressOf Me.OngetReportNameWiseOperationCompleted
            End If
            ' The operation string must match the method name exactly, including the capital W.
            Me.InvokeAsync("getReportNameWise", New Object() {CompanyID, Name, Place}, Me.getReportNameWiseOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for getReportNameWiseAsync.
        ''' </summary>
        Private Sub OngetReportNameWiseOperationCompleted(ByVal arg As Object)
            ' No handler, nothing raised.
            If (Not (Me.getReportNameWiseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the base-class results in getReportNameWiseCompletedEventArgs with the
                ' caller's userState.
                RaiseEvent getReportNameWiseCompleted(Me, New getReportNameWiseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.WebMethodAttribute(MessageName:="getReportNameWise1"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oldgetReportNamewise", RequestElementName:="oldgetReportNamewise", RequestNamespace:="http://tempuri.org/", ResponseElementName:="oldgetReportNamewiseResponse", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getReportNameWise(ByVal CompanyID As Double, ByVal Name As String) As <System.Xml.Serialization.XmlElementAttribute("oldgetReportNamewiseResult")> String
            ' The alias getReportNameWise1 selects the overload without Place, which sends
            ' oldgetReportNamewise. For example, getReportNameWise(7, "x") reaches the old
            ' operation, while getReportNameWise(7, "x", 2) reaches the new one.
            Dim results() As Object = Me.Invoke("getReportNameWise1", New Object() {CompanyID, Name})
            ' Reads oldgetReportNamewiseResult.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getReportNameWise1Async(ByVal CompanyID As Double, ByVal Name As String)
            ' Forwards with Nothing as userState.
            Me.getReportNameWise1Async(CompanyID, Name, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getReportNameWise1Async(ByVal CompanyID As Double, ByVal Name As String, ByVal userState As Object)
            ' A separate delegate field from the newer name operation.
            If (Me.getReportNameWise1OperationCompleted Is Nothing) Then
                Me.getReportNameWise1OperationCompleted = AddressOf Me.OngetReportNameWise1OperationCompleted
            End If
            ' Sends only CompanyID and Name, in that order.
            Me.InvokeAsync("getReportNameWise1", New Object() {CompanyID, Name}, Me.getReportNameWise1OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getReportNameWise1Completed for the old name operation.
        ''' </summary>
        Private Sub OngetReportNameWise1OperationCompleted(ByVal arg As Object)
            ' Skips the work when no handler is attached.
            If (Not (Me.getReportNameWise1CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes Results, Error, Cancelled and UserState through as received.
                RaiseEvent getReportNameWise1Completed(Me, New getReportNameWise1CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsValidUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsValidUser(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String) As Double
            ' CompanyID is a Short here, unlike the Double taken by the report calls. A company
            ' number outside -32768 to 32767, such as 40000, cannot be passed and would throw
            ' OverflowException when the caller converts it. No RequestElementName is set, so the
            ' request element takes the method name.
            Dim results() As Object = Me.Invoke("IsValidUser", New Object() {CompanyID, AdminUserName, AdminPassword})
            ' The response is converted to a Double; the proxy does not interpret the number
            ' returned.
            Return CType(results(0), Double)
        End Function
        
        '''<remarks/>
        Public Overloads Sub IsValidUserAsync(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String)
            ' Defaults userState to Nothing.
            Me.IsValidUserAsync(CompanyID, AdminUserName, AdminPassword, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub IsValidUserAsync(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String, ByVal userState As Object)
            ' Creates the validation delegate once per proxy instance.
            If (Me.IsValidUserOperationCompleted Is Nothing) Then
                Me.IsValidUserOperationCompleted = AddressOf Me.OnIsValidUserOperationCompleted
            End If
            ' The user name and password go into the request body as plain string arguments, in
            ' the order CompanyID, AdminUserName, AdminPassword.
            Me.InvokeAsync("IsValidUser", New Object() {CompanyID, AdminUserName, AdminPassword}, Me.IsValidUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for IsValidUserAsync.
        ''' </summary>
        Private Sub OnIsValidUserOperationCompleted(ByVal arg As Object)
            ' Does nothing if no handler listens for IsValidUserCompleted.
            If (Not (Me.IsValidUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A transport or server failure arrives as Error rather than as an exception on
                ' the calling thread.
                RaiseEvent IsValidUserCompleted(Me, New IsValidUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsValidUserDVAT", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsValidUserDVAT(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String) As Double
            ' Same shape as IsValidUser, with the same Short CompanyID, but Invoke picks the
            ' IsValidUserDVAT attributes, so a different SOAP action and request element are sent.
            Dim results() As Object = Me.Invoke("IsValidUserDVAT", New Object() {CompanyID, AdminUserName, AdminPassword})
            ' Double result, converted from element 0.
            Return CType(results(0), Double)
        End Function
        
        '''<remarks/>
        Public Overloads Sub IsValidUserDVATAsync(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String)
            ' Defaults userState to Nothing.
            Me.IsValidUserDVATAsync(CompanyID, AdminUserName, AdminPassword, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub IsValidUserDVATAsync(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String, ByVal userState As Object)
            ' Separate delegate from IsValidUser, so the two checks report through different
            ' events.
            If (Me.IsValidUserDVATOperationCompleted Is Nothing) Then
                Me.IsValidUserDVATOperationCompleted = AddressOf Me.OnIsValidUserDVATOperationCompleted
            End If
            ' Argument order matches the blocking IsValidUserDVAT call.
            Me.InvokeAsync("IsValidUserDVAT", New Object() {CompanyID, AdminUserName, AdminPassword}, Me.IsValidUserDVATOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for IsValidUserDVATAsync.
        ''' </summary>
        Private Sub OnIsValidUserDVATOperationCompleted(ByVal arg As Object)
            ' No handler means the completion is dropped.
            If (Not (Me.IsValidUserDVATCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises IsValidUserDVATCompleted with the caller's userState.
                RaiseEvent IsValidUserDVATCompleted(Me, New IsValidUserDVATCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NewIsValidUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NewIsValidUser(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String, ByVal Place As Short) As Double
            ' Adds Place as the fourth array element. The array length and order must match the
            ' four parameters, or Invoke cannot map them.
            Dim results() As Object = Me.Invoke("NewIsValidUser", New Object() {CompanyID, AdminUserName, AdminPassword, Place})
            ' Double result, as in the other validation calls.
            Return CType(results(0), Double)
        End Function
        
        '''<remarks/>
        Public Overloads Sub NewIsValidUserAsync(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String, ByVal Place As Short)
            ' Defaults userState to Nothing.
            Me.NewIsValidUserAsync(CompanyID, AdminUserName, AdminPassword, Place, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub NewIsValidUserAsync(ByVal CompanyID As Short, ByVal AdminUserName As String, ByVal AdminPassword As String, ByVal Place As Short, ByVal userState As Object)
            ' Lazily stores the NewIsValidUser delegate.
            If (Me.NewIsValidUserOperationCompleted Is Nothing) Then
                Me.NewIsValidUserOperationCompleted = AddressOf Me.OnNewIsValidUserOperationCompleted
            End If
            ' Sends the same four values as the blocking call.
            Me.InvokeAsync("NewIsValidUser", New Object() {CompanyID, AdminUserName, AdminPassword, Place}, Me.NewIsValidUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for NewIsValidUserAsync.
        ''' </summary>
        Private Sub OnNewIsValidUserOperationCompleted(ByVal arg As Object)
            ' Skips the work without subscribers.
            If (Not (Me.NewIsValidUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises NewIsValidUserCompleted with the base-class results unchanged.
                RaiseEvent NewIsValidUserCompleted(Me, New NewIsValidUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getEventCalander", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getEventCalander() As System.Data.DataSet
            ' New Object(-1) {} declares an upper bound of -1, which gives an empty array. Invoke
            ' still needs an array, and its length must match the zero parameters of
            ' getEventCalander.
            Dim results() As Object = Me.Invoke("getEventCalander", New Object(-1) {})
            ' Element 0 is cast to DataSet; any other type in that slot would make CType throw
            ' InvalidCastException.
            Return CType(results(0), System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getEventCalanderAsync()
            ' Forwards with Nothing as userState.
            Me.getEventCalanderAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getEventCalanderAsync(ByVal userState As Object)
            ' Builds the event-calendar delegate once.
            If (Me.getEventCalanderOperationCompleted Is Nothing) Then
                Me.getEventCalanderOperationCompleted = AddressOf Me.OngetEventCalanderOperationCompleted
            End If
            ' The empty argument array is passed on the async path too.
            Me.InvokeAsync("getEventCalander", New Object(-1) {}, Me.getEventCalanderOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for getEventCalanderAsync.
        ''' </summary>
        Private Sub OngetEventCalanderOperationCompleted(ByVal arg As Object)
            ' No handler, no args object.
            If (Not (Me.getEventCalanderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet stays inside Results until the typed args expose it.
                RaiseEvent getEventCalanderCompleted(Me, New getEventCalanderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getEventMaster", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getEventMaster() As System.Data.DataSet
            ' A parameterless call like getEventCalander, but with its own SOAP action, so it
            ' reaches a different server operation.
            Dim results() As Object = Me.Invoke("getEventMaster", New Object(-1) {})
            ' Cast to DataSet; a mismatched type throws InvalidCastException here.
            Return CType(results(0), System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getEventMasterAsync()
            ' Defaults userState to Nothing.
            Me.getEventMasterAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getEventMasterAsync(ByVal userState As Object)
            ' Stores the getEventMaster delegate on first use.
            If (Me.getEventMasterOperationCompleted Is Nothing) Then
                Me.getEventMasterOperationCompleted = AddressOf Me.OngetEventMasterOperationCompleted
            End If
            ' Sends an empty argument array.
            Me.InvokeAsync("getEventMaster", New Object(-1) {}, Me.getEventMasterOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for getEventMasterAsync.
        ''' </summary>
        Private Sub OngetEventMasterOperationCompleted(ByVal arg As Object)
            ' Returns at once when no one listens.
            If (Not (Me.getEventMasterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises getEventMasterCompleted with results, error, cancel flag and state.
                RaiseEvent getEventMasterCompleted(Me, New getEventMasterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateSMSServiceDealer", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateSMSServiceDealer(ByVal ContactName As String, ByVal CompanyName As String, ByVal Address As String, ByVal City As String, ByVal State As String, ByVal PinCode As String, ByVal Ph1 As String, ByVal Ph2 As String, ByVal Mobile As String, ByVal Email As String, ByVal ProductFrom As String, ByVal CDKey1 As String, ByVal CDKey2 As String, ByVal CDKey3 As String) As Integer
            ' SoapHeaderAttribute makes Invoke read this instance's AuthHeaderValue member and
            ' send it as a SOAP header, so that member must be assigned before this call. The
            ' fourteen strings are placed in signature order, which is the order the body elements
            ' are written.
            Dim results() As Object = Me.Invoke("ActivateSMSServiceDealer", New Object() {ContactName, CompanyName, Address, City, State, PinCode, Ph1, Ph2, Mobile, Email, ProductFrom, CDKey1, CDKey2, CDKey3})
            ' The response is converted to an Integer; the proxy gives no meaning to particular
            ' values.
            Return CType(results(0), Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ActivateSMSServiceDealerAsync(ByVal ContactName As String, ByVal CompanyName As String, ByVal Address As String, ByVal City As String, ByVal State As String, ByVal PinCode As String, ByVal Ph1 As String, ByVal Ph2 As String, ByVal Mobile As String, ByVal Email As String, ByVal ProductFrom As String, ByVal CDKey1 As String, ByVal CDKey2 As String, ByVal CDKey3 As String)
            ' Forwards all fourteen values with a Nothing userState.
            Me.ActivateSMSServiceDealerAsync(ContactName, CompanyName, Address, City, State, PinCode, Ph1, Ph2, Mobile, Email, ProductFrom, CDKey1, CDKey2, CDKey3, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActivateSMSServiceDealerAsync(ByVal ContactName As String, ByVal CompanyName As String, ByVal Address As String, ByVal City As String, ByVal State As String, ByVal PinCode As String, ByVal Ph1 As String, ByVal Ph2 As String, ByVal Mobile As String, ByVal Email As String, ByVal ProductFrom As String, ByVal CDKey1 As String, ByVal CDKey2 As String, ByVal CDKey3 As String, ByVal userState As Object)
            ' Creates the activation delegate once.
            If (Me.ActivateSMSServiceDealerOperationCompleted Is Nothing) Then
                Me.ActivateSMSServiceDealerOperationCompleted = AddressOf Me.OnActivateSMSServiceDealerOperationCompleted
            End If
            ' The header attribute applies on this async path too, since InvokeAsync looks up the
            ' same method attributes by this name.
            Me.InvokeAsync("ActivateSMSServiceDealer", New Object() {ContactName, CompanyName, Address, City, State, PinCode, Ph1, Ph2, Mobile, Email, ProductFrom, CDKey1, CDKey2, CDKey3}, Me.ActivateSMSServiceDealerOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for ActivateSMSServiceDealerAsync.
        ''' </summary>
        Private Sub OnActivateSMSServiceDealerOperationCompleted(ByVal arg As Object)
            ' Skips raising when there are no handlers.
            If (Not (Me.ActivateSMSServiceDealerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises ActivateSMSServiceDealerCompleted with the unchanged results.
                RaiseEvent ActivateSMSServiceDealerCompleted(Me, New ActivateSMSServiceDealerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/test11", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function test11() As String
            ' Takes no arguments but still carries the AuthHeaderValue header, so the header
            ' member must be set first.
            Dim results() As Object = Me.Invoke("test11", New Object(-1) {})
            ' String result from element 0; Nothing passes through the cast as Nothing.
            Return CType(results(0), String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub test11Async()
            ' Defaults userState to Nothing.
            Me.test11Async(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub test11Async(ByVal userState As Object)
            ' Creates the test11 delegate once.
            If (Me.test11OperationCompleted Is Nothing) Then
                Me.test11OperationCompleted = AddressOf Me.Ontest11OperationCompleted
            End If
            ' Empty argument array, with the header added from the method's attribute.
            Me.InvokeAsync("test11", New Object(-1) {}, Me.test11OperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for test11Async.
        ''' </summary>
        Private Sub Ontest11OperationCompleted(ByVal arg As Object)
            ' No handler, nothing raised.
            If (Not (Me.test11CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises test11Completed with the base-class results.
                RaiseEvent test11Completed(Me, New test11CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/setDNDSMSService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function setDNDSMSService(ByVal CompanyID As Double, ByVal UserName As String) As Boolean
            ' Also sends the AuthHeaderValue header. CompanyID is a Double here, so any value the
            ' report calls accept fits, unlike the Short used by the validation calls.
            Dim results() As Object = Me.Invoke("setDNDSMSService", New Object() {CompanyID, UserName})
            ' Converts element 0 to Boolean. If that element is Nothing, CType yields False.
            Return CType(results(0), Boolean)
        End Function
        
    End Class
    
End Namespace
