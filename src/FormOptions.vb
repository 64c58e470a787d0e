Friend Class FormOptions

  Private Sub OK_Button_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles OK_Button.Click
    ' On a modal dialog, setting DialogResult already ends ShowDialog and returns OK to the
    ' caller.
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()

  End Sub
  Private Sub Cancel_Button_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles Cancel_Button.Click
    ' The designer also makes this button the form's CancelButton, so Escape ends the dialog with
    ' Cancel as well.
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

End Class
