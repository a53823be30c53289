''' <summary>
''' Formula editor of frmDesigner: picking a variable inserts it into the formula at the caret.
''' OK hands the formula back through DialogResult.
''' </summary>
Public Class frmTemplateFormula

    Private Sub cboVariables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVariables.SelectedIndexChanged
        If cboVariables.SelectedIndex < 0 Then Exit Sub
        txtFormula.SelectedText = cboVariables.SelectedItem.ToString
        txtFormula.Focus()
    End Sub

End Class
