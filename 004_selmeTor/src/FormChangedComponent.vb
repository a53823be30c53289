Imports System.ComponentModel

''' <summary>
''' Watches the controls of a form for changes. For each control the designer names the event that
''' signals a change and the property that holds its value; ResetDirtyFlags takes the current values
''' as the clean state, and ControlsThatHaveChanged lists the monitored controls whose value differs.
''' </summary>
<ProvideProperty("ChangeEventToMonitor", GetType(Control)), ProvideProperty("ValueNameToMonitor", GetType(Control)), ProvideProperty("MonitorForChanges", GetType(Control))> _
Public Class FormChangedComponent
    Inherits Component
    Implements IExtenderProvider

    ''' <summary>
    ''' Raised from Control_Changed for monitored controls only. The event args carry whether the
    ''' control's value now differs from its clean value.
    ''' </summary>
    Public Event FormChanged(ByVal sender As Object, ByVal e As FormChangedEventArgs)

    ''' <summary>
    ''' Four per-control tables keyed by control: the watched event name, the value property name,
    ''' the on/off flag, and the values captured by ResetDirtyFlags.
    ''' </summary>
    Private mEvents As New Dictionary(Of Control, String)
    Private mValueNames As New Dictionary(Of Control, String)
    Private mMonitor As New Dictionary(Of Control, Boolean)
    Private mCleanValues As New Dictionary(Of Control, Object)

    ''' <summary>
    ''' Adds itself to the designer's container when one is given, so it is disposed together with
    ''' the container's other components.
    ''' </summary>
    Public Sub New(ByVal container As IContainer)
        MyBase.New()
        If container IsNot Nothing Then container.Add(Me)
    End Sub

    Public Function CanExtend(ByVal extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
        Return TypeOf extendee Is Control
    End Function

    Public Function GetChangeEventToMonitor(ByVal ctl As Control) As String
        If mEvents.ContainsKey(ctl) Then Return mEvents(ctl)
        Return ""
    End Function

    ''' <summary>
    ''' Detaches the handler from the previous event before attaching to the new one, so renaming
    ''' never leaves two handlers. The event is looked up by reflection and must accept an
    ''' EventHandler delegate. An empty name only unhooks.
    ''' </summary>
    Public Sub SetChangeEventToMonitor(ByVal ctl As Control, ByVal strEvent As String)
        If mEvents.ContainsKey(ctl) AndAlso mEvents(ctl) <> "" Then
            ctl.GetType.GetEvent(mEvents(ctl)).RemoveEventHandler(ctl, New EventHandler(AddressOf Control_Changed))
        End If
        mEvents(ctl) = strEvent
        If strEvent <> "" Then
            ctl.GetType.GetEvent(strEvent).AddEventHandler(ctl, New EventHandler(AddressOf Control_Changed))
        End If
    End Sub

    Public Function GetValueNameToMonitor(ByVal ctl As Control) As String
        If mValueNames.ContainsKey(ctl) Then Return mValueNames(ctl)
        Return ""
    End Function

    Public Sub SetValueNameToMonitor(ByVal ctl As Control, ByVal strValueName As String)
        mValueNames(ctl) = strValueName
    End Sub

    Public Function GetMonitorForChanges(ByVal ctl As Control) As Boolean
        If mMonitor.ContainsKey(ctl) Then Return mMonitor(ctl)
        Return False
    End Function

    Public Sub SetMonitorForChanges(ByVal ctl As Control, ByVal bolMonitor As Boolean)
        mMonitor(ctl) = bolMonitor
    End Sub

    ''' <summary>
    ''' Takes the present values of all monitored controls as unchanged.
    ''' </summary>
    Public Sub ResetDirtyFlags()
        mCleanValues.Clear()
        ' Walks only the controls that have a value name set; a control with just an event or just
        ' a flag is never captured.
        For Each ctl As Control In mValueNames.Keys
            If IsMonitored(ctl) Then mCleanValues(ctl) = GetValue(ctl)
        Next
    End Sub

    Public ReadOnly Property ControlsThatHaveChanged() As List(Of Control)
        Get
            Dim lst As New List(Of Control)
            For Each ctl As Control In mValueNames.Keys
                If IsChanged(ctl) Then lst.Add(ctl)
            Next
            Return lst
        End Get
    End Property

    Private Function IsMonitored(ByVal ctl As Control) As Boolean
        Return GetMonitorForChanges(ctl) AndAlso GetValueNameToMonitor(ctl) <> ""
    End Function

    Private Function GetValue(ByVal ctl As Control) As Object
        Return ctl.GetType.GetProperty(mValueNames(ctl)).GetValue(ctl, Nothing)
    End Function

    ''' <summary>
    ''' A control that ResetDirtyFlags never captured is compared against Nothing, so it counts as
    ''' changed unless its value is Nothing.
    ''' </summary>
    Private Function IsChanged(ByVal ctl As Control) As Boolean
        If Not IsMonitored(ctl) Then Return False
        Dim objClean As Object = Nothing
        mCleanValues.TryGetValue(ctl, objClean)
        ' Object.Equals compares strings and boxed numbers by value, so typing the clean text back
        ' counts as unchanged.
        Return Not Object.Equals(objClean, GetValue(ctl))
    End Function

    Private Sub Control_Changed(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctl As Control = CType(sender, Control)
        ' IsChanged is evaluated on every event, so FormChanged reports both a change and a return
        ' to the clean value.
        If IsMonitored(ctl) Then RaiseEvent FormChanged(Me, New FormChangedEventArgs(ctl, IsChanged(ctl)))
    End Sub

End Class
