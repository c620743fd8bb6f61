Option Strict Off
Option Explicit On
Partial Friend Class PilotList
    ' Choosing a row makes it the pilot (saved as "Pilot" with the other settings); only that
    ' row's name can be edited.
    Private Sub Option3D1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option3D1.CheckedChanged
        If FromSub Or Not eventSender.Checked Then Exit Sub
        PilotNum = Option3D1.GetIndex(eventSender)
        For N As Short = 1 To 10
            Text1(N).Enabled = (N = PilotNum)
        Next N
    End Sub

    ' A typed name is the pilot's; Score writes it to score.dat.
    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        If FromSub Then Exit Sub
        ScoreData(Text1.GetIndex(eventSender)).Pilot = eventSender.Text
    End Sub

    ' Closing only hides the list: Score fills its rows after each scored flight.
    Private Sub PilotList_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If eventArgs.CloseReason = CloseReason.UserClosing Then eventArgs.Cancel = True : Me.Hide()
    End Sub
End Class
