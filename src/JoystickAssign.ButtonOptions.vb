' Reacts to a choice among the Option2 radio buttons by passing every command key to
' JoystickData.Set_List_Index, along with the chosen button's index and that command's fixed
' ordinal. Option2_CheckedChanged finds the button's position in the Option2 control array and
' records it in OptionIndexB. It then clears the List2 selection and makes 112 calls in ordinal
' order. The shared FromSub flag is True for that whole span and goes back to False at the end.
' Option Strict Off lets the handler read Checked from the untyped sender through late binding.
Option Strict Off
Option Explicit On
Partial Friend Class JoystickAssign
	Inherits System.Windows.Forms.Form
	
	Private Sub _Combo2_0_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Combo2_0.SelectedIndexChanged

	End Sub


	''' <summary>
	''' CheckedChanged fires on every change of state, so one click raises it twice: once for the
	''' button losing its check and once for the button gaining it. Only the second of these does
	''' any work.
	''' </summary>
	Public Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
		' Returns at once while IsInitializing is True, so Checked changes made during form setup
		' do not touch FromSub, OptionIndexB, List2 or JoystickData.
		If IsInitializing Then Exit Sub
		' Checked is resolved at run time on the Object sender. The button that has just been
		' unchecked returns here without making a call.
		If eventSender.Checked Then
			
			' GetIndex gives the sender's position in the Option2 array. For example, a button at
			' index 2 makes every call below pass 2 as its second argument.
			Dim Index As Short = Option2.GetIndex(eventSender)
			
			' Set before List2 is cleared and before the first call. Anything that reads FromSub
			' while these steps run sees True, including handlers raised by the List2 change.
			FromSub = True
			
			' Stores the chosen index in the shared field before the calls, so OptionIndexB
			' already holds the new value while they run.
			OptionIndexB = Index
			' An index of -1 leaves List2 with no item selected, so the previous selection does
			' not carry over to the newly chosen button.
			List2.SelectedIndex = -1
			' The third argument runs from 0 to 111 with no gaps, one value per command, in the
			' order listed here. Keep that sequence when adding, removing or reordering commands.
			JoystickData.Set_List_Index(KeyRODup, Index, 0)
			JoystickData.Set_List_Index(KeyRODdown, Index, 1)
			JoystickData.Set_List_Index(KeyCockpitView1, Index, 2)
			JoystickData.Set_List_Index(KeyCockpitView2, Index, 3)
			JoystickData.Set_List_Index(KeyCockpitView3, Index, 4)
			JoystickData.Set_List_Index(KeySpotView1, Index, 5)
			JoystickData.Set_List_Index(KeySpotView2, Index, 6)
			JoystickData.Set_List_Index(KeyGroundView, Index, 7)
			JoystickData.Set_List_Index(KeyVirtualView1, Index, 8)
			JoystickData.Set_List_Index(KeyVirtualView2, Index, 9)
			JoystickData.Set_List_Index(KeyVirtualView3, Index, 10)
			JoystickData.Set_List_Index(KeyStart, Index, 11)
			JoystickData.Set_List_Index(KeyPause, Index, 12)
			JoystickData.Set_List_Index(KeyThrottle_Toggle, Index, 13)
			JoystickData.Set_List_Index(KeyKillEngine, Index, 14)
			JoystickData.Set_List_Index(KeyPlantFlag, Index, 15)
			JoystickData.Set_List_Index(KeyXPointer_Toggle, Index, 16)
			JoystickData.Set_List_Index(KeyScreenDump, Index, 17)
			JoystickData.Set_List_Index(KeyExitIntro, Index, 18)
			JoystickData.Set_List_Index(KeyShowMenu, Index, 19)
			JoystickData.Set_List_Index(KeyReplay, Index, 20)
			JoystickData.Set_List_Index(KeySaveReplay, Index, 21)
			JoystickData.Set_List_Index(KeyCenterControls, Index, 22)
			JoystickData.Set_List_Index(KeyStrafeLeft, Index, 23)
			JoystickData.Set_List_Index(KeyStrafeRight, Index, 24)
			JoystickData.Set_List_Index(KeyWalkForward, Index, 25)
			JoystickData.Set_List_Index(KeyWalkBackward, Index, 26)
			JoystickData.Set_List_Index(KeyLowerCamera, Index, 27)
			JoystickData.Set_List_Index(KeyRaiseCamera, Index, 28)
			JoystickData.Set_List_Index(KeyWideAngle, Index, 29)
			JoystickData.Set_List_Index(KeyTelephoto, Index, 30)
			JoystickData.Set_List_Index(KeyResetSpotView, Index, 31)
			JoystickData.Set_List_Index(KeyAGS_Off, Index, 32)
			JoystickData.Set_List_Index(KeyAGS_Hold, Index, 33)
			JoystickData.Set_List_Index(KeyAGS_Auto, Index, 34)
			JoystickData.Set_List_Index(KeyPGNS_Off, Index, 35)
			JoystickData.Set_List_Index(KeyPGNS_Hold, Index, 36)
			JoystickData.Set_List_Index(KeyPGNS_Auto, Index, 37)
			JoystickData.Set_List_Index(KeyYawMode_Off, Index, 38)
			JoystickData.Set_List_Index(KeyYawMode_Pulse, Index, 39)
			JoystickData.Set_List_Index(KeyYawMode_Cont, Index, 40)
			JoystickData.Set_List_Index(KeyPitchMode_Off, Index, 41)
			JoystickData.Set_List_Index(KeyPitchMode_Pulse, Index, 42)
			JoystickData.Set_List_Index(KeyPitchMode_Cont, Index, 43)
			JoystickData.Set_List_Index(KeyRollMode_Off, Index, 44)
			JoystickData.Set_List_Index(KeyRollMode_Pulse, Index, 45)
			JoystickData.Set_List_Index(KeyRollMode_Cont, Index, 46)
			' Ordinals 47 to 65 belong to the KeyKey0 through KeyKeyRele entries. Ordinals from 66
			' onward continue the same unbroken count.
			JoystickData.Set_List_Index(KeyKey0, Index, 47)
			JoystickData.Set_List_Index(KeyKey1, Index, 48)
			JoystickData.Set_List_Index(KeyKey2, Index, 49)
			JoystickData.Set_List_Index(KeyKey3, Index, 50)
			JoystickData.Set_List_Index(KeyKey4, Index, 51)
			JoystickData.Set_List_Index(KeyKey5, Index, 52)
			JoystickData.Set_List_Index(KeyKey6, Index, 53)
			JoystickData.Set_List_Index(KeyKey7, Index, 54)
			JoystickData.Set_List_Index(KeyKey8, Index, 55)
			JoystickData.Set_List_Index(KeyKey9, Index, 56)
			JoystickData.Set_List_Index(KeyKeyPlus, Index, 57)
			JoystickData.Set_List_Index(KeyKeyMinus, Index, 58)
			JoystickData.Set_List_Index(KeyKeyEntr, Index, 59)
			JoystickData.Set_List_Index(KeyKeyClr, Index, 60)
			JoystickData.Set_List_Index(KeyKeyRset, Index, 61)
			JoystickData.Set_List_Index(KeyKeyPro, Index, 62)
			JoystickData.Set_List_Index(KeyKeyNoun, Index, 63)
			JoystickData.Set_List_Index(KeyKeyVerb, Index, 64)
			JoystickData.Set_List_Index(KeyKeyRele, Index, 65)
			JoystickData.Set_List_Index(KeyDeadBand_Min, Index, 66)
			JoystickData.Set_List_Index(KeyDeadBand_Max, Index, 67)
			JoystickData.Set_List_Index(KeyEscape, Index, 68)
			JoystickData.Set_List_Index(KeyEVAView, Index, 69)
			JoystickData.Set_List_Index(KeyRollLeft, Index, 70)
			JoystickData.Set_List_Index(KeyRollRight, Index, 71)
			JoystickData.Set_List_Index(KeyPitchUp, Index, 72)
			JoystickData.Set_List_Index(KeyPitchDown, Index, 73)
			JoystickData.Set_List_Index(KeyYawLeft, Index, 74)
			JoystickData.Set_List_Index(KeyYawRight, Index, 75)
			JoystickData.Set_List_Index(KeyXpointerUp, Index, 76)
			JoystickData.Set_List_Index(KeyXpointerDown, Index, 77)
			JoystickData.Set_List_Index(KeyTranslatePX, Index, 78)
			JoystickData.Set_List_Index(KeyTranslateMX, Index, 79)
			JoystickData.Set_List_Index(KeyTranslatePY, Index, 80)
			JoystickData.Set_List_Index(KeyTranslateMY, Index, 81)
			JoystickData.Set_List_Index(KeyTranslatePZ, Index, 82)
			JoystickData.Set_List_Index(KeyTranslateMZ, Index, 83)
			JoystickData.Set_List_Index(KeyAbort, Index, 84)
			JoystickData.Set_List_Index(KeyStage, Index, 85)
			JoystickData.Set_List_Index(KeyRateScale_Low, Index, 86)
			JoystickData.Set_List_Index(KeyRateScale_High, Index, 87)
			JoystickData.Set_List_Index(KeyRateScale_Toggle, Index, 88)
			JoystickData.Set_List_Index(KeyDeadBand_Toggle, Index, 89)
			JoystickData.Set_List_Index(KeyRollMode_Toggle, Index, 90)
			JoystickData.Set_List_Index(KeyPitchMode_Toggle, Index, 91)
			JoystickData.Set_List_Index(KeyYawMode_Toggle, Index, 92)
			JoystickData.Set_List_Index(KeyAGS_Toggle, Index, 93)
			JoystickData.Set_List_Index(KeyPGNS_Toggle, Index, 94)
			JoystickData.Set_List_Index(KeyATTMON_Toggle, Index, 95)
			JoystickData.Set_List_Index(KeyThrottle_Auto, Index, 96)
			JoystickData.Set_List_Index(KeyThrottle_Man, Index, 97)
			JoystickData.Set_List_Index(KeyUndock, Index, 98)
			JoystickData.Set_List_Index(KeyStage_Toggle, Index, 99)
			JoystickData.Set_List_Index(KeyMasterArm_Toggle, Index, 100)
			JoystickData.Set_List_Index(KeyEngAlt_Monitor_Toggle, Index, 101)
			JoystickData.Set_List_Index(KeyEngineArm_Toggle, Index, 102)
			JoystickData.Set_List_Index(KeyStage_Safe_Down, Index, 103)
			JoystickData.Set_List_Index(KeyStage_Fire_UP, Index, 104)
			JoystickData.Set_List_Index(KeyMasterArmOff_Down, Index, 105)
			JoystickData.Set_List_Index(KeyMasterArmFire_UP, Index, 106)
			JoystickData.Set_List_Index(KeyEngAlt_Monitor_up, Index, 107)
			JoystickData.Set_List_Index(KeyEngAlt_Monitor_down, Index, 108)
			JoystickData.Set_List_Index(KeyEngineArmAPS_up, Index, 109)
			JoystickData.Set_List_Index(KeyEngineArmOff_mid, Index, 110)
			' Each call passes the same Index; only the key and the third argument change from one
			' call to the next. A new command added after this line would take ordinal 112.
			JoystickData.Set_List_Index(KeyEngineArmDPS_down, Index, 111)
			
			' Cleared only after the last command (111) has been updated.
			FromSub = False
		End If
	End Sub
End Class
