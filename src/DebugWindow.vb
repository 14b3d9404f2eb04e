''' <summary>
''' A debug form whose Timer1 ticks copy Module1's notchdata into TextBox1 and rebuild ListBox1 from
''' DebugTrace's entries, while changedata shows raw bytes.
''' </summary>
Public Class DebugWindow

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub DebugWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Prints the first eight bytes separated by spaces, so an array with fewer than eight elements
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Public Sub changedata(ByVal data As Byte())
        TextBox1.Text = ""

        For i As Integer = 0 To 7
            TextBox1.Text &= data.GetValue(i).ToString & " "
        Next
    End Sub

    Private Sub NumericUpDown2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        TextBox1.Text = notchdata
        ' Clearing first keeps each tick from appending the whole trace again on top of the
        ' previous list.
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(DebugTrace.DebugDataAsArray)
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub
End Class
