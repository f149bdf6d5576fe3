' Calls operations of a SOAP web service over HTTP, each either blocking or in the background.
' Each operation has the same shape: a synchronous function that calls Invoke and returns the
' first element of the reply (cast to the declared type in most cases), and a pair of async
' overloads. In each pair, the shorter overload passes Nothing as userState to the longer one. A
' private handler, which InvokeAsync calls back on completion, wraps the raw
' InvokeCompletedEventArgs in a typed event. Each operation caches its callback delegate in its
' own OperationCompleted field on first async use, and the SoapHeader attribute on each
' synchronous function attaches the AuthHeaderValue member as a header.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.lansavia.www

    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' The SOAP action, the request and response namespaces, literal use and wrapped style set
        ''' here must match the service description. In wrapped style the parameter name CDKey
        ''' becomes the child element name inside the request wrapper, so renaming the parameter
        ''' changes the XML the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CdkeyBlock", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CdkeyBlock(ByVal CDKey As String) As String
            ' Invoke blocks until the reply arrives and serializes the argument array in
            ' declaration order. On a SOAP fault or a transport failure it throws instead of
            ' returning, so the result array exists only for a successful reply.
            Dim results() As Object = Me.Invoke("CdkeyBlock", New Object() {CDKey})
            ' Element 0 of the result array is the return value. If the reply carries a nil or
            ' absent value, it is Nothing, and CType to String passes Nothing through, so callers
            ' must handle a null result.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' With Nothing as userState, the completion event cannot tell this call apart from another
        ''' pending CdkeyBlock call by its state object.
        ''' </summary>
        Public Overloads Sub CdkeyBlockAsync(ByVal CDKey As String)
            Me.CdkeyBlockAsync(CDKey, Nothing)
        End Sub

        Public Overloads Sub CdkeyBlockAsync(ByVal CDKey As String, ByVal userState As Object)
            ' The delegate is built once and cached in the field, so later async calls reuse the
            ' same callback instead of allocating a new one each time.
            If (Me.CdkeyBlockOperationCompleted Is Nothing) Then
                Me.CdkeyBlockOperationCompleted = AddressOf Me.OnCdkeyBlockOperationCompleted
            End If
            ' InvokeAsync returns at once. The reply, any fault, the cancelled flag and userState
            ' all come back later through the cached callback rather than as an exception here,
            ' and userState is also the key that CancelAsync uses to cancel this call.
            Me.InvokeAsync("CdkeyBlock", New Object() {CDKey}, Me.CdkeyBlockOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' InvokeAsync calls this when the background call finishes, passing the
        ''' InvokeCompletedEventArgs it created, which is why the direct cast below holds.
        ''' </summary>
        Private Sub OnCdkeyBlockOperationCompleted(ByVal arg As Object)
            ' CdkeyBlockCompletedEvent is the compiler-made backing field of the
            ' CdkeyBlockCompleted event. It is Nothing when no handler is attached, and then the
            ' reply is dropped without being read.
            If (Not (Me.CdkeyBlockCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the typed
                ' args. A failed call therefore still raises the event, with Error set, instead of
                ' throwing on this thread.
                RaiseEvent CdkeyBlockCompleted(Me, New CdkeyBlockCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The binding and header are the same as for the other operations; only the action name
        ''' and the wrapper element differ, and CDKey is the single wrapped parameter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPublicPort", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPublicPort(ByVal CDKey As String) As String
            Dim results() As Object = Me.Invoke("GetPublicPort", New Object() {CDKey})
            ' The value comes back as a string, not a number. Parsing it, and coping with Nothing
            ' when the reply holds no value, is left to the caller.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetPublicPortAsync(ByVal CDKey As String)
            Me.GetPublicPortAsync(CDKey, Nothing)
        End Sub

        Public Overloads Sub GetPublicPortAsync(ByVal CDKey As String, ByVal userState As Object)
            If (Me.GetPublicPortOperationCompleted Is Nothing) Then
                Me.GetPublicPortOperationCompleted = AddressOf Me.OnGetPublicPortOperationCompleted
            End If
            ' This has the same lazy delegate caching and the same non-blocking dispatch as
            ' CdkeyBlockAsync. Only the operation name and its own completion field differ.
            Me.InvokeAsync("GetPublicPort", New Object() {CDKey}, Me.GetPublicPortOperationCompleted, userState)
        End Sub

        Private Sub OnGetPublicPortOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPublicPortCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers read the outcome from the typed args; Error must be checked first
                ' because a failed call reaches this point too.
                RaiseEvent GetPublicPortCompleted(Me, New GetPublicPortCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdatePublicIP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdatePublicIP(ByVal CDKey As String, ByVal PublicIP As String) As Integer
            ' Two values are sent, CDKey first and then PublicIP, in the order of the parameter
            ' elements inside the wrapper. The client does no format check on PublicIP.
            Dim results() As Object = Me.Invoke("UpdatePublicIP", New Object() {CDKey, PublicIP})
            ' The boxed reply is converted with CType to Integer. A value of Nothing would convert
            ' to 0 rather than throw, so 0 cannot be told apart from an empty reply.
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub UpdatePublicIPAsync(ByVal CDKey As String, ByVal PublicIP As String)
            Me.UpdatePublicIPAsync(CDKey, PublicIP, Nothing)
        End Sub

        Public Overloads Sub UpdatePublicIPAsync(ByVal CDKey As String, ByVal PublicIP As String, ByVal userState As Object)
            If (Me.UpdatePublicIPOperationCompleted Is Nothing) Then
                Me.UpdatePublicIPOperationCompleted = AddressOf Me.OnUpdatePublicIPOperationCompleted
            End If
            ' The argument array must list CDKey and PublicIP in the same order as the synchronous
            ' call, or the server receives the values under swapped element names.
            Me.InvokeAsync("UpdatePublicIP", New Object() {CDKey, PublicIP}, Me.UpdatePublicIPOperationCompleted, userState)
        End Sub

        Private Sub OnUpdatePublicIPOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdatePublicIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdatePublicIPCompleted(Me, New UpdatePublicIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CHKST", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CHKST() As Boolean
            ' New Object(-1) {} is an empty array: the operation takes no parameters, so the
            ' wrapper element is sent with no children.
            Dim results() As Object = Me.Invoke("CHKST", New Object(-1) {})
            ' CType of Nothing to Boolean yields False, so an empty reply reads the same as an
            ' explicit False.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub CHKSTAsync()
            Me.CHKSTAsync(Nothing)
        End Sub

        Public Overloads Sub CHKSTAsync(ByVal userState As Object)
            If (Me.CHKSTOperationCompleted Is Nothing) Then
                Me.CHKSTOperationCompleted = AddressOf Me.OnCHKSTOperationCompleted
            End If
            ' The empty argument array is passed here as well; adding a parameter later means
            ' changing both this array and the one in CHKST.
            Me.InvokeAsync("CHKST", New Object(-1) {}, Me.CHKSTOperationCompleted, userState)
        End Sub

        Private Sub OnCHKSTOperationCompleted(ByVal arg As Object)
            If (Not (Me.CHKSTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean reply stays boxed inside Results until a subscriber reads it through
                ' the typed args.
                RaiseEvent CHKSTCompleted(Me, New CHKSTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOG", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOG(ByVal str As String) As String
            ' The single string goes out under the element name str, taken from the parameter
            ' name.
            Dim results() As Object = Me.Invoke("GetOG", New Object() {str})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetOGAsync(ByVal str As String)
            Me.GetOGAsync(str, Nothing)
        End Sub

        Public Overloads Sub GetOGAsync(ByVal str As String, ByVal userState As Object)
            If (Me.GetOGOperationCompleted Is Nothing) Then
                Me.GetOGOperationCompleted = AddressOf Me.OnGetOGOperationCompleted
            End If
            ' This is queued without blocking. Concurrent GetOG calls share the one cached
            ' callback and are told apart only by their userState values.
            Me.InvokeAsync("GetOG", New Object() {str}, Me.GetOGOperationCompleted, userState)
        End Sub

        Private Sub OnGetOGOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetOGCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOGCompleted(Me, New GetOGCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckCDKeyGST", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckCDKeyGST(ByVal CdKey As String) As Boolean
            ' Only the parameter name differs in case from CdkeyBlock (CdKey against CDKey). The
            ' element name follows this spelling, so it must match what the service expects.
            Dim results() As Object = Me.Invoke("CheckCDKeyGST", New Object() {CdKey})
            ' As with CHKST, a reply without a value comes back as False because Nothing converts
            ' to the default Boolean.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub CheckCDKeyGSTAsync(ByVal CdKey As String)
            Me.CheckCDKeyGSTAsync(CdKey, Nothing)
        End Sub

        Public Overloads Sub CheckCDKeyGSTAsync(ByVal CdKey As String, ByVal userState As Object)
            If (Me.CheckCDKeyGSTOperationCompleted Is Nothing) Then
                Me.CheckCDKeyGSTOperationCompleted = AddressOf Me.OnCheckCDKeyGSTOperationCompleted
            End If
            ' The async path sends the same single-element array; its Boolean result reaches
            ' callers only through the completion event.
            Me.InvokeAsync("CheckCDKeyGST", New Object() {CdKey}, Me.CheckCDKeyGSTOperationCompleted, userState)
        End Sub

        Private Sub OnCheckCDKeyGSTOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckCDKeyGSTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckCDKeyGSTCompleted(Me, New CheckCDKeyGSTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendMailwithAttachment", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendMailwithAttachment(ByVal From As String, ByVal ToString As String, ByVal Subject As String, ByVal Body As String) As String
            ' Inside this method, the parameter named ToString hides the inherited
            ' Object.ToString, so ToString here is the second string argument. The four strings
            ' are sent in the order From, ToString, Subject, Body.
            Dim results() As Object = Me.Invoke("SendMailwithAttachment", New Object() {From, ToString, Subject, Body})
            ' The outcome comes back as a string and is returned as is; the client does not
            ' interpret it.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SendMailwithAttachmentAsync(ByVal From As String, ByVal ToString As String, ByVal Subject As String, ByVal Body As String)
            Me.SendMailwithAttachmentAsync(From, ToString, Subject, Body, Nothing)
        End Sub

        Public Overloads Sub SendMailwithAttachmentAsync(ByVal From As String, ByVal ToString As String, ByVal Subject As String, ByVal Body As String, ByVal userState As Object)
            If (Me.SendMailwithAttachmentOperationCompleted Is Nothing) Then
                Me.SendMailwithAttachmentOperationCompleted = AddressOf Me.OnSendMailwithAttachmentOperationCompleted
            End If
            ' The argument order matches the synchronous call. Each value becomes the wrapper
            ' child element named after its parameter, including the one named ToString.
            Me.InvokeAsync("SendMailwithAttachment", New Object() {From, ToString, Subject, Body}, Me.SendMailwithAttachmentOperationCompleted, userState)
        End Sub

        Private Sub OnSendMailwithAttachmentOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendMailwithAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendMailwithAttachmentCompleted(Me, New SendMailwithAttachmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BindPatchProductMaster", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BindPatchProductMaster() As System.Data.DataSet
            ' There are no parameters. The reply is deserialized into a DataSet, whose XML carries
            ' its own schema, so the tables and columns that come back are decided by the server.
            Dim results() As Object = Me.Invoke("BindPatchProductMaster", New Object(-1) {})
            ' CType to DataSet is a reference cast: Nothing passes through as Nothing, and an
            ' element of another type would raise InvalidCastException.
            Return CType(results(0),System.Data.DataSet)
        End Function

        Public Overloads Sub BindPatchProductMasterAsync()
            Me.BindPatchProductMasterAsync(Nothing)
        End Sub

        Public Overloads Sub BindPatchProductMasterAsync(ByVal userState As Object)
            If (Me.BindPatchProductMasterOperationCompleted Is Nothing) Then
                Me.BindPatchProductMasterOperationCompleted = AddressOf Me.OnBindPatchProductMasterOperationCompleted
            End If
            ' This sends the empty argument array in the background. The DataSet can be large,
            ' which makes this overload useful when the calling thread must not block.
            Me.InvokeAsync("BindPatchProductMaster", New Object(-1) {}, Me.BindPatchProductMasterOperationCompleted, userState)
        End Sub

        Private Sub OnBindPatchProductMasterOperationCompleted(ByVal arg As Object)
            If (Not (Me.BindPatchProductMasterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BindPatchProductMasterCompleted(Me, New BindPatchProductMasterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendMail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendMail(ByVal From As String, ByVal ToString As String, ByVal Subject As String, ByVal Body As String) As String
            ' This sends the same four strings in the same order as SendMailwithAttachment but
            ' under a different SOAP action, so the server chooses what happens; the ToString
            ' parameter hides Object.ToString here too.
            Dim results() As Object = Me.Invoke("SendMail", New Object() {From, ToString, Subject, Body})
            ' As with the other string replies, a nil value surfaces as Nothing.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SendMailAsync(ByVal From As String, ByVal ToString As String, ByVal Subject As String, ByVal Body As String)
            Me.SendMailAsync(From, ToString, Subject, Body, Nothing)
        End Sub

        Public Overloads Sub SendMailAsync(ByVal From As String, ByVal ToString As String, ByVal Subject As String, ByVal Body As String, ByVal userState As Object)
            If (Me.SendMailOperationCompleted Is Nothing) Then
                Me.SendMailOperationCompleted = AddressOf Me.OnSendMailOperationCompleted
            End If
            ' Both SendMailAsync overloads end up here with the same four strings in the same
            ' order as the synchronous call.
            Me.InvokeAsync("SendMail", New Object() {From, ToString, Subject, Body}, Me.SendMailOperationCompleted, userState)
        End Sub

        Private Sub OnSendMailOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendMailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SendMailCompleted(Me, New SendMailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateSetupDownloadRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateSetupDownloadRequest(ByVal email As String, ByVal mobile As Decimal, ByVal proname As String) As Object
            ' mobile is a Decimal, so it is written as a numeric value rather than as text;
            ' formatting such as leading zeros or separators cannot survive the trip.
            Dim results() As Object = Me.Invoke("UpdateSetupDownloadRequest", New Object() {email, mobile, proname})
            ' The result is returned uncast as Object, so its runtime type depends on how the
            ' serializer reads the reply element; callers must check it before use.
            Return results(0)
        End Function

        Public Overloads Sub UpdateSetupDownloadRequestAsync(ByVal email As String, ByVal mobile As Decimal, ByVal proname As String)
            Me.UpdateSetupDownloadRequestAsync(email, mobile, proname, Nothing)
        End Sub

        Public Overloads Sub UpdateSetupDownloadRequestAsync(ByVal email As String, ByVal mobile As Decimal, ByVal proname As String, ByVal userState As Object)
            If (Me.UpdateSetupDownloadRequestOperationCompleted Is Nothing) Then
                Me.UpdateSetupDownloadRequestOperationCompleted = AddressOf Me.OnUpdateSetupDownloadRequestOperationCompleted
            End If
            ' The argument order email, mobile, proname must match the synchronous call, because
            ' each position is bound to a named element.
            Me.InvokeAsync("UpdateSetupDownloadRequest", New Object() {email, mobile, proname}, Me.UpdateSetupDownloadRequestOperationCompleted, userState)
        End Sub

        Private Sub OnUpdateSetupDownloadRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateSetupDownloadRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateSetupDownloadRequestCompleted(Me, New UpdateSetupDownloadRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The binding is the same as for the other operations. The single parameter is a complex
        ''' type, so its whole object graph is written inside the wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDetailExt", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveDetailExt(ByVal info As SoftwareInfo_Ext) As Object
            ' The SoftwareInfo_Ext instance is serialized by XmlSerializer, so only its public
            ' read/write fields and properties travel to the server.
            Dim results() As Object = Me.Invoke("SaveDetailExt", New Object() {info})
            ' The reply is returned uncast as Object, as with UpdateSetupDownloadRequest, and its
            ' type depends on the reply XML.
            Return results(0)
        End Function

        Public Overloads Sub SaveDetailExtAsync(ByVal info As SoftwareInfo_Ext)
            Me.SaveDetailExtAsync(info, Nothing)
        End Sub

        Public Overloads Sub SaveDetailExtAsync(ByVal info As SoftwareInfo_Ext, ByVal userState As Object)
            If (Me.SaveDetailExtOperationCompleted Is Nothing) Then
                Me.SaveDetailExtOperationCompleted = AddressOf Me.OnSaveDetailExtOperationCompleted
            End If
            ' The same info object is serialized when InvokeAsync runs; changing it from another
            ' thread while the call is being built could send a mix of old and new values.
            Me.InvokeAsync("SaveDetailExt", New Object() {info}, Me.SaveDetailExtOperationCompleted, userState)
        End Sub

        Private Sub OnSaveDetailExtOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveDetailExtCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveDetailExtCompleted(Me, New SaveDetailExtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveDetail(ByVal info As softwareinfo) As Object
            ' This takes the softwareinfo type rather than SoftwareInfo_Ext and uses its own SOAP
            ' action, so the two save operations are separate messages with different payload
            ' shapes.
            Dim results() As Object = Me.Invoke("SaveDetail", New Object() {info})
            ' The result is returned as a raw Object with no cast.
            Return results(0)
        End Function

        Public Overloads Sub SaveDetailAsync(ByVal info As softwareinfo)
            Me.SaveDetailAsync(info, Nothing)
        End Sub

        Public Overloads Sub SaveDetailAsync(ByVal info As softwareinfo, ByVal userState As Object)
            If (Me.SaveDetailOperationCompleted Is Nothing) Then
                Me.SaveDetailOperationCompleted = AddressOf Me.OnSaveDetailOperationCompleted
            End If
            ' The payload is sent through the cached SaveDetail callback; the result reaches
            ' callers only through the SaveDetailCompleted event.
            Me.InvokeAsync("SaveDetail", New Object() {info}, Me.SaveDetailOperationCompleted, userState)
        End Sub

        Private Sub OnSaveDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveDetailCompleted(Me, New SaveDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDetailTest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveDetailTest(ByVal info As softwareinfo) As String
            ' This sends the same softwareinfo payload as SaveDetail under a separate action.
            Dim results() As Object = Me.Invoke("SaveDetailTest", New Object() {info})
            ' Unlike SaveDetail, the reply is cast to String, so an element of another type would
            ' throw here.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SaveDetailTestAsync(ByVal info As softwareinfo)
            Me.SaveDetailTestAsync(info, Nothing)
        End Sub

        Public Overloads Sub SaveDetailTestAsync(ByVal info As softwareinfo, ByVal userState As Object)
            If (Me.SaveDetailTestOperationCompleted Is Nothing) Then
                Me.SaveDetailTestOperationCompleted = AddressOf Me.OnSaveDetailTestOperationCompleted
            End If
            ' The async form passes the same single-element array; a cast failure cannot happen in
            ' this method because the result stays boxed in the event args.
            Me.InvokeAsync("SaveDetailTest", New Object() {info}, Me.SaveDetailTestOperationCompleted, userState)
        End Sub

        Private Sub OnSaveDetailTestOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveDetailTestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SaveDetailTestCompleted(Me, New SaveDetailTestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' errorMsg is declared ByRef, so the wrapped request and response both carry an errorMsg
        ''' element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LogTdsDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogTdsDetail(ByVal info As TDSData, ByRef errorMsg As String) As Object
            ' errorMsg is sent in as an input as well as read back. Whatever the caller's variable
            ' holds, including Nothing, goes out with info.
            Dim results() As Object = Me.Invoke("LogTdsDetail", New Object() {info, errorMsg})
            ' Element 1 of the result array holds the returned errorMsg. It is written back before
            ' the return value is produced, so the caller's variable is replaced on every
            ' successful call, even when element 0 is Nothing.
            errorMsg = CType(results(1),String)
            ' The main result is returned uncast as Object.
            Return results(0)
        End Function

        ''' <summary>
        ''' The async overloads take errorMsg ByVal, so the caller's variable is never updated. The
        ''' returned message is available only inside the Results array carried by the completion
        ''' event.
        ''' </summary>
        Public Overloads Sub LogTdsDetailAsync(ByVal info As TDSData, ByVal errorMsg As String)
            Me.LogTdsDetailAsync(info, errorMsg, Nothing)
        End Sub

        Public Overloads Sub LogTdsDetailAsync(ByVal info As TDSData, ByVal errorMsg As String, ByVal userState As Object)
            If (Me.LogTdsDetailOperationCompleted Is Nothing) Then
                Me.LogTdsDetailOperationCompleted = AddressOf Me.OnLogTdsDetailOperationCompleted
            End If
            ' The outgoing array holds info and errorMsg in the same order as the synchronous
            ' call, so the server sees the same in-out element.
            Me.InvokeAsync("LogTdsDetail", New Object() {info, errorMsg}, Me.LogTdsDetailOperationCompleted, userState)
        End Sub

        Private Sub OnLogTdsDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.LogTdsDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogTdsDetailCompleted(Me, New LogTdsDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckD", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckD(ByVal str As String, ByVal forceD As Boolean) As String
            ' forceD is written as a boolean element after str, in parameter order, next to the
            ' string.
            Dim results() As Object = Me.Invoke("CheckD", New Object() {str, forceD})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub CheckDAsync(ByVal str As String, ByVal forceD As Boolean)
            Me.CheckDAsync(str, forceD, Nothing)
        End Sub

        Public Overloads Sub CheckDAsync(ByVal str As String, ByVal forceD As Boolean, ByVal userState As Object)
            If (Me.CheckDOperationCompleted Is Nothing) Then
                Me.CheckDOperationCompleted = AddressOf Me.OnCheckDOperationCompleted
            End If
            ' This sends the same two-element array without blocking; the string result arrives in
            ' CheckDCompletedEventArgs.
            Me.InvokeAsync("CheckD", New Object() {str, forceD}, Me.CheckDOperationCompleted, userState)
        End Sub

        Private Sub OnCheckDOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckDCompleted(Me, New CheckDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateSetupDownloadRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateSetupDownloadRequest() As String
            ' There are no parameters, so the request wrapper is empty, and the reply string is
            ' returned after a cast that passes Nothing through.
            Dim results() As Object = Me.Invoke("CreateSetupDownloadRequest", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub CreateSetupDownloadRequestAsync()
            Me.CreateSetupDownloadRequestAsync(Nothing)
        End Sub

        Public Overloads Sub CreateSetupDownloadRequestAsync(ByVal userState As Object)
            If (Me.CreateSetupDownloadRequestOperationCompleted Is Nothing) Then
                Me.CreateSetupDownloadRequestOperationCompleted = AddressOf Me.OnCreateSetupDownloadRequestOperationCompleted
            End If
            ' The empty argument array here must stay in step with the synchronous call if the
            ' operation ever gains parameters.
            Me.InvokeAsync("CreateSetupDownloadRequest", New Object(-1) {}, Me.CreateSetupDownloadRequestOperationCompleted, userState)
        End Sub

        Private Sub OnCreateSetupDownloadRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateSetupDownloadRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateSetupDownloadRequestCompleted(Me, New CreateSetupDownloadRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckRequest(ByVal email As String, ByVal mobile As Decimal) As String
            ' This sends the same email and Decimal mobile pair as UpdateSetupDownloadRequest,
            ' without a product name, and the result is cast to String instead of being returned
            ' as Object.
            Dim results() As Object = Me.Invoke("CheckRequest", New Object() {email, mobile})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub CheckRequestAsync(ByVal email As String, ByVal mobile As Decimal)
            Me.CheckRequestAsync(email, mobile, Nothing)
        End Sub

        Public Overloads Sub CheckRequestAsync(ByVal email As String, ByVal mobile As Decimal, ByVal userState As Object)
            If (Me.CheckRequestOperationCompleted Is Nothing) Then
                Me.CheckRequestOperationCompleted = AddressOf Me.OnCheckRequestOperationCompleted
            End If
            ' The argument order email, mobile matches the synchronous call.
            Me.InvokeAsync("CheckRequest", New Object() {email, mobile}, Me.CheckRequestOperationCompleted, userState)
        End Sub

        Private Sub OnCheckRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This raises the event only when someone has subscribed. Error, Cancelled and
                ' UserState travel with the Results array so a handler can tell a failed or
                ' cancelled check from a real reply.
                RaiseEvent CheckRequestCompleted(Me, New CheckRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

    End Class

End Namespace
