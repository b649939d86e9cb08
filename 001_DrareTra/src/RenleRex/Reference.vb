Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace RenleRex
    ''' <summary>
    ''' Client of the activation web service that clsProductActivation.WebServiceURL names. Each
    ''' operation takes one string and answers one; XxxAsync raises XxxCompleted with the answer,
    ''' or with the error, in the XxxCompletedEventArgs below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ControlActivationSoap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class ControlActivation
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Completion callback handed to InvokeAsync for CheckRegistration. It stays Nothing until
        ''' the first CheckRegistrationAsync call on this instance creates it, and every later call
        ''' reuses that same delegate.
        ''' </summary>
        Private CheckRegistrationOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Lazily created completion callback for GetRegDefinition, filled the same way as the
        ''' CheckRegistration one and then reused for the life of the instance.
        ''' </summary>
        Private GetRegDefinitionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for LoadTrialNotes. It is Nothing until LoadTrialNotesAsync first
        ''' runs.
        ''' </summary>
        Private LoadTrialNotesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for GetTrialRegDefinition. It is created on the first async call and
        ''' kept afterwards.
        ''' </summary>
        Private GetTrialRegDefinitionOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for CheckUserName. It is created on the first CheckUserNameAsync
        ''' call.
        ''' </summary>
        Private CheckUserNameOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for TrialRegActivate. It is created on the first async call and
        ''' shared by all later ones.
        ''' </summary>
        Private TrialRegActivateOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for RegisterExisting. It is Nothing until RegisterExistingAsync
        ''' first runs.
        ''' </summary>
        Private RegisterExistingOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for RegActivate. It is created lazily and reused.
        ''' </summary>
        Private RegActivateOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for GetComboData. It is created on the first GetComboDataAsync call.
        ''' </summary>
        Private GetComboDataOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Completion callback for GetTrialComboData. It is the last of the ten per-operation
        ''' callbacks, one for each web method this client exposes.
        ''' </summary>
        Private GetTrialComboDataOperationCompleted As System.Threading.SendOrPostCallback

        '''<remarks/>
        Public Sub New()
            ' The base SoapHttpClientProtocol constructor runs first and leaves Url unset, so the
            ' next line has to supply the endpoint before any call is made.
            MyBase.New
            ' The endpoint comes from application settings once, at construction. Each request,
            ' sync or async, goes to whatever Url holds when it is sent, so assigning Url
            ' afterwards redirects later calls from this instance.
            Me.Url = Global.DrareTra.My.MySettings.Default.DrareTra_RenleRex_ControlActivation
        End Sub

        '''<remarks/>
        Public Event CheckRegistrationCompleted As CheckRegistrationCompletedEventHandler

        '''<remarks/>
        Public Event GetRegDefinitionCompleted As GetRegDefinitionCompletedEventHandler

        '''<remarks/>
        Public Event LoadTrialNotesCompleted As LoadTrialNotesCompletedEventHandler

        '''<remarks/>
        Public Event GetTrialRegDefinitionCompleted As GetTrialRegDefinitionCompletedEventHandler

        '''<remarks/>
        Public Event CheckUserNameCompleted As CheckUserNameCompletedEventHandler

        '''<remarks/>
        Public Event TrialRegActivateCompleted As TrialRegActivateCompletedEventHandler

        '''<remarks/>
        Public Event RegisterExistingCompleted As RegisterExistingCompletedEventHandler

        '''<remarks/>
        Public Event RegActivateCompleted As RegActivateCompletedEventHandler

        '''<remarks/>
        Public Event GetComboDataCompleted As GetComboDataCompletedEventHandler

        '''<remarks/>
        Public Event GetTrialComboDataCompleted As GetTrialComboDataCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckRegistration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckRegistration(ByVal licenseNumber As String) As String
            ' Invoke serializes the argument array in the order of this method's parameters, posts
            ' the request and blocks until the reply arrives. The name string must match this
            ' method's own name, because the base class looks up the SOAP description by name
            ' among the attributed methods of this class. A SOAP fault surfaces as a SoapException
            ' and a transport failure as a WebException, and neither is caught here.
            Dim results() As Object = Me.Invoke("CheckRegistration", New Object() {licenseNumber})
            ' The reply array holds the return value first, followed by any ByRef parameters, of
            ' which there are none here. For example, a reply body of "abc" gives results =
            ' {"abc"}, and "abc" is returned.
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub CheckRegistrationAsync(ByVal licenseNumber As String)
            ' Passing Nothing as userState makes UserState Nothing in the completed event, so
            ' handlers cannot tell overlapping CheckRegistration calls apart by it.
            Me.CheckRegistrationAsync(licenseNumber, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub CheckRegistrationAsync(ByVal licenseNumber As String, ByVal userState As Object)
            ' The delegate is built only once, so repeated async calls do not allocate a new
            ' callback each time.
            If (Me.CheckRegistrationOperationCompleted Is Nothing) Then
                Me.CheckRegistrationOperationCompleted = AddressOf Me.OnCheckRegistrationOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback is posted through the
            ' SynchronizationContext that is current at this moment, so a call made on a Windows
            ' Forms UI thread gets its completed event on that UI thread.
            Me.InvokeAsync("CheckRegistration", New Object() {licenseNumber}, Me.CheckRegistrationOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' This is the target of CheckRegistrationOperationCompleted. The base class passes an
        ''' InvokeCompletedEventArgs typed as Object, which is why the cast below is needed.
        ''' </summary>
        Private Sub OnCheckRegistrationOperationCompleted(ByVal arg As Object)
            ' CheckRegistrationCompletedEvent is the hidden backing field VB creates for the
            ' event. Testing it skips building the event args when no handler is attached. A
            ' handler added after the request started, but before it finished, is still called.
            If (Not (Me.CheckRegistrationCompletedEvent) Is Nothing) Then
                ' When the call failed, invokeArgs.Results is Nothing and Error holds the
                ' exception.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me becomes the sender, and the four base values are copied into the typed args
                ' so that handlers can read Result as a String.
                RaiseEvent CheckRegistrationCompleted(Me, New CheckRegistrationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRegDefinition", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRegDefinition(ByVal productID As String) As String
            ' productID travels as the only element of the argument array. The SOAPAction header
            ' sent with it is the action string in the attribute above this method.
            Dim results() As Object = Me.Invoke("GetRegDefinition", New Object() {productID})
            ' The value is cast directly to String, so a non-string element would raise
            ' InvalidCastException here rather than in the caller's code.
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub GetRegDefinitionAsync(ByVal productID As String)
            ' This overload always delegates with a Nothing userState.
            Me.GetRegDefinitionAsync(productID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetRegDefinitionAsync(ByVal productID As String, ByVal userState As Object)
            ' This follows the same lazy pattern as CheckRegistrationAsync, but with this
            ' operation's own field. Sharing one field across operations would route replies to
            ' the wrong handler.
            If (Me.GetRegDefinitionOperationCompleted Is Nothing) Then
                Me.GetRegDefinitionOperationCompleted = AddressOf Me.OnGetRegDefinitionOperationCompleted
            End If
            ' The request is queued without blocking, and the reply later flows to
            ' OnGetRegDefinitionOperationCompleted.
            Me.InvokeAsync("GetRegDefinition", New Object() {productID}, Me.GetRegDefinitionOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' This runs on the context captured when GetRegDefinitionAsync was called.
        ''' </summary>
        Private Sub OnGetRegDefinitionOperationCompleted(ByVal arg As Object)
            ' With no subscriber to GetRegDefinitionCompleted, the reply is dropped without
            ' creating any event args.
            If (Not (Me.GetRegDefinitionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState pass through unchanged, so a handler matches a
                ' reply to its request by UserState.
                RaiseEvent GetRegDefinitionCompleted(Me, New GetRegDefinitionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoadTrialNotes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadTrialNotes(ByVal productID As String) As String
            ' This sends productID to the LoadTrialNotes operation and blocks until the reply
            ' arrives or an exception ends the call.
            Dim results() As Object = Me.Invoke("LoadTrialNotes", New Object() {productID})
            ' The reply is the return value in slot 0.
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub LoadTrialNotesAsync(ByVal productID As String)
            Me.LoadTrialNotesAsync(productID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub LoadTrialNotesAsync(ByVal productID As String, ByVal userState As Object)
            ' The callback field is filled only on the first async call.
            If (Me.LoadTrialNotesOperationCompleted Is Nothing) Then
                Me.LoadTrialNotesOperationCompleted = AddressOf Me.OnLoadTrialNotesOperationCompleted
            End If
            ' The operation name, the arguments and this operation's callback must all refer to
            ' LoadTrialNotes, or the reply would be raised through the wrong event.
            Me.InvokeAsync("LoadTrialNotes", New Object() {productID}, Me.LoadTrialNotesOperationCompleted, userState)
        End Sub

        Private Sub OnLoadTrialNotesOperationCompleted(ByVal arg As Object)
            ' No handler means no event args and no event.
            If (Not (Me.LoadTrialNotesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is handed over by reference to the typed args.
                RaiseEvent LoadTrialNotesCompleted(Me, New LoadTrialNotesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrialRegDefinition", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTrialRegDefinition(ByVal productID As String) As String
            ' This is a blocking call to GetTrialRegDefinition with the single productID argument.
            Dim results() As Object = Me.Invoke("GetTrialRegDefinition", New Object() {productID})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub GetTrialRegDefinitionAsync(ByVal productID As String)
            Me.GetTrialRegDefinitionAsync(productID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetTrialRegDefinitionAsync(ByVal productID As String, ByVal userState As Object)
            ' The delegate is created on the first use and kept for the instance's lifetime.
            If (Me.GetTrialRegDefinitionOperationCompleted Is Nothing) Then
                Me.GetTrialRegDefinitionOperationCompleted = AddressOf Me.OnGetTrialRegDefinitionOperationCompleted
            End If
            ' This returns before the service answers, and completion arrives through
            ' OnGetTrialRegDefinitionOperationCompleted.
            Me.InvokeAsync("GetTrialRegDefinition", New Object() {productID}, Me.GetTrialRegDefinitionOperationCompleted, userState)
        End Sub

        Private Sub OnGetTrialRegDefinitionOperationCompleted(ByVal arg As Object)
            ' The backing field of GetTrialRegDefinitionCompleted is Nothing until a handler is
            ' added.
            If (Not (Me.GetTrialRegDefinitionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTrialRegDefinitionCompleted(Me, New GetTrialRegDefinitionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CheckUserName", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckUserName(ByVal userName As String) As String
            ' userName is sent as the only element, and the call blocks until the reply arrives.
            Dim results() As Object = Me.Invoke("CheckUserName", New Object() {userName})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub CheckUserNameAsync(ByVal userName As String)
            ' This sends a Nothing userState. Callers who need to cancel a specific request or
            ' tell overlapping requests apart should use the two-argument overload.
            Me.CheckUserNameAsync(userName, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub CheckUserNameAsync(ByVal userName As String, ByVal userState As Object)
            If (Me.CheckUserNameOperationCompleted Is Nothing) Then
                Me.CheckUserNameOperationCompleted = AddressOf Me.OnCheckUserNameOperationCompleted
            End If
            ' This queues CheckUserName and returns, and the reply is raised through
            ' CheckUserNameCompleted.
            Me.InvokeAsync("CheckUserName", New Object() {userName}, Me.CheckUserNameOperationCompleted, userState)
        End Sub

        Private Sub OnCheckUserNameOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is discarded.
            If (Not (Me.CheckUserNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckUserNameCompleted(Me, New CheckUserNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TrialRegActivate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrialRegActivate(ByVal registration As String) As String
            ' registration is sent as-is. Any packing of its fields into one string happens before
            ' this call.
            Dim results() As Object = Me.Invoke("TrialRegActivate", New Object() {registration})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub TrialRegActivateAsync(ByVal registration As String)
            Me.TrialRegActivateAsync(registration, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TrialRegActivateAsync(ByVal registration As String, ByVal userState As Object)
            If (Me.TrialRegActivateOperationCompleted Is Nothing) Then
                Me.TrialRegActivateOperationCompleted = AddressOf Me.OnTrialRegActivateOperationCompleted
            End If
            ' This is the async form of TrialRegActivate. Its reply arrives through
            ' TrialRegActivateCompleted.
            Me.InvokeAsync("TrialRegActivate", New Object() {registration}, Me.TrialRegActivateOperationCompleted, userState)
        End Sub

        Private Sub OnTrialRegActivateOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when no handler is attached.
            If (Not (Me.TrialRegActivateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TrialRegActivateCompleted(Me, New TrialRegActivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterExisting", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterExisting(ByVal registration As String) As String
            ' This blocks until RegisterExisting answers. Faults propagate to the caller as
            ' exceptions.
            Dim results() As Object = Me.Invoke("RegisterExisting", New Object() {registration})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub RegisterExistingAsync(ByVal registration As String)
            Me.RegisterExistingAsync(registration, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub RegisterExistingAsync(ByVal registration As String, ByVal userState As Object)
            If (Me.RegisterExistingOperationCompleted Is Nothing) Then
                Me.RegisterExistingOperationCompleted = AddressOf Me.OnRegisterExistingOperationCompleted
            End If
            ' This queues RegisterExisting with this operation's own callback.
            Me.InvokeAsync("RegisterExisting", New Object() {registration}, Me.RegisterExistingOperationCompleted, userState)
        End Sub

        Private Sub OnRegisterExistingOperationCompleted(ByVal arg As Object)
            ' The event is skipped when it has no handler.
            If (Not (Me.RegisterExistingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterExistingCompleted(Me, New RegisterExistingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegActivate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegActivate(ByVal registration As String) As String
            ' This is a blocking RegActivate request carrying the single registration string.
            Dim results() As Object = Me.Invoke("RegActivate", New Object() {registration})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub RegActivateAsync(ByVal registration As String)
            Me.RegActivateAsync(registration, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub RegActivateAsync(ByVal registration As String, ByVal userState As Object)
            If (Me.RegActivateOperationCompleted Is Nothing) Then
                Me.RegActivateOperationCompleted = AddressOf Me.OnRegActivateOperationCompleted
            End If
            ' This returns immediately, and RegActivateCompleted later carries either the reply or
            ' the error.
            Me.InvokeAsync("RegActivate", New Object() {registration}, Me.RegActivateOperationCompleted, userState)
        End Sub

        Private Sub OnRegActivateOperationCompleted(ByVal arg As Object)
            ' A completion with no subscriber is ignored.
            If (Not (Me.RegActivateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegActivateCompleted(Me, New RegActivateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComboData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComboData(ByVal comboName As String) As String
            ' comboName is the only argument, and the whole list comes back as one string.
            Dim results() As Object = Me.Invoke("GetComboData", New Object() {comboName})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub GetComboDataAsync(ByVal comboName As String)
            Me.GetComboDataAsync(comboName, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetComboDataAsync(ByVal comboName As String, ByVal userState As Object)
            If (Me.GetComboDataOperationCompleted Is Nothing) Then
                Me.GetComboDataOperationCompleted = AddressOf Me.OnGetComboDataOperationCompleted
            End If
            ' This queues GetComboData, and the reply is raised through GetComboDataCompleted.
            Me.InvokeAsync("GetComboData", New Object() {comboName}, Me.GetComboDataOperationCompleted, userState)
        End Sub

        Private Sub OnGetComboDataOperationCompleted(ByVal arg As Object)
            ' Without a handler the list data is dropped.
            If (Not (Me.GetComboDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetComboDataCompleted(Me, New GetComboDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTrialComboData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTrialComboData(ByVal comboName As String) As String
            ' This is a blocking call to GetTrialComboData, with the same shape as GetComboData.
            Dim results() As Object = Me.Invoke("GetTrialComboData", New Object() {comboName})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub GetTrialComboDataAsync(ByVal comboName As String)
            Me.GetTrialComboDataAsync(comboName, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub GetTrialComboDataAsync(ByVal comboName As String, ByVal userState As Object)
            If (Me.GetTrialComboDataOperationCompleted Is Nothing) Then
                Me.GetTrialComboDataOperationCompleted = AddressOf Me.OnGetTrialComboDataOperationCompleted
            End If
            ' This queues GetTrialComboData on this operation's own callback.
            Me.InvokeAsync("GetTrialComboData", New Object() {comboName}, Me.GetTrialComboDataOperationCompleted, userState)
        End Sub

        Private Sub OnGetTrialComboDataOperationCompleted(ByVal arg As Object)
            ' The event is skipped when nothing subscribes.
            If (Not (Me.GetTrialComboDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This raises the last of the ten completed events, with the reply or the error
                ' inside.
                RaiseEvent GetTrialComboDataCompleted(Me, New GetTrialComboDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CheckRegistrationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the decoded values of the service reply. Only index 0 is ever read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Only code in this assembly can build this. The base class exposes exception, cancelled
        ''' and userState as Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored, not copied, so later changes to that array show
            ' through Result.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result throws if the request failed or was cancelled.
                ' RaiseExceptionIfNecessary raises a TargetInvocationException that wraps Error,
                ' or an InvalidOperationException when Cancelled is set. Check both before reading
                ' Result.
                Me.RaiseExceptionIfNecessary
                ' The reply is one string in slot 0. A Nothing element comes back as Nothing, not
                ' as an empty string. If results is Nothing or has no elements, this line throws
                ' instead.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CheckRegistrationCompletedEventHandler(ByVal sender As Object, ByVal e As CheckRegistrationCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetRegDefinitionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the array from InvokeCompletedEventArgs.Results, which is Nothing when the
        ''' call failed. Result never indexes it in that case, because RaiseExceptionIfNecessary
        ''' throws first.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The only caller in this file is OnGetRegDefinitionOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the exception, the cancelled flag and the user state that
            ' RaiseExceptionIfNecessary consults later.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same rule as CheckRegistration: this throws on error or cancellation before any
                ' result is read.
                Me.RaiseExceptionIfNecessary
                ' The form definition text is slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetRegDefinitionCompletedEventHandler(ByVal sender As Object, ByVal e As GetRegDefinitionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LoadTrialNotesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the reply values for LoadTrialNotes. Only slot 0 is read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The only caller in this file is OnLoadTrialNotesOperationCompleted, which passes the
        ''' values straight through.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' This throws TargetInvocationException when Error is set, or
                ' InvalidOperationException when cancelled.
                Me.RaiseExceptionIfNecessary
                ' The trial notes text is slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LoadTrialNotesCompletedEventHandler(ByVal sender As Object, ByVal e As LoadTrialNotesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetTrialRegDefinitionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the reply values for GetTrialRegDefinition, or Nothing after a failure.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' This is built only by OnGetTrialRegDefinitionOperationCompleted in this file.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' This throws on error or cancellation, so check Error and Cancelled in the
                ' handler first.
                Me.RaiseExceptionIfNecessary
                ' The trial form definition is slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTrialRegDefinitionCompletedEventHandler(ByVal sender As Object, ByVal e As GetTrialRegDefinitionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class CheckUserNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the CheckUserName reply values.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' It is built by OnCheckUserNameOperationCompleted when a handler is attached.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' The user name check result is only readable after a successful, uncancelled
                ' call.
                Me.RaiseExceptionIfNecessary
                ' The answer is the string in slot 0. Nothing passes through unchanged.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CheckUserNameCompletedEventHandler(ByVal sender As Object, ByVal e As CheckUserNameCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class TrialRegActivateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the TrialRegActivate reply values.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' It is built only when TrialRegActivateCompleted has a subscriber.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' This throws on error or cancellation before the trial activation reply is read.
                Me.RaiseExceptionIfNecessary
                ' The trial activation reply is slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub TrialRegActivateCompletedEventHandler(ByVal sender As Object, ByVal e As TrialRegActivateCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RegisterExistingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the RegisterExisting reply values, or Nothing after a failure.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' The error and cancellation state go to the base class, and the reply array is kept here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Check Error and Cancelled first, because this throws for either.
                Me.RaiseExceptionIfNecessary
                ' The RegisterExisting reply is slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub RegisterExistingCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterExistingCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class RegActivateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the RegActivate reply values.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' It is built only by OnRegActivateOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' The full activation result is only readable when the call succeeded and was not
                ' cancelled.
                Me.RaiseExceptionIfNecessary
                ' The activation reply is slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub RegActivateCompletedEventHandler(ByVal sender As Object, ByVal e As RegActivateCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetComboDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the GetComboData reply, with the list string in slot 0.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' It is built by OnGetComboDataOperationCompleted.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' This throws on error or cancellation before the list data is returned.
                Me.RaiseExceptionIfNecessary
                ' The list data comes back as one string in slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetComboDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetComboDataCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetTrialComboDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the GetTrialComboData reply values.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' It is built only by OnGetTrialComboDataOperationCompleted, the last completion handler
        ''' in the client.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is kept by reference, as in every other args class here.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' This throws on error or cancellation, the same as the non-trial list request.
                Me.RaiseExceptionIfNecessary
                ' The trial list data is slot 0, and it may be Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTrialComboDataCompletedEventHandler(ByVal sender As Object, ByVal e As GetTrialComboDataCompletedEventArgs)

End Namespace
