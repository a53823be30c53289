' Keeps a list of Label objects placed on a host PictureBox used as a design surface, and keeps
' optional editing controls in step with them. Adding a label puts it on the host, numbers it
' through Tag and wires click, focus, move and resize handlers; removing one takes it off the host
' and disposes it. RefreshList renumbers the labels and rebuilds the ListBox entries as "n: text",
' which ClickHandler later searches to select the matching entry. The move and resize handlers
' keep each label inside the host and copy its bounds into four NumericUpDown controls. The
' one-argument constructor supplies only the host.
#Region " Imports "

Imports System.Collections
Imports System.Data.SqlClient
#End Region

#Region " ControlArray Class "

Public Class DesignObjectArray
    Inherits CollectionBase

#Region " Class Level Variables "

    Private ReadOnly mParentForm As Form
    Private ReadOnly mHostForm As PictureBox
    Private ReadOnly mHostList As ListBox
    Private ReadOnly mTabObject As TabControl
    Private ReadOnly mNudLATop As NumericUpDown
    Private ReadOnly mNudLALeft As NumericUpDown
    Private ReadOnly mNudLAHeight As NumericUpDown
    Private ReadOnly mNudLAWidth As NumericUpDown
    ''' <summary>
    ''' Running counter used to number the Tag of new labels. It only grows, so after removals the
    ''' Tags can skip numbers until RefreshList renumbers them.
    ''' </summary>
    Private intCount As Integer = 0
    Private strMYSQLConnectString As String = ""

#End Region

#Region " Constructors "

    Public Sub New(ByVal picHost As PictureBox)
        mHostForm = picHost
    End Sub

    Public Sub New(ByVal picHost As PictureBox, ByVal lstHost As ListBox, ByVal tabObject As TabControl, ByVal nudtop As NumericUpDown, ByVal nudLeft As NumericUpDown, ByVal nudHeight As NumericUpDown, ByVal nudWidth As NumericUpDown)
        mHostForm = picHost
        mHostList = lstHost
        mTabObject = tabObject
        mNudLATop = nudtop
        mNudLALeft = nudLeft
        mNudLAHeight = nudHeight
        mNudLAWidth = nudWidth
    End Sub

#End Region

#Region " Add Methods "

    ''' <summary>
    ''' Adds a bare label with default size and text; unlike AddNewObject, it sets no position, font
    ''' or Name.
    ''' </summary>
    Public Function AddObject() As Label
        Dim lblNewObject As New Label
        Try
            mHostForm.Controls.Add(lblNewObject)
            With lblNewObject
                .Tag = intCount + 1
                .BringToFront()
                .CausesValidation = True
                AddHandler .Click, AddressOf ClickHandler
                AddHandler .GotFocus, AddressOf GotFocusHandler
                AddHandler .Move, AddressOf PositionHandler
                AddHandler .Resize, AddressOf ResizeHandler
            End With
            List.Add(lblNewObject)
            intCount += 1

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        Return lblNewObject
    End Function

    Public Function AddNewObject() As Label
        Dim lblNewLabel As New Label
        Try
            With lblNewLabel
                mHostForm.Controls.Add(lblNewLabel)
                ' Staggers placement by the current Count. The first six labels (Count 0 to 5) go
                ' in a column 100 px apart at Left 50, so Count 3 gives Top 300. Later labels step
                ' diagonally by 5 px, so Count 6 gives Top and Left 30.
                If Count > 5 Then
                    .Top = Count * 5
                    .Left = Count * 5
                Else
                    .Top = Count * 100
                    .Left = 50
                End If
                .TextAlign = ContentAlignment.MiddleCenter
                .Height = 50
                .Parent = mHostForm
                .Width = 400
                .ForeColor = Color.Black
                .BackColor = Color.Transparent
                .Tag = intCount + 1
                ' Name and Tag use the same number, in the "Object (n)" form that RefreshList also
                ' writes.
                .Name = "Object (" & .Tag.ToString & ")"
                .Text = "New Object"
                .BorderStyle = BorderStyle.FixedSingle
                Dim strFonttoUse As String = "Tahoma"
                Dim intFontSize As Integer = 20
                Dim font As New Font(strFonttoUse, intFontSize)
                .Font = font
                .BringToFront()
                .CausesValidation = True
                AddHandler .Click, AddressOf ClickHandler
                AddHandler .GotFocus, AddressOf GotFocusHandler
                AddHandler .Move, AddressOf PositionHandler
                AddHandler .Resize, AddressOf ResizeHandler
            End With
            List.Add(lblNewLabel)
            intCount += 1
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
        Return lblNewLabel
    End Function

#End Region

