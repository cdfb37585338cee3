' Client proxy for a SOAP web service. Every remote operation here has a blocking method, two
' Async overloads, a private completion handler and a Completed event, all routed through the
' SoapHttpClientProtocol base class. Blocking calls pass their arguments in an Object array to
' Invoke and cast the first returned element. Async calls pass the same array to InvokeAsync along
' with a cached callback, which wraps the outcome in a typed EventArgs and raises the matching
' event. The endpoint comes from application settings. The Url and UseDefaultCredentials
' properties share a flag, so credentials switched on for a local endpoint are dropped when the
' URL moves elsewhere, unless the caller set them directly.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost
    
    ''' <summary>
    ''' The binding attribute and the SoapDocumentMethod attributes below fix each request's action,
    ''' namespaces and literal, wrapped format, so renaming a method or parameter here changes the
    ''' XML element names sent to the server.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' One completion callback per operation, created on the first async call of that operation
        ''' and reused by later calls; InvokeAsync calls it when the request ends.
        ''' </summary>
        Private insertRecordOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLatestPatchOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLatestPatchGoldMineOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLatestPatchQuoteWorksOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLatestPatchSugarPOPOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the caller has set UseDefaultCredentials, or when the configured URL was not
        ''' local at construction; while it is False, the Url setter may switch default credentials
        ''' off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through the shadowed Url property runs its credential check, which does
            ' nothing here: the base URL is still unset, so the first test is False.
            Me.Url = My.MySettings.Default.MMPng_localhost_Service
            ' A local endpoint on a high port gets the current user's credentials automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the assignment above, because that setter sets the flag to True;
                ' resetting it marks the credentials as implied by the URL rather than chosen by
                ' the caller.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other URL, credentials are left to the caller and later URL changes
                ' never alter them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows rather than overrides the base property, so the check runs only when the proxy
        ''' is reached through a reference typed as Service.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the current URL is on local host port 8080, the flag is False and the
                ' new URL names another host, so all three tests pass and default credentials are
                ' switched off before the switch; if the new URL is also local, or the caller set
                ' credentials, nothing changes.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False; going through the
                    ' shadowed property would mark the choice as explicit.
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
                ' From here on the Url setter leaves credentials alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event insertRecordCompleted As insertRecordCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLatestPatchCompleted As GetLatestPatchCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLatestPatchGoldMineCompleted As GetLatestPatchGoldMineCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLatestPatchQuoteWorksCompleted As GetLatestPatchQuoteWorksCompletedEventHandler
        
        '''<remarks/>
        Public Event GetLatestPatchSugarPOPCompleted As GetLatestPatchSugarPOPCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/insertRecord", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function insertRecord(ByVal strAlvavioSno As String, ByVal strGoldMineUsername As String, ByVal strFullname As String, ByVal strGoldMineSno As String, ByVal strOpenMode As String, ByVal strProduct As String) As Integer
            ' Invoke serializes the arguments in this order under this method's parameter names
            ' and blocks until the response arrives; a SOAP fault surfaces as an exception.
            Dim results() As Object = Me.Invoke("insertRecord", New Object() {strAlvavioSno, strGoldMineUsername, strFullname, strGoldMineSno, strOpenMode, strProduct})
            ' The first element of the returned array holds the operation's return value.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub insertRecordAsync(ByVal strAlvavioSno As String, ByVal strGoldMineUsername As String, ByVal strFullname As String, ByVal strGoldMineSno As String, ByVal strOpenMode As String, ByVal strProduct As String)
            ' Passes Nothing as the user state, so the completion event's UserState is Nothing.
            Me.insertRecordAsync(strAlvavioSno, strGoldMineUsername, strFullname, strGoldMineSno, strOpenMode, strProduct, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub insertRecordAsync(ByVal strAlvavioSno As String, ByVal strGoldMineUsername As String, ByVal strFullname As String, ByVal strGoldMineSno As String, ByVal strOpenMode As String, ByVal strProduct As String, ByVal userState As Object)
            ' Creating the delegate only once gives one callback instance per proxy, shared by all
            ' insertRecord calls.
            If (Me.insertRecordOperationCompleted Is Nothing) Then
                Me.insertRecordOperationCompleted = AddressOf Me.OninsertRecordOperationCompleted
            End If
            ' Returns at once; the outcome reaches OninsertRecordOperationCompleted through the
            ' cached callback.
            Me.InvokeAsync("insertRecord", New Object() {strAlvavioSno, strGoldMineUsername, strFullname, strGoldMineSno, strOpenMode, strProduct}, Me.insertRecordOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the InvokeCompletedEventArgs built by InvokeAsync and copies its results,
        ''' error, cancel flag and user state into the typed event arguments.
        ''' </summary>
        Private Sub OninsertRecordOperationCompleted(ByVal arg As Object)
            ' insertRecordCompletedEvent is the hidden delegate field behind the event; with no
            ' subscribers the result is dropped without being read.
            If (Not (Me.insertRecordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent insertRecordCompleted(Me, New insertRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLatestPatch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLatestPatch(ByVal strProduct As String) As String
            ' Same pattern as insertRecord with one string argument.
            Dim results() As Object = Me.Invoke("GetLatestPatch", New Object() {strProduct})
            ' CType of a Nothing element yields Nothing, so an empty reply returns Nothing rather
            ' than throwing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchAsync(ByVal strProduct As String)
            Me.GetLatestPatchAsync(strProduct, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchAsync(ByVal strProduct As String, ByVal userState As Object)
            If (Me.GetLatestPatchOperationCompleted Is Nothing) Then
                Me.GetLatestPatchOperationCompleted = AddressOf Me.OnGetLatestPatchOperationCompleted
            End If
            Me.InvokeAsync("GetLatestPatch", New Object() {strProduct}, Me.GetLatestPatchOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLatestPatchOperationCompleted(ByVal arg As Object)
            ' Same subscriber check as for insertRecord, using this event's delegate field.
            If (Not (Me.GetLatestPatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLatestPatchCompleted(Me, New GetLatestPatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLatestPatchGoldMine", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLatestPatchGoldMine() As String
            ' New Object(-1) {} has upper bound -1, which means zero elements, because the
            ' operation takes no arguments; only the wrapper element is sent.
            Dim results() As Object = Me.Invoke("GetLatestPatchGoldMine", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchGoldMineAsync()
            Me.GetLatestPatchGoldMineAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchGoldMineAsync(ByVal userState As Object)
            If (Me.GetLatestPatchGoldMineOperationCompleted Is Nothing) Then
                Me.GetLatestPatchGoldMineOperationCompleted = AddressOf Me.OnGetLatestPatchGoldMineOperationCompleted
            End If
            ' Same empty argument array as the blocking call, so both requests have the same
            ' shape.
            Me.InvokeAsync("GetLatestPatchGoldMine", New Object(-1) {}, Me.GetLatestPatchGoldMineOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLatestPatchGoldMineOperationCompleted(ByVal arg As Object)
            ' Events with no handlers are skipped here, as for the other operations.
            If (Not (Me.GetLatestPatchGoldMineCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLatestPatchGoldMineCompleted(Me, New GetLatestPatchGoldMineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLatestPatchQuoteWorks", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLatestPatchQuoteWorks() As String
            ' Parameterless like the method above: an empty argument array, with element 0 of the
            ' reply cast to String.
            Dim results() As Object = Me.Invoke("GetLatestPatchQuoteWorks", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchQuoteWorksAsync()
            Me.GetLatestPatchQuoteWorksAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchQuoteWorksAsync(ByVal userState As Object)
            If (Me.GetLatestPatchQuoteWorksOperationCompleted Is Nothing) Then
                Me.GetLatestPatchQuoteWorksOperationCompleted = AddressOf Me.OnGetLatestPatchQuoteWorksOperationCompleted
            End If
            ' Shares the lazily created callback from the test above, so repeated calls add no new
            ' delegates.
            Me.InvokeAsync("GetLatestPatchQuoteWorks", New Object(-1) {}, Me.GetLatestPatchQuoteWorksOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLatestPatchQuoteWorksOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLatestPatchQuoteWorksCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLatestPatchQuoteWorksCompleted(Me, New GetLatestPatchQuoteWorksCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLatestPatchSugarPOP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLatestPatchSugarPOP() As String
            ' Parameterless like the method above: an empty argument array, with element 0 of the
            ' reply cast to String.
            Dim results() As Object = Me.Invoke("GetLatestPatchSugarPOP", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchSugarPOPAsync()
            Me.GetLatestPatchSugarPOPAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLatestPatchSugarPOPAsync(ByVal userState As Object)
            If (Me.GetLatestPatchSugarPOPOperationCompleted Is Nothing) Then
                Me.GetLatestPatchSugarPOPOperationCompleted = AddressOf Me.OnGetLatestPatchSugarPOPOperationCompleted
            End If
            Me.InvokeAsync("GetLatestPatchSugarPOP", New Object(-1) {}, Me.GetLatestPatchSugarPOPOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLatestPatchSugarPOPOperationCompleted(ByVal arg As Object)
            ' Same subscriber check and argument copy as the other completion handlers.
            If (Not (Me.GetLatestPatchSugarPOPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLatestPatchSugarPOPCompleted(Me, New GetLatestPatchSugarPOPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Passes the call to the base class, which cancels the pending call started with this
            ' same userState object.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL counts as a local endpoint for the credential rules in the
        ''' constructor and the Url setter.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL counts as not local, so an unset endpoint never triggers the
            ' credential switch.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, so such a value fails
            ' in the constructor or the Url setter instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Example: host LocalHost, in any letter case, on port 8080 gives True; the same host
            ' on port 80 gives False because 80 is below 1024, and any other host gives False
            ' whatever the port.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class insertRecordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw outputs of the call as InvokeAsync returned them; element 0 is the return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, namely the completion handler, creates these
        ''' arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws before the value is read if the call failed or was cancelled, so handlers
                ' should check Error and Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' Unboxes the server's integer from element 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLatestPatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results array for GetLatestPatch, filled by its completion handler.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as in insertRecordCompletedEventArgs: a failed or cancelled call
                ' throws here instead of returning a value.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to String, so a Nothing reply gives Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLatestPatchGoldMineCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Results array for the parameterless patch query above, filled by its completion handler.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as the other Result properties: a failed or cancelled call throws
                ' here.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to String; as with the blocking call, a Nothing reply gives
                ' Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
