Option Strict Off
Option Explicit On
Partial Friend Class Advanced
    ' OK applies the dialogs' settings (Get_Driver_Dialog_Widget_Values also saves them) and hides.
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Get_Driver_Dialog_Widget_Values()
        Me.Hide()
    End Sub

    ' The value the built scene uses is kept, so that Re_Init_Program asks for a restart when it
    ' changes (Init_Program clears the flags before the first build).
    Private Sub Check1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckedChanged
        If Not CheckOldSimpleCockpit Then OldSimpleCockpit = SimpleCockpit
        CheckOldSimpleCockpit = True
    End Sub

    Private Sub Check2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckedChanged
        If Not CheckOldSimpleLM Then OldSimpleLM = SimpleLM
        CheckOldSimpleLM = True
    End Sub
End Class
