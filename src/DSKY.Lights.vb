' Renders the DSKY warning-light texture and runs the DSKY's per-tick logic and program start-up,
' all through module-level state. The Draw routines read the fourteen DSKY_Light_* flags and paint
' an on or off image for each into RenderSurfaceDSKYLights, then hand the finished surface texture
' to DSKYLights. Reset_DSKY_Lights clears those same flags. The Start_Pxx routines set
' ProgramMode, the DSKY digits, flash flags and timers, enable DSKYStartProgram and call
' Store_DSKY_State. Evaluate_DSKY later switches on ProgramMode to run the matching Evaluate_Pxx,
' but only while neither DSKYReset nor DSKYStartProgram is enabled.
Option Strict Off
Option Explicit On
Partial Module DSKY
	
	
	''' <summary>
	''' Paints a 256x512 image in two columns: left x 14–124, right x 130–240. Each light is 56 px
	''' tall and rows step by 70 px, so row n (from 0) has its top at 18 + 70n; for example KEYREL
	''' in row 3 spans 228–284. The steps must stay between StartRender/Action_Begin2D and
	''' Action_End2D/EndRender.
	''' </summary>
	Sub Draw_DSKY_Lights()
		
		'the 3D DSKY shows the lights now, but this is used to make the texture out of the lights.
		RenderSurfaceDSKYLights.StartRender()
		Screen2DImmediate.Action_Begin2D()
		' The full background goes down first so that each light image drawn after it covers its
		' own slot.
		Screen2DImmediate.Draw_Texture((TexDSKYLights), 0, 0, 256, 512)
		
		If DSKY_Light_UPLINKACTY = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYUPLINKACTY), 14, 18, 124, 74)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYUPLINKACTYoff), 14, 18, 124, 74)
		End If
		
		If DSKY_Light_TEMP = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYTEMPA), 130, 18, 240, 74)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYTEMPAoff), 130, 18, 240, 74)
		End If
		
		If DSKY_Light_NOATT = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYNOATT), 14, 88, 124, 144)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYNOATToff), 14, 88, 124, 144)
		End If
		
		If DSKY_Light_GIMBALLOCK = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYGIMBALLOCK), 130, 88, 240, 144)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYGIMBALLOCKoff), 130, 88, 240, 144)
		End If
		
		If DSKY_Light_STBY = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYSTBY), 14, 158, 124, 214)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYSTBYoff), 14, 158, 124, 214)
		End If
		
		If DSKY_Light_KEYREL = True Then
			' A lit KEYREL shows its lit image only while DSKY_Flash_OnOff is False, so it blinks
			' at whatever rate that flag is toggled; when unlit it is always the off image.
			If DSKY_Flash_OnOff = False Then
				Screen2DImmediate.Draw_Texture((TexDSKYKEYREL), 14, 228, 124, 284)
			Else
				Screen2DImmediate.Draw_Texture((TexDSKYKEYRELoff), 14, 228, 124, 284)
			End If
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYKEYRELoff), 14, 228, 124, 284)
		End If
		
		If DSKY_Light_RESTART = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYRESTART), 130, 228, 240, 284)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYRESTARToff), 130, 228, 240, 284)
		End If
		
		' OPRERR blinks by the same rule as KEYREL.
		If DSKY_Light_OPRERR = True Then
			If DSKY_Flash_OnOff = False Then
				Screen2DImmediate.Draw_Texture((TexDSKYOPRERR), 14, 298, 124, 354)
			Else
				Screen2DImmediate.Draw_Texture((TexDSKYOPRERRoff), 14, 298, 124, 354)
			End If
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYOPRERRoff), 14, 298, 124, 354)
		End If
		
		If DSKY_Light_TRACKER = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYTRACKER), 130, 298, 240, 354)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYTRACKERoff), 130, 298, 240, 354)
		End If
		
		If DSKY_Light_ALT = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYALT), 130, 368, 240, 424)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYALToff), 130, 368, 240, 424)
		End If
		
		If DSKY_Light_VEL = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYVEL), 130, 438, 240, 494)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYVELoff), 130, 438, 240, 494)
		End If
		
		If DSKY_Light_PROG = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYPROG), 130, 158, 240, 214)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYPROGoff), 130, 158, 240, 214)
		End If
		
		' DAPOFF and EXTRA both use the blank textures, so only their slot (left column, rows 5
		' and 6) tells them apart.
		If DSKY_Light_DAPOFF = True Then
			Screen2DImmediate.Draw_Texture((TexBLANK), 14, 368, 124, 424)
		Else
			Screen2DImmediate.Draw_Texture((TexBLANKoff), 14, 368, 124, 424)
		End If
		
		If DSKY_Light_EXTRA = True Then
			Screen2DImmediate.Draw_Texture((TexBLANK), 14, 438, 124, 494)
		Else
			Screen2DImmediate.Draw_Texture((TexBLANKoff), 14, 438, 124, 494)
		End If
		
		' 2D drawing and the surface render are both closed before GetTexture, so DSKYLights gets
		' the completed frame rather than a partial one.
		Screen2DImmediate.Action_End2D()
		RenderSurfaceDSKYLights.EndRender()
		DSKYLights.SetTexture((RenderSurfaceDSKYLights.GetTexture))
		
	End Sub
	
	
	''' <summary>
	''' Same layout at half size on a 128x256 image: left column x 7–62, right x 65–120, 28 px tall
	''' lights with rows stepping 35 px from y 9, e.g. row 3 spans 114–142.
	''' </summary>
	Sub Draw_DSKY_Lights_old()
		
		'the 3D DSKY shows the lights now, but this is used to make the texture out of the lights.
		
		RenderSurfaceDSKYLights.StartRender()
		Screen2DImmediate.Action_Begin2D()
		Screen2DImmediate.Draw_Texture((TexDSKYLights), 0, 0, 128, 256)
		
		If DSKY_Light_UPLINKACTY = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYUPLINKACTY), 7, 9, 62, 37)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYUPLINKACTYoff), 7, 9, 62, 37)
		End If
		
		If DSKY_Light_TEMP = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYTEMPA), 65, 9, 120, 37)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYTEMPAoff), 65, 9, 120, 37)
		End If
		
		If DSKY_Light_NOATT = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYNOATT), 7, 44, 62, 72)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYNOATToff), 7, 44, 62, 72)
		End If
		
		If DSKY_Light_GIMBALLOCK = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYGIMBALLOCK), 65, 44, 120, 72)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYGIMBALLOCKoff), 65, 44, 120, 72)
		End If
		
		If DSKY_Light_STBY = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYSTBY), 7, 79, 62, 107)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYSTBYoff), 7, 79, 62, 107)
		End If
		
		If DSKY_Light_KEYREL = True Then
			If DSKY_Flash_OnOff = False Then
				Screen2DImmediate.Draw_Texture((TexDSKYKEYREL), 7, 114, 62, 142)
			Else
				Screen2DImmediate.Draw_Texture((TexDSKYKEYRELoff), 7, 114, 62, 142)
			End If
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYKEYRELoff), 7, 114, 62, 142)
		End If
		
		If DSKY_Light_RESTART = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYRESTART), 65, 114, 120, 142)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYRESTARToff), 65, 114, 120, 142)
		End If
		
		If DSKY_Light_OPRERR = True Then
			If DSKY_Flash_OnOff = False Then
				Screen2DImmediate.Draw_Texture((TexDSKYOPRERR), 7, 149, 62, 177)
			Else
				Screen2DImmediate.Draw_Texture((TexDSKYOPRERRoff), 7, 149, 62, 177)
			End If
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYOPRERRoff), 7, 149, 62, 177)
		End If
		
		If DSKY_Light_TRACKER = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYTRACKER), 65, 149, 120, 177)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYTRACKERoff), 65, 149, 120, 177)
		End If
		
		If DSKY_Light_ALT = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYALT), 65, 184, 120, 212)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYALToff), 65, 184, 120, 212)
		End If
		
		If DSKY_Light_VEL = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYVEL), 65, 219, 120, 247)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYVELoff), 65, 219, 120, 247)
		End If
		
		If DSKY_Light_PROG = True Then
			Screen2DImmediate.Draw_Texture((TexDSKYPROG), 65, 79, 120, 107)
		Else
			Screen2DImmediate.Draw_Texture((TexDSKYPROGoff), 65, 79, 120, 107)
		End If
		
		If DSKY_Light_DAPOFF = True Then
			Screen2DImmediate.Draw_Texture((TexBLANK), 7, 184, 62, 212)
		Else
			Screen2DImmediate.Draw_Texture((TexBLANKoff), 7, 184, 62, 212)
		End If
		
		If DSKY_Light_EXTRA = True Then
			Screen2DImmediate.Draw_Texture((TexBLANK), 7, 219, 62, 247)
		Else
			Screen2DImmediate.Draw_Texture((TexBLANKoff), 7, 219, 62, 247)
		End If
		
		Screen2DImmediate.Action_End2D()
		
		RenderSurfaceDSKYLights.EndRender()
		DSKYLights.SetTexture((RenderSurfaceDSKYLights.GetTexture))
		
	End Sub
	
	
	''' <summary>
	''' NoDAPCommand is set True on every call, whatever branch follows. While reset or program
	''' start is pending, the three registers get the same six-character string and the hold is
	''' released, so no program logic runs that tick.
	''' </summary>
	Sub Evaluate_DSKY()
		
		'evaluate the contents of the DSKY as a background task
		NoDAPCommand = True
		
		If DSKY_Operation Then
			If Main_Display.DSKYReset.Enabled Then
				HoldtheRegister = False
				R1DSKY_String = "abbbbb"
				R2DSKY_String = "abbbbb"
				R3DSKY_String = "abbbbb"
			End If
		Else
			
			' Each Start_Pxx routine enables DSKYStartProgram, so the tick right after a program
			' start only refreshes the registers and does not run the new program.
			If Main_Display.DSKYStartProgram.Enabled Then
				HoldtheRegister = False
				R1DSKY_String = "abbbbb"
				R2DSKY_String = "abbbbb"
				R3DSKY_String = "abbbbb"
			Else
				'translate Noun and Verb Pressed to Program Data
				
				Evaluate_Nouns_and_Verbs()
				
				
				' A nonzero DSKYRoutine means a routine is active; it takes over from the program,
				' whose Evaluate_Pxx is then skipped.
				If DSKYRoutine = 0 Then
					
					Select Case ProgramMode
						
						Case ProgramModeType.P00
							Evaluate_P00()
							
						Case ProgramModeType.P12 'Poweredascent
							' Every listed program except P00 lights KEYREL while verb or noun
							' entry is in progress. Nothing in this routine turns it off again;
							' the Start_Pxx routines and Reset_DSKY_Lights clear it.
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P12()
							
						Case ProgramModeType.p20
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P20()
							
						Case ProgramModeType.p30
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P30()
							
						Case ProgramModeType.p40
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P40()
							
						Case ProgramModeType.P41
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P41()
							
						' The If sits on the Case line after a colon, but it belongs to this case
						' just as in the others.
						Case ProgramModeType.P51 : If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P51()
							
						Case ProgramModeType.p63
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P63()
							
						Case ProgramModeType.p64
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P64()
							
						Case ProgramModeType.p65
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P65()
							
						Case ProgramModeType.p66
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P66()
							
						Case ProgramModeType.P68
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P68()
							
						Case ProgramModeType.p70
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P70()
							
						Case ProgramModeType.p71
							If DSKY_Key_Verb_Mode = True Or DSKY_Key_Noun_Mode = True Then DSKY_Light_KEYREL = True
							Evaluate_P71()
						' Program modes not listed here run no evaluation at all.
						Case Else
					End Select
				Else
					'Routine
					Evaluate_Routine()
				End If
			End If
		End If
		
	End Sub
	
	
	''' <summary>
	''' Clears the same fourteen flags that the Draw routines read, so the next draw shows every
	''' light off. DSKY_Flash_OnOff is left as it is.
	''' </summary>
	Sub Reset_DSKY_Lights()
		
		DSKY_Light_UPLINKACTY = False
		DSKY_Light_NOATT = False
		DSKY_Light_STBY = False
		DSKY_Light_KEYREL = False
		DSKY_Light_OPRERR = False
		DSKY_Light_DAPOFF = False
		DSKY_Light_EXTRA = False
		
		DSKY_Light_TEMP = False
		DSKY_Light_GIMBALLOCK = False
		DSKY_Light_PROG = False
		DSKY_Light_RESTART = False
		DSKY_Light_TRACKER = False
		DSKY_Light_ALT = False
		DSKY_Light_VEL = False
		
	End Sub
	
	
	
	Sub Start_P64()
		
		' During replay nothing is changed, not even DSKYStartProgram or ProgramMode.
		If ReplayOn = True Then Exit Sub
		Main_Display.DSKYStartProgram.Enabled = True
		Clip_Console.SetTexture(TexP64)
		TotalTime = 0
		P64Time.Hours = 0 : P64Time.Minutes = 0 : P64Time.SecondsD = 0
		TimeTGO.SecondsD = 99
		P64FlightTGO = 99
		
		Init_Timer_Structures(P64Time)
		Init_Timer_Structures(TimeTGO)
		
		P64RawDescentAccel = 0
		P64RawHorizontalAccel = 0
		
		StartP64DescentSpeed = AscentState.RadialV
		StartP64DescentAltitude = AscentState.Altitude
		' Adds π radians (half a turn) to the out-of-plane start angle to get the requested
		' heading.
		RequestedHeading = 3.1415927F + P63OrbitalStartParams.AngleOutPlane
		
		P64StartState = AscentState
		
		LPDInplaneShift = 0
		PoweredLineLoc = 0
		
		' P64TotalTime still holds the mission's P64 flight time (Get_Flight_Data) or the last
		' P64's here; it is set to P64FlightTGO further down. If it was 99, the arguments are 0 and 990.
		Tracking_Powered_P64(PoweredLineInitialP64, AscentState, 10 * (P64TotalTime - P64FlightTGO), P64TotalTime * 10)
		
		' P64TGO counts down from P64FlightTGO, which was set to 99 above.
		P64TGO.Hours = 0 : P64TGO.Minutes = 0 : P64TGO.SecondsD = P64FlightTGO
		Init_Timer_Structures(P64TGO)
		
		DSKYRoutine = 0
		AllowTranslate = False
		DSKY_Light_KEYREL = False
		ProgramMode = ProgramModeType.p64
		' P64 shows verb 06, noun 64 and program 64, with verb and noun flashing.
		DSKY_Key_Noun_Data = "64" : DSKY_Key_Verb_Data = "06" : DSKY_Prog_Data = "64"
		DSKY_Prog_Activity = 80 : DSKY_Verb_Flash = True : DSKY_Noun_Flash = True
		DSKY_Activity_Light = 0 : DSKY_Activity_Next_Flash = 0
		P64PitchRate = 0.0027
		InitialP64CalcDone = False
		' If this were moved above the tracking call, that call's first argument would always be
		' 10 × (99 − 99) = 0.
		P64TotalTime = P64FlightTGO
		PThrustAvgCount = 15
		
		Program_Message("P64 " & LanguageStrings.AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
		Store_DSKY_State()
		
	End Sub
	
	
	
	
	''' <summary>
	''' Reuses the P66 console texture and, unlike Start_P64, resets no timers and has no replay
	''' check.
	''' </summary>
	Sub Start_P65()
		
		Clip_Console.SetTexture(TexP66)
		AllowTranslate = False
		
		Main_Display.DSKYStartProgram.Enabled = True
		
		DSKYRoutine = 0
		AllowTranslate = False
		DSKY_Light_KEYREL = False
		ProgramMode = ProgramModeType.p65
		DSKY_Key_Noun_Data = "60" : DSKY_Key_Verb_Data = "06" : DSKY_Prog_Data = "65"
		DSKY_Prog_Activity = 80 : DSKY_Verb_Flash = True : DSKY_Noun_Flash = True
		DSKY_Activity_Light = 0 : DSKY_Activity_Next_Flash = 0
		' Thrust is averaged over 5 samples here, against 15 for P63 and P64.
		PThrustAvgCount = 5
		
		Program_Message("P65 " & LanguageStrings.AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
		Store_DSKY_State()
		
	End Sub
	
	''' <summary>
	''' Identical to Start_P65 apart from the mode and the program digits.
	''' </summary>
	Sub Start_P66()
		
		Clip_Console.SetTexture(TexP66)
		
		Main_Display.DSKYStartProgram.Enabled = True
		
		DSKYRoutine = 0
		AllowTranslate = False
		DSKY_Light_KEYREL = False
		ProgramMode = ProgramModeType.p66
		DSKY_Key_Noun_Data = "60" : DSKY_Key_Verb_Data = "06" : DSKY_Prog_Data = "66"
		DSKY_Prog_Activity = 80 : DSKY_Verb_Flash = True : DSKY_Noun_Flash = True
		DSKY_Activity_Light = 0 : DSKY_Activity_Next_Flash = 0
		PThrustAvgCount = 5
		
		Program_Message("P66 " & LanguageStrings.AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
		Store_DSKY_State()
		
	End Sub
	
	Sub Start_P63()
		
		Dim EventTimeTemp As TimeBreak
		
		Clip_Console.SetTexture(TexP631)
		P63Page2 = False
		
		Main_Display.DSKYStartProgram.Enabled = True
		
		OldP63Time = 0

		PoweredLineLoc = 0

		P63RawDescentAccel = 0
		P63RawHorizontalAccel = 0
		
		Ullage4jet = False
		
		' These ullage settings are applied before the progress check below, so they take effect
		' even when P63 is already under way.
		TranslateUllage(2).A = True
		TranslateUllage(10).A = True
		
		TranslateUllage(6).A = False
		TranslateUllage(14).A = False

		' If P63 is already in steps 1–6, the call stops here after refreshing the console page,
		' the timing fields above and the ullage entries. Lights, timers and mode are left
		' unchanged.
		If P63Progress > 0 And P63Progress < 7 Then Exit Sub
		
		DSKY_Light_ALT = True
		DSKY_Light_VEL = True
		
		' An immediate start, or a scenario with start seconds set, goes straight to step 7
		' (ignition). Otherwise the current attitude angles become the auto-maneuver targets, the
		' engine is stopped and accumulated delta-V is zeroed.
		If P63Immediate = True Or P63StartScenarioSecs > 0 Then
			P63Progress = 7
		Else
			FDAIAutoManueverRoll = AngVelRoll.Angle
			FDAIAutoManueverPitch = AngVelPitch.Angle
			FDAIAutoManueverYaw = AngVelYaw.Angle
			KillEngine = True
			AscentState.TotalDeltaV = 0
		End If
		
		If P63Progress = 7 Then
			If P63FlightStartMode = 1 Then
				P63Time.Hours = 0 : P63Time.Minutes = P63StartScenarioMinutes : P63Time.Seconds = P63StartScenarioSecs : P63Time.SecondsD = 0
				Init_Timer_Structures(P63Time)
				EventTime = P63Time
				
				EventTimeTemp.Hours = 0 : EventTimeTemp.Minutes = 0 : EventTimeTemp.Seconds = 0
				' With start mode 1 the clock starts at the scenario offset and TGO is 506 s minus
				' that offset. For example, 2 min 30 s gives 506 − 150 = 356 s.
				EventTimeTemp.SecondsD = 506 - ((60 * P63StartScenarioMinutes) + P63StartScenarioSecs)
				Init_Timer_Structures(EventTimeTemp)
				TimeTGO = EventTimeTemp
			Else
				P63Time.Hours = 0 : P63Time.Minutes = 0 : P63Time.Seconds = 0 : P63Time.SecondsD = 0
				Init_Timer_Structures(P63Time)
				EventTime = P63Time
				
				EventTimeTemp.Hours = 0 : EventTimeTemp.Minutes = 0 : EventTimeTemp.Seconds = 0
				EventTimeTemp.SecondsD = 506
				Init_Timer_Structures(EventTimeTemp)
				' Here P63Time is zero, so TGO is the full 506 s.
				TimeTGO = Time_Subtract(EventTimeTemp, P63Time)
			End If
			
			UllageBurnX = False
			P63StartAltitude = AltitudeF
			
			' Only the step-7 path fires the descent engine. The other branch just zeroes P63Time
			' and sets TGO to 506 s.
			Fire_Descent()
		Else
			P63Time.Hours = 0 : P63Time.Minutes = 0 : P63Time.Seconds = 0 : P63Time.SecondsD = 0
			Init_Timer_Structures(P63Time)
			EventTime = P63Time
			
			EventTimeTemp.Hours = 0 : EventTimeTemp.Minutes = 0 : EventTimeTemp.Seconds = 0
			EventTimeTemp.SecondsD = 506
			Init_Timer_Structures(EventTimeTemp)
			TimeTGO = Time_Subtract(EventTimeTemp, P63Time)
		End If
		
		MovedYawAxis = False

		DSKYRoutine = 0
		AllowTranslate = False
		DSKY_Light_KEYREL = False
		ProgramMode = ProgramModeType.p63
		DSKY_Key_Noun_Data = "61" : DSKY_Key_Verb_Data = "06" : DSKY_Prog_Data = "63"
		DSKY_Prog_Activity = 50 : DSKY_Verb_Flash = True : DSKY_Noun_Flash = True
		DSKY_Activity_Light = 0 : DSKY_Activity_Next_Flash = 0
		
		Program_Message("P63 " & LanguageStrings.AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
		Store_DSKY_State()
		
		PThrustAvgCount = 15
		
		' Time to ignition is the time for AscentState to reach the in-plane start angle, as
		' computed by Tracking_Time_to_Angle. Adding it to MissionTime gives an absolute ignition
		' time.
		P63TimetoIgnition.SecondsD = Tracking_Time_to_Angle(AscentState, P63OrbitalStartParams.AngleInPlane, 18000)
		Init_Timer_Structures(P63TimetoIgnition)
		TimeOfIgnition = Time_Add(MissionTime, P63TimetoIgnition)
		
	End Sub
	
	
	Sub Start_P20()
		
		Clip_Console.SetTexture(TexP20)
		' In a single-line If, every colon-separated statement is conditional, so AscentMode is
		' set only when AscentOnly is true.
		If AscentOnly = True Then Staged = True : AscentMode = True
		DSKYRoutine = 0
		KillEngine = True
		' Fuel is taken from the tank of the current stage: ascent once staged, descent otherwise.
		If Staged = True Then
			Fuel = AscentFuel
		Else
			Fuel = DescentFuel
		End If
		' P20 is the only start routine here that allows translation; the others set
		' AllowTranslate to False.
		AllowTranslate = True
		DSKY_Light_KEYREL = False
		ProgramMode = ProgramModeType.p20
		
		DSKY_Key_Noun_Data = "72" : DSKY_Key_Verb_Data = "06" : DSKY_Prog_Data = "20"
		DSKY_Prog_Activity = 50 : DSKY_Verb_Flash = True : DSKY_Noun_Flash = True
		DSKY_Activity_Light = 0 : DSKY_Activity_Next_Flash = 0
		PThrustAvgCount = 5
		
		Program_Message("P20 " & LanguageStrings.AstrPMStarted, 1000, &HFF000000, &HFF00FF00)
		Store_DSKY_State()
		
		Main_Display.DSKYStartProgram.Enabled = True
		
	End Sub
	

End Module
