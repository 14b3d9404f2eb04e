''' <summary>
''' Loads the button, ATS-confirm and notch options from settings into the controls when the form
''' opens. On an OK close it copies them back and saves them with settings.write, and every close
''' also sets the shared reconnect flag. Two further buttons open a debug window and save the debug
''' trace.
''' </summary>
Public Class ConfigForm

    Private Sub ConfigForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' One entry per button setting 0 to 13, saying what MtcInterface.Load's tables send for it.
        For Each box In {ComboBoxA, ComboBoxB, ComboBoxC, ComboBoxD, ComboBoxAts}
            ' keyCodeTable is read at the same index as axisTable, so it needs at least as many
            ' entries as axisTable. Each entry's position in the box equals its setting number,
            ' which is why SelectedIndex can be stored as the setting below.
            For i As Integer = 0 To axisTable.Length - 1
                box.Items.Add(i & ": 軸 " & axisTable(i) & " キー " & keyCodeTable(i))
            Next
        Next
        ' A stored setting outside 0 to the last entry makes SelectedIndex throw, since a ComboBox
        ' accepts only -1 up to one less than its item count.
        ComboBoxA.SelectedIndex = settings.ButtonA_setting
        ComboBoxB.SelectedIndex = settings.ButtonB_setting
        ComboBoxC.SelectedIndex = settings.ButtonC_setting
        ComboBoxD.SelectedIndex = settings.ButtonD_setting
        ComboBoxAts.SelectedIndex = settings.AtsConfirm_setting
        CheckBoxEBToB8.Checked = settings.EBToB8
        CheckBoxB8Skip.Checked = settings.B8Skip
        CheckBoxP4ToP5.Checked = settings.P4ToP5
        CheckBoxP5disable.Checked = settings.P5disable
    End Sub

    Private Sub ConfigForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' A Cancel or Reconnect close leaves both settings and the saved file as they were.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            settings.ButtonA_setting = ComboBoxA.SelectedIndex
            settings.ButtonB_setting = ComboBoxB.SelectedIndex
            settings.ButtonC_setting = ComboBoxC.SelectedIndex
            settings.ButtonD_setting = ComboBoxD.SelectedIndex
            settings.AtsConfirm_setting = ComboBoxAts.SelectedIndex
            settings.EBToB8 = CheckBoxEBToB8.Checked
            settings.B8Skip = CheckBoxB8Skip.Checked
            settings.P4ToP5 = CheckBoxP4ToP5.Checked
            settings.P5disable = CheckBoxP5disable.Checked
            settings.write()
        End If
        ' Only the Reconnect button (DialogResult Retry) makes Configure reconnect and show the form again.
        reconnect = (Me.DialogResult = System.Windows.Forms.DialogResult.Retry)
    End Sub

    Private Sub DebugWindowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebugWindowButton.Click
        ' Each click opens another modeless window with no owner.
        Dim w As New DebugWindow()
        w.Show()
    End Sub

    Private Sub SaveTraceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveTraceButton.Click
        If SaveFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            DebugTrace.WriteDebugTrace(SaveFileDialog1.FileName)
        End If
    End Sub
End Class
