Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace net.telrotix

    ''' <summary>
    ''' Kiosk SOAP client whose address comes from the
    ''' Teller_clientAssistant_net_telrotix_KioskService setting. Blocking calls throw on failure,
    ''' and the Async variants report through Completed events.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="KioskServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class KioskService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Holds the callback for FotoTokInstallAsync. It stays Nothing until the first async call
        ''' of that operation, so it costs nothing when only the blocking FotoTokInstall is used.
        ''' </summary>
        Private FotoTokInstallOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Holds the cached completion callback for FotoTokUpdatesAsync, created on that method's
        ''' first call and reused afterwards.
        ''' </summary>
        Private FotoTokUpdatesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Holds the cached completion callback for VNCToolDataAsync, following the same lazy
        ''' pattern as the other operation fields.
        ''' </summary>
        Private VNCToolDataOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Holds the cached completion callback for GetServerIPAsync. Each operation keeps its own
        ''' field, so it routes to its own completion event.
        ''' </summary>
        Private GetServerIPOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while credentials were enabled automatically because the start URL was local.
        ''' Once True, Url changes never touch credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' Assigned through the shadowed setter. System.Uri throws here if the setting is not
            ' an absolute URL.
            Me.Url = Global.Teller_clientAssistant.My.MySettings.Default.Teller_clientAssistant_net_telrotix_KioskService
            ' Me.Url reads back MyBase.Url, so this tests the value just assigned from settings.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Order matters: the setter call above sets the flag True, so it is cleared
                ' afterwards to keep these credentials automatic.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local start URL marks the credentials as chosen, so the Url setter will
                ' never switch them off later.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows hides the base property rather than overriding it. Code that holds this object
        ''' as a SoapHttpClientProtocol reaches the base Url directly and skips the credential check
        ''' below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Only when the old URL was local, the credentials were automatic and the new URL
                ' is not local are default credentials switched off. The reverse move leaves them
                ' off.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored last, after the old value has been used in the test above.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Like Url, this is a Shadows property, so writes made through a base-class reference do
        ''' not set the flag.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Records that the caller chose, so a later Url change keeps this value.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised once per FotoTokInstallAsync call, through OnFotoTokInstallOperationCompleted,
        ''' and only when a handler is attached.
        ''' </summary>
        Public Event FotoTokInstallCompleted As FotoTokInstallCompletedEventHandler

        ''' <summary>
        ''' Raised once per FotoTokUpdatesAsync call, when a handler is attached. Its args carry an
        ''' Integer Result.
        ''' </summary>
        Public Event FotoTokUpdatesCompleted As FotoTokUpdatesCompletedEventHandler

        ''' <summary>
        ''' Raised once per VNCToolDataAsync call, when a handler is attached. Its args carry an
        ''' Integer Result.
        ''' </summary>
        Public Event VNCToolDataCompleted As VNCToolDataCompletedEventHandler

        ''' <summary>
        ''' Raised once per GetServerIPAsync call, when a handler is attached. Its args carry a
        ''' String Result.
        ''' </summary>
        Public Event GetServerIPCompleted As GetServerIPCompletedEventHandler

        ''' <summary>
        ''' Invoke finds this method's SOAP metadata by the name string passed to it, so that string
        ''' must match the method name exactly. The attribute sets the SOAPAction header and the
        ''' wrapped literal request element in the tempuri namespace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FotoTokInstall", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FotoTokInstall(ByVal CdKey As String, ByVal HdKey As String) As Integer
            ' Positional arguments go in SOAP parameter order, and results(0) holds the returned
            ' Integer. Faults and network errors are raised as exceptions.
            Dim results() As Object = Me.Invoke("FotoTokInstall", New Object() {CdKey, HdKey})
            ' With Option Strict Off, CType unboxes the deserialized response value to Integer.
            Return CType(results(0),Integer)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState, so handlers cannot tell concurrent FotoTokInstall
        ''' completions apart by UserState.
        ''' </summary>
        Public Overloads Sub FotoTokInstallAsync(ByVal CdKey As String, ByVal HdKey As String)
            Me.FotoTokInstallAsync(CdKey, HdKey, Nothing)
        End Sub

        ''' <summary>
        ''' The base class rejects a non-Nothing userState that is already in use by a pending call,
        ''' so callers running several calls at once need a distinct state object for each.
        ''' </summary>
        Public Overloads Sub FotoTokInstallAsync(ByVal CdKey As String, ByVal HdKey As String, ByVal userState As Object)
            ' Built once on first use, then shared by all calls of this operation.
            If (Me.FotoTokInstallOperationCompleted Is Nothing) Then
                Me.FotoTokInstallOperationCompleted = AddressOf Me.OnFotoTokInstallOperationCompleted
            End If
            ' Returns at once. The callback is posted to the synchronization context captured
            ' here, and userState is the key CancelAsync uses.
            Me.InvokeAsync("FotoTokInstall", New Object() {CdKey, HdKey}, Me.FotoTokInstallOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs on the context captured when InvokeAsync was called, which is the UI thread when
        ''' started from a form. arg is the InvokeCompletedEventArgs built by the base class.
        ''' </summary>
        Private Sub OnFotoTokInstallOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody listens, so errors from unobserved calls go unnoticed.
            If (Not (Me.FotoTokInstallCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed along unchanged. When Error is set it may hold
                ' no value, which is why Result checks for errors before indexing.
                RaiseEvent FotoTokInstallCompleted(Me, New FotoTokInstallCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Has the same shape as FotoTokInstall but sends only HdKey. It blocks the calling thread
        ''' until the server replies or the request times out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FotoTokUpdates", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FotoTokUpdates(ByVal HdKey As String) As Integer
            ' Each element of the argument array is bound to the parameter at the same position,
            ' here the single HdKey.
            Dim results() As Object = Me.Invoke("FotoTokUpdates", New Object() {HdKey})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub FotoTokUpdatesAsync(ByVal HdKey As String)
            Me.FotoTokUpdatesAsync(HdKey, Nothing)
        End Sub

        ''' <summary>
        ''' Uses the same lazy callback and userState rules as FotoTokInstallAsync, reported through
        ''' FotoTokUpdatesCompleted.
        ''' </summary>
        Public Overloads Sub FotoTokUpdatesAsync(ByVal HdKey As String, ByVal userState As Object)
            If (Me.FotoTokUpdatesOperationCompleted Is Nothing) Then
                Me.FotoTokUpdatesOperationCompleted = AddressOf Me.OnFotoTokUpdatesOperationCompleted
            End If
            Me.InvokeAsync("FotoTokUpdates", New Object() {HdKey}, Me.FotoTokUpdatesOperationCompleted, userState)
        End Sub

        Private Sub OnFotoTokUpdatesOperationCompleted(ByVal arg As Object)
            ' Without a listener the completion is dropped, including any error it carries.
            If (Not (Me.FotoTokUpdatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FotoTokUpdatesCompleted(Me, New FotoTokUpdatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends HdKey, Company and Place in this order. The argument array below must keep the
        ''' same order as the method's parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VNCToolData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VNCToolData(ByVal HdKey As String, ByVal Company As String, ByVal Place As String) As Integer
            ' Any SOAP fault or transport error surfaces here as an exception, before results is
            ' read.
            Dim results() As Object = Me.Invoke("VNCToolData", New Object() {HdKey, Company, Place})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub VNCToolDataAsync(ByVal HdKey As String, ByVal Company As String, ByVal Place As String)
            Me.VNCToolDataAsync(HdKey, Company, Place, Nothing)
        End Sub

        ''' <summary>
        ''' Returns before the request finishes. The outcome arrives only through
        ''' VNCToolDataCompleted.
        ''' </summary>
        Public Overloads Sub VNCToolDataAsync(ByVal HdKey As String, ByVal Company As String, ByVal Place As String, ByVal userState As Object)
            If (Me.VNCToolDataOperationCompleted Is Nothing) Then
                Me.VNCToolDataOperationCompleted = AddressOf Me.OnVNCToolDataOperationCompleted
            End If
            Me.InvokeAsync("VNCToolData", New Object() {HdKey, Company, Place}, Me.VNCToolDataOperationCompleted, userState)
        End Sub

        Private Sub OnVNCToolDataOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is attached, so an unobserved failure is lost.
            If (Not (Me.VNCToolDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VNCToolDataCompleted(Me, New VNCToolDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Has no parameters and returns the response value as a String rather than an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerIP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerIP() As String
            ' Zero-length array, since this operation has no parameters.
            Dim results() As Object = Me.Invoke("GetServerIP", New Object(-1) {})
            ' A String needs no unboxing. The cast only changes the static type from Object.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetServerIPAsync()
            Me.GetServerIPAsync(Nothing)
        End Sub

        ''' <summary>
        ''' Because there are no arguments, the empty array is passed and only userState tells calls
        ''' apart.
        ''' </summary>
        Public Overloads Sub GetServerIPAsync(ByVal userState As Object)
            If (Me.GetServerIPOperationCompleted Is Nothing) Then
                Me.GetServerIPOperationCompleted = AddressOf Me.OnGetServerIPOperationCompleted
            End If
            Me.InvokeAsync("GetServerIP", New Object(-1) {}, Me.GetServerIPOperationCompleted, userState)
        End Sub

        Private Sub OnGetServerIPOperationCompleted(ByVal arg As Object)
            ' Without a listener the result of the call is discarded.
            If (Not (Me.GetServerIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetServerIPCompleted(Me, New GetServerIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels the pending call whose userState matches.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' The matching call then completes with Cancelled set to True, so its Result accessor
            ' throws.
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for a relative or malformed string, and that
            ' exception escapes to the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' When the URL names no port, the scheme default is used: 80 for http and 443 for
            ' https. Both are below 1024, so such a URL is never counted as local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Outcome of one FotoTokInstallAsync call, handed to FotoTokInstallCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FotoTokInstallCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This holds the raw Results array from the completed call, and the Result property reads
        ''' its first element.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Declared Friend, so only code in this assembly creates these args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' Throws if Error is set (wrapped in TargetInvocationException) or if the call was
                ' cancelled (InvalidOperationException). Check both before reading.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Outcome of one FotoTokUpdatesAsync call, handed to FotoTokUpdatesCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FotoTokUpdatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Takes the same arguments that OnFotoTokUpdatesOperationCompleted copies from
        ''' InvokeCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' Throws for an error or a cancelled call before the array is touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Outcome of one VNCToolDataAsync call, handed to VNCToolDataCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VNCToolDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Stores the Results array for VNCToolDataCompleted handlers to read through Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' Check Error and Cancelled first. Otherwise this line throws instead of returning
                ' a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries the outcome of one GetServerIPAsync call to GetServerIPCompleted handlers, with a
    ''' String Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetServerIPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so check Error and Cancelled before
                ' reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' sender is the KioskService instance that raised FotoTokInstallCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub FotoTokInstallCompletedEventHandler(ByVal sender As Object, ByVal e As FotoTokInstallCompletedEventArgs)

    ''' <summary>
    ''' sender is the KioskService instance that raised FotoTokUpdatesCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub FotoTokUpdatesCompletedEventHandler(ByVal sender As Object, ByVal e As FotoTokUpdatesCompletedEventArgs)

    ''' <summary>
    ''' sender is the KioskService instance that raised VNCToolDataCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub VNCToolDataCompletedEventHandler(ByVal sender As Object, ByVal e As VNCToolDataCompletedEventArgs)

    ''' <summary>
    ''' sender is the KioskService instance that raised GetServerIPCompleted. e carries the String
    ''' result or the error.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub GetServerIPCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerIPCompletedEventArgs)
End Namespace
