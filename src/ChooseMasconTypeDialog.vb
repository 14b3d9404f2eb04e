Public Class ChooseMasconTypeDialog

    Private Sub ChooseMasconTypeDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' titles(0) is unused, so list item i - 1 is profile i.
        For i As Integer = 1 To settings.titles.Length - 1
            ListBox1.Items.Add(settings.titles(i))
        Next
        ListBox1.SelectedIndex = settings.selectedprofile - 1
    End Sub

    Private Sub ChooseMasconTypeDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            settings.selectedprofile = ListBox1.SelectedIndex + 1
        End If
        ' However the dialog closes, Tick decodes with the codes of the chosen or default profile.
        settings.ReloadCodes()
    End Sub
End Class
