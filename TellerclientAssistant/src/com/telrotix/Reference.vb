' A SOAP client proxy that calls four operations of a remote kiosk web service, each available
' synchronously through Invoke and asynchronously through InvokeAsync. For each operation, the
' async overload lazily creates a cached SendOrPostCallback. On completion that callback wraps the
' framework's InvokeCompletedEventArgs in an operation-specific event-args class and raises the
' matching Completed event. Those event-args classes expose Result, which throws on error or
' cancellation before casting the first returned object. The endpoint URL comes from application
' settings at construction, and a flag records whether UseDefaultCredentials was chosen
' explicitly, so that the Url setter can drop implicitly enabled credentials when moving away from
' a local endpoint.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.telrotix

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="KioskServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class KioskService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each of the four callback fields stays Nothing until the first async call of its
        ''' operation creates it, and is reused for every later async call of that operation.
        ''' </summary>
        Private FotoTokInstallOperationCompleted As System.Threading.SendOrPostCallback

        Private FotoTokUpdatesOperationCompleted As System.Threading.SendOrPostCallback

        Private VNCToolDataOperationCompleted As System.Threading.SendOrPostCallback

        Private GetServerIPOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once UseDefaultCredentials has been assigned through this class's property, or when
        ''' the starting URL is not local; False only while the constructor's own localhost default
        ''' is in effect.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' Assigned through the shadowed Url setter, but the base URL is still unset here, so
            ' the setter's credential reset cannot trigger.
            Me.Url = Global.Teller_clientAssistant.My.MySettings.Default.Teller_clientAssistant_com_telrotix_KioskService
            ' Example: a localhost URL on port 8080 passes the check (8080 is at least 1024), so
            ' default credentials are switched on.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment goes through the shadowed setter, which sets the flag to True,
                ' so the next line must follow it to mark the choice as implicit again.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local starting endpoint the flag is set, so later Url changes never
                ' alter the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are turned off only when all three hold: the current URL is
                ' local, credentials were enabled implicitly, and the new URL is not local. Moving
                ' from localhost port 8080 to a remote host turns them off, while moving between
                ' two localhost ports keeps them on. The new value is parsed only when the first
                ' two conditions hold, and a malformed value then throws before the URL changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Setting the value through this property marks the choice as explicit. Assigning it
        ''' through a base-class reference bypasses the shadowing and leaves the flag unchanged.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Raised from the completion callbacks after an async call finishes, whether it succeeded,
        ''' failed or was cancelled.
        ''' </summary>
        Public Event FotoTokInstallCompleted As FotoTokInstallCompletedEventHandler

        Public Event FotoTokUpdatesCompleted As FotoTokUpdatesCompletedEventHandler

        Public Event VNCToolDataCompleted As VNCToolDataCompletedEventHandler

        Public Event GetServerIPCompleted As GetServerIPCompletedEventHandler

        ''' <summary>
        ''' Invoke sends both strings as parameters in the order given and blocks until the response
        ''' arrives. It returns the first element of the results, cast to Integer; a SOAP fault
        ''' surfaces as an exception from Invoke.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FotoTokInstall", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FotoTokInstall(ByVal CdKey As String, ByVal HdKey As String) As Integer
            Dim results() As Object = Me.Invoke("FotoTokInstall", New Object() {CdKey, HdKey})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub FotoTokInstallAsync(ByVal CdKey As String, ByVal HdKey As String)
            Me.FotoTokInstallAsync(CdKey, HdKey, Nothing)
        End Sub

        ''' <summary>
        ''' userState is carried through to the completed event args and is the key CancelAsync uses
        ''' to find this pending call.
        ''' </summary>
        Public Overloads Sub FotoTokInstallAsync(ByVal CdKey As String, ByVal HdKey As String, ByVal userState As Object)
            If (Me.FotoTokInstallOperationCompleted Is Nothing) Then
                Me.FotoTokInstallOperationCompleted = AddressOf Me.OnFotoTokInstallOperationCompleted
            End If
            Me.InvokeAsync("FotoTokInstall", New Object() {CdKey, HdKey}, Me.FotoTokInstallOperationCompleted, userState)
        End Sub

        Private Sub OnFotoTokInstallOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field: with no handler attached, the completion is
            ' dropped, including any error it carries.
            If (Not (Me.FotoTokInstallCompletedEvent) Is Nothing) Then
                ' The framework passes the completion data as a plain Object, so it is cast back
                ' to InvokeCompletedEventArgs to reach Results, Error, Cancelled and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FotoTokInstallCompleted(Me, New FotoTokInstallCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FotoTokUpdates", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FotoTokUpdates(ByVal HdKey As String) As Integer
            ' Same blocking pattern with a single parameter, returning the first result as
            ' Integer.
            Dim results() As Object = Me.Invoke("FotoTokUpdates", New Object() {HdKey})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub FotoTokUpdatesAsync(ByVal HdKey As String)
            Me.FotoTokUpdatesAsync(HdKey, Nothing)
        End Sub

        Public Overloads Sub FotoTokUpdatesAsync(ByVal HdKey As String, ByVal userState As Object)
            If (Me.FotoTokUpdatesOperationCompleted Is Nothing) Then
                Me.FotoTokUpdatesOperationCompleted = AddressOf Me.OnFotoTokUpdatesOperationCompleted
            End If
            ' The cached callback routes completion to OnFotoTokUpdatesOperationCompleted, which
            ' raises FotoTokUpdatesCompleted.
            Me.InvokeAsync("FotoTokUpdates", New Object() {HdKey}, Me.FotoTokUpdatesOperationCompleted, userState)
        End Sub

        Private Sub OnFotoTokUpdatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.FotoTokUpdatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FotoTokUpdatesCompleted(Me, New FotoTokUpdatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VNCToolData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VNCToolData(ByVal HdKey As String, ByVal Company As String, ByVal Place As String) As Integer
            ' The three arguments are sent in this order, which must match the parameter order the
            ' service expects.
            Dim results() As Object = Me.Invoke("VNCToolData", New Object() {HdKey, Company, Place})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub VNCToolDataAsync(ByVal HdKey As String, ByVal Company As String, ByVal Place As String)
            Me.VNCToolDataAsync(HdKey, Company, Place, Nothing)
        End Sub

        Public Overloads Sub VNCToolDataAsync(ByVal HdKey As String, ByVal Company As String, ByVal Place As String, ByVal userState As Object)
            If (Me.VNCToolDataOperationCompleted Is Nothing) Then
                Me.VNCToolDataOperationCompleted = AddressOf Me.OnVNCToolDataOperationCompleted
            End If
            ' Sends the same three arguments asynchronously; the result arrives through
            ' VNCToolDataCompleted.
            Me.InvokeAsync("VNCToolData", New Object() {HdKey, Company, Place}, Me.VNCToolDataOperationCompleted, userState)
        End Sub

        Private Sub OnVNCToolDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.VNCToolDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VNCToolDataCompleted(Me, New VNCToolDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerIP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerIP() As String
            ' The operation takes no parameters, so a zero-length argument array is passed, and
            ' the first result is cast to String.
            Dim results() As Object = Me.Invoke("GetServerIP", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetServerIPAsync()
            Me.GetServerIPAsync(Nothing)
        End Sub

        Public Overloads Sub GetServerIPAsync(ByVal userState As Object)
            If (Me.GetServerIPOperationCompleted Is Nothing) Then
                Me.GetServerIPOperationCompleted = AddressOf Me.OnGetServerIPOperationCompleted
            End If
            ' Completion is reported through GetServerIPCompleted with a String Result.
            Me.InvokeAsync("GetServerIP", New Object(-1) {}, Me.GetServerIPOperationCompleted, userState)
        End Sub

        Private Sub OnGetServerIPOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetServerIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetServerIPCompleted(Me, New GetServerIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Forwards to the base class, which cancels the pending call whose userState matches. Its
        ''' Completed event then reports Cancelled, and reading Result throws.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Returns True only for a URL whose host is localhost, compared without regard to case, on
        ''' a port of 1024 or higher. Nothing or an empty value returns False without parsing, and a
        ''' string that is not an absolute URI makes the Uri constructor throw. A localhost URL with
        ''' no explicit port gets the scheme's default port (80 for http), so it returns False,
        ''' while one on port 5000 returns True.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Event data for FotoTokInstallCompleted, holding the raw result array alongside the error,
    ''' cancellation flag and user state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FotoTokInstallCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The service's return values in order; only element 0 is read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' RaiseExceptionIfNecessary throws first if the call failed (wrapping Error) or was
        ''' cancelled, so the cast is reached only after a successful call.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class FotoTokUpdatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The result array passed in by OnFotoTokUpdatesOperationCompleted.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Reading this after a failed or cancelled call throws instead of returning a value.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VNCToolDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The result array passed in by OnVNCToolDataOperationCompleted.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Same guard as the other Result properties, then casts element 0 to Integer.
        ''' </summary>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetServerIPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The result array passed in by OnGetServerIPOperationCompleted.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Unlike the other three, the first result is cast to String.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Handler signature for FotoTokInstallCompleted; sender is the KioskService instance that made
    ''' the call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub FotoTokInstallCompletedEventHandler(ByVal sender As Object, ByVal e As FotoTokInstallCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for FotoTokUpdatesCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub FotoTokUpdatesCompletedEventHandler(ByVal sender As Object, ByVal e As FotoTokUpdatesCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for VNCToolDataCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub VNCToolDataCompletedEventHandler(ByVal sender As Object, ByVal e As VNCToolDataCompletedEventArgs)

    ''' <summary>
    ''' Handler signature for GetServerIPCompleted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub GetServerIPCompletedEventHandler(ByVal sender As Object, ByVal e As GetServerIPCompletedEventArgs)
End Namespace
