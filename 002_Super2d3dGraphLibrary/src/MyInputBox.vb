''' <summary>
''' The built-in dialogs' prompt: a text box with OK and Cancel in the dialog language. Returns the
''' text, or "" when cancelled.
''' </summary>
Public Class MyInputBox
    Public Shared Function InputBox2(ByVal lang As LANGUAGE, ByVal prompt As String, ByVal title As String, ByVal defaultResponse As String) As String
        Using frm As New Form, lbl As New Label, txt As New TextBox, btnOk As New Button, btnCancel As New Button
            frm.Text = title
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterParent
            frm.MinimizeBox = False : frm.MaximizeBox = False
            frm.ClientSize = New Size(360, 120)
            lbl.SetBounds(10, 10, 340, 40) : lbl.Text = prompt
            txt.SetBounds(10, 55, 340, 20) : txt.Text = defaultResponse
            btnOk.SetBounds(190, 88, 75, 23) : btnOk.DialogResult = DialogResult.OK
            btnCancel.SetBounds(275, 88, 75, 23) : btnCancel.DialogResult = DialogResult.Cancel
            btnOk.Text = If(lang = LANGUAGE.LANG_SPANISH, "Aceptar", "OK")
            btnCancel.Text = If(lang = LANGUAGE.LANG_SPANISH, "Cancelar", "Cancel")
            frm.Controls.AddRange(New Control() {lbl, txt, btnOk, btnCancel})
            frm.AcceptButton = btnOk : frm.CancelButton = btnCancel
            If frm.ShowDialog() = DialogResult.OK Then Return txt.Text
            Return ""
        End Using
    End Function
End Class
