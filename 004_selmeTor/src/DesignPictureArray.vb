''' <summary>
''' Keeps a list of PictureBox controls placed inside one host PictureBox. When built with the
''' seven-argument constructor, it also keeps a ListBox, a TabControl and four NumericUpDown boxes
''' in step with the picture the user clicks, moves or resizes. Adding creates the control, puts it
''' in the host's Controls, hooks four event handlers and appends it to the list. Removing detaches
''' the control from the host, disposes it and drops it from the list. Each new picture's tag comes
''' from a counter that only grows.
''' </summary>
Public Class DesignPictureArray
    Inherits System.Collections.CollectionBase

    Private ReadOnly mParentForm As Windows.Forms.Form
    Private ReadOnly mHostForm As Windows.Forms.PictureBox
    Private ReadOnly mHostList As Windows.Forms.ListBox
    Private ReadOnly mTabPicture As Windows.Forms.TabControl
    Private ReadOnly mNudLATop As System.Windows.Forms.NumericUpDown
    Private ReadOnly mNudLALeft As System.Windows.Forms.NumericUpDown
    Private ReadOnly mNudLAHeight As System.Windows.Forms.NumericUpDown
    Private ReadOnly mNudLAWidth As System.Windows.Forms.NumericUpDown

    Dim StartSize As Size = New Size
    Dim StartLocation As Point = New Point
    ''' <summary>
    ''' Counts every picture ever added and is never lowered, so tags keep rising. For example,
    ''' after three adds and one removal, the next tag is 4 while Count is 3.
    ''' </summary>
    Dim intCount As Integer = 0

    'The slim version of this class, stores the desing objects on an unkown form
    Public Sub New(ByVal HostForm As Windows.Forms.PictureBox)
        MyBase.new()
        ' Only the host is set here, so the list, tab and up-down fields stay Nothing. The resize
        ' and move handlers check for that, but ClickHandler does not, so clicks need the other
        ' constructor.
        mHostForm = HostForm
    End Sub

    'The fat version of this class, controls the clicks, etc. on a designform form
    Public Sub New(ByVal picHost As Windows.Forms.PictureBox, ByVal lstHost As Windows.Forms.ListBox, ByVal tabPicture As Windows.Forms.TabControl, ByVal nudtop As System.Windows.Forms.NumericUpDown, ByVal nudLeft As System.Windows.Forms.NumericUpDown, ByVal nudHeight As System.Windows.Forms.NumericUpDown, ByVal nudWidth As System.Windows.Forms.NumericUpDown)
        MyBase.new()
        mHostForm = picHost
        mHostList = lstHost
        mTabPicture = tabPicture
        mNudLATop = nudtop
        mNudLALeft = nudLeft
        mNudLAHeight = nudHeight
        mNudLAWidth = nudWidth
    End Sub

    ''' <summary>
    ''' Adds a bare picture with no position, size or name set, for callers that set those
    ''' themselves. Its tag is the next value of intCount.
    ''' </summary>
    Public Function AddPicture() As PictureBox
        Dim picAdd As New PictureBox
        Try
            ' The control joins the host before it joins the list. If a later step throws, the
            ' control stays in the host but not in the list, and it is still returned.
            mHostForm.Controls.Add(picAdd)
            With picAdd
                .Tag = intCount + 1
                .BackColor = Color.Transparent
                .BorderStyle = BorderStyle.FixedSingle

                .CausesValidation = True
                AddHandler .Click, AddressOf ClickHandler
                AddHandler .GotFocus, AddressOf GotFocusHandler
                AddHandler .Move, AddressOf PositionHandler
                AddHandler .Resize, AddressOf ResizeHandler

            End With
            List.Add(picAdd)
            intCount = intCount + 1
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try

        Return picAdd
    End Function

    Function AddNewPicture() As PictureBox
        Dim picAdd As New PictureBox
        Try
            mHostForm.Controls.Add(picAdd)
            With picAdd
                ' Up to five existing pictures stack downward at Left 50, 100 pixels apart, so
                ' Count 2 gives Top 200. From six on they step diagonally by 5, so Count 6 gives
                ' (30, 30).
                If Me.Count > 5 Then
                    .Top = Me.Count * 5
                    .Left = Me.Count * 5
                Else
                    .Top = Me.Count * 100
                    .Left = 50
                End If
                .Width = 200
                .Height = 150
                .Tag = intCount + 1
                .Name = "Picture (" & .Tag.ToString & ")"
                ' Every new picture gets the same Image object from frmMain.picPlaceholder, shown
                ' stretched to the 200 by 150 box.
                .Image = frmMain.picPlaceholder.Image
                .SizeMode = PictureBoxSizeMode.StretchImage
                .BackColor = Color.Transparent
                .BorderStyle = BorderStyle.FixedSingle

                Me.StartSize = .Size
                Me.StartLocation = .Location

                AddHandler .Click, AddressOf ClickHandler
                AddHandler .GotFocus, AddressOf GotFocusHandler
                AddHandler .Move, AddressOf PositionHandler
                AddHandler .Resize, AddressOf ResizeHandler
                intCount = intCount + 1
            End With
            List.Add(picAdd)
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try

        Return picAdd
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Windows.Forms.PictureBox
        Get
            ' DirectCast throws InvalidCastException if an entry is not a PictureBox, and
            ' List.Item throws for an index outside 0 to Count-1.
            Return DirectCast(List.Item(Index), Windows.Forms.PictureBox)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer
        Get
            ItemCount = Me.Count
        End Get
    End Property

    ''' <summary>
    ''' Removes the most recently added picture and does nothing when the list is empty.
    ''' </summary>
    Sub Remove()

        If Me.Count > 0 Then
            ' The control leaves the host before it is disposed, and is then dropped from the list
            ' at the same last index.
            mHostForm.Controls.Remove(Me.Item(Me.Count - 1))
            Me.Item(Me.Count - 1).Dispose()

            List.RemoveAt((Me.Count) - 1)
        End If

    End Sub

    ''' <summary>
    ''' Index must be within 0 to Count-1; the Count check only covers the empty case.
    ''' </summary>
    Sub Remove(ByVal Index As Integer)

        If Me.Count > 0 Then
            mHostForm.Controls.Remove(Me.Item(Index))
            Me.Item(Index).Dispose()
            List.RemoveAt(Index)
        End If

    End Sub

    Sub RemoveAll()

        If Me.Count > 0 Then
            Dim i As Integer
            ' The loop bound is read once, and each pass removes the current last item, so the
            ' list is emptied from the end.
            For i = 0 To ItemCount - 1
                mHostForm.Controls.Remove(Me.Item(Me.Count - 1))
                Me.Item(Me.Count - 1).Dispose()
                List.RemoveAt((Me.Count) - 1)
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Shows tab 3, selects the matching list entry and copies the clicked picture's bounds into
    ''' the four up-down boxes.
    ''' </summary>
    Sub ClickHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        mTabPicture.SelectedIndex = 3

        Dim ctlmsender As Control = DirectCast(sender, Control)
        ' FindString returns the first entry that starts with the control's name, ignoring case.
        ' With no match it returns -1, which clears the selection.
        mHostList.SelectedIndex = mHostList.FindString(ctlmsender.Name)

        ' Setting a NumericUpDown value outside its Minimum-to-Maximum range throws
        ' ArgumentOutOfRangeException, for example a negative Top with a Minimum of 0.
        mNudLATop.Value = ctlmsender.Top
        mNudLALeft.Value = ctlmsender.Left
        mNudLAHeight.Value = ctlmsender.Height
        mNudLAWidth.Value = ctlmsender.Width
        ctlmsender = Nothing
    End Sub

    Private Sub GotFocusHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Raises the focused picture above its siblings in z-order so it is drawn on top.
        DirectCast(sender, Control).BringToFront()
    End Sub


    Private Sub ResizeHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Returns early for pictures managed through the one-argument constructor, where the
        ' up-down boxes are Nothing.
        If mNudLATop Is Nothing Then Return
        Dim ctlmsender As Control = DirectCast(sender, Control)
        mNudLATop.Value = ctlmsender.Top
        mNudLALeft.Value = ctlmsender.Left
        mNudLAHeight.Value = ctlmsender.Height
        mNudLAWidth.Value = ctlmsender.Width
        ctlmsender = Nothing
    End Sub

    Private Sub PositionHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs on every Move event, so the four boxes keep matching the picture's current bounds.
        If mNudLATop Is Nothing Then Return
        Dim ctlmsender As Control = DirectCast(sender, Control)
        mNudLATop.Value = ctlmsender.Top
        mNudLALeft.Value = ctlmsender.Left
        mNudLAHeight.Value = ctlmsender.Height
        mNudLAWidth.Value = ctlmsender.Width
        ctlmsender = Nothing
    End Sub

End Class
