''' <summary>
''' Defines a form whose Load event handler runs no code when the form loads.
''' </summary>
Public Class frmRoomView

    Private Sub frmRoomView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
