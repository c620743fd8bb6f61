''' <summary>
''' Takes a registration name and serial number from the two text boxes and validates them, and on
''' success shows them in the driver dialog, saves them and refreshes the mission combos; the second
''' button only hides the form.
''' </summary>
Friend Class ManualRegister
    Inherits System.Windows.Forms.Form
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		'*************************************************************************************
		'* OK command button: Check and save registration info
		'*************************************************************************************
        eSellerate.RegisteredTo = Text1.Text
        ' Both values are stored before validation, so they stay set even when the check fails.
        eSellerate.SerialNumber = Text2.Text
		'*************************************************************************************
        eSellerate.Check_Valid_Serial_Number()
		' The flag is read right after the check; on failure the form stays open and nothing is
		' saved.
		If RegistrationOK = False Then
            MsgBox(LanguageStrings.AstrNotValid)
			Exit Sub
		End If
		'*************************************************************************************
        DriverDialog.Label10.Text = eSellerate.RegisteredTo
        ' Only the displayed serial is upper-cased; the stored one keeps the typed casing.
        DriverDialog.Label7.Text = UCase(eSellerate.SerialNumber)
		'*************************************************************************************
		DriverDialog.Label13.Text = LanguageStrings.AstrSN
        MsgBox(LanguageStrings.AstrVeryNice)
        Me.Hide()
		'*************************************************************************************
        eSellerate.Save_Registration_Info()
		'*************************************************************************************
        Update_Mission_Combos()
		'*************************************************************************************
	End Sub
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Hide()
	End Sub
	
End Class