#Region " Other Properites/Methods "

    ''' <summary>
    ''' Casts the stored entry back to Label; List only receives labels from the two Add methods.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Label
        Get
            Return CType(List(Index), Label)
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer
        Get
            Return Count
        End Get
    End Property

    ''' <summary>
    ''' Removes and disposes the last label, and does nothing when the list is empty.
    ''' </summary>
    Public Sub Remove()
        If Count > 0 Then
            DisposeObject(Me(Count - 1))
            List.RemoveAt(Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Index is zero-based, the same as Item; the label is disposed before its slot is removed.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        If Count > 0 Then
            DisposeObject(Me(Index))
            List.RemoveAt(Index)
        End If
    End Sub

    Public Sub RemoveAll()
        If Count > 0 Then
            ' The For bound is evaluated once, so the loop runs as many times as there were labels
            ' at the start, each pass taking whatever label is currently last.
            For i As Integer = 0 To ItemCount - 1
                DisposeObject(Me(Count - 1))
                List.RemoveAt(Count - 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Detaches the label from the host before disposing it, so the host's Controls no longer holds
    ''' a disposed control.
    ''' </summary>
    Private Sub DisposeObject(ByVal lblObject As Label)
        mHostForm.Controls.Remove(lblObject)
        lblObject.Dispose()
    End Sub

    ''' <summary>
    ''' Rewrites Name and Tag as 1..n in list order, storing Tag as a string, and lists each label
    ''' as "n: text" in the ListBox.
    ''' </summary>
    Public Sub RefreshList()
        Try
            mHostList.Items.Clear()
            For i As Integer = 0 To ItemCount - 1
                Me.Item(i).Name = "Object (" & (i + 1).ToString & ")"
                Me.Item(i).Tag = (i + 1).ToString
                mHostList.Items.Add(Me.Item(i).Tag.ToString & ": " & Me.Item(i).Text)
            Next
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
    End Sub

#End Region

#Region " Handlers "

    ''' <summary>
    ''' Switches to the third tab and selects the list entry whose text starts with this label's
    ''' "Tag: Text". FindString matches by prefix and returns -1 when nothing matches, which clears
    ''' the selection. It then copies the bounds into the spinners; NumericUpDown throws if a value
    ''' falls outside its Minimum to Maximum range.
    ''' </summary>
    Sub ClickHandler(ByVal sender As Object, ByVal e As EventArgs)
        mTabObject.SelectedIndex = 2
        Dim thislabel As Control = sender
        mHostList.SelectedIndex = mHostList.FindString(thislabel.Tag.ToString & ": " & thislabel.Text)
        mNudLATop.Value = thislabel.Top
        mNudLALeft.Value = thislabel.Left
        mNudLAHeight.Value = thislabel.Height
        mNudLAWidth.Value = thislabel.Width
        thislabel = Nothing
    End Sub

    ''' <summary>
    ''' Raises the focused label above the other controls on the host.
    ''' </summary>
    Private Sub GotFocusHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim currentControl As Control = CType(sender, Control)
        currentControl.BringToFront()
    End Sub

    ''' <summary>
    ''' Shrinks the label so its bottom and right edges stay within the host. For example, on a 300
    ''' px high host a label at Top 250 with Height 80 becomes 50 high. Any error, such as a spinner
    ''' range violation, is shown in a message box.
    ''' </summary>
    Private Sub ResizeHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim thisLabel As Control = CType(sender, Control)

            If thisLabel.Top + thisLabel.Height > mHostForm.Height Then thisLabel.Height = mHostForm.Height - thisLabel.Top
            If thisLabel.Left + thisLabel.Width > mHostForm.Width Then thisLabel.Width = mHostForm.Width - thisLabel.Left

            ' Labels made with the one-argument constructor are still kept inside the host, but no
            ' spinners are updated.
            If mNudLATop Is Nothing Then Return
            mNudLATop.Value = thisLabel.Top
            mNudLALeft.Value = thisLabel.Left
            mNudLAHeight.Value = thisLabel.Height
            mNudLAWidth.Value = thisLabel.Width
            thisLabel = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString, , "Invalid object size")
        End Try
    End Sub

    ''' <summary>
    ''' Clamps a moved label to the host's top-left corner. When it overhangs the right or bottom
    ''' edge, the label's size is trimmed rather than the label being moved back.
    ''' </summary>
    Private Sub PositionHandler(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim thisLabel As Control = CType(sender, Control)
            If thisLabel.Left < 0 Then thisLabel.Left = 0
            If thisLabel.Top < 0 Then thisLabel.Top = 0
            If thisLabel.Top + thisLabel.Height > mHostForm.Height Then thisLabel.Height = mHostForm.Height - thisLabel.Top
            If thisLabel.Left + thisLabel.Width > mHostForm.Width Then thisLabel.Width = mHostForm.Width - thisLabel.Left

            If mNudLATop Is Nothing Then Return
            mNudLATop.Value = thisLabel.Top
            mNudLALeft.Value = thisLabel.Left
            mNudLAHeight.Value = thisLabel.Height
            mNudLAWidth.Value = thisLabel.Width
            thisLabel = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString, , "Invalid object position")
        End Try
    End Sub

#End Region

End Class

#End Region
