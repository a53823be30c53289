' SOAP client classes for three remote services and the XML data types their replies carry.
' Session logs in and out, MediaControl plays, stops and queries a player, and ContentManager
' creates, removes and finds objects. Each client inherits SoapHttpClientProtocol and has a
' blocking form of each operation, which calls Invoke and reads reply parts by position, and an
' async form, which caches a completion delegate and raises a Completed event. All three clients
' share the same credential rule: a private flag records whether UseDefaultCredentials was a
' caller's choice, and the Url setter checks that flag together with a localhost test.
' DeviceReport is the root of reply data; it holds players, each with a content directory of
' resources, and each resource carries name/value metadata.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Adapi
    
    ''' <summary>
    ''' Client for the session service. Login and Logout send no arguments and return nothing, so
    ''' the caller learns the outcome only from success or from a thrown exception, or from the
    ''' error in the async event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Session", [Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class Session
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate for LoginAsync. It is created on the first async call and reused by
        ''' later ones.
        ''' </summary>
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LogoutOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when the UseDefaultCredentials value counts as the caller's choice. It is False
        ''' only while default credentials were switched on automatically for a local endpoint, and
        ''' the Url setter reads it to decide whether to undo that.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' The assignment goes through the shadowed Url setter below while the flag is still
            ' False. The endpoint comes from application settings.
            Me.Url = Global.calvoLia.My.MySettings.Default.calvoLia_Adapi_adapi_1_0
            ' A URL counts as local only with host localhost and a port of 1024 or above, so a
            ' settings URL on port 80 takes the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must follow the line above. The UseDefaultCredentials setter has just set
                ' the flag to True, and resetting it here marks the credentials as automatic
                ' rather than chosen.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the current credential setting is treated as explicit,
                ' so later Url changes never alter it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadowed so that a URL change can adjust credentials before the base class stores the
        ''' new address.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are switched off only when three things hold: the current
                ' URL is local, the credentials were turned on automatically, and the new URL is
                ' not local. For example, moving from localhost port 8080 to another host clears
                ' them. Moving between two local ports keeps them, and so does any move after a
                ' caller set UseDefaultCredentials.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the check, because the check compares the old
                ' base URL with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any write marks the setting as the caller's choice, even a write of the value it
                ' already has, so the Url setter stops changing it from then on.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised when LoginAsync or LogoutAsync finishes, and only if handlers are attached. It
        ''' carries the error, the cancel flag and the user state but no result.
        ''' </summary>
        Public Event LoginCompleted As LoginCompletedEventHandler
        
        Public Event LogoutCompleted As LogoutCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:Session:1#Login", RequestNamespace:="urn:schemas-adfotain-org:service:Session:1", ResponseNamespace:="urn:schemas-adfotain-org:service:Session:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Sub Login()
            ' New Object(-1) {} is a zero-length array, because Visual Basic array bounds give the
            ' upper index. Invoke builds the request from the SOAP attributes on the method with
            ' this name, and a SOAP fault comes back as an exception.
            Me.Invoke("Login", New Object(-1) {})
        End Sub
        
        Public Overloads Sub LoginAsync()
            ' Starts the call with Nothing as its user state.
            Me.LoginAsync(Nothing)
        End Sub
        
        Public Overloads Sub LoginAsync(ByVal userState As Object)
            ' The delegate is created on the first async call and reused after that.
            If (Me.LoginOperationCompleted Is Nothing) Then
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            ' Returns at once. The base class later calls the cached delegate with
            ' InvokeCompletedEventArgs, whether the call succeeded, failed or was cancelled.
            Me.InvokeAsync("Login", New Object(-1) {}, Me.LoginOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            ' LoginCompletedEvent is the hidden backing delegate that Visual Basic creates for the
            ' LoginCompleted event. It is Nothing when no handler is attached, and then the
            ' outcome, including any error, is not reported anywhere.
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                ' The cast depends on InvokeAsync handing over InvokeCompletedEventArgs; any other
                ' argument type would throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the error, the cancel flag and the user state are passed on, because Login
                ' has no return values.
                RaiseEvent LoginCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:Session:1#Logout", RequestNamespace:="urn:schemas-adfotain-org:service:Session:1", ResponseNamespace:="urn:schemas-adfotain-org:service:Session:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Sub Logout()
            ' Uses the same empty argument array as Login. A fault is thrown to the caller here.
            Me.Invoke("Logout", New Object(-1) {})
        End Sub
        
        Public Overloads Sub LogoutAsync()
            Me.LogoutAsync(Nothing)
        End Sub
        
        Public Overloads Sub LogoutAsync(ByVal userState As Object)
            If (Me.LogoutOperationCompleted Is Nothing) Then
                ' Logout has its own cached delegate, so Login and Logout completions go to
                ' separate handlers even when both are pending.
                Me.LogoutOperationCompleted = AddressOf Me.OnLogoutOperationCompleted
            End If
            Me.InvokeAsync("Logout", New Object(-1) {}, Me.LogoutOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogoutOperationCompleted(ByVal arg As Object)
            ' With no handler on LogoutCompleted, the outcome is not reported.
            If (Not (Me.LogoutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogoutCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The base method is protected, and shadowing it makes cancellation public. It cancels the
        ''' pending call that was started with this same userState object, and that call then
        ''' completes with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing counts as not local and never reaches the Uri constructor.
                Return false
            End If
            ' A string that is not an absolute URI makes this constructor throw
            ' UriFormatException, which passes out through the Url setter or the class
            ' constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A URL without an explicit port gets the scheme default, such as 80 for http, and so
            ' fails the port test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Client for media playback. Play and Stop return nothing, and GetState returns a DeviceReport
    ''' through a ByRef argument. It repeats the credential flag, URL rule and local check of
    ''' Session in its own members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MediaControl", [Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class MediaControl
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One cached completion delegate per operation, so overlapping calls to different
        ''' operations raise their own events.
        ''' </summary>
        Private PlayOperationCompleted As System.Threading.SendOrPostCallback
        
        Private StopOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetStateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Fixed default endpoint on localhost port 80. Because 80 is below 1024, the local
            ' check returns False and the credential setting is marked explicit.
            Me.Url = "http://localhost:80/adapi-1.0/control/urn:adfotain-org:serviceId:MediaContr"& _ 
                "ol"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Same rule as in Session: automatic credentials are cleared only when moving from
                ' a local endpoint to a non-local one.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Marks the credential setting as the caller's choice.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event PlayCompleted As PlayCompletedEventHandler
        
        Public Event StopCompleted As StopCompletedEventHandler
        
        Public Event GetStateCompleted As GetStateCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:MediaControl:1#Play", RequestNamespace:="urn:schemas-adfotain-org:service:MediaControl:1", ResponseNamespace:="urn:schemas-adfotain-org:service:MediaControl:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Sub Play(ByVal instanceID As String, ByVal currentURI As String, ByVal currentURIMetaData As String)
            ' Invoke matches array entries to the parameters of Play by position, so the array
            ' must keep the order of the signature.
            Me.Invoke("Play", New Object() {instanceID, currentURI, currentURIMetaData})
        End Sub
        
        Public Overloads Sub PlayAsync(ByVal instanceID As String, ByVal currentURI As String, ByVal currentURIMetaData As String)
            Me.PlayAsync(instanceID, currentURI, currentURIMetaData, Nothing)
        End Sub
        
        Public Overloads Sub PlayAsync(ByVal instanceID As String, ByVal currentURI As String, ByVal currentURIMetaData As String, ByVal userState As Object)
            If (Me.PlayOperationCompleted Is Nothing) Then
                Me.PlayOperationCompleted = AddressOf Me.OnPlayOperationCompleted
            End If
            ' Sends the same argument array as the blocking call. Keep the userState object to
            ' cancel this call later through CancelAsync.
            Me.InvokeAsync("Play", New Object() {instanceID, currentURI, currentURIMetaData}, Me.PlayOperationCompleted, userState)
        End Sub
        
        Private Sub OnPlayOperationCompleted(ByVal arg As Object)
            If (Not (Me.PlayCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Play has no results, so only the error, the cancel flag and the user state reach
                ' the handler.
                RaiseEvent PlayCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:MediaControl:1#Stop", RequestNamespace:="urn:schemas-adfotain-org:service:MediaControl:1", ResponseNamespace:="urn:schemas-adfotain-org:service:MediaControl:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Sub [Stop](ByVal instanceID As String)
            ' Stop is escaped in brackets because it is a Visual Basic keyword; the SOAP method
            ' name stays Stop.
            Me.Invoke("Stop", New Object() {instanceID})
        End Sub
        
        Public Overloads Sub StopAsync(ByVal instanceID As String)
            Me.StopAsync(instanceID, Nothing)
        End Sub
        
        Public Overloads Sub StopAsync(ByVal instanceID As String, ByVal userState As Object)
            If (Me.StopOperationCompleted Is Nothing) Then
                Me.StopOperationCompleted = AddressOf Me.OnStopOperationCompleted
            End If
            Me.InvokeAsync("Stop", New Object() {instanceID}, Me.StopOperationCompleted, userState)
        End Sub
        
        Private Sub OnStopOperationCompleted(ByVal arg As Object)
            If (Not (Me.StopCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StopCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:MediaControl:1#GetState", RequestNamespace:="urn:schemas-adfotain-org:service:MediaControl:1", ResponseNamespace:="urn:schemas-adfotain-org:service:MediaControl:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Sub GetState(ByVal instanceID As String, ByRef report As DeviceReport)
            ' Only instanceID is sent. The ByRef report is output only, so whatever value the
            ' caller passes in is ignored.
            Dim results() As Object = Me.Invoke("GetState", New Object() {instanceID})
            ' The reply holds one part, at index 0, and it overwrites the caller's report
            ' variable.
            report = CType(results(0),DeviceReport)
        End Sub
        
        Public Overloads Sub GetStateAsync(ByVal instanceID As String)
            Me.GetStateAsync(instanceID, Nothing)
        End Sub
        
        Public Overloads Sub GetStateAsync(ByVal instanceID As String, ByVal userState As Object)
            If (Me.GetStateOperationCompleted Is Nothing) Then
                Me.GetStateOperationCompleted = AddressOf Me.OnGetStateOperationCompleted
            End If
            Me.InvokeAsync("GetState", New Object() {instanceID}, Me.GetStateOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetStateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Unlike the void operations, this passes invokeArgs.Results on, so the handler
                ' can read the report from the event arguments.
                RaiseEvent GetStateCompleted(Me, New GetStateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call that was started with this userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Same localhost and port of 1024 or above test as in Session; a Nothing URL returns
        ''' False.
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
    ''' Client for content storage. CreateObject sends an object description and gets back two
    ''' strings, RemoveResource sends one URI, and FindObject sends filters with a count and gets
    ''' back a report plus a filter array. It repeats the credential flag, URL rule and local check
    ''' of the other clients.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ContentManager", [Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class ContentManager
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private CreateObjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private RemoveResourceOperationCompleted As System.Threading.SendOrPostCallback
        
        Private FindObjectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Fixed default endpoint on localhost port 80, so the credential setting starts out
            ' marked explicit.
            Me.Url = "http://localhost:80/adapi-1.0/control/urn:adfotain-org:serviceId:ContentMana"& _ 
                "ger"
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Same credential rule as the other clients.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event CreateObjectCompleted As CreateObjectCompletedEventHandler
        
        Public Event RemoveResourceCompleted As RemoveResourceCompletedEventHandler
        
        Public Event FindObjectCompleted As FindObjectCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:ContentManager:1#CreateObject", RequestNamespace:="urn:schemas-adfotain-org:service:ContentManager:1", ResponseNamespace:="urn:schemas-adfotain-org:service:ContentManager:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function CreateObject(ByVal destinationURI As String, ByVal contentType As String, ByVal contentLength As ULong, ByVal lastModified As Date, ByVal maxAge As String, ByVal contentChecksum As String, ByVal checksumMethod As DigestAlgorithm, ByVal chunkSize As ULong, <System.Xml.Serialization.XmlArrayItemAttribute("chunk", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal chunkInfo() As ChunkInfo, ByRef putPath As String) As <System.Xml.Serialization.XmlElementAttribute("objectID")> String
            ' Nine values are sent in signature order. putPath is ByRef output only and is not
            ' part of the request. contentLength and chunkSize are ULong, so negative values
            ' cannot be passed.
            Dim results() As Object = Me.Invoke("CreateObject", New Object() {destinationURI, contentType, contentLength, lastModified, maxAge, contentChecksum, checksumMethod, chunkSize, chunkInfo})
            ' Reply order matters: index 0 is the objectID that is returned, and index 1 fills
            ' putPath. Swapping the indices would swap the two strings.
            putPath = CType(results(1),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CreateObjectAsync(ByVal destinationURI As String, ByVal contentType As String, ByVal contentLength As ULong, ByVal lastModified As Date, ByVal maxAge As String, ByVal contentChecksum As String, ByVal checksumMethod As DigestAlgorithm, ByVal chunkSize As ULong, ByVal chunkInfo() As ChunkInfo)
            Me.CreateObjectAsync(destinationURI, contentType, contentLength, lastModified, maxAge, contentChecksum, checksumMethod, chunkSize, chunkInfo, Nothing)
        End Sub
        
        Public Overloads Sub CreateObjectAsync(ByVal destinationURI As String, ByVal contentType As String, ByVal contentLength As ULong, ByVal lastModified As Date, ByVal maxAge As String, ByVal contentChecksum As String, ByVal checksumMethod As DigestAlgorithm, ByVal chunkSize As ULong, ByVal chunkInfo() As ChunkInfo, ByVal userState As Object)
            If (Me.CreateObjectOperationCompleted Is Nothing) Then
                Me.CreateObjectOperationCompleted = AddressOf Me.OnCreateObjectOperationCompleted
            End If
            ' The async form takes no putPath; both strings reach the handler through the Results
            ' that the completion callback passes on.
            Me.InvokeAsync("CreateObject", New Object() {destinationURI, contentType, contentLength, lastModified, maxAge, contentChecksum, checksumMethod, chunkSize, chunkInfo}, Me.CreateObjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateObjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateObjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes invokeArgs.Results so the handler gets both reply strings.
                RaiseEvent CreateObjectCompleted(Me, New CreateObjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:ContentManager:1#RemoveResource", RequestNamespace:="urn:schemas-adfotain-org:service:ContentManager:1", ResponseNamespace:="urn:schemas-adfotain-org:service:ContentManager:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Sub RemoveResource(ByVal resourceURI As String)
            ' Sends one URI and expects no reply values; failures come back as exceptions.
            Me.Invoke("RemoveResource", New Object() {resourceURI})
        End Sub
        
        Public Overloads Sub RemoveResourceAsync(ByVal resourceURI As String)
            Me.RemoveResourceAsync(resourceURI, Nothing)
        End Sub
        
        Public Overloads Sub RemoveResourceAsync(ByVal resourceURI As String, ByVal userState As Object)
            If (Me.RemoveResourceOperationCompleted Is Nothing) Then
                Me.RemoveResourceOperationCompleted = AddressOf Me.OnRemoveResourceOperationCompleted
            End If
            Me.InvokeAsync("RemoveResource", New Object() {resourceURI}, Me.RemoveResourceOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveResourceOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemoveResourceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' RemoveResource has no results, so the plain AsyncCompletedEventArgs is enough.
                RaiseEvent RemoveResourceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("urn:schemas-adfotain-org:service:ContentManager:1#FindObject", RequestNamespace:="urn:schemas-adfotain-org:service:ContentManager:1", ResponseNamespace:="urn:schemas-adfotain-org:service:ContentManager:1", Use:=System.Web.Services.Description.SoapBindingUse.Literal)>  _
        Public Function FindObject(<System.Xml.Serialization.XmlArrayItemAttribute("filter", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal findFilter() As ObjectFilter, ByVal requestedCount As UInteger, <System.Xml.Serialization.XmlArrayItemAttribute("filter", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef continueFilter() As ObjectFilter) As <System.Xml.Serialization.XmlElementAttribute("report")> DeviceReport
            ' Only findFilter and requestedCount are sent, and requestedCount is a UInteger, so it
            ' cannot be negative. continueFilter is output only, and any value the caller passes
            ' in is ignored.
            Dim results() As Object = Me.Invoke("FindObject", New Object() {findFilter, requestedCount})
            ' Reply index 1 holds the filter array. The cast needs the element to be an
            ' ObjectFilter array already and throws otherwise.
            continueFilter = CType(results(1),ObjectFilter())
            ' Reply index 0 is the report that is returned.
            Return CType(results(0),DeviceReport)
        End Function
        
        Public Overloads Sub FindObjectAsync(ByVal findFilter() As ObjectFilter, ByVal requestedCount As UInteger)
            Me.FindObjectAsync(findFilter, requestedCount, Nothing)
        End Sub
        
        Public Overloads Sub FindObjectAsync(ByVal findFilter() As ObjectFilter, ByVal requestedCount As UInteger, ByVal userState As Object)
            If (Me.FindObjectOperationCompleted Is Nothing) Then
                Me.FindObjectOperationCompleted = AddressOf Me.OnFindObjectOperationCompleted
            End If
            Me.InvokeAsync("FindObject", New Object() {findFilter, requestedCount}, Me.FindObjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnFindObjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.FindObjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes invokeArgs.Results so the handler can read both the report and the
                ' continue filters.
                RaiseEvent FindObjectCompleted(Me, New FindObjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call that was started with this userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Same localhost and port of 1024 or above test as in the other clients.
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
    ''' Root of the reply data from GetState and FindObject: a timestamp, a version string and a
    ''' list of players. XmlSerializer maps it to a type in the service namespace, and its child
    ''' elements are written unqualified.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class DeviceReport
        
        Private dateField As Date
        
        Private versionField As String
        
        ''' <summary>
        ''' Without an XmlArray wrapper, the players are written as repeated player elements
        ''' directly inside the report. A Nothing array writes no player elements.
        ''' </summary>
        Private playerField() As PlayerInfo
        
        ''' <summary>
        ''' date is escaped in brackets because Date is a Visual Basic keyword; the XML element is
        ''' still named date.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property [date]() As Date
            Get
                Return Me.dateField
            End Get
            Set
                Me.dateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("player", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property player() As PlayerInfo()
            Get
                Return Me.playerField
            End Get
            Set
                Me.playerField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One player in a report. The content directory and the play state are child elements, and the
    ''' id is an XML attribute of the player element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class PlayerInfo
        
        Private contentDirectoryField As ContentDirectory
        
        Private playStateField As PlayState
        
        Private idField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property contentDirectory() As ContentDirectory
            Get
                Return Me.contentDirectoryField
            End Get
            Set
                Me.contentDirectoryField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property playState() As PlayState
            Get
                Return Me.playStateField
            End Get
            Set
                Me.playStateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute of the player element rather than as a child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Content held by one player. Each list sits inside a wrapper element named after its
    ''' property, resourceInfo or objectInfo, and its items are named resource or object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class ContentDirectory
        
        Private resourceInfoField() As Resource
        
        ''' <summary>
        ''' Object is escaped in brackets because it is a Visual Basic keyword.
        ''' </summary>
        Private objectInfoField() As [Object]
        
        ''' <summary>
        ''' IsNullable:=false means item elements are never written with xsi:nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("resource", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property resourceInfo() As Resource()
            Get
                Return Me.resourceInfoField
            End Get
            Set
                Me.resourceInfoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("object", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property objectInfo() As [Object]()
            Get
                Return Me.objectInfoField
            End Get
            Set
                Me.objectInfoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One stored resource: its URI and a list of name/value metadata entries. The list is written
    ''' inside a metadata wrapper element with meta items.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class Resource
        
        Private resourceURIField As String
        
        Private metadataField() As Meta
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Property resourceURI() As String
            Get
                Return Me.resourceURIField
            End Get
            Set
                Me.resourceURIField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing array writes no metadata wrapper element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute("meta", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Property metadata() As Meta()
            Get
                Return Me.metadataField
            End Get
            Set
                Me.metadataField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One metadata entry, written as name and value attributes of a meta element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.adfotain.org/adapi-1.0")>  _
    Public Class Meta
        
        Private nameField As String
        
        Private valueField As String
        
        ''' <summary>
        ''' Declared as an NCName, so the name must be valid in that form: no colons and no spaces,
        ''' and it cannot start with a digit.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="NCName")>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' Inside the setter, value is the implicit setter parameter, not this property, so
                ' this stores the incoming string.
                Me.valueField = value
            End Set
        End Property
    End Class
    
End Namespace
