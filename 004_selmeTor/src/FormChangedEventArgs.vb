''' <summary>
''' Carries the control that changed and a changed flag to event handlers. Both are set once in the
''' constructor and exposed read-only.
''' </summary>
Public Class FormChangedEventArgs
    Inherits EventArgs

    Private _ControlChanged As Windows.Forms.Control
    Private _Changed As Boolean

    Public ReadOnly Property ControlChanged() As Windows.Forms.Control
        Get
            Return _ControlChanged
        End Get
    End Property

    Public ReadOnly Property Changed() As Boolean
        Get
            Return _Changed
        End Get
    End Property

    Public Sub New(ByVal ControlChangedIn As Windows.Forms.Control, ByVal ChangedIn As Boolean)
        _ControlChanged = ControlChangedIn
        _Changed = ChangedIn
    End Sub
End Class
