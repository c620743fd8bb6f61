Option Strict Off
Option Explicit On

Partial Friend Class IntegratedRegistration

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Any non-empty text passes, including text of only spaces; an empty box shows the prompt
        ' and starts nothing.
        If Text1.Text <> "" Then

            ' The name is stored before the purchase call.
            eSellerate.RegisteredTo = Text1.Text

            Me.Hide()
            eSellerate.Buy()

        Else
            MsgBox("Please enter a first and last name")
        End If

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' Hides the form without storing a name or starting a purchase.
        Me.Hide()

    End Sub
End Class
