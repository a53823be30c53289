' Gives wired controls design-time selection, movement and resizing. WireControl registers
' controls and attaches Click and KeyDown handlers. SelectControl makes the clicked control the
' current m_control, moves the mouse handlers onto it and places eight handle labels around it on
' its parent. Every drag, key and handle routine acts on m_control. One dragging flag, plus start
' fields captured at mouse-down, serve both moving and handle resizing. Handles are hidden while a
' drag runs and repositioned on mouse-up.
Imports System.Windows.Forms

Namespace PicBoxSelecter
Public Class ControlSelect

    ''' <summary>
    ''' Serves both as the number of handles and as each handle's width and height in pixels.
    ''' </summary>
    Const BOX_SIZE As Integer = 8
    Dim BOX_COLOR As Color = Color.White

    Public m_control As Control

    ''' <summary>
    ''' Declared with upper bound BOX_SIZE, but the constructor fills only indices 0 to BOX_SIZE-1,
    ''' which number the handles clockwise from the top-left corner.
    ''' </summary>
    Private lbl(BOX_SIZE) As Label

    ''' <summary>
    ''' Bounds of m_control captured when a handle is pressed; resizing is computed from these start
    ''' values, not from the live bounds.
    ''' </summary>
    Private startl As Integer
    Private startt As Integer
    Private startw As Integer
    Private starth As Integer
    ''' <summary>
    ''' Pointer position inside m_control when a move drag starts.
    ''' </summary>
    Private startx As Integer
    Private starty As Integer

    ''' <summary>
    ''' Shared by handle resizing and control moving; both MouseMove handlers act only while it is
    ''' set.
    ''' </summary>
    Private dragging As Boolean

    Private oldBorderStyle As BorderStyle

    ' Cursors.
    Private arrArrow() As Cursor = {Cursors.SizeNWSE, _
     Cursors.SizeNS, _
     Cursors.SizeNESW, _
     Cursors.SizeWE, _
     Cursors.SizeNWSE, _
     Cursors.SizeNS, _
     Cursors.SizeNESW, _
     Cursors.SizeWE}

    Private oldCursor As Cursor

    ''' <summary>
    ''' Smallest width or height a handle drag can produce.
    ''' </summary>
    Private Const MIN_SIZE As Integer = 20

    Dim ParentForm As Form
    ''' <summary>
    ''' Holds controls registered by WireControl. The list is kept after unwiring, so WireControls
    ''' can attach the handlers again.
    ''' </summary>
    Dim WiredControls As New ArrayList

    '*************************************************************************************************'
    Sub New()
        ' create and setup the selection handles for a control
        Dim i As Integer

        For i = 0 To BOX_SIZE - 1
            lbl(i) = New Label
            With lbl(i)
                .TabIndex = i
                .FlatStyle = Windows.Forms.FlatStyle.Flat
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = BOX_COLOR
                ' TabIndex and cursor both follow the handle order. Corners 0, 2, 4 and 6 get
                ' diagonal cursors, the top and bottom middles 1 and 5 get vertical ones, and the
                ' side middles 3 and 7 get horizontal ones.
                .Cursor = arrArrow(i)
                .Text = ""
                .Tag = -1
                .BringToFront()
                AddHandler .MouseDown, AddressOf lbl_MouseDown
                AddHandler .MouseMove, AddressOf lbl_MouseMove
                AddHandler .MouseUp, AddressOf lbl_MouseUp

            End With
        Next
    End Sub

    Sub WireControl(ByVal ctl As Control)
        WiredControls.Add(ctl)
        ' ParentForm ends up as the form of the most recently wired control.
        If Not ParentForm Is ctl.FindForm Then ParentForm = ctl.FindForm
        AddHandler ctl.Click, AddressOf SelectControl
        AddHandler ctl.KeyDown, AddressOf ctl_KeyDown
    End Sub

    Sub WireControls()
        If WiredControls.Count > 0 Then
            ' ToArray takes a copy, since changing an ArrayList during For Each throws.
            For Each c As Control In WiredControls.ToArray()
                If Not ParentForm Is c.FindForm Then ParentForm = c.FindForm
                ' Removing before adding keeps each handler attached only once, even on controls
                ' that are still wired.
                RemoveHandler c.Click, AddressOf SelectControl
                RemoveHandler c.KeyDown, AddressOf ctl_KeyDown
                AddHandler c.Click, AddressOf SelectControl
                AddHandler c.KeyDown, AddressOf ctl_KeyDown
            Next
        End If
    End Sub

    ''' <summary>
    ''' The selection is released on the first pass; after that m_control is Nothing and later
    ''' passes skip that block. WiredControls itself is left unchanged.
    ''' </summary>
    Sub UnWireAllWiredControls()
        For Each ctl As Control In WiredControls
            RemoveHandler ctl.Click, AddressOf SelectControl
            RemoveHandler ctl.KeyDown, AddressOf ctl_KeyDown
            If TypeOf m_control Is Control Then
                m_control.Cursor = oldCursor
                RemoveHandler m_control.MouseDown, AddressOf ctl_MouseDown
                RemoveHandler m_control.MouseMove, AddressOf ctl_MouseMove
                RemoveHandler m_control.MouseUp, AddressOf ctl_MouseUp
                RemoveHandler m_control.KeyDown, AddressOf ctl_KeyDown
                m_control = Nothing
            End If
        Next
        HideHandles()
    End Sub

    ' Set the current control, making it the selected
    ' and moveable/resizeable control.
    Public Sub SelectControl(ByVal sender As Object, ByVal e As EventArgs)
        ' disconnect the current selection first
        If TypeOf m_control Is Control Then
            ' Restores the cursor that was saved when this control was selected.
            m_control.Cursor = oldCursor
            RemoveHandler m_control.MouseDown, AddressOf ctl_MouseDown
            RemoveHandler m_control.MouseMove, AddressOf ctl_MouseMove
            RemoveHandler m_control.MouseUp, AddressOf ctl_MouseUp
            m_control = Nothing
        End If

        ' sender must be a Control with a Parent, because the handles are placed in the parent's
        ' Controls collection.
        m_control = sender
        AddHandler m_control.MouseDown, AddressOf ctl_MouseDown
        AddHandler m_control.MouseMove, AddressOf ctl_MouseMove
        AddHandler m_control.MouseUp, AddressOf ctl_MouseUp

        ' display the selection handles for the new control
        Dim i As Integer

        For i = 0 To BOX_SIZE - 1
            ' Adding a handle to a new parent's collection takes it out of the previous parent's,
            ' so the one set of handles follows the selection.
            m_control.Parent.Controls.Add(lbl(i))
            lbl(i).BringToFront()
        Next

        MoveHandles()
        ShowHandles()

        ' Saved here so that Remove and the next SelectControl can restore it.
        oldCursor = m_control.Cursor
        m_control.Cursor = Cursors.Hand

    End Sub

    ' Remove the selection box.
    Public Sub Remove()
        HideHandles()
        ' Only the handles and cursor are reset. m_control and its mouse handlers stay attached,
        ' so the control can still be dragged.
        m_control.Cursor = oldCursor
    End Sub

    ' Display the selection handles.
    Private Sub ShowHandles()
        If Not m_control Is Nothing Then
            Dim i As Integer
            For i = 0 To BOX_SIZE - 1
                lbl(i).Visible() = True
            Next i
        End If
    End Sub

    ' Remove the selection handles.
    Private Sub HideHandles()
        Dim i As Integer
        For i = 0 To BOX_SIZE - 1
            lbl(i).Visible() = False
        Next i

    End Sub

    ' Move the selection handles into position.
    Private Sub MoveHandles()
        ' create arrays containing the handles' coordinates
        Dim t_left, t_top, t_width, t_height, handleSize As Integer
        ' For example, Left 100 and Width 200 give t_left 92 and t_width 208, so the handle Lefts
        ' are 96, 196 and 296. Each 8 px handle then straddles the left edge, the centre or the
        ' right edge (100, 200, 300), and the vertical positions work the same way. The divisions
        ' by 2 produce Doubles that are rounded back to Integer when stored.
        t_left = m_control.Left - BOX_SIZE
        t_top = m_control.Top - BOX_SIZE
        t_width = m_control.Width + BOX_SIZE
        t_height = m_control.Height + BOX_SIZE
        handleSize = 4

        Dim arrl() As Integer = {t_left + handleSize, _
         t_left + t_width / 2, _
         t_left + t_width - handleSize, _
         t_left + t_width - handleSize, _
         t_left + t_width - handleSize, _
         t_left + t_width / 2, _
         t_left + handleSize, _
         t_left + handleSize}
        Dim arrt() As Integer = {t_top + handleSize, _
         t_top + handleSize, _
         t_top + handleSize, _
         t_top + t_height / 2, _
         t_top + t_height - handleSize, _
         t_top + t_height - handleSize, _
         t_top + t_height - handleSize, _
         t_top + t_height / 2}

        ' position and show the handles
        Dim i As Integer
        For i = 0 To BOX_SIZE - 1
            lbl(i).SetBounds(arrl(i), arrt(i), BOX_SIZE, BOX_SIZE)
        Next i
    End Sub

#Region "label MouseMove/Down/Up Handlers"

    ' Start a resizing operation.
    Private Sub lbl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' start resize
        dragging = True
        ' The pressed handle does not move during the drag, so e.X and e.Y, which are relative to
        ' that handle, act as the pointer's offset from it.
        startl = m_control.Left
        startt = m_control.Top
        startw = m_control.Width
        starth = m_control.Height
        HideHandles()
    End Sub

    ' Resize.
    Private Sub lbl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' continue resize
        Dim l1, t1, w1, h1 As Integer
        l1 = m_control.Left
        w1 = m_control.Width
        t1 = m_control.Top
        h1 = m_control.Height
        If dragging Then
            ' TabIndex identifies which handle is being dragged, and so which edges move.
            Select Case CType(sender, Label).TabIndex
                Case 0
                    ' Left-edge handles move the left edge but stop MIN_SIZE short of the fixed
                    ' right edge. With startl 100 and startw 200, an e.X of -30 gives Left 70 and
                    ' Width 230, while an e.X of 190 is held at Left 280 and Width 20.
                    l1 = IIf(startl + e.X < startl + startw - MIN_SIZE, startl + e.X, startl + startw - MIN_SIZE)
                    t1 = IIf(startt + e.Y < startt + starth - MIN_SIZE, startt + e.Y, startt + starth - MIN_SIZE)
                    w1 = startl + startw - Math.Max(l1, 0)
                    h1 = startt + starth - Math.Max(t1, 0)
                Case 1
                    t1 = IIf(startt + e.Y < startt + starth - MIN_SIZE, startt + e.Y, startt + starth - MIN_SIZE)
                    h1 = startt + starth - Math.Max(t1, 0)
                Case 2
                    ' Right and bottom edges grow from the start size by the pointer offset, and
                    ' never below MIN_SIZE.
                    w1 = IIf(startw + e.X > MIN_SIZE, startw + e.X, MIN_SIZE)
                    t1 = IIf(startt + e.Y < startt + starth - MIN_SIZE, startt + e.Y, startt + starth - MIN_SIZE)
                    h1 = startt + starth - Math.Max(t1, 0)
                Case 3
                    w1 = IIf(startw + e.X > MIN_SIZE, startw + e.X, MIN_SIZE)
                Case 4
                    w1 = IIf(startw + e.X > MIN_SIZE, startw + e.X, MIN_SIZE)
                    h1 = IIf(starth + e.Y > MIN_SIZE, starth + e.Y, MIN_SIZE)
                Case 5
                    h1 = IIf(starth + e.Y > MIN_SIZE, starth + e.Y, MIN_SIZE)
                Case 6
                    l1 = IIf(startl + e.X < startl + startw - MIN_SIZE, startl + e.X, startl + startw - MIN_SIZE)
                    w1 = startl + startw - Math.Max(l1, 0)
                    h1 = IIf(starth + e.Y > MIN_SIZE, starth + e.Y, MIN_SIZE)
                Case 7
                    l1 = IIf(startl + e.X < startl + startw - MIN_SIZE, startl + e.X, startl + startw - MIN_SIZE)
                    w1 = startl + startw - Math.Max(l1, 0)
            End Select
            ' A left or top edge dragged past the parent origin is pinned at 0. The Math.Max above
            ' already measured the width or height from 0 in that case, so the opposite edge stays
            ' put.
            l1 = IIf(l1 < 0, 0, l1)
            t1 = IIf(t1 < 0, 0, t1)

            m_control.SetBounds(l1, t1, w1, h1)
        End If
    End Sub

    ' Stop resizing.
    Private Sub lbl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' stop resize
        dragging = False
        ' Handles are placed around the final bounds only now, since they stayed hidden during the
        ' drag.
        MoveHandles()
        ShowHandles()
    End Sub

#End Region

#Region "Mouse up,down,move for selected Control"
    ' Start moving.
    Private Sub ctl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' start dragging the control
        dragging = True
        ' Remembered grab point. Because e is relative to the moving control itself, shifting by e
        ' minus this point keeps the grab point under the pointer.
        startx = e.X
        starty = e.Y
        HideHandles()
    End Sub

    ' Move the control.
    Private Sub ctl_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim t1, l1, w1, h1 As Integer
        ' perform the drag
        If dragging Then

            l1 = m_control.Left + e.X - startx
            t1 = m_control.Top + e.Y - starty
            w1 = m_control.Width
            h1 = m_control.Height
            ' Keeps the control inside its parent's client area; with a client width of 500 and a
            ' control width of 100, a Left of 450 becomes 400.
            l1 = IIf(l1 < 0, 0, IIf((l1 + w1 > m_control.Parent.ClientRectangle.Width), m_control.Parent.ClientRectangle.Width - w1, l1))
            t1 = IIf(t1 < 0, 0, IIf((t1 + h1 > m_control.Parent.ClientRectangle.Height), m_control.Parent.ClientRectangle.Height - h1, t1))
            m_control.Left = l1
            m_control.Top = t1
        End If
    End Sub

    ' Stop moving.
    Private Sub ctl_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        dragging = False
        MoveHandles()
        ShowHandles()
    End Sub

#End Region

#Region "KeyPressed"
    Private Sub ctl_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Modifiers must be exactly Control or exactly Shift, and other combinations do nothing.
        ' The key acts on m_control, the current selection, whichever wired control raised the
        ' event. These 10 px nudges are not clamped to the parent.
        If e.Modifiers = Keys.Control Then
            Select Case e.KeyCode
                Case Keys.Right
                    m_control.Left += 10
                Case Keys.Left
                    m_control.Left -= 10
                Case Keys.Up
                    m_control.Top -= 10
                Case Keys.Down
                    m_control.Top += 10
            End Select
            MoveHandles()
        ElseIf e.Modifiers = Keys.Shift Then
            Select Case e.KeyCode
                Case Keys.Right
                    m_control.Width += 10
                Case Keys.Left
                    m_control.Width -= 10
                Case Keys.Up
                    m_control.Height -= 10
                Case Keys.Down
                    m_control.Height += 10
            End Select
            MoveHandles()
        End If
    End Sub
#End Region


End Class
End Namespace
