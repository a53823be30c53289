''' <summary>
''' Handles its base class's Load event with an empty handler, so loading runs no extra steps of its
''' own.
''' </summary>
Public Class frmNextVersion

    Private Sub frmNextVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

End Class
