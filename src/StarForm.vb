Option Strict Off
Option Explicit On
Partial Friend Class StarForm
    ' Shows the star settings Get_Ini read.
    Private Sub StarForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        NumStarMagCut1.Value = StarMagCut1
        NumStarSize.Value = StarSize
        NumStarBrightness.Value = StarBrightness
        NumStarLightCut.Value = StarLightCut
        CheckStarInfo.Checked = StarInfoOn
    End Sub

    ' OK: the next flight builds its stars with these values; they are saved at once.
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        StarMagCut1 = NumStarMagCut1.Value
        StarSize = NumStarSize.Value
        StarBrightness = NumStarBrightness.Value
        StarLightCut = NumStarLightCut.Value
        StarInfoOn = CheckStarInfo.Checked
        Write_Ini()
        Me.Hide()
    End Sub
End Class
