Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics

' The completion delegates and event-args classes that the proxy in Reference.vb declares its events with
' (wsdl.exe generates them in the same file; they are restored here, in the same namespace).
Namespace WSxml
    
    ''' <summary>
    ''' Each delegate here is the handler type of one of the proxy's …Completed events; a handler
    ''' gets the proxy as sender and the args object of that call, from which Result is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub JuntaTrozosXMLCompletedEventHandler(ByVal sender As Object, ByVal e As JuntaTrozosXMLCompletedEventArgs)
    
    ''' <summary>
    ''' EscribeXML reports through EscribeXMLCompletedEventArgs.Result the same Boolean that
    ''' PerformReport gets from its synchronous EscribeXML call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub EscribeXMLCompletedEventHandler(ByVal sender As Object, ByVal e As EscribeXMLCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub EscribeXMLTempCompletedEventHandler(ByVal sender As Object, ByVal e As EscribeXMLTempCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub ExisteRPTCompletedEventHandler(ByVal sender As Object, ByVal e As ExisteRPTCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub BorraXMLTempCompletedEventHandler(ByVal sender As Object, ByVal e As BorraXMLTempCompletedEventArgs)
    
    ''' <summary>
    ''' GetTemp completes with a String, so its args class derives from AsyncCompletedEventArgs
    ''' directly and not from BooleanCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>  _
    Public Delegate Sub GetTempCompletedEventHandler(ByVal sender As Object, ByVal e As GetTempCompletedEventArgs)
    
    ''' <summary>Completion data of the calls whose result is a Boolean.</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public MustInherit Class BooleanCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The call's return values as the proxy hands them over; only element 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Protected, so only the derived args classes build it; exception, cancelled and userState
        ''' go to AsyncCompletedEventArgs, which Result checks before reading results.
        ''' </summary>
        Protected Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws InvalidOperationException when the call was cancelled, or a
                ' TargetInvocationException wrapping the call's exception when it failed, so
                ' results is read only after a successful call.
                Me.RaiseExceptionIfNecessary
                ' VB converts Nothing to False, so a missing value reads as False; results =
                ' {True} gives True.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The four Boolean-result classes add only a Friend constructor, so code outside this assembly
    ''' can handle these args but not create them.
    ''' </summary>
    Public Class EscribeXMLCompletedEventArgs
        Inherits BooleanCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    Public Class EscribeXMLTempCompletedEventArgs
        Inherits BooleanCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    Public Class ExisteRPTCompletedEventArgs
        Inherits BooleanCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    Public Class BorraXMLTempCompletedEventArgs
        Inherits BooleanCompletedEventArgs
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(results, exception, cancelled, userState)
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTempCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A call that returned no string gives Nothing here; PerformReport treats Nothing
                ' and "" alike through String.IsNullOrEmpty.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
