Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WSxml
    
    ''' <summary>
    ''' SOAP proxy for the report XML service. Each operation has four forms: blocking, Begin/End,
    ''' and event-based Async. All forms send the same parameter array, in the same order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServicioEscribeXMLSoap", [Namespace]:="http://tempuri.org/WS_EscribeXML/Service1")>  _
    Public Class ServicioEscribeXML
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the callback that InvokeAsync posts when a JuntaTrozosXMLAsync call finishes. It
        ''' stays Nothing until the first such call assigns it, and the five fields below follow the
        ''' same rule for their own operations.
        ''' </summary>
        Private JuntaTrozosXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by EscribeXMLAsync and pointed at OnEscribeXMLOperationCompleted, which turns the
        ''' raw completion into the EscribeXMLCompleted event.
        ''' </summary>
        Private EscribeXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EscribeXMLTempOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ExisteRPTOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BorraXMLTempOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Filled by GetTempAsync. Of the six callbacks, this is the only one whose operation
        ''' yields a String rather than a Boolean.
        ''' </summary>
        Private GetTempOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether a caller set UseDefaultCredentials. When set, a later Url change must
        ''' not undo that choice.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Setting Me.Url below already runs the shadowed Url setter, which reads
        ''' useDefaultCredentialsSetExplicitly while it still holds its default False; the flag is
        ''' settled only after the Url is in place.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from application settings. For a localhost URL on port 1024 or
            ' higher, default credentials are switched on automatically. The flag stays False so a
            ' later move to a remote URL can switch them off again.
            Me.Url = My.MySettings.Default.ReportesX_WSxml_ServicioEscribeXML
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote endpoint the flag is set True even though no caller set
                ' credentials. The Url setter's switch-off rule can then never fire for this
                ' instance, because nothing in the class sets the flag back to False.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new value is stored only after the check, because the check must compare the
                ' old MyBase.Url against the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' This property shadows rather than overrides, so only assignments made through a
        ''' ServicioEscribeXML reference reach this setter. An assignment through a base-class
        ''' reference changes the credentials without setting the flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any assignment, even of the current value, pins the credential setting against
                ' later Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' The six events are raised only from the On...OperationCompleted handlers, so they fire
        ''' only for the ...Async forms. The blocking and Begin/End calls never raise them.
        ''' </summary>
        Public Event JuntaTrozosXMLCompleted As JuntaTrozosXMLCompletedEventHandler
        
        Public Event EscribeXMLCompleted As EscribeXMLCompletedEventHandler
        
        Public Event EscribeXMLTempCompleted As EscribeXMLTempCompletedEventHandler
        
        Public Event ExisteRPTCompleted As ExisteRPTCompletedEventHandler
        
        Public Event BorraXMLTempCompleted As BorraXMLTempCompletedEventHandler
        
        Public Event GetTempCompleted As GetTempCompletedEventHandler
        
        ''' <summary>
        ''' The action URI and namespaces must match the service's binding. With Literal use and
        ''' Wrapped style, each argument becomes a child element, named after its parameter, of a
        ''' JuntaTrozosXML request element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/JuntaTrozosXML", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function JuntaTrozosXML(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String) As Boolean
            ' Results holds only the return value. Element 0 is converted to Boolean, and a
            ' Nothing there becomes False.
            Dim results() As Object = Me.Invoke("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' EndJuntaTrozosXML must receive the IAsyncResult returned by this Begin call. It rethrows
        ''' any SOAP fault from the call.
        ''' </summary>
        Public Function BeginJuntaTrozosXML(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Converts element 0 exactly as the blocking form does, so a missing return value also
        ''' reads as False here.
        ''' </summary>
        Public Function EndJuntaTrozosXML(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState, which is then what the event args report in
        ''' UserState.
        ''' </summary>
        Public Overloads Sub JuntaTrozosXMLAsync(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String)
            Me.JuntaTrozosXMLAsync(Nombre, NombreOriginal, NombreArchTemp, Nothing)
        End Sub
        
        Public Overloads Sub JuntaTrozosXMLAsync(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String, ByVal userState As Object)
            ' The completion delegate is created once and reused by every later call of this
            ' operation.
            If (Me.JuntaTrozosXMLOperationCompleted Is Nothing) Then
                Me.JuntaTrozosXMLOperationCompleted = AddressOf Me.OnJuntaTrozosXMLOperationCompleted
            End If
            ' Completion is posted through the synchronization context captured when the call
            ' starts. A call started on the UI thread therefore raises its event on the UI thread.
            Me.InvokeAsync("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp}, Me.JuntaTrozosXMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs through the posted callback for each JuntaTrozosXMLAsync call. Arg is the
        ''' InvokeCompletedEventArgs that the base class passes in.
        ''' </summary>
        Private Sub OnJuntaTrozosXMLOperationCompleted(ByVal arg As Object)
            ' With no subscribers the completion is dropped, including any error or cancellation
            ' from the call.
            If (Not (Me.JuntaTrozosXMLCompletedEvent) Is Nothing) Then
                ' The results array is handed over unread, so a failed call does not throw here.
                ' Its error surfaces only when a handler reads Result on the event args.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent JuntaTrozosXMLCompleted(Me, New JuntaTrozosXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding pattern as JuntaTrozosXML. The DataSet argument is written by the XML
        ''' serializer as the DS element of the wrapped request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/EscribeXML", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EscribeXML(ByVal DS As System.Data.DataSet, ByVal Nombre As String) As Boolean
            ' The DataSet, schema and data, is serialized into the SOAP body. A large DataSet
            ' means a large request.
            Dim results() As Object = Me.Invoke("EscribeXML", New Object() {DS, Nombre})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Pair with EndEscribeXML, passing back the IAsyncResult returned here, as for the
        ''' JuntaTrozosXML pair.
        ''' </summary>
        Public Function BeginEscribeXML(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("EscribeXML", New Object() {DS, Nombre}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' As with EndJuntaTrozosXML, a fault from the service is rethrown here rather than
        ''' returned as False.
        ''' </summary>
        Public Function EndEscribeXML(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub EscribeXMLAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String)
            Me.EscribeXMLAsync(DS, Nombre, Nothing)
        End Sub
        
        ''' <summary>
        ''' One completion delegate serves all EscribeXMLAsync calls, so the userState is what tells
        ''' them apart in the event and in CancelAsync.
        ''' </summary>
        Public Overloads Sub EscribeXMLAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal userState As Object)
            If (Me.EscribeXMLOperationCompleted Is Nothing) Then
                Me.EscribeXMLOperationCompleted = AddressOf Me.OnEscribeXMLOperationCompleted
            End If
            Me.InvokeAsync("EscribeXML", New Object() {DS, Nombre}, Me.EscribeXMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' With no EscribeXMLCompleted subscriber, the outcome of the call is discarded, error
        ''' included.
        ''' </summary>
        Private Sub OnEscribeXMLOperationCompleted(ByVal arg As Object)
            If (Not (Me.EscribeXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EscribeXMLCompleted(Me, New EscribeXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same DataSet as EscribeXML plus a third string, Temp, which is sent as its own
        ''' element after Nombre.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/EscribeXMLTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EscribeXMLTemp(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String) As Boolean
            Dim results() As Object = Me.Invoke("EscribeXMLTemp", New Object() {DS, Nombre, Temp})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form for EscribeXMLTemp. The matching End call converts element 0 to Boolean, as
        ''' the blocking form does.
        ''' </summary>
        Public Function BeginEscribeXMLTemp(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("EscribeXMLTemp", New Object() {DS, Nombre, Temp}, callback, asyncState)
        End Function
        
        Public Function EndEscribeXMLTemp(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub EscribeXMLTempAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String)
            Me.EscribeXMLTempAsync(DS, Nombre, Temp, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends DS, Nombre and Temp in the same order as the blocking and Begin forms, and reuses
        ''' one completion delegate across calls.
        ''' </summary>
        Public Overloads Sub EscribeXMLTempAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String, ByVal userState As Object)
            If (Me.EscribeXMLTempOperationCompleted Is Nothing) Then
                Me.EscribeXMLTempOperationCompleted = AddressOf Me.OnEscribeXMLTempOperationCompleted
            End If
            Me.InvokeAsync("EscribeXMLTemp", New Object() {DS, Nombre, Temp}, Me.EscribeXMLTempOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same dispatch as the other completion handlers: EscribeXMLTempCompleted is raised only
        ''' when someone is subscribed.
        ''' </summary>
        Private Sub OnEscribeXMLTempOperationCompleted(ByVal arg As Object)
            If (Not (Me.EscribeXMLTempCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EscribeXMLTempCompleted(Me, New EscribeXMLTempCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only Nombre. As with the other Boolean operations, a Nothing return element reads
        ''' as False, so a False result alone does not separate a negative answer from an empty
        ''' response element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/ExisteRPT", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExisteRPT(ByVal Nombre As String) As Boolean
            Dim results() As Object = Me.Invoke("ExisteRPT", New Object() {Nombre})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Begin form of ExisteRPT. EndExisteRPT must get this IAsyncResult back, and it surfaces
        ''' any fault from the call.
        ''' </summary>
        Public Function BeginExisteRPT(ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ExisteRPT", New Object() {Nombre}, callback, asyncState)
        End Function
        
        Public Function EndExisteRPT(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ExisteRPTAsync(ByVal Nombre As String)
            Me.ExisteRPTAsync(Nombre, Nothing)
        End Sub
        
        ''' <summary>
        ''' The completion delegate is shared by every ExisteRPTAsync call, so several queries in
        ''' flight are told apart only by their userState.
        ''' </summary>
        Public Overloads Sub ExisteRPTAsync(ByVal Nombre As String, ByVal userState As Object)
            If (Me.ExisteRPTOperationCompleted Is Nothing) Then
                Me.ExisteRPTOperationCompleted = AddressOf Me.OnExisteRPTOperationCompleted
            End If
            Me.InvokeAsync("ExisteRPT", New Object() {Nombre}, Me.ExisteRPTOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds ExisteRPTCompletedEventArgs from the base args only when there is a subscriber.
        ''' </summary>
        Private Sub OnExisteRPTOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExisteRPTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExisteRPTCompleted(Me, New ExisteRPTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/BorraXMLTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BorraXMLTemp(ByVal Nombre As String, ByVal Temp As String) As Boolean
            ' Returns the service's Boolean flag. A transport or SOAP fault is thrown as an
            ' exception rather than returned as False.
            Dim results() As Object = Me.Invoke("BorraXMLTemp", New Object() {Nombre, Temp})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Pair with EndBorraXMLTemp. Both send and read the same shapes as the blocking
        ''' BorraXMLTemp.
        ''' </summary>
        Public Function BeginBorraXMLTemp(ByVal Nombre As String, ByVal Temp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("BorraXMLTemp", New Object() {Nombre, Temp}, callback, asyncState)
        End Function
        
        Public Function EndBorraXMLTemp(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub BorraXMLTempAsync(ByVal Nombre As String, ByVal Temp As String)
            Me.BorraXMLTempAsync(Nombre, Temp, Nothing)
        End Sub
        
        ''' <summary>
        ''' Sends Nombre and Temp in that order, matching the blocking and Begin forms.
        ''' </summary>
        Public Overloads Sub BorraXMLTempAsync(ByVal Nombre As String, ByVal Temp As String, ByVal userState As Object)
            If (Me.BorraXMLTempOperationCompleted Is Nothing) Then
                Me.BorraXMLTempOperationCompleted = AddressOf Me.OnBorraXMLTempOperationCompleted
            End If
            Me.InvokeAsync("BorraXMLTemp", New Object() {Nombre, Temp}, Me.BorraXMLTempOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' When BorraXMLTempCompleted has no subscriber, the completion is dropped, error included.
        ''' </summary>
        Private Sub OnBorraXMLTempOperationCompleted(ByVal arg As Object)
            If (Not (Me.BorraXMLTempCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BorraXMLTempCompleted(Me, New BorraXMLTempCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Of the six operations, this is the only one whose return type is String; all the others
        ''' return Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/GetTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTemp(ByVal Nombre As String) As String
            Dim results() As Object = Me.Invoke("GetTemp", New Object() {Nombre})
            ' A Nothing element converts to Nothing, so callers must handle a missing string.
            Return CType(results(0),String)
        End Function
        
        Public Function BeginGetTemp(ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTemp", New Object() {Nombre}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' As in GetTemp, a Nothing element is returned as Nothing rather than as an empty string.
        ''' </summary>
        Public Function EndGetTemp(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing userState, like the other overloads that omit userState.
        ''' </summary>
        Public Overloads Sub GetTempAsync(ByVal Nombre As String)
            Me.GetTempAsync(Nombre, Nothing)
        End Sub
        
        Public Overloads Sub GetTempAsync(ByVal Nombre As String, ByVal userState As Object)
            If (Me.GetTempOperationCompleted Is Nothing) Then
                Me.GetTempOperationCompleted = AddressOf Me.OnGetTempOperationCompleted
            End If
            Me.InvokeAsync("GetTemp", New Object() {Nombre}, Me.GetTempOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTempCompleted with the untouched results array. No conversion to String
        ''' happens in this handler.
        ''' </summary>
        Private Sub OnGetTempOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTempCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTempCompleted(Me, New GetTempCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels only the pending call started with an equal userState. Calls started through the
        ''' overloads without userState pass Nothing.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URI whose host is localhost, in any letter case, and
        ''' whose port is 1024 or higher. The constructor and the Url setter use it to decide when
        ''' default credentials are switched on or off.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and the empty string return False before any parsing, so an unset Url never
            ' counts as local.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A non-empty string that is relative or malformed makes the Uri constructor throw
            ' UriFormatException, both here and in the constructor and Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Event data for JuntaTrozosXML completion. It carries the raw results, the error, the cancel
    ''' flag and the caller's userState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class JuntaTrozosXMLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw array from the invocation. Element 0 is the operation's return value and
        ''' is read only when Result is called.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in this assembly, such as
        ''' OnJuntaTrozosXMLOperationCompleted, creates it. The base constructor stores the error,
        ''' the cancel flag and the userState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws if the call failed or was cancelled. Check Error and Cancelled before
                ' reading Result in a handler.
                Me.RaiseExceptionIfNecessary
                ' Uses the same conversion as the blocking form, so a Nothing element gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace
