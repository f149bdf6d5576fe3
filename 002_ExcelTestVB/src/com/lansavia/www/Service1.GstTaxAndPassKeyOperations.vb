' Exposes the service's SOAP operations as methods of the Service1 client, each in a blocking form
' and an event-based asynchronous form. A blocking method passes its arguments, in declaration
' order, to the base class Invoke, which sends a wrapped literal request, waits for the reply and
' returns an object array whose first element is cast to the declared return type. An Async method
' creates a per-operation callback delegate once and caches it, then starts InvokeAsync. When the
' call ends, that callback wraps the base class's InvokeCompletedEventArgs in an
' operation-specific args object and raises the matching Completed event. Every operation except
' CalculateTax, CalculateTaxold and HelloWorld also sends the AuthHeaderValue member as a SOAP
' header.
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
        
        ''' <summary>
        ''' Completion callback for the VerifyADP asynchronous call. The base class runs it once a
        ''' reply, a fault or a cancellation arrives, posted to the synchronization context that was
        ''' current when the call began, so a UI-thread caller receives the event on its own thread.
        ''' </summary>
        Private Sub OnVerifyADPOperationCompleted(ByVal arg As Object)
            ' VerifyADPCompletedEvent is the hidden field Visual Basic creates for the
            ' VerifyADPCompleted event. With no handler attached it is Nothing, and the outcome,
            ' including any error, is dropped without building an args object.
            If (Not (Me.VerifyADPCompletedEvent) Is Nothing) Then
                ' The argument is typed Object because SendOrPostCallback takes Object. The base
                ' class passes an InvokeCompletedEventArgs here, so the narrowing cast matches
                ' what arrives.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the deserialized return value at index 0, Error holds any
                ' transport exception or SOAP fault, Cancelled is set after CancelAsync, and
                ' UserState is the token given to the Async call. All four pass unchanged into the
                ' typed args.
                RaiseEvent VerifyADPCompleted(Me, New VerifyADPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the AuthHeaderValue member as a SOAP header and posts a document/literal request
        ''' wrapped in an element named after the operation. The action string and both namespaces
        ''' must equal what the service declares, or the request will not match its operation and
        ''' the reply will not deserialize.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetGSTReturnDueDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGSTReturnDueDate(ByVal ReturnTypeCode As String, ByVal FYear As Integer, ByVal MonthId As Integer) As String
            ' Invoke looks up this method's SOAP metadata by the string, so the string must equal
            ' the method name. Array elements are matched to parameters by position:
            ' ReturnTypeCode, then FYear, then MonthId. A SOAP fault is thrown to the caller as a
            ' SoapException, and a transport failure as a WebException.
            Dim results() As Object = Me.Invoke("GetGSTReturnDueDate", New Object() {ReturnTypeCode, FYear, MonthId})
            ' With the wrapped style and no ByRef parameters, the array holds only the return
            ' value at index 0. A Nothing there stays Nothing after the cast to String.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the completed event reports UserState as Nothing and
        ''' this call cannot be cancelled on its own through CancelAsync.
        ''' </summary>
        Public Overloads Sub GetGSTReturnDueDateAsync(ByVal ReturnTypeCode As String, ByVal FYear As Integer, ByVal MonthId As Integer)
            Me.GetGSTReturnDueDateAsync(ReturnTypeCode, FYear, MonthId, Nothing)
        End Sub
        
        Public Overloads Sub GetGSTReturnDueDateAsync(ByVal ReturnTypeCode As String, ByVal FYear As Integer, ByVal MonthId As Integer, ByVal userState As Object)
            ' The delegate field is filled on first use and reused afterwards, so every
            ' GetGSTReturnDueDate completion goes through the same handler without allocating a
            ' new delegate per call.
            If (Me.GetGSTReturnDueDateOperationCompleted Is Nothing) Then
                Me.GetGSTReturnDueDateOperationCompleted = AddressOf Me.OnGetGSTReturnDueDateOperationCompleted
            End If
            ' Returns at once; the outcome arrives only through GetGSTReturnDueDateCompleted. The
            ' base class refuses to start a call whose non-Nothing userState is still in use by a
            ' pending call, so concurrent calls each need a distinct token.
            Me.InvokeAsync("GetGSTReturnDueDate", New Object() {ReturnTypeCode, FYear, MonthId}, Me.GetGSTReturnDueDateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the generic completion data into GetGSTReturnDueDateCompletedEventArgs. A
        ''' failed call carries its exception inside the args; nothing is thrown on this path.
        ''' </summary>
        Private Sub OnGetGSTReturnDueDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetGSTReturnDueDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGSTReturnDueDateCompleted(Me, New GetGSTReturnDueDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header. XmlSerializer turns the reply body into an ActData
        ''' object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetActiveYear", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetActiveYear(ByVal Cdkey As String, ByVal RegKey As String) As ActData
            ' The order is Cdkey, then RegKey. Swapping them in the array would send each value
            ' under the other's element name, because Invoke names elements by parameter position.
            Dim results() As Object = Me.Invoke("GetActiveYear", New Object() {Cdkey, RegKey})
            ' If the reply carries no result element, results(0) is Nothing, and so is the
            ' returned ActData.
            Return CType(results(0),ActData)
        End Function
        
        ''' <summary>
        ''' Both overloads start the same request. Only the three-argument form lets a caller tell
        ''' concurrent GetActiveYear calls apart by UserState.
        ''' </summary>
        Public Overloads Sub GetActiveYearAsync(ByVal Cdkey As String, ByVal RegKey As String)
            Me.GetActiveYearAsync(Cdkey, RegKey, Nothing)
        End Sub
        
        Public Overloads Sub GetActiveYearAsync(ByVal Cdkey As String, ByVal RegKey As String, ByVal userState As Object)
            ' The cached delegate is shared by every GetActiveYear call made on this client
            ' instance.
            If (Me.GetActiveYearOperationCompleted Is Nothing) Then
                Me.GetActiveYearOperationCompleted = AddressOf Me.OnGetActiveYearOperationCompleted
            End If
            ' Uses the same two-element array as the blocking form; a change to the parameter list
            ' must be made in both places.
            Me.InvokeAsync("GetActiveYear", New Object() {Cdkey, RegKey}, Me.GetActiveYearOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetActiveYearOperationCompleted(ByVal arg As Object)
            ' With no GetActiveYearCompleted subscriber, the result of a finished call is
            ' discarded silently.
            If (Not (Me.GetActiveYearCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetActiveYearCompleted(Me, New GetActiveYearCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header. Takes six String values and returns an Integer decoded
        ''' from the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ChangeCDKeyGST", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChangeCDKeyGST(ByVal UserID As String, ByVal Pwd As String, ByVal email As String, ByVal CDKey As String, ByVal NewCDKey As String, ByVal RegID As String) As Integer
            ' The six values go in the fixed order UserID, Pwd, email, CDKey, NewCDKey, RegID. For
            ' example, putting NewCDKey before CDKey would transmit the two keys under each
            ' other's element names.
            Dim results() As Object = Me.Invoke("ChangeCDKeyGST", New Object() {UserID, Pwd, email, CDKey, NewCDKey, RegID})
            ' The boxed Integer from the serializer is unboxed here. Under Visual Basic conversion
            ' rules, a Nothing result becomes 0 rather than raising an error.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub ChangeCDKeyGSTAsync(ByVal UserID As String, ByVal Pwd As String, ByVal email As String, ByVal CDKey As String, ByVal NewCDKey As String, ByVal RegID As String)
            Me.ChangeCDKeyGSTAsync(UserID, Pwd, email, CDKey, NewCDKey, RegID, Nothing)
        End Sub
        
        Public Overloads Sub ChangeCDKeyGSTAsync(ByVal UserID As String, ByVal Pwd As String, ByVal email As String, ByVal CDKey As String, ByVal NewCDKey As String, ByVal RegID As String, ByVal userState As Object)
            ' Lazily creates and caches the delegate that routes ChangeCDKeyGST completions to
            ' OnChangeCDKeyGSTOperationCompleted.
            If (Me.ChangeCDKeyGSTOperationCompleted Is Nothing) Then
                Me.ChangeCDKeyGSTOperationCompleted = AddressOf Me.OnChangeCDKeyGSTOperationCompleted
            End If
            ' The array must mirror the blocking method's order exactly, since both calls feed the
            ' same operation metadata.
            Me.InvokeAsync("ChangeCDKeyGST", New Object() {UserID, Pwd, email, CDKey, NewCDKey, RegID}, Me.ChangeCDKeyGSTOperationCompleted, userState)
        End Sub
        
        Private Sub OnChangeCDKeyGSTOperationCompleted(ByVal arg As Object)
            ' Skips building ChangeCDKeyGSTCompletedEventArgs when no handler listens.
            If (Not (Me.ChangeCDKeyGSTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangeCDKeyGSTCompleted(Me, New ChangeCDKeyGSTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation has no SoapHeaderAttribute, so no authentication header is sent even when
        ''' AuthHeaderValue is set.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CalculateTax", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalculateTax(ByVal txtSalary As Double, ByVal txtIFHProperty As Double, ByVal txtBIncome As Double, ByVal txtOthers As Double, ByVal txtOtherIncome As Double, ByVal txtDUs80 As Double, ByVal txtChild As Double, ByVal txtParent As Double, ByVal txtOtherDeduction As Double, ByVal txt20Tax As Double, ByVal txt10Tax As Double, ByVal txtSOWSTTaxpaid As Double, ByVal txtWFCountries As Double, ByVal txtAIncome As String, ByVal rdoLstStatus As String, ByVal rdoLstComType As String, ByVal rdoIndstatus As String, ByVal FYear As Double, ByVal Ded80TTA As Double, ByVal TurnOver As Integer, ByVal txtnew20Taxshort As Double, ByVal txtnew12Taxlong As Double, ByVal flag1 As Double, ByVal flag2 As Double, ByVal sflag1 As String, ByVal sflag2 As String) As String
            ' Twenty-six values in signature order. The first twenty occupy the same positions as
            ' in CalculateTaxold, followed by txtnew20Taxshort, txtnew12Taxlong, flag1, flag2,
            ' sflag1 and sflag2. Adding a parameter to the signature without placing its value at
            ' the same position here shifts every later value onto the wrong element.
            Dim results() As Object = Me.Invoke("CalculateTax", New Object() {txtSalary, txtIFHProperty, txtBIncome, txtOthers, txtOtherIncome, txtDUs80, txtChild, txtParent, txtOtherDeduction, txt20Tax, txt10Tax, txtSOWSTTaxpaid, txtWFCountries, txtAIncome, rdoLstStatus, rdoLstComType, rdoIndstatus, FYear, Ded80TTA, TurnOver, txtnew20Taxshort, txtnew12Taxlong, flag1, flag2, sflag1, sflag2})
            ' The service's String reply is returned as is; the client does not parse it.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all twenty-six values plus Nothing as userState.
        ''' </summary>
        Public Overloads Sub CalculateTaxAsync(ByVal txtSalary As Double, ByVal txtIFHProperty As Double, ByVal txtBIncome As Double, ByVal txtOthers As Double, ByVal txtOtherIncome As Double, ByVal txtDUs80 As Double, ByVal txtChild As Double, ByVal txtParent As Double, ByVal txtOtherDeduction As Double, ByVal txt20Tax As Double, ByVal txt10Tax As Double, ByVal txtSOWSTTaxpaid As Double, ByVal txtWFCountries As Double, ByVal txtAIncome As String, ByVal rdoLstStatus As String, ByVal rdoLstComType As String, ByVal rdoIndstatus As String, ByVal FYear As Double, ByVal Ded80TTA As Double, ByVal TurnOver As Integer, ByVal txtnew20Taxshort As Double, ByVal txtnew12Taxlong As Double, ByVal flag1 As Double, ByVal flag2 As Double, ByVal sflag1 As String, ByVal sflag2 As String)
            Me.CalculateTaxAsync(txtSalary, txtIFHProperty, txtBIncome, txtOthers, txtOtherIncome, txtDUs80, txtChild, txtParent, txtOtherDeduction, txt20Tax, txt10Tax, txtSOWSTTaxpaid, txtWFCountries, txtAIncome, rdoLstStatus, rdoLstComType, rdoIndstatus, FYear, Ded80TTA, TurnOver, txtnew20Taxshort, txtnew12Taxlong, flag1, flag2, sflag1, sflag2, Nothing)
        End Sub
        
        Public Overloads Sub CalculateTaxAsync(ByVal txtSalary As Double, ByVal txtIFHProperty As Double, ByVal txtBIncome As Double, ByVal txtOthers As Double, ByVal txtOtherIncome As Double, ByVal txtDUs80 As Double, ByVal txtChild As Double, ByVal txtParent As Double, ByVal txtOtherDeduction As Double, ByVal txt20Tax As Double, ByVal txt10Tax As Double, ByVal txtSOWSTTaxpaid As Double, ByVal txtWFCountries As Double, ByVal txtAIncome As String, ByVal rdoLstStatus As String, ByVal rdoLstComType As String, ByVal rdoIndstatus As String, ByVal FYear As Double, ByVal Ded80TTA As Double, ByVal TurnOver As Integer, ByVal txtnew20Taxshort As Double, ByVal txtnew12Taxlong As Double, ByVal flag1 As Double, ByVal flag2 As Double, ByVal sflag1 As String, ByVal sflag2 As String, ByVal userState As Object)
            ' Caches the CalculateTax completion delegate on first asynchronous use.
            If (Me.CalculateTaxOperationCompleted Is Nothing) Then
                Me.CalculateTaxOperationCompleted = AddressOf Me.OnCalculateTaxOperationCompleted
            End If
            ' Carries the same twenty-six-element array as the blocking call; the two must be
            ' edited together.
            Me.InvokeAsync("CalculateTax", New Object() {txtSalary, txtIFHProperty, txtBIncome, txtOthers, txtOtherIncome, txtDUs80, txtChild, txtParent, txtOtherDeduction, txt20Tax, txt10Tax, txtSOWSTTaxpaid, txtWFCountries, txtAIncome, rdoLstStatus, rdoLstComType, rdoIndstatus, FYear, Ded80TTA, TurnOver, txtnew20Taxshort, txtnew12Taxlong, flag1, flag2, sflag1, sflag2}, Me.CalculateTaxOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalculateTaxOperationCompleted(ByVal arg As Object)
            ' The completed event is raised only if a handler is attached to
            ' CalculateTaxCompleted.
            If (Not (Me.CalculateTaxCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalculateTaxCompleted(Me, New CalculateTaxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A separate operation with its own action string. Like CalculateTax, it sends no
        ''' authentication header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CalculateTaxold", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalculateTaxold(ByVal txtSalary As Double, ByVal txtIFHProperty As Double, ByVal txtBIncome As Double, ByVal txtOthers As Double, ByVal txtOtherIncome As Double, ByVal txtDUs80 As Double, ByVal txtChild As Double, ByVal txtParent As Double, ByVal txtOtherDeduction As Double, ByVal txt20Tax As Double, ByVal txt10Tax As Double, ByVal txtSOWSTTaxpaid As Double, ByVal txtWFCountries As Double, ByVal txtAIncome As String, ByVal rdoLstStatus As String, ByVal rdoLstComType As String, ByVal rdoIndstatus As String, ByVal FYear As Double, ByVal Ded80TTA As Double, ByVal TurnOver As Integer) As String
            ' Twenty values, the same first twenty that CalculateTax sends. FYear is a Double
            ' here, while GetGSTReturnDueDate takes FYear as an Integer, and TurnOver is an
            ' Integer among otherwise Double amounts.
            Dim results() As Object = Me.Invoke("CalculateTaxold", New Object() {txtSalary, txtIFHProperty, txtBIncome, txtOthers, txtOtherIncome, txtDUs80, txtChild, txtParent, txtOtherDeduction, txt20Tax, txt10Tax, txtSOWSTTaxpaid, txtWFCountries, txtAIncome, rdoLstStatus, rdoLstComType, rdoIndstatus, FYear, Ded80TTA, TurnOver})
            ' Returns the String result at index 0.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards the twenty values with userState Nothing.
        ''' </summary>
        Public Overloads Sub CalculateTaxoldAsync(ByVal txtSalary As Double, ByVal txtIFHProperty As Double, ByVal txtBIncome As Double, ByVal txtOthers As Double, ByVal txtOtherIncome As Double, ByVal txtDUs80 As Double, ByVal txtChild As Double, ByVal txtParent As Double, ByVal txtOtherDeduction As Double, ByVal txt20Tax As Double, ByVal txt10Tax As Double, ByVal txtSOWSTTaxpaid As Double, ByVal txtWFCountries As Double, ByVal txtAIncome As String, ByVal rdoLstStatus As String, ByVal rdoLstComType As String, ByVal rdoIndstatus As String, ByVal FYear As Double, ByVal Ded80TTA As Double, ByVal TurnOver As Integer)
            Me.CalculateTaxoldAsync(txtSalary, txtIFHProperty, txtBIncome, txtOthers, txtOtherIncome, txtDUs80, txtChild, txtParent, txtOtherDeduction, txt20Tax, txt10Tax, txtSOWSTTaxpaid, txtWFCountries, txtAIncome, rdoLstStatus, rdoLstComType, rdoIndstatus, FYear, Ded80TTA, TurnOver, Nothing)
        End Sub
        
        Public Overloads Sub CalculateTaxoldAsync(ByVal txtSalary As Double, ByVal txtIFHProperty As Double, ByVal txtBIncome As Double, ByVal txtOthers As Double, ByVal txtOtherIncome As Double, ByVal txtDUs80 As Double, ByVal txtChild As Double, ByVal txtParent As Double, ByVal txtOtherDeduction As Double, ByVal txt20Tax As Double, ByVal txt10Tax As Double, ByVal txtSOWSTTaxpaid As Double, ByVal txtWFCountries As Double, ByVal txtAIncome As String, ByVal rdoLstStatus As String, ByVal rdoLstComType As String, ByVal rdoIndstatus As String, ByVal FYear As Double, ByVal Ded80TTA As Double, ByVal TurnOver As Integer, ByVal userState As Object)
            ' First asynchronous use creates the CalculateTaxold completion delegate; later calls
            ' reuse it.
            If (Me.CalculateTaxoldOperationCompleted Is Nothing) Then
                Me.CalculateTaxoldOperationCompleted = AddressOf Me.OnCalculateTaxoldOperationCompleted
            End If
            ' Same positional array as the blocking CalculateTaxold.
            Me.InvokeAsync("CalculateTaxold", New Object() {txtSalary, txtIFHProperty, txtBIncome, txtOthers, txtOtherIncome, txtDUs80, txtChild, txtParent, txtOtherDeduction, txt20Tax, txt10Tax, txtSOWSTTaxpaid, txtWFCountries, txtAIncome, rdoLstStatus, rdoLstComType, rdoIndstatus, FYear, Ded80TTA, TurnOver}, Me.CalculateTaxoldOperationCompleted, userState)
        End Sub
        
        Private Sub OnCalculateTaxoldOperationCompleted(ByVal arg As Object)
            ' No args object is built when CalculateTaxoldCompleted has no handler.
            If (Not (Me.CalculateTaxoldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CalculateTaxoldCompleted(Me, New CalculateTaxoldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no parameters and sends no authentication header, so it can be called before any
        ''' header is prepared.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} has upper bound -1, which means zero elements, so the request
            ' wrapper carries no child values.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' Returns the single String value at index 0.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            ' Forwards with userState Nothing.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the HelloWorld completion delegate once and keeps it for later calls.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Sends the same empty argument array as the blocking form.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' Raises HelloWorldCompleted only when a subscriber exists.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header. The lower-case leading letter is part of the operation
        ''' name: the action string, the Invoke string and the method name must keep exactly this
        ''' casing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getActivationDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getActivationDate(ByVal CDKey As String) As Integer
            ' Sends the single CDKey value.
            Dim results() As Object = Me.Invoke("getActivationDate", New Object() {CDKey})
            ' Unboxes the Integer result; a Nothing result becomes 0 under Visual Basic conversion
            ' rules.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub getActivationDateAsync(ByVal CDKey As String)
            Me.getActivationDateAsync(CDKey, Nothing)
        End Sub
        
        Public Overloads Sub getActivationDateAsync(ByVal CDKey As String, ByVal userState As Object)
            ' Caches the getActivationDate completion delegate on first use.
            If (Me.getActivationDateOperationCompleted Is Nothing) Then
                Me.getActivationDateOperationCompleted = AddressOf Me.OngetActivationDateOperationCompleted
            End If
            ' One-element array, matching the blocking form.
            Me.InvokeAsync("getActivationDate", New Object() {CDKey}, Me.getActivationDateOperationCompleted, userState)
        End Sub
        
        Private Sub OngetActivationDateOperationCompleted(ByVal arg As Object)
            ' Drops the outcome when getActivationDateCompleted has no handler.
            If (Not (Me.getActivationDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getActivationDateCompleted(Me, New getActivationDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header and one String, and returns a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadBanner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadBanner(ByVal key As String) As String
            ' The single key value is the whole request body.
            Dim results() As Object = Me.Invoke("UploadBanner", New Object() {key})
            ' Returns the String at index 0 unchanged.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub UploadBannerAsync(ByVal key As String)
            Me.UploadBannerAsync(key, Nothing)
        End Sub
        
        Public Overloads Sub UploadBannerAsync(ByVal key As String, ByVal userState As Object)
            ' Creates the UploadBanner completion delegate once per client instance.
            If (Me.UploadBannerOperationCompleted Is Nothing) Then
                Me.UploadBannerOperationCompleted = AddressOf Me.OnUploadBannerOperationCompleted
            End If
            ' Starts the request in the background; the result arrives only through
            ' UploadBannerCompleted.
            Me.InvokeAsync("UploadBanner", New Object() {key}, Me.UploadBannerOperationCompleted, userState)
        End Sub
        
        Private Sub OnUploadBannerOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler listens.
            If (Not (Me.UploadBannerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UploadBannerCompleted(Me, New UploadBannerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header. XmlSerializer turns the reply into a BannerDetail
        ''' object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetBanner", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBanner(ByVal key As String) As BannerDetail
            ' Sends the key as the only element of the request.
            Dim results() As Object = Me.Invoke("GetBanner", New Object() {key})
            ' Cast to BannerDetail; an absent result element leaves this as Nothing.
            Return CType(results(0),BannerDetail)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub GetBannerAsync(ByVal key As String)
            Me.GetBannerAsync(key, Nothing)
        End Sub
        
        Public Overloads Sub GetBannerAsync(ByVal key As String, ByVal userState As Object)
            ' Caches the GetBanner completion delegate.
            If (Me.GetBannerOperationCompleted Is Nothing) Then
                Me.GetBannerOperationCompleted = AddressOf Me.OnGetBannerOperationCompleted
            End If
            ' Same one-element array as the blocking call.
            Me.InvokeAsync("GetBanner", New Object() {key}, Me.GetBannerOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetBannerOperationCompleted(ByVal arg As Object)
            ' Raises GetBannerCompleted only when subscribed.
            If (Not (Me.GetBannerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetBannerCompleted(Me, New GetBannerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header and one CDKey, and returns a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPublicIP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPublicIP(ByVal CDKey As String) As String
            ' The CDKey value travels as the only request element.
            Dim results() As Object = Me.Invoke("GetPublicIP", New Object() {CDKey})
            ' Returns the String result without change.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub GetPublicIPAsync(ByVal CDKey As String)
            Me.GetPublicIPAsync(CDKey, Nothing)
        End Sub
        
        Public Overloads Sub GetPublicIPAsync(ByVal CDKey As String, ByVal userState As Object)
            ' Creates the GetPublicIP completion delegate once.
            If (Me.GetPublicIPOperationCompleted Is Nothing) Then
                Me.GetPublicIPOperationCompleted = AddressOf Me.OnGetPublicIPOperationCompleted
            End If
            ' Starts the request asynchronously with the same single argument.
            Me.InvokeAsync("GetPublicIP", New Object() {CDKey}, Me.GetPublicIPOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPublicIPOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when GetPublicIPCompleted has no handler.
            If (Not (Me.GetPublicIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPublicIPCompleted(Me, New GetPublicIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header. The reply is read back into a System.Data.DataSet,
        ''' which travels as an inline schema followed by its data.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMaildomaindetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMaildomaindetail(ByVal domainname As String) As System.Data.DataSet
            ' Sends domainname as the only argument.
            Dim results() As Object = Me.Invoke("GetMaildomaindetail", New Object() {domainname})
            ' Casts the deserialized object to DataSet; tables and columns come from the schema in
            ' the reply, not from any type known to this client.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub GetMaildomaindetailAsync(ByVal domainname As String)
            Me.GetMaildomaindetailAsync(domainname, Nothing)
        End Sub
        
        Public Overloads Sub GetMaildomaindetailAsync(ByVal domainname As String, ByVal userState As Object)
            ' Caches the GetMaildomaindetail completion delegate.
            If (Me.GetMaildomaindetailOperationCompleted Is Nothing) Then
                Me.GetMaildomaindetailOperationCompleted = AddressOf Me.OnGetMaildomaindetailOperationCompleted
            End If
            ' One-element array, matching the blocking form.
            Me.InvokeAsync("GetMaildomaindetail", New Object() {domainname}, Me.GetMaildomaindetailOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMaildomaindetailOperationCompleted(ByVal arg As Object)
            ' Skips building GetMaildomaindetailCompletedEventArgs when nobody listens.
            If (Not (Me.GetMaildomaindetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMaildomaindetailCompleted(Me, New GetMaildomaindetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the authentication header together with two Strings, id and pwd, and returns an
        ''' Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetPassKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetPassKey(ByVal id As String, ByVal pwd As String) As Integer
            ' The order is id, then pwd; swapping them would send each value under the other's
            ' element name.
            Dim results() As Object = Me.Invoke("SetPassKey", New Object() {id, pwd})
            ' Unboxes the Integer result; a Nothing result becomes 0.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub SetPassKeyAsync(ByVal id As String, ByVal pwd As String)
            Me.SetPassKeyAsync(id, pwd, Nothing)
        End Sub
        
        Public Overloads Sub SetPassKeyAsync(ByVal id As String, ByVal pwd As String, ByVal userState As Object)
            ' Creates the SetPassKey completion delegate on first use.
            If (Me.SetPassKeyOperationCompleted Is Nothing) Then
                Me.SetPassKeyOperationCompleted = AddressOf Me.OnSetPassKeyOperationCompleted
            End If
            ' Same two-element array as the blocking form.
            Me.InvokeAsync("SetPassKey", New Object() {id, pwd}, Me.SetPassKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetPassKeyOperationCompleted(ByVal arg As Object)
            ' Raises SetPassKeyCompleted only when a handler exists.
            If (Not (Me.SetPassKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetPassKeyCompleted(Me, New SetPassKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only the authentication header, with no parameters, and returns a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPassKeyNew", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPassKeyNew() As String
            ' An empty array, because the operation takes no arguments.
            Dim results() As Object = Me.Invoke("GetPassKeyNew", New Object(-1) {})
            ' Returns the String at index 0.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub GetPassKeyNewAsync()
            Me.GetPassKeyNewAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetPassKeyNewAsync(ByVal userState As Object)
            ' Caches the GetPassKeyNew completion delegate.
            If (Me.GetPassKeyNewOperationCompleted Is Nothing) Then
                Me.GetPassKeyNewOperationCompleted = AddressOf Me.OnGetPassKeyNewOperationCompleted
            End If
            ' Starts the parameterless request asynchronously.
            Me.InvokeAsync("GetPassKeyNew", New Object(-1) {}, Me.GetPassKeyNewOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPassKeyNewOperationCompleted(ByVal arg As Object)
            ' Drops the outcome when GetPassKeyNewCompleted has no subscriber.
            If (Not (Me.GetPassKeyNewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPassKeyNewCompleted(Me, New GetPassKeyNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A separate operation from GetPassKeyNew, with its own action string. It also sends the
        ''' authentication header and takes no parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPassKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPassKey() As String
            ' An empty argument array, since the request body has no child values.
            Dim results() As Object = Me.Invoke("GetPassKey", New Object(-1) {})
            ' Returns the String result at index 0.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with userState Nothing.
        ''' </summary>
        Public Overloads Sub GetPassKeyAsync()
            Me.GetPassKeyAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetPassKeyAsync(ByVal userState As Object)
            ' Creates the GetPassKey completion delegate once and reuses it.
            If (Me.GetPassKeyOperationCompleted Is Nothing) Then
                Me.GetPassKeyOperationCompleted = AddressOf Me.OnGetPassKeyOperationCompleted
            End If
            ' Starts the request asynchronously; the result arrives only through
            ' GetPassKeyCompleted.
            Me.InvokeAsync("GetPassKey", New Object(-1) {}, Me.GetPassKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPassKeyOperationCompleted(ByVal arg As Object)
            ' No event is raised when GetPassKeyCompleted has no handler.
            If (Not (Me.GetPassKeyCompletedEvent) Is Nothing) Then
                ' Unlike the cast in the other callbacks, this one can fail only if the base class
                ' passes something other than its usual completion args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPassKeyCompleted(Me, New GetPassKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
