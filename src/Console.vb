' Keeps Text1 sized to fill the form's client area whenever the form is resized.
Option Strict Off
Option Explicit On
Friend Class Console
    Inherits System.Windows.Forms.Form

    Private Sub Console_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Text1.Width = Me.ClientRectangle.Width
        Text1.Height = Me.ClientRectangle.Height
    End Sub
End Class
