' Lets the user map seven functions (roll, pitch, throttle, yaw and three translations) onto the
' eight axis rows of the chosen joystick, each row pairing a Combo2 list with a Check1 reverse
' box. Each function is a record whose Axis and JoyNum pair names the single axis it reads, with
' -1 for unassigned, and whose Reverse is -1 or 0. Combo1 sets CurrentJoy and redraws the rows
' from those records, while Combo2 and Check1 write user edits back into them. The shared FromSub
' flag is raised while code changes controls itself, so the change handlers exit early. Command1
' or the close box hides the form and restores the main display size, and only Command1 saves
' through Write_Ini_Joy.
Option Strict Off
Option Explicit On
Partial Friend Class JoystickAssign
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Sets the reverse flag of whichever function the clicked row currently shows. The row number
	''' comes from the control array, so one handler serves all eight boxes.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
        Dim Index As Short = Check1.GetIndex(eventSender)
        ' Skips changes made by code, such as those made while Combo1 redraws the rows, so only
        ' user clicks change a record.
        If FromSub Or IsInitializing Then Exit Sub
        ' The row's list entry chooses the record to change. NONE (entry 7) matches no case, so
        ' the box does nothing on an unassigned row until a function is picked, and Combo2 then
        ' reads the box.
        Select Case Combo2.Item(Index).SelectedIndex
            Case 0 'ROLL
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' A checked box stores -1 and a cleared box stores 0. These are the same two
                    ' values Combo2_SelectedIndexChanged writes when a function is placed on a
                    ' row.
                    JoyRoll.Reverse = -1
                Else
                    JoyRoll.Reverse = 0
                End If
            Case 1 'PITCH
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyPitch.Reverse = -1
                Else
                    JoyPitch.Reverse = 0
                End If
            Case 2 'THROTTLE
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyThrottle.Reverse = -1
                Else
                    JoyThrottle.Reverse = 0
                End If
            Case 3 'YAW  
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyYaw.Reverse = -1
                Else
                    JoyYaw.Reverse = 0
                End If
            Case 4 'TRANSLATE X
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyTranslateX.Reverse = -1
                Else
                    JoyTranslateX.Reverse = 0
                End If
            Case 5 'TRANSLATE Y
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyTranslateY.Reverse = -1
                Else
                    JoyTranslateY.Reverse = 0
                End If
            Case 6 'TRANSLATE Z
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyTranslateZ.Reverse = -1
                Else
                    JoyTranslateZ.Reverse = 0
                End If
        End Select
	End Sub
	''' <summary>
	''' The POV hat is tied to a whole joystick, not to an axis. Checking the box gives it to
	''' CurrentJoy, and clearing it sets JoyNum to -1 whichever joystick held it.
	''' </summary>
	Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged
		If FromSub Or IsInitializing Then Exit Sub
		If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
			KeyPOV.JoyNum = CurrentJoy
		Else
			KeyPOV.JoyNum = -1
		End If
	End Sub
	
	''' <summary>
	''' Redraws the eight rows for the joystick picked in Combo1 from the function records. It
	''' changes no record, and it leaves the Check1 boxes as they are.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		
		Dim i As Integer
		If FromSub Or IsInitializing Then Exit Sub
		' Entry n is joystick n + 1, as Main_Loop_Joy reads it.
		CurrentJoy = Combo1.SelectedIndex + 1
		' Raised so that each SelectedIndex write below does not run Combo2_SelectedIndexChanged,
		' which would move or clear functions.
		FromSub = True
		For i = 0 To 7
			' Each row starts at NONE, and any record that matches both this joystick and this
			' axis then overwrites it. Example: JoyPitch.JoyNum = 2 and Axis = 1, with Combo1
			' entry 1 chosen, gives CurrentJoy = 2, so row 1 shows entry 1 (PITCH). If two records
			' ever share an axis, the later line wins.
			Combo2.Item(i).SelectedIndex = 7
			If JoyRoll.JoyNum = CurrentJoy AndAlso JoyRoll.Axis = i Then Combo2.Item(i).SelectedIndex = 0
			If JoyPitch.JoyNum = CurrentJoy AndAlso JoyPitch.Axis = i Then Combo2.Item(i).SelectedIndex = 1
			If JoyThrottle.JoyNum = CurrentJoy AndAlso JoyThrottle.Axis = i Then Combo2.Item(i).SelectedIndex = 2
			If JoyYaw.JoyNum = CurrentJoy AndAlso JoyYaw.Axis = i Then Combo2.Item(i).SelectedIndex = 3
			If JoyTranslateX.JoyNum = CurrentJoy AndAlso JoyTranslateX.Axis = i Then Combo2.Item(i).SelectedIndex = 4
			If JoyTranslateY.JoyNum = CurrentJoy AndAlso JoyTranslateY.Axis = i Then Combo2.Item(i).SelectedIndex = 5
			If JoyTranslateZ.JoyNum = CurrentJoy AndAlso JoyTranslateZ.Axis = i Then Combo2.Item(i).SelectedIndex = 6
		Next i
		FromSub = False
	End Sub
	
	
	''' <summary>
	''' Places the chosen function on the changed row of CurrentJoy. Since a record holds one Axis
	''' and JoyNum pair, picking a function on a new row moves it away from its old axis. Any other
	''' function already on this row of this joystick is unassigned, so an axis drives at most one
	''' function.
	''' </summary>
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        If FromSub Or IsInitializing Then Exit Sub
        Dim Index As Short = Combo2.GetIndex(eventSender)
        ' Raised for the rest of the handler and lowered at its end, after the guard has already
        ' let this user change through.
        FromSub = True
        ' Keeps the row edited last in the shared OptionIndex.
        OptionIndex = Index
        Select Case Combo2.Item(Index).SelectedIndex
            Case 0 'ROLL
                ' Example: CurrentJoy = 1 with JoyYaw on axis 3 of joystick 1. Picking ROLL on row
                ' 3 sets JoyRoll to Axis 3 and JoyNum 1, and the line below sets JoyYaw to -1 and
                ' -1. A yaw record on axis 3 of joystick 2 would stay, because both its Axis and
                ' its JoyNum must match.
                JoyRoll.Axis = Index
                JoyRoll.JoyNum = CurrentJoy
                If JoyYaw.Axis = Index And JoyYaw.JoyNum = CurrentJoy Then JoyYaw.Axis = -1 : JoyYaw.JoyNum = -1
                If JoyPitch.Axis = Index And JoyPitch.JoyNum = CurrentJoy Then JoyPitch.Axis = -1 : JoyPitch.JoyNum = -1
                If JoyTranslateX.Axis = Index And JoyTranslateX.JoyNum = CurrentJoy Then JoyTranslateX.Axis = -1 : JoyTranslateX.JoyNum = -1
                If JoyTranslateY.Axis = Index And JoyTranslateY.JoyNum = CurrentJoy Then JoyTranslateY.Axis = -1 : JoyTranslateY.JoyNum = -1
                If JoyTranslateZ.Axis = Index And JoyTranslateZ.JoyNum = CurrentJoy Then JoyTranslateZ.Axis = -1 : JoyTranslateZ.JoyNum = -1
                If JoyThrottle.Axis = Index And JoyThrottle.JoyNum = CurrentJoy Then JoyThrottle.Axis = -1 : JoyThrottle.JoyNum = -1
                ' The new function takes its reverse flag from this row's box, so the box state
                ' stays with the row and not with the function.
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyRoll.Reverse = -1
                Else
                    JoyRoll.Reverse = 0
                End If
            Case 1 'PITCH
                JoyPitch.Axis = Index
                JoyPitch.JoyNum = CurrentJoy
                If JoyRoll.Axis = Index And JoyRoll.JoyNum = CurrentJoy Then JoyRoll.Axis = -1 : JoyRoll.JoyNum = -1
                If JoyYaw.Axis = Index And JoyYaw.JoyNum = CurrentJoy Then JoyYaw.Axis = -1 : JoyYaw.JoyNum = -1
                If JoyTranslateX.Axis = Index And JoyTranslateX.JoyNum = CurrentJoy Then JoyTranslateX.Axis = -1 : JoyTranslateX.JoyNum = -1
                If JoyTranslateY.Axis = Index And JoyTranslateY.JoyNum = CurrentJoy Then JoyTranslateY.Axis = -1 : JoyTranslateY.JoyNum = -1
                If JoyTranslateZ.Axis = Index And JoyTranslateZ.JoyNum = CurrentJoy Then JoyTranslateZ.Axis = -1 : JoyTranslateZ.JoyNum = -1
                If JoyThrottle.Axis = Index And JoyThrottle.JoyNum = CurrentJoy Then JoyThrottle.Axis = -1 : JoyThrottle.JoyNum = -1
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyPitch.Reverse = -1
                Else
                    JoyPitch.Reverse = 0
                End If
            Case 2 'THROTTLE
                JoyThrottle.Axis = Index
                JoyThrottle.JoyNum = CurrentJoy
                If JoyRoll.Axis = Index And JoyRoll.JoyNum = CurrentJoy Then JoyRoll.Axis = -1 : JoyRoll.JoyNum = -1
                If JoyPitch.Axis = Index And JoyPitch.JoyNum = CurrentJoy Then JoyPitch.Axis = -1 : JoyPitch.JoyNum = -1
                If JoyTranslateX.Axis = Index And JoyTranslateX.JoyNum = CurrentJoy Then JoyTranslateX.Axis = -1 : JoyTranslateX.JoyNum = -1
                If JoyTranslateY.Axis = Index And JoyTranslateY.JoyNum = CurrentJoy Then JoyTranslateY.Axis = -1 : JoyTranslateY.JoyNum = -1
                If JoyTranslateZ.Axis = Index And JoyTranslateZ.JoyNum = CurrentJoy Then JoyTranslateZ.Axis = -1 : JoyTranslateZ.JoyNum = -1
                If JoyYaw.Axis = Index And JoyYaw.JoyNum = CurrentJoy Then JoyYaw.Axis = -1 : JoyYaw.JoyNum = -1
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyThrottle.Reverse = -1
                Else
                    JoyThrottle.Reverse = 0
                End If
            Case 3 'YAW
                JoyYaw.Axis = Index
                JoyYaw.JoyNum = CurrentJoy
                If JoyRoll.Axis = Index And JoyRoll.JoyNum = CurrentJoy Then JoyRoll.Axis = -1 : JoyRoll.JoyNum = -1
                If JoyPitch.Axis = Index And JoyPitch.JoyNum = CurrentJoy Then JoyPitch.Axis = -1 : JoyPitch.JoyNum = -1
                If JoyTranslateX.Axis = Index And JoyTranslateX.JoyNum = CurrentJoy Then JoyTranslateX.Axis = -1 : JoyTranslateX.JoyNum = -1
                If JoyTranslateY.Axis = Index And JoyTranslateY.JoyNum = CurrentJoy Then JoyTranslateY.Axis = -1 : JoyTranslateY.JoyNum = -1
                If JoyTranslateZ.Axis = Index And JoyTranslateZ.JoyNum = CurrentJoy Then JoyTranslateZ.Axis = -1 : JoyTranslateZ.JoyNum = -1
                If JoyThrottle.Axis = Index And JoyThrottle.JoyNum = CurrentJoy Then JoyThrottle.Axis = -1 : JoyThrottle.JoyNum = -1
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyYaw.Reverse = -1
                Else
                    JoyYaw.Reverse = 0
                End If
            Case 4 'TRANSLATE X
                JoyTranslateX.Axis = Index
                JoyTranslateX.JoyNum = CurrentJoy
                If JoyRoll.Axis = Index And JoyRoll.JoyNum = CurrentJoy Then JoyRoll.Axis = -1 : JoyRoll.JoyNum = -1
                If JoyPitch.Axis = Index And JoyPitch.JoyNum = CurrentJoy Then JoyPitch.Axis = -1 : JoyPitch.JoyNum = -1
                If JoyYaw.Axis = Index And JoyYaw.JoyNum = CurrentJoy Then JoyYaw.Axis = -1 : JoyYaw.JoyNum = -1
                If JoyThrottle.Axis = Index And JoyThrottle.JoyNum = CurrentJoy Then JoyThrottle.Axis = -1 : JoyThrottle.JoyNum = -1
                If JoyTranslateY.Axis = Index And JoyTranslateY.JoyNum = CurrentJoy Then JoyTranslateY.Axis = -1 : JoyTranslateY.JoyNum = -1
                If JoyTranslateZ.Axis = Index And JoyTranslateZ.JoyNum = CurrentJoy Then JoyTranslateZ.Axis = -1 : JoyTranslateZ.JoyNum = -1
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyTranslateX.Reverse = -1
                Else
                    JoyTranslateX.Reverse = 0
                End If
            Case 5 'TRANSLATE Y
                JoyTranslateY.Axis = Index
                JoyTranslateY.JoyNum = CurrentJoy
                If JoyRoll.Axis = Index And JoyRoll.JoyNum = CurrentJoy Then JoyRoll.Axis = -1 : JoyRoll.JoyNum = -1
                If JoyPitch.Axis = Index And JoyPitch.JoyNum = CurrentJoy Then JoyPitch.Axis = -1 : JoyPitch.JoyNum = -1
                If JoyYaw.Axis = Index And JoyYaw.JoyNum = CurrentJoy Then JoyYaw.Axis = -1 : JoyYaw.JoyNum = -1
                If JoyThrottle.Axis = Index And JoyThrottle.JoyNum = CurrentJoy Then JoyThrottle.Axis = -1 : JoyThrottle.JoyNum = -1
                If JoyTranslateX.Axis = Index And JoyTranslateX.JoyNum = CurrentJoy Then JoyTranslateX.Axis = -1 : JoyTranslateX.JoyNum = -1
                If JoyTranslateZ.Axis = Index And JoyTranslateZ.JoyNum = CurrentJoy Then JoyTranslateZ.Axis = -1 : JoyTranslateZ.JoyNum = -1
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyTranslateY.Reverse = -1
                Else
                    JoyTranslateY.Reverse = 0
                End If
            Case 6 'TRANSLATE Z
                JoyTranslateZ.Axis = Index
                JoyTranslateZ.JoyNum = CurrentJoy
                If JoyRoll.Axis = Index And JoyRoll.JoyNum = CurrentJoy Then JoyRoll.Axis = -1 : JoyRoll.JoyNum = -1
                If JoyPitch.Axis = Index And JoyPitch.JoyNum = CurrentJoy Then JoyPitch.Axis = -1 : JoyPitch.JoyNum = -1
                If JoyYaw.Axis = Index And JoyYaw.JoyNum = CurrentJoy Then JoyYaw.Axis = -1 : JoyYaw.JoyNum = -1
                If JoyThrottle.Axis = Index And JoyThrottle.JoyNum = CurrentJoy Then JoyThrottle.Axis = -1 : JoyThrottle.JoyNum = -1
                If JoyTranslateX.Axis = Index And JoyTranslateX.JoyNum = CurrentJoy Then JoyTranslateX.Axis = -1 : JoyTranslateX.JoyNum = -1
                If JoyTranslateY.Axis = Index And JoyTranslateY.JoyNum = CurrentJoy Then JoyTranslateY.Axis = -1 : JoyTranslateY.JoyNum = -1
                If Check1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    JoyTranslateZ.Reverse = -1
                Else
                    JoyTranslateZ.Reverse = 0
                End If
            ' NONE only frees the row: whichever function sat on this axis of CurrentJoy goes back
            ' to -1 and -1. Functions on other rows are left alone.
            Case 7  'NONE
                If JoyRoll.Axis = Index And JoyRoll.JoyNum = CurrentJoy Then JoyRoll.Axis = -1 : JoyRoll.JoyNum = -1
                If JoyPitch.Axis = Index And JoyPitch.JoyNum = CurrentJoy Then JoyPitch.Axis = -1 : JoyPitch.JoyNum = -1
                If JoyYaw.Axis = Index And JoyYaw.JoyNum = CurrentJoy Then JoyYaw.Axis = -1 : JoyYaw.JoyNum = -1
                If JoyThrottle.Axis = Index And JoyThrottle.JoyNum = CurrentJoy Then JoyThrottle.Axis = -1 : JoyThrottle.JoyNum = -1
                If JoyTranslateX.Axis = Index And JoyTranslateX.JoyNum = CurrentJoy Then JoyTranslateX.Axis = -1 : JoyTranslateX.JoyNum = -1
                If JoyTranslateY.Axis = Index And JoyTranslateY.JoyNum = CurrentJoy Then JoyTranslateY.Axis = -1 : JoyTranslateY.JoyNum = -1
                If JoyTranslateZ.Axis = Index And JoyTranslateZ.JoyNum = CurrentJoy Then JoyTranslateZ.Axis = -1 : JoyTranslateZ.JoyNum = -1
        End Select
        FromSub = False
    End Sub
	''' <summary>
	''' Closes the axis screen and keeps the mapping.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		' Tells code outside the form that the user has finished with this screen.
		ImDoneJoy = True
		' The ini is written only when at least one joystick was counted, so with none present the
		' stored mapping stays unchanged.
		If NumJoy > 0 Then Write_Ini_Joy()
		Me.Hide()
		' FromSub is held around the resize, so handlers that test the flag treat the size change
		' as made by code.
		FromSub = True
		Main_Display.Height = MainFormSize.Height
		Main_Display.Width = MainFormSize.Width
		FromSub = False
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' Opens the Windows game controllers control panel applet. The form stays open while the
		' panel runs.
		Process.Start("joy.cpl")
	End Sub
	''' <summary>
	''' Sets up the rows before the form is first shown, then draws them for the current joystick.
	''' </summary>
	Private Sub JoystickAssign_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer
		' Images 1 to 8 are stacked exactly on image 0, so they share one spot on the form.
		Image1.Item(1).Left = Image1.Item(0).Left
		Image1.Item(2).Left = Image1.Item(0).Left
		Image1.Item(3).Left = Image1.Item(0).Left
		Image1.Item(4).Left = Image1.Item(0).Left
		Image1.Item(5).Left = Image1.Item(0).Left
		Image1.Item(6).Left = Image1.Item(0).Left
		Image1.Item(7).Left = Image1.Item(0).Left
		Image1.Item(8).Left = Image1.Item(0).Left
		
		Image1.Item(1).Top = Image1.Item(0).Top
		Image1.Item(2).Top = Image1.Item(0).Top
		Image1.Item(3).Top = Image1.Item(0).Top
		Image1.Item(4).Top = Image1.Item(0).Top
		Image1.Item(5).Top = Image1.Item(0).Top
		Image1.Item(6).Top = Image1.Item(0).Top
		Image1.Item(7).Top = Image1.Item(0).Top
		Image1.Item(8).Top = Image1.Item(0).Top
		' Runs before the records are checked and before the rows are refilled.
		Load_List2()
		
		' Each function record is passed to Check_JoyNum_Value before Combo1_SelectedIndexChanged
		' reads the records to draw the rows.
		Check_JoyNum_Value(JoyYaw)
		Check_JoyNum_Value(JoyPitch)
		Check_JoyNum_Value(JoyRoll)
		Check_JoyNum_Value(JoyThrottle)
		Check_JoyNum_Value(JoyTranslateX)
		Check_JoyNum_Value(JoyTranslateY)
		Check_JoyNum_Value(JoyTranslateZ)
		
		' Every row's list is rebuilt in the same order. Entry positions 0 to 7 must stay ROLL,
		' PITCH, THROTTLE, YAW, TRANSLATE X, TRANSLATE Y, TRANSLATE Z, NONE, because the Select
		' Case blocks and the redraw loop use those numbers directly.
		For i = 0 To 7
			Combo2.Item(i).Items.Clear()
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyRoll))
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyPitch))
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyThrottle))
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyYaw))
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyTranslateX))
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyTranslateY))
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyTranslateZ))
			Combo2.Item(i).Items.Add((LanguageStrings.AstrJoyNone))
		Next i
		' Refilling the lists cleared the rows; show the current joystick's functions again.
		Combo1_SelectedIndexChanged(Combo1, eventArgs)
	End Sub
	''' <summary>
	''' Treats the close box like Command1 but keeps the form alive.
	''' </summary>
	Private Sub JoystickAssign_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' The box ends the test screen like Command1_Click but without writing the ini. The form
        ' is only hidden, so Main_Loop_Joy and Init_Joysticks keep using this instance.
        ImDoneJoy = True
        ' Only a close started by the user is cancelled and turned into a hide. Other close
        ' reasons let the form close.
        If UnloadMode = System.Windows.Forms.CloseReason.UserClosing Then Cancel = True : Me.Hide()
        FromSub = True
        Main_Display.Height = MainFormSize.Height
        Main_Display.Width = MainFormSize.Width
        FromSub = False
        ' The cancel decision is written back to the event arguments here, after the main display
        ' size has been restored.
        eventArgs.Cancel = Cancel
    End Sub
End Class
