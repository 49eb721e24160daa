Public Class Form3

    ' Closing only hides the window: Label1 keeps this run's results folder for reading and
    ' grading, and the main window is given back.
    Private Sub Form3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            Form1.Enabled = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A user's choice goes to Form1.ComboBox2; a change that its handler made is skipped.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        If Form1.cmbo_path Then
            Form1.cmbo_path = False
            Exit Sub
        End If
        Form1.ComboBox2.SelectedIndex = ComboBox3.SelectedIndex
        Form1.cmbo_path = False
    End Sub
End Class
