' Lets a joystick button be bound to one named action chosen from a list. Load_List2 fills List2
' with display labels. List2_SelectedIndexChanged turns the chosen position back into a key
' variable and passes it to Set_the_Button, after first calling Check_All_Buttons. The two methods
' are linked only by position: the nth label added must match Case n in the handler, and the final
' "(Nothing)" entry sits one past the last Case. The FromSub and IsInitializing flags decide
' whether a selection change does anything at all.
Partial Class JoystickAssign
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs whenever the list selection moves, whether the user moves it or code does. It works
	''' only from SelectedIndex, never from the item text. Relabelling an entry changes nothing
	''' here, but reordering, inserting or removing one in Load_List2 shifts every later binding
	''' unless the Case numbers are shifted the same way.
	''' </summary>
	Private Sub List2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles List2.SelectedIndexChanged
		' While either flag is True the handler returns before doing anything. Code that sets
		' List2.SelectedIndex itself, or fills the list during start-up, can do so without
		' triggering Check_All_Buttons or Set_the_Button.
		If FromSub Or IsInitializing Then Exit Sub

		' Called before the Select Case and outside it, so it runs for every change that gets past
		' the guard. That includes an index of -1 when nothing is selected and index 112, the
		' "(Nothing)" entry, neither of which matches any Case.
		Check_All_Buttons()

		' Cases 0 through 111 each pass exactly one key variable. Any other index, such as 112 or
		' -1, falls through with no Set_the_Button call.
		Select Case List2.SelectedIndex
			Case 0
				Set_the_Button(KeyRODup)
			Case 1
				Set_the_Button(KeyRODdown)
			Case 2
				Set_the_Button(KeyCockpitView1)
			Case 3
				Set_the_Button(KeyCockpitView2)
			Case 4
				Set_the_Button(KeyCockpitView3)
			Case 5
				Set_the_Button(KeySpotView1)
			Case 6
				Set_the_Button(KeySpotView2)
			Case 7
				Set_the_Button(KeyGroundView)
			' Index 7 is the eighth item added, the literal "Fixed View" label, and it binds
			' KeyGroundView. The label text and the key name differ, and only their position links
			' them.
			Case 8
				Set_the_Button(KeyVirtualView1)
			Case 9
				Set_the_Button(KeyVirtualView2)
			Case 10
				Set_the_Button(KeyVirtualView3)
			Case 11
				Set_the_Button(KeyStart)
			Case 12
				Set_the_Button(KeyPause)
			Case 13
				Set_the_Button(KeyThrottle_Toggle)
			Case 14
				Set_the_Button(KeyKillEngine)
			Case 15
				Set_the_Button(KeyPlantFlag)
			Case 16
				Set_the_Button(KeyXPointer_Toggle)
			Case 17
				Set_the_Button(KeyScreenDump)
			Case 18
				Set_the_Button(KeyExitIntro)
			Case 19
				Set_the_Button(KeyShowMenu)
			Case 20
				Set_the_Button(KeyReplay)
			Case 21
				Set_the_Button(KeySaveReplay)
			Case 22
				Set_the_Button(KeyCenterControls)
			' Indexes 23 and 24 carry the walk-left and walk-right labels but bind the strafe
			' keys.
			Case 23
				Set_the_Button(KeyStrafeLeft)
			Case 24
				Set_the_Button(KeyStrafeRight)
			Case 25
				Set_the_Button(KeyWalkForward)
			Case 26
				Set_the_Button(KeyWalkBackward)
			Case 27
				Set_the_Button(KeyLowerCamera)
			Case 28
				Set_the_Button(KeyRaiseCamera)
			Case 29
				Set_the_Button(KeyWideAngle)
			Case 30
				Set_the_Button(KeyTelephoto)
			Case 31
				Set_the_Button(KeyResetSpotView)
			Case 32
				Set_the_Button(KeyAGS_Off)
			Case 33
				Set_the_Button(KeyAGS_Hold)
			Case 34
				Set_the_Button(KeyAGS_Auto)
			Case 35
				Set_the_Button(KeyPGNS_Off)
			Case 36
				Set_the_Button(KeyPGNS_Hold)
			Case 37
				Set_the_Button(KeyPGNS_Auto)
			Case 38
				Set_the_Button(KeyYawMode_Off)
			Case 39
				Set_the_Button(KeyYawMode_Pulse)
			Case 40
				Set_the_Button(KeyYawMode_Cont)
			Case 41
				Set_the_Button(KeyPitchMode_Off)
			Case 42
				Set_the_Button(KeyPitchMode_Pulse)
			Case 43
				Set_the_Button(KeyPitchMode_Cont)
			Case 44
				Set_the_Button(KeyRollMode_Off)
			Case 45
				Set_the_Button(KeyRollMode_Pulse)
			Case 46
				Set_the_Button(KeyRollMode_Cont)
			Case 47
				Set_the_Button(KeyKey0)
			Case 48
				Set_the_Button(KeyKey1)
			Case 49
				Set_the_Button(KeyKey2)
			Case 50
				Set_the_Button(KeyKey3)
			Case 51
				Set_the_Button(KeyKey4)
			Case 52
				Set_the_Button(KeyKey5)
			Case 53
				Set_the_Button(KeyKey6)
			Case 54
				Set_the_Button(KeyKey7)
			Case 55
				Set_the_Button(KeyKey8)
			Case 56
				Set_the_Button(KeyKey9)
			Case 57
				Set_the_Button(KeyKeyPlus)
			Case 58
				Set_the_Button(KeyKeyMinus)
			Case 59
				Set_the_Button(KeyKeyEntr)
			Case 60
				Set_the_Button(KeyKeyClr)
			Case 61
				Set_the_Button(KeyKeyRset)
			Case 62
				Set_the_Button(KeyKeyPro)
			Case 63
				Set_the_Button(KeyKeyNoun)
			Case 64
				Set_the_Button(KeyKeyVerb)
			Case 65
				Set_the_Button(KeyKeyRele)
			' Index 66 carries the large-deadband label and binds KeyDeadBand_Min. Index 67
			' carries the small-deadband label and binds KeyDeadBand_Max. The order alone makes
			' this pairing.
			Case 66
				Set_the_Button(KeyDeadBand_Min)
			Case 67
				Set_the_Button(KeyDeadBand_Max)
			Case 68
				Set_the_Button(KeyEscape)
			Case 69
				Set_the_Button(KeyEVAView)
			Case 70
				Set_the_Button(KeyRollLeft)
			Case 71
				Set_the_Button(KeyRollRight)
			Case 72
				Set_the_Button(KeyPitchUp)
			Case 73
				Set_the_Button(KeyPitchDown)
			Case 74
				Set_the_Button(KeyYawLeft)
			Case 75
				Set_the_Button(KeyYawRight)
			Case 76
				Set_the_Button(KeyXpointerUp)
			Case 77
				Set_the_Button(KeyXpointerDown)
			Case 78
				Set_the_Button(KeyTranslatePX)
			Case 79
				Set_the_Button(KeyTranslateMX)
			Case 80
				Set_the_Button(KeyTranslatePY)
			Case 81
				Set_the_Button(KeyTranslateMY)
			Case 82
				Set_the_Button(KeyTranslatePZ)
			Case 83
				Set_the_Button(KeyTranslateMZ)
			Case 84
				Set_the_Button(KeyAbort)
			' Index 84 takes the abort-ascent label to KeyAbort, and index 85 takes the
			' abort-descent label to KeyStage.
			Case 85
				Set_the_Button(KeyStage)
			Case 86
				Set_the_Button(KeyRateScale_Low)
			Case 87
				Set_the_Button(KeyRateScale_High)
			Case 88
				Set_the_Button(KeyRateScale_Toggle)
			Case 89
				Set_the_Button(KeyDeadBand_Toggle)
			Case 90
				Set_the_Button(KeyRollMode_Toggle)
			Case 91
				Set_the_Button(KeyPitchMode_Toggle)
			Case 92
				Set_the_Button(KeyYawMode_Toggle)
			Case 93
				Set_the_Button(KeyAGS_Toggle)
			Case 94
				Set_the_Button(KeyPGNS_Toggle)
			Case 95
				Set_the_Button(KeyATTMON_Toggle)
			Case 96
				Set_the_Button(KeyThrottle_Auto)
			Case 97
				Set_the_Button(KeyThrottle_Man)
			Case 98
				Set_the_Button(KeyUndock)
			Case 99
				Set_the_Button(KeyStage_Toggle)
			Case 100
				Set_the_Button(KeyMasterArm_Toggle)
			Case 101
				Set_the_Button(KeyEngAlt_Monitor_Toggle)
			Case 102
				Set_the_Button(KeyEngineArm_Toggle)
			Case 103
				Set_the_Button(KeyStage_Safe_Down)
			Case 104
				Set_the_Button(KeyStage_Fire_UP)
			Case 105
				Set_the_Button(KeyMasterArmOff_Down)
			Case 106
				Set_the_Button(KeyMasterArmFire_UP)
			Case 107
				Set_the_Button(KeyEngAlt_Monitor_up)
			Case 108
				Set_the_Button(KeyEngAlt_Monitor_down)
			Case 109
				Set_the_Button(KeyEngineArmAPS_up)
			Case 110
				Set_the_Button(KeyEngineArmOff_mid)
			' This is the last bound index. The list holds 113 entries, so 111 is the
			' second-to-last and the final entry, "(Nothing)", has no Case.
			Case 111
				Set_the_Button(KeyEngineArmDPS_down)

			End Select
	End Sub
	''' <summary>
	''' Appends 113 labels in the fixed order the selection handler relies on. It adds without
	''' clearing, so a second call leaves duplicates at indexes 113 and up, which match no Case.
	''' Apart from two literals, every label is an Astr-prefixed string member.
	''' </summary>
	Public Sub Load_List2()
		' Index 0 pairs with Case 0 and KeyRODup. Each following Add moves the index up by one, in
		' step with the Case numbers in the handler.
		List2.Items.Add((AstrRODUp))
		List2.Items.Add((AstrRODDown))
		List2.Items.Add((AstrCockpitView1))
		List2.Items.Add((AstrCockpitView2))
		List2.Items.Add((AstrCockpitView3))
		List2.Items.Add((AstrSpotView1))
		List2.Items.Add((AstrSpotView2))
		' This label is a literal rather than an Astr string, so it is not drawn from the same
		' source as its neighbours. It must stay at index 7 to keep binding KeyGroundView.
		List2.Items.Add(("Fixed View"))
		List2.Items.Add((AstrVirtualView1))
		List2.Items.Add((AstrVirtualView2))
		List2.Items.Add((AstrVirtualView3))
		List2.Items.Add((AstrStartFlying))
		List2.Items.Add((AstrPause))
		List2.Items.Add((AstrThrottleToggle))
		List2.Items.Add((AstrEngineShutdown))
		List2.Items.Add((AstrPlantFlag))
		List2.Items.Add((AstrXPointerToggle))
		List2.Items.Add((AstrScreenDump))
		List2.Items.Add((AstrExitIntroScreen))
		List2.Items.Add((AstrShowMenu))
		List2.Items.Add((AstrStartReplay))
		List2.Items.Add((AstrSaveReplay))
		List2.Items.Add((AstrCenterControls))
		List2.Items.Add((AstrWalkLeft))
		List2.Items.Add((AstrWalkRight))
		List2.Items.Add((AstrWalkForward))
		List2.Items.Add((AstrWalkBackward))
		List2.Items.Add((AstrLowerCamera))
		List2.Items.Add((AstrRaiseCamera))
		List2.Items.Add((AstrWiderCameraAngle))
		List2.Items.Add((AstrNarrowerCameraAngle))
		List2.Items.Add((AstrResetSpotView))
		List2.Items.Add((AstrAGSOff))
		List2.Items.Add((AstrAGSHold))
		List2.Items.Add((AstrAGSAuto))
		List2.Items.Add((AstrPGNSOff))
		List2.Items.Add((AstrPGNSHold))
		List2.Items.Add((AstrPGNSAuto))
		List2.Items.Add((AstrYawModeOff))
		List2.Items.Add((AstrYawModePulse))
		List2.Items.Add((AstrYawModeAuto))
		List2.Items.Add((AstrPitchModeOff))
		List2.Items.Add((AstrPitchModePulse))
		List2.Items.Add((AstrPitchModeAuto))
		List2.Items.Add((AstrRollModeOff))
		List2.Items.Add((AstrRollModePulse))
		List2.Items.Add((AstrRollModeAuto))
		List2.Items.Add((AstrKeyPad0))
		List2.Items.Add((AstrKeyPad1))
		List2.Items.Add((AstrKeyPad2))
		List2.Items.Add((AstrKeyPad3))
		List2.Items.Add((AstrKeyPad4))
		List2.Items.Add((AstrKeyPad5))
		List2.Items.Add((AstrKeyPad6))
		List2.Items.Add((AstrKeyPad7))
		List2.Items.Add((AstrKeyPad8))
		List2.Items.Add((AstrKeyPad9))
		List2.Items.Add((AstrKeyPadPlus))
		List2.Items.Add((AstrKeyPadMinus))
		List2.Items.Add((AstrKeyPadEntr))
		List2.Items.Add((AstrKeyPadClr))
		List2.Items.Add((AstrKeyPadRset))
		List2.Items.Add((AstrKeyPadPro))
		List2.Items.Add((AstrKeyPadNoun))
		List2.Items.Add((AstrKeyPadVerb))
		List2.Items.Add((AstrKeyPadRelease))
		' These two deadband labels at indexes 66 and 67 are paired with the Min and Max keys in
		' that order. Swapping these lines alone would swap which key each label binds.
		List2.Items.Add((AstrDeadbandLarge))
		List2.Items.Add((AstrDeadbandSmall))
		List2.Items.Add((AstrEscape))
		List2.Items.Add((AstrEVAView))
		List2.Items.Add((AstrRollLeft))
		List2.Items.Add((AstrRollRight))
		List2.Items.Add((AstrPitchUp))
		List2.Items.Add((AstrPitchDown))
		List2.Items.Add((AstrYawLeft))
		List2.Items.Add((AstrYawRight))
		List2.Items.Add((AstrKeyXpointerUp))
		List2.Items.Add((AstrKeyXpointerDown))
		List2.Items.Add((AstrKeyTranslatePX))
		List2.Items.Add((AstrKeyTranslateMX))
		List2.Items.Add((AstrKeyTranslatePY))
		List2.Items.Add((AstrKeyTranslateMY))
		List2.Items.Add((AstrKeyTranslatePZ))
		List2.Items.Add((AstrKeyTranslateMZ))
		List2.Items.Add((AstrAbortAscent))
		List2.Items.Add((AstrAbortDescent))
		List2.Items.Add((AstrRatescaleLow))
		List2.Items.Add((AstrRatescaleHigh))
		List2.Items.Add((AstrRatescaleToggle))
		List2.Items.Add((AstrDeadbandToggle))
		List2.Items.Add((AstrRollModeToggle))
		List2.Items.Add((AstrPitchModeToggle))
		List2.Items.Add((AstrYawModeToggle))
		List2.Items.Add((AstrAGSToggle))
		List2.Items.Add((AstrPGNSToggle))
		List2.Items.Add((AstrATTMONToggle))
		List2.Items.Add((AstrThrottleAuto))
		List2.Items.Add((AstrThrottleMan))
		List2.Items.Add((AstrUndock))
		List2.Items.Add((AstrStage_Toggle))
		List2.Items.Add((AstrMasterArm_Toggle))
		List2.Items.Add((AstrEngAlt_Monitor_Toggle))
		List2.Items.Add((AstrEngineArm_Toggle))
		List2.Items.Add((AstrStage_Safe_Down))
		List2.Items.Add((AstrStage_Fire_UP))
		List2.Items.Add((AstrMasterArmOff_Down))
		List2.Items.Add((AstrMasterArmFire_UP))
		List2.Items.Add((AstrEngAlt_Monitor_up))
		List2.Items.Add((AstrEngAlt_Monitor_down))
		List2.Items.Add((AstrEngineArmAPS_up))
		List2.Items.Add((AstrEngineArmOff_mid))
		List2.Items.Add((AstrEngineArmDPS_down))
		' Index 112 is one past the last Case. Selecting it runs only Check_All_Buttons, and no
		' Set_the_Button call is made.
		List2.Items.Add(("(Nothing)"))

	End Sub

End Class
