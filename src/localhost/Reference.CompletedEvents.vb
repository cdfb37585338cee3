' Defines the objects that carry the outcome of asynchronous web service calls back to whoever
' subscribed to their completion events. Each event-args class keeps the raw result array and
' passes the error, cancel flag and caller state to the base class. Its Result property only hands
' back the first element as a String after the base class has confirmed that the call succeeded.
' The delegates give the handler signatures that pair each completion event with its event-args
' type.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace localhost
    
    ''' <summary>
    ''' Outcome of a completed GetLatestPatchQuoteWorks call, as passed to
    ''' GetLatestPatchQuoteWorksCompletedEventHandler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLatestPatchQuoteWorksCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Return values of the call as received, of which only element 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Error and cancel state go to the base class so that RaiseExceptionIfNecessary can act on
        ''' them later.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Must run before indexing, because on error or cancellation it throws instead of
                ' returning.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast to String, so Nothing yields Nothing and a non-string value
                ' throws InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same structure as the class above, but for the GetLatestPatchSugarPOP call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetLatestPatchSugarPOPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Prevents reading a result from a call that failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Each handler receives the sender and the matching event-args type from which to read Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetLatestPatchCompletedEventHandler(ByVal sender As Object, ByVal e As GetLatestPatchCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetLatestPatchGoldMineCompletedEventHandler(ByVal sender As Object, ByVal e As GetLatestPatchGoldMineCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetLatestPatchQuoteWorksCompletedEventHandler(ByVal sender As Object, ByVal e As GetLatestPatchQuoteWorksCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetLatestPatchSugarPOPCompletedEventHandler(ByVal sender As Object, ByVal e As GetLatestPatchSugarPOPCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub insertRecordCompletedEventHandler(ByVal sender As Object, ByVal e As insertRecordCompletedEventArgs)
    
End Namespace
