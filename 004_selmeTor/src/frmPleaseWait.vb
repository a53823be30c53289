''' <summary>
''' Shows the given message, then processes pending window events so the form paints immediately.
''' </summary>
Public Class frmPleaseWait
    Public Overloads Sub Show(ByVal Message As String)
        Me.LabMessage.Text = Message
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
