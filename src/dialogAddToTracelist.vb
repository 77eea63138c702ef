''' <summary>
''' Each of the three buttons closes the dialog with its own result (Append gives Yes, Replace gives
''' No, Cancel gives Cancel), so whoever shows it tells the choices apart by its DialogResult.
''' </summary>
Public Class dialogAddToTracelist


    Private Sub Append_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Append_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub ReplaceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplaceButton.Click
        ' Replace has no result of its own, so No stands for replacing.
        Me.DialogResult = System.Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
