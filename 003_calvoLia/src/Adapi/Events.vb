' Defines the callback signatures and result carriers for asynchronous adapi calls. Calls with no
' return value (play, stop, remove resource, login, logout) report through plain
' AsyncCompletedEventArgs. Get-state, create-object and find-object instead wrap an object array
' of return values and expose typed views of its slots. Each typed property checks the completion
' status first, so a failed or cancelled call throws rather than handing back a slot.
#Region "Imports"

Imports System.Web.Services
Imports System.ComponentModel
Imports System.Xml.Serialization

#End Region

Namespace Adapi
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub PlayCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub StopCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub RemoveResourceCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub GetStateCompletedEventHandler(ByVal sender As Object, ByVal e As GetStateCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GetStateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Return values in call order, with slot 0 holding the report; the constructor stores the
    ''' array as given.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property report() As DeviceReport
        Get
            ' Throws InvalidOperationException if the call was cancelled, or
            ' TargetInvocationException wrapping Error if it failed, before any slot is read.
            Me.RaiseExceptionIfNecessary()
            ' CType on a slot that is not a DeviceReport throws InvalidCastException; a Nothing
            ' slot returns Nothing.
            Return CType(Me.results(0), DeviceReport)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub CreateObjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateObjectCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class CreateObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Slot 0 holds the returned string and slot 1 the putPath output value, so the array needs at
    ''' least two entries.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), String)
        End Get
    End Property

    ''' <summary>
    ''' Reads slot 1, so an array with one entry throws IndexOutOfRangeException here once the
    ''' status check passes.
    ''' </summary>
    Public ReadOnly Property putPath() As String
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(1), String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub FindObjectCompletedEventHandler(ByVal sender As Object, ByVal e As FindObjectCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class FindObjectCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Slot 0 holds the report and slot 1 the continueFilter array.
    ''' </summary>
    Private results() As Object

    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As DeviceReport
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), DeviceReport)
        End Get
    End Property

    ''' <summary>
    ''' The array is cast whole from slot 1 and returned by reference, so changes a handler makes to
    ''' it show through this property later.
    ''' </summary>
    Public ReadOnly Property continueFilter() As ObjectFilter()
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(1), ObjectFilter())
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub LoginCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")> _
Public Delegate Sub LogoutCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

End Namespace
