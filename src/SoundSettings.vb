Option Strict Off
Option Explicit On
Partial Friend Class SoundSettings
    ' OK applies the volumes (Get_Driver_Dialog_Widget_Values also saves them) and hides.
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Get_Driver_Dialog_Widget_Values()
        Me.Hide()
    End Sub
End Class
