' Form whose buttons send the user down the registration paths: showing ManualRegister, calling
' the browser launch helpers, or hiding itself before showing IntegratedRegistration. Command4
' only hides the form, so it stays loaded and can be shown again.
Option Strict Off
Option Explicit On
Friend Class RegistrationOptions
    Inherits System.Windows.Forms.Form
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ManualRegister.Show()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Launch_Browser_Store()


    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' The message only informs the user; the code below still hides this form and opens
        ' IntegratedRegistration either way.
        If RegistrationOK = True Then
            MsgBox("You are already registered as " & eSellerate.RegisteredTo & ".", 0)
        End If
        'Register
        Me.Hide()
        ' DoEvents processes pending window messages so the hide takes effect before the next form
        ' appears.
        System.Windows.Forms.Application.DoEvents()
        IntegratedRegistration.Show()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Hide()
    End Sub

    Private Sub Text1_Change()

    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click


        Launch_Browser_Registration()


    End Sub
End Class
