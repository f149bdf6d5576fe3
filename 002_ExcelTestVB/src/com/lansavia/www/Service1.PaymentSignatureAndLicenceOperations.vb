' Exposes the service's remote SOAP operations to callers through Service1, which inherits the
' .NET SOAP client machinery from SoapHttpClientProtocol. Each operation has three parts. A
' blocking method packs its arguments into an Object array for Invoke and casts the first returned
' element. A pair of Async overloads starts the same request through InvokeAsync. For most
' operations, a private handler turns the raw completion data into that operation's typed
' Completed event. Each async path creates its callback delegate on first use, stores it in a
' per-operation field and reuses it afterwards, and every operation except the two mail ones sends
' the AuthHeaderValue member as a SOAP header.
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
        ''' Runs when an asynchronous GetMsgDetail request finishes. It runs on the synchronization
        ''' context that was current when InvokeAsync was called, so a Windows Forms caller gets it
        ''' on its UI thread and a caller with no context gets it on a pool thread. When nobody has
        ''' subscribed, the result and any error are dropped without notice.
        ''' </summary>
        Private Sub OnGetMsgDetailOperationCompleted(ByVal arg As Object)
            ' VB gives every event an implicit backing delegate field named after the event with
            ' Event appended. Testing that field for Nothing skips the cast and the allocation of
            ' event arguments when no handler is attached.
            If (Not (Me.GetMsgDetailCompletedEvent) Is Nothing) Then
                ' The parameter is typed Object only because SendOrPostCallback requires that
                ' signature. InvokeAsync hands over an InvokeCompletedEventArgs, so the cast holds
                ' for calls routed through the base class; any other argument would raise
                ' InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four values are copied across. A subscriber can then check Error and
                ' Cancelled before reading the result, and can use UserState to match this
                ' completion to the call that started it.
                RaiseEvent GetMsgDetailCompleted(Me, New GetMsgDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVerDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVerDetail(ByVal str As String) As Boolean
            ' Blocks the calling thread until the response arrives or the Timeout property
            ' expires, which defaults to 100 seconds. The string passed to Invoke must equal this
            ' method's name, because the base class reflects on that method to read its
            ' SoapDocumentMethod and SoapHeader attributes; renaming one without the other fails
            ' at runtime. A SOAP fault from the server arrives as a SoapException, not as a False
            ' result.
            Dim results() As Object = Me.Invoke("GetVerDetail", New Object() {str})
            ' Element 0 of the returned array is the deserialized return value. Later elements
            ' would carry ByRef parameters, and this signature has none. For a response whose
            ' result element reads true, the cast yields True.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetVerDetailAsync(ByVal str As String)
            ' Passing Nothing as userState means that completions of several concurrent calls made
            ' through this overload cannot be told apart by their UserState.
            Me.GetVerDetailAsync(str, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetVerDetailAsync(ByVal str As String, ByVal userState As Object)
            ' The delegate is built only on the first async call of this operation on this
            ' instance, and later calls reuse it instead of allocating a new one.
            If (Me.GetVerDetailOperationCompleted Is Nothing) Then
                Me.GetVerDetailOperationCompleted = AddressOf Me.OnGetVerDetailOperationCompleted
            End If
            ' Returns at once without waiting. The outcome, including any exception thrown while
            ' sending or reading the response, reaches the caller only through the callback cached
            ' in GetVerDetailOperationCompleted and then the GetVerDetailCompleted event.
            Me.InvokeAsync("GetVerDetail", New Object() {str}, Me.GetVerDetailOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Unwraps the completion data into GetVerDetail-specific arguments. If
        ''' GetVerDetailCompleted has no handler, the Boolean answer is never seen by anyone.
        ''' </summary>
        Private Sub OnGetVerDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVerDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVerDetailCompleted(Me, New GetVerDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPayDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPayDetail(ByVal str As String) As Boolean
            Dim results() As Object = Me.Invoke("GetPayDetail", New Object() {str})
            ' If the response carried no value and results(0) were Nothing, CType(Nothing,
            ' Boolean) would give False. That case would look the same to callers as a genuine
            ' False from the server.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPayDetailAsync(ByVal str As String)
            ' Forwards to the three-argument overload so the callback setup lives in a single
            ' place.
            Me.GetPayDetailAsync(str, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPayDetailAsync(ByVal str As String, ByVal userState As Object)
            If (Me.GetPayDetailOperationCompleted Is Nothing) Then
                Me.GetPayDetailOperationCompleted = AddressOf Me.OnGetPayDetailOperationCompleted
            End If
            ' The userState given here comes back unchanged as UserState in GetPayDetailCompleted.
            ' The base class's CancelAsync also uses it as the key to find and cancel this pending
            ' call, which then completes with Cancelled set.
            Me.InvokeAsync("GetPayDetail", New Object() {str}, Me.GetPayDetailOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPayDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPayDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass straight through; nothing here
                ' inspects Error, so a failed call still raises the event.
                RaiseEvent GetPayDetailCompleted(Me, New GetPayDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPayDetailWeb", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPayDetailWeb(ByVal str As String) As Boolean
            Dim results() As Object = Me.Invoke("GetPayDetailWeb", New Object() {str})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPayDetailWebAsync(ByVal str As String)
            Me.GetPayDetailWebAsync(str, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPayDetailWebAsync(ByVal str As String, ByVal userState As Object)
            If (Me.GetPayDetailWebOperationCompleted Is Nothing) Then
                Me.GetPayDetailWebOperationCompleted = AddressOf Me.OnGetPayDetailWebOperationCompleted
            End If
            ' Uses its own cached callback and its own Completed event, so an in-flight
            ' GetPayDetail call and a GetPayDetailWeb call raise different events even when they
            ' share a userState.
            Me.InvokeAsync("GetPayDetailWeb", New Object() {str}, Me.GetPayDetailWebOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPayDetailWebOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPayDetailWebCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when GetPayDetailWebCompleted has at least one handler attached.
                RaiseEvent GetPayDetailWebCompleted(Me, New GetPayDetailWebCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSig_Byte", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSig_Byte(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal str() As Byte, ByVal PrintDate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Both byte arrays travel as base64 text because of the base64Binary data type, and
            ' base64 turns every 3 bytes into 4 characters. A 3,000-byte input therefore adds
            ' 4,000 characters to the request body. PrintDate goes across as a plain string, with
            ' no date parsing or formatting applied on this side.
            Dim results() As Object = Me.Invoke("GetSig_Byte", New Object() {str, PrintDate})
            ' The response element is decoded from base64 back into bytes before the cast, so
            ' callers receive raw bytes, not text.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSig_ByteAsync(ByVal str() As Byte, ByVal PrintDate As String)
            Me.GetSig_ByteAsync(str, PrintDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSig_ByteAsync(ByVal str() As Byte, ByVal PrintDate As String, ByVal userState As Object)
            If (Me.GetSig_ByteOperationCompleted Is Nothing) Then
                Me.GetSig_ByteOperationCompleted = AddressOf Me.OnGetSig_ByteOperationCompleted
            End If
            ' The array order, str first and then PrintDate, must match the parameter order of
            ' GetSig_Byte, because the base class serializes element i of this array as parameter
            ' i.
            Me.InvokeAsync("GetSig_Byte", New Object() {str, PrintDate}, Me.GetSig_ByteOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSig_ByteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSig_ByteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers get the returned byte array through the typed arguments built here
                ' from invokeArgs.Results.
                RaiseEvent GetSig_ByteCompleted(Me, New GetSig_ByteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSig", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSig(ByVal str As String, ByVal PrintDate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Returns base64-decoded bytes like GetSig_Byte, but the input goes out as an ordinary
            ' string element, so the request has no base64 step.
            Dim results() As Object = Me.Invoke("GetSig", New Object() {str, PrintDate})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSigAsync(ByVal str As String, ByVal PrintDate As String)
            Me.GetSigAsync(str, PrintDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSigAsync(ByVal str As String, ByVal PrintDate As String, ByVal userState As Object)
            If (Me.GetSigOperationCompleted Is Nothing) Then
                Me.GetSigOperationCompleted = AddressOf Me.OnGetSigOperationCompleted
            End If
            ' Starts the same two-argument request as GetSig without blocking; the decoded bytes
            ' arrive later through GetSigCompleted.
            Me.InvokeAsync("GetSig", New Object() {str, PrintDate}, Me.GetSigOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSigOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSigCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSigCompleted(Me, New GetSigCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSigFromByte", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSigFromByte(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal byt() As Byte, ByVal PrintDate As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Input and output are both base64Binary. The parameter name byt, rather than str,
            ' becomes the child element name in the wrapped request, so renaming the parameter
            ' changes the XML the server receives.
            Dim results() As Object = Me.Invoke("GetSigFromByte", New Object() {byt, PrintDate})
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSigFromByteAsync(ByVal byt() As Byte, ByVal PrintDate As String)
            Me.GetSigFromByteAsync(byt, PrintDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSigFromByteAsync(ByVal byt() As Byte, ByVal PrintDate As String, ByVal userState As Object)
            If (Me.GetSigFromByteOperationCompleted Is Nothing) Then
                Me.GetSigFromByteOperationCompleted = AddressOf Me.OnGetSigFromByteOperationCompleted
            End If
            ' The byte array is handed to InvokeAsync by reference and serialized later on the
            ' request path, so changing its contents right after this call returns can affect what
            ' is sent.
            Me.InvokeAsync("GetSigFromByte", New Object() {byt, PrintDate}, Me.GetSigFromByteOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSigFromByteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSigFromByteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSigFromByteCompleted(Me, New GetSigFromByteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCusID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCusID(ByVal Key As String) As String
            ' Key becomes the only child element of the request, and the reply is read as text.
            Dim results() As Object = Me.Invoke("GetCusID", New Object() {Key})
            ' If results(0) is Nothing, the cast gives Nothing rather than throwing, so callers
            ' need to handle a Nothing identifier.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCusIDAsync(ByVal Key As String)
            Me.GetCusIDAsync(Key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCusIDAsync(ByVal Key As String, ByVal userState As Object)
            If (Me.GetCusIDOperationCompleted Is Nothing) Then
                Me.GetCusIDOperationCompleted = AddressOf Me.OnGetCusIDOperationCompleted
            End If
            ' The string result later reaches GetCusIDCompleted subscribers through the typed
            ' arguments built in the completion handler.
            Me.InvokeAsync("GetCusID", New Object() {Key}, Me.GetCusIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCusIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCusIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCusIDCompleted(Me, New GetCusIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateSapb1Lic", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateSapb1Lic(ByVal ComName As String, ByVal DSCType As Integer, ByVal AUName As String, ByVal AUPAN As String, ByVal productid As Integer) As Boolean
            ' Five values are placed in the array in the same order as this method's parameters.
            ' Swapping ComName and AUName, both strings, would still compile and send, but each
            ' value would land in the other's element. DSCType and productid are serialized as XML
            ' integers.
            Dim results() As Object = Me.Invoke("ActivateSapb1Lic", New Object() {ComName, DSCType, AUName, AUPAN, productid})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ActivateSapb1LicAsync(ByVal ComName As String, ByVal DSCType As Integer, ByVal AUName As String, ByVal AUPAN As String, ByVal productid As Integer)
            Me.ActivateSapb1LicAsync(ComName, DSCType, AUName, AUPAN, productid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActivateSapb1LicAsync(ByVal ComName As String, ByVal DSCType As Integer, ByVal AUName As String, ByVal AUPAN As String, ByVal productid As Integer, ByVal userState As Object)
            If (Me.ActivateSapb1LicOperationCompleted Is Nothing) Then
                Me.ActivateSapb1LicOperationCompleted = AddressOf Me.OnActivateSapb1LicOperationCompleted
            End If
            ' The same five values in the same order as the blocking call, followed by the cached
            ' callback and the caller's userState.
            Me.InvokeAsync("ActivateSapb1Lic", New Object() {ComName, DSCType, AUName, AUPAN, productid}, Me.ActivateSapb1LicOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateSapb1LicOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateSapb1LicCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed event arguments carry the Boolean answer from invokeArgs.Results to
                ' ActivateSapb1LicCompleted handlers.
                RaiseEvent ActivateSapb1LicCompleted(Me, New ActivateSapb1LicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckSapb1Lic", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSapb1Lic(ByVal ComName As String, ByVal auPan As String, ByVal productid As Integer) As Boolean
            ' The parameter here is spelled auPan, and that spelling becomes the element name in
            ' this request. XML names are case sensitive, so it differs from the AUPAN element
            ' that ActivateSapb1Lic sends.
            Dim results() As Object = Me.Invoke("CheckSapb1Lic", New Object() {ComName, auPan, productid})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSapb1LicAsync(ByVal ComName As String, ByVal auPan As String, ByVal productid As Integer)
            Me.CheckSapb1LicAsync(ComName, auPan, productid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSapb1LicAsync(ByVal ComName As String, ByVal auPan As String, ByVal productid As Integer, ByVal userState As Object)
            If (Me.CheckSapb1LicOperationCompleted Is Nothing) Then
                Me.CheckSapb1LicOperationCompleted = AddressOf Me.OnCheckSapb1LicOperationCompleted
            End If
            ' Three values in parameter order: company name, auPan, then productid.
            Me.InvokeAsync("CheckSapb1Lic", New Object() {ComName, auPan, productid}, Me.CheckSapb1LicOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckSapb1LicOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckSapb1LicCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckSapb1LicCompleted(Me, New CheckSapb1LicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckSapb1DSCStatus", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckSapb1DSCStatus(ByVal AuthName As String, ByVal DSCType As Integer, ByVal productid As Integer) As Boolean
            ' Sends AuthName, DSCType and productid in that order and reads back a Boolean. As
            ' with every attributed operation here, the AuthHeaderValue header goes with it.
            Dim results() As Object = Me.Invoke("CheckSapb1DSCStatus", New Object() {AuthName, DSCType, productid})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckSapb1DSCStatusAsync(ByVal AuthName As String, ByVal DSCType As Integer, ByVal productid As Integer)
            Me.CheckSapb1DSCStatusAsync(AuthName, DSCType, productid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckSapb1DSCStatusAsync(ByVal AuthName As String, ByVal DSCType As Integer, ByVal productid As Integer, ByVal userState As Object)
            If (Me.CheckSapb1DSCStatusOperationCompleted Is Nothing) Then
                Me.CheckSapb1DSCStatusOperationCompleted = AddressOf Me.OnCheckSapb1DSCStatusOperationCompleted
            End If
            ' Starts the status check without blocking; the answer is delivered only to
            ' CheckSapb1DSCStatusCompleted handlers.
            Me.InvokeAsync("CheckSapb1DSCStatus", New Object() {AuthName, DSCType, productid}, Me.CheckSapb1DSCStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckSapb1DSCStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckSapb1DSCStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckSapb1DSCStatusCompleted(Me, New CheckSapb1DSCStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActivateFinSysLic", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActivateFinSysLic(ByVal ComName As String, ByVal DSCType As Integer, ByVal AUName As String, ByVal AUPAN As String) As Boolean
            ' Matches ActivateSapb1Lic without the productid value, so its request carries four
            ' child elements instead of five.
            Dim results() As Object = Me.Invoke("ActivateFinSysLic", New Object() {ComName, DSCType, AUName, AUPAN})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ActivateFinSysLicAsync(ByVal ComName As String, ByVal DSCType As Integer, ByVal AUName As String, ByVal AUPAN As String)
            Me.ActivateFinSysLicAsync(ComName, DSCType, AUName, AUPAN, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ActivateFinSysLicAsync(ByVal ComName As String, ByVal DSCType As Integer, ByVal AUName As String, ByVal AUPAN As String, ByVal userState As Object)
            If (Me.ActivateFinSysLicOperationCompleted Is Nothing) Then
                Me.ActivateFinSysLicOperationCompleted = AddressOf Me.OnActivateFinSysLicOperationCompleted
            End If
            ' Array order ComName, DSCType, AUName, AUPAN must stay aligned with the blocking
            ' method's parameter list.
            Me.InvokeAsync("ActivateFinSysLic", New Object() {ComName, DSCType, AUName, AUPAN}, Me.ActivateFinSysLicOperationCompleted, userState)
        End Sub
        
        Private Sub OnActivateFinSysLicOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActivateFinSysLicCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActivateFinSysLicCompleted(Me, New ActivateFinSysLicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckFinSysDSCStatus", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckFinSysDSCStatus(ByVal AuthName As String, ByVal DSCType As Integer) As Boolean
            ' Two values, AuthName and DSCType, matching CheckSapb1DSCStatus apart from productid.
            Dim results() As Object = Me.Invoke("CheckFinSysDSCStatus", New Object() {AuthName, DSCType})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckFinSysDSCStatusAsync(ByVal AuthName As String, ByVal DSCType As Integer)
            Me.CheckFinSysDSCStatusAsync(AuthName, DSCType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckFinSysDSCStatusAsync(ByVal AuthName As String, ByVal DSCType As Integer, ByVal userState As Object)
            If (Me.CheckFinSysDSCStatusOperationCompleted Is Nothing) Then
                Me.CheckFinSysDSCStatusOperationCompleted = AddressOf Me.OnCheckFinSysDSCStatusOperationCompleted
            End If
            ' Completion is reported through CheckFinSysDSCStatusCompleted once the response or an
            ' error arrives.
            Me.InvokeAsync("CheckFinSysDSCStatus", New Object() {AuthName, DSCType}, Me.CheckFinSysDSCStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckFinSysDSCStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckFinSysDSCStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckFinSysDSCStatusCompleted(Me, New CheckFinSysDSCStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckFinSysLic", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckFinSysLic(ByVal ComName As String, ByVal auPan As String) As Boolean
            ' Sends ComName and auPan only; like CheckSapb1Lic, the element is spelled auPan, not
            ' AUPAN.
            Dim results() As Object = Me.Invoke("CheckFinSysLic", New Object() {ComName, auPan})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckFinSysLicAsync(ByVal ComName As String, ByVal auPan As String)
            Me.CheckFinSysLicAsync(ComName, auPan, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckFinSysLicAsync(ByVal ComName As String, ByVal auPan As String, ByVal userState As Object)
            If (Me.CheckFinSysLicOperationCompleted Is Nothing) Then
                Me.CheckFinSysLicOperationCompleted = AddressOf Me.OnCheckFinSysLicOperationCompleted
            End If
            ' Two arguments in parameter order, plus the cached callback and userState.
            Me.InvokeAsync("CheckFinSysLic", New Object() {ComName, auPan}, Me.CheckFinSysLicOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckFinSysLicOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckFinSysLicCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckFinSysLicCompleted(Me, New CheckFinSysLicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServer", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServer() As Integer
            ' New Object(-1) {} builds a zero-length array because a VB array bound is the upper
            ' index, and -1 gives no elements. The request is therefore an empty GetServer
            ' element, still sent with the header.
            Dim results() As Object = Me.Invoke("GetServer", New Object(-1) {})
            ' If results(0) were Nothing, the cast to Integer would produce 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetServerAsync()
            Me.GetServerAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetServerAsync(ByVal userState As Object)
            If (Me.GetServerOperationCompleted Is Nothing) Then
                Me.GetServerOperationCompleted = AddressOf Me.OnGetServerOperationCompleted
            End If
            ' The same empty argument array as the blocking call; only userState distinguishes
            ' concurrent GetServer requests.
            Me.InvokeAsync("GetServer", New Object(-1) {}, Me.GetServerOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetServerOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetServerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the Integer result to GetServerCompleted subscribers through the typed
                ' event arguments.
                RaiseEvent GetServerCompleted(Me, New GetServerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendAllMail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendAllMail(ByVal DS As System.Data.DataSet, ByVal Subject As String, ByVal Body As String)
            ' Carries no SoapHeader attribute, so AuthHeaderValue is not sent with this request.
            ' Being a Sub, it discards the array Invoke returns, but a SOAP fault or transport
            ' failure is still thrown to the caller here. The DataSet is written into the request
            ' through its own XML serialization support.
            Me.Invoke("SendAllMail", New Object() {DS, Subject, Body})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendAllMailAsync(ByVal DS As System.Data.DataSet, ByVal Subject As String, ByVal Body As String)
            Me.SendAllMailAsync(DS, Subject, Body, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendAllMailAsync(ByVal DS As System.Data.DataSet, ByVal Subject As String, ByVal Body As String, ByVal userState As Object)
            If (Me.SendAllMailOperationCompleted Is Nothing) Then
                Me.SendAllMailOperationCompleted = AddressOf Me.OnSendAllMailOperationCompleted
            End If
            ' DS, Subject and Body are passed in parameter order; the DataSet is serialized only
            ' when the request is actually written.
            Me.InvokeAsync("SendAllMail", New Object() {DS, Subject, Body}, Me.SendAllMailOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendAllMailOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendAllMailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' SendAllMail returns nothing, so plain AsyncCompletedEventArgs is used and
                ' invokeArgs.Results is ignored. Subscribers see only Error, Cancelled and
                ' UserState.
                RaiseEvent SendAllMailCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendAllMail_WithTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendAllMail_WithTable(ByVal strProductID As Double, ByVal strStartSl As Double, ByVal strToSl As Double, ByVal FromField As String, ByVal Subject As String, ByVal Body As String, ByVal UserName As String)
            ' Seven values in parameter order, with no SOAP header attached. The three Double
            ' values are written as XML doubles, so a fractional value such as 12.5 reaches the
            ' server unchanged.
            Me.Invoke("SendAllMail_WithTable", New Object() {strProductID, strStartSl, strToSl, FromField, Subject, Body, UserName})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendAllMail_WithTableAsync(ByVal strProductID As Double, ByVal strStartSl As Double, ByVal strToSl As Double, ByVal FromField As String, ByVal Subject As String, ByVal Body As String, ByVal UserName As String)
            Me.SendAllMail_WithTableAsync(strProductID, strStartSl, strToSl, FromField, Subject, Body, UserName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendAllMail_WithTableAsync(ByVal strProductID As Double, ByVal strStartSl As Double, ByVal strToSl As Double, ByVal FromField As String, ByVal Subject As String, ByVal Body As String, ByVal UserName As String, ByVal userState As Object)
            If (Me.SendAllMail_WithTableOperationCompleted Is Nothing) Then
                ' Caches the delegate on first use exactly as the other operations do, so later
                ' calls reuse it.
                Me.SendAllMail_WithTableOperationCompleted = AddressOf Me.OnSendAllMail_WithTableOperationCompleted
            End If
            ' No return value is expected; callers learn of success or failure only from the
            ' completion callback stored above.
            Me.InvokeAsync("SendAllMail_WithTable", New Object() {strProductID, strStartSl, strToSl, FromField, Subject, Body, UserName}, Me.SendAllMail_WithTableOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
