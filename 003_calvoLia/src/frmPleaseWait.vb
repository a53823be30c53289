''' <summary>
''' Wait dialog that displays a message and repaints at once.
''' </summary>
Public Class frmPleaseWait

    Public Sub New()
        InitializeComponent()
    End Sub

    Overloads Sub Show(ByVal Message As String)
        Me.LabMessage.Text = Message
        Me.Show()
        Application.DoEvents()
    End Sub

End Class
