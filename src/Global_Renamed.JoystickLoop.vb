' Polls the selected game controller in a loop and mirrors its axes, buttons and point-of-view hat
' onto the JoystickAssign form. The remaining routines are flight helpers: a movement-speed ramp,
' P64 tracking-line recomputation, fixed-width crater and landing-site file loading, angle
' wrapping, magnitude clamping, material shading by a factor, and periodic telemetry lines.
' Main_Loop_Joy repeats until Escape is pressed or ImDoneJoy is set, and calls Init_Joysticks
' whenever NumJoy is zero. State is shared through module globals such as CurrentJoy/LastJoy,
' MovementCount and the ai accumulator. File number 65 is opened and closed locally, while file 88
' must already be open before Telemetry_Output runs.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module Global_Renamed


	Public Sub Main_Loop_Joy()
		
		Do 
			' Pumping window messages at the top of each pass keeps the form responsive, so its
			' handlers can change the selection or set ImDoneJoy between polls.
			System.Windows.Forms.Application.DoEvents()
			Dim i As Integer
			
			If NumJoy > 0 Then
				
				' The device number is the leading two characters of the selected combo entry plus
				' one. For example, an entry starting "0 " gives Val 0 and device 1, and "12"
				' gives device 13.
				CurrentJoy = 1 + Val(Left(VB6.GetItemString(JoystickAssign.Combo1, JoystickAssign.Combo1.SelectedIndex), 2))
				
                ' A leading "-1" in the entry would yield zero, which falls back to the first
                ' device.
                If CurrentJoy = 0 Then CurrentJoy = 1
                ' The check boxes and button indicators are rebuilt only when the selected device
                ' changes. FromSub stays True until the rebuild ends.
                If LastJoy <> CurrentJoy Then
                    JoystickAssign.Option2(0).Checked = True
                    FromSub = True
                    ' Each of the eight axis slots takes the first assignment in this chain that
                    ' uses it on this device. A matching assignment with Reverse zero leaves the
                    ' box as it was, and only slots with no match are unchecked.
                    For i = 0 To 7
                        If JoyPitch.Axis = i And JoyPitch.JoyNum = CurrentJoy Then
                            If JoyPitch.Reverse <> 0 Then JoystickAssign.Check1(i).CheckState = CheckState.Checked
                        ElseIf JoyRoll.Axis = i And JoyRoll.JoyNum = CurrentJoy Then
                            If JoyRoll.Reverse <> 0 Then JoystickAssign.Check1(i).CheckState = CheckState.Checked
                        ElseIf JoyYaw.Axis = i And JoyYaw.JoyNum = CurrentJoy Then
                            If JoyYaw.Reverse <> 0 Then JoystickAssign.Check1(i).CheckState = CheckState.Checked
                        ElseIf JoyThrottle.Axis = i And JoyThrottle.JoyNum = CurrentJoy Then
                            If JoyThrottle.Reverse <> 0 Then JoystickAssign.Check1(i).CheckState = CheckState.Checked
                        ElseIf JoyTranslateX.Axis = i And JoyTranslateX.JoyNum = CurrentJoy Then
                            If JoyTranslateX.Reverse <> 0 Then JoystickAssign.Check1(i).CheckState = CheckState.Checked
                        ElseIf JoyTranslateY.Axis = i And JoyTranslateY.JoyNum = CurrentJoy Then
                            If JoyTranslateY.Reverse <> 0 Then JoystickAssign.Check1(i).CheckState = CheckState.Checked
                        ElseIf JoyTranslateZ.Axis = i And JoyTranslateZ.JoyNum = CurrentJoy Then
                            If JoyTranslateZ.Reverse <> 0 Then JoystickAssign.Check1(i).CheckState = CheckState.Checked
                        Else
                            JoystickAssign.Check1(i).CheckState = CheckState.Unchecked
                        End If
                    Next i
                    ' All 28 button indicators are hidden here and re-shown further down, up to
                    ' the count the device reports.
                    For i = 1 To 28
                        JoystickAssign.Option2(i - 1).Visible = False
                    Next i

                    ' The POV box is ticked only when KeyPOV is bound to the device now selected.
                    If KeyPOV.JoyNum = CurrentJoy Then
                        JoystickAssign.Check2.CheckState = CheckState.Checked
                    Else
                        JoystickAssign.Check2.CheckState = CheckState.Unchecked
                    End If

                    FromSub = False
                    LastJoy = CurrentJoy
                End If
				
				' Checking the flag again here stops the routine before the device is read if the
				' form closed during the DoEvents above.
				If ImDoneJoy Then Exit Sub
				GetJoyData(CurrentJoy)
				System.Windows.Forms.Application.DoEvents()

                Dim InputValue, Min1, Max1, Min2, Max2, Pitch_Value, Roll_Value, Throttle_Value As Single
                Dim Yaw_Value, TranX_Value, TranY_Value, TranZ_Value, Slider1_Value As Single
                Dim Button_Value() As Byte
                Dim POV() As Integer
                Dim Slider_Value() As Integer

                ' Raw axes are divided by 10000 and passed through Rescale with equal 0..1 ranges.
                ' A ticked reverse box mirrors the result, so a raw 2500 gives 0.25, or 0.75 when
                ' reversed. Check box index order is X, Y, Z, Rx, Ry, Rz, slider 0, slider 1.
                InputValue = Jstate.X / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(0).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                Pitch_Value = InputValue

                InputValue = Jstate.Y / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(1).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                Roll_Value = InputValue

                InputValue = Jstate.Z / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(2).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                Throttle_Value = InputValue

                InputValue = Jstate.Rx / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(3).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                Yaw_Value = InputValue

                InputValue = Jstate.Ry / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(4).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                TranY_Value = InputValue

                InputValue = Jstate.Rz / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(5).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                TranX_Value = InputValue

                ' Both slider entries are read by index, so the returned array needs at least two
                ' elements.
                Slider_Value = Jstate.GetSlider

                InputValue = Slider_Value(0) / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(6).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                TranZ_Value = InputValue

                InputValue = Slider_Value(1) / 10000
                Min1 = 0 : Max1 = 1 : Min2 = 0 : Max2 = 1
                InputValue = Rescale(Min1, Max1, Min2, Max2, InputValue)
                If JoystickAssign.Check1(7).CheckState = CheckState.Checked Then InputValue = 1 - InputValue
                Slider1_Value = InputValue

                ' Each bar's width is its value times the width of its track. For example, 0.25 on
                ' a 200-wide track draws 50.
                JoystickAssign.Picture6(0).Width = pitch_value * JoystickAssign.Picture5(0).Width
                JoystickAssign.Picture6(1).Width = roll_value * JoystickAssign.Picture5(1).Width
                JoystickAssign.Picture6(2).Width = throttle_value * JoystickAssign.Picture5(2).Width
                JoystickAssign.Picture6(3).Width = yaw_value * JoystickAssign.Picture5(3).Width
                JoystickAssign.Picture6(4).Width = trany_value * JoystickAssign.Picture5(4).Width
                JoystickAssign.Picture6(5).Width = tranx_value * JoystickAssign.Picture5(5).Width
                JoystickAssign.Picture6(6).Width = tranz_value * JoystickAssign.Picture5(6).Width
                JoystickAssign.Picture6(7).Width = slider1_value * JoystickAssign.Picture5(7).Width

                ' A button counts as pressed when bit &H80 of its byte is set. Pressed indicators
                ' turn red and are checked, and as radio buttons the last pressed one in the scan
                ' stays checked. The scan stops after index 27, the last indicator.
                Button_Value = Jstate.GetButtons
                i = 0
                For Each Button_On As Byte In Button_Value
                    If Button_On And &H80 Then
                        JoystickAssign.Option2(i).BackColor = System.Drawing.Color.Red
                        JoystickAssign.Option2(i).Checked = True

                    Else
                        JoystickAssign.Option2(i).BackColor = System.Drawing.SystemColors.Control
                    End If
                    i = i + 1
                    If i > 27 Then Exit For
                Next

                ' JoyButtonNum is indexed from zero per device, hence CurrentJoy - 1. The cap of
                ' 28 matches the number of indicators.
                Dim ButtonNum As Integer = JoyButtonNum(CurrentJoy - 1)
                If ButtonNum > 28 Then ButtonNum = 28
                For i = 1 To ButtonNum
                    JoystickAssign.Option2(i - 1).Visible = True
                Next i
                JoystickAssign.Check2.Visible = True

                ' All nine hat images are hidden so that at most one shows after the Select Case
                ' below.
                For i = 0 To 8
                    JoystickAssign.Image1(i).Visible = False
                Next i

                POV = Jstate.GetPointOfView

                JoystickAssign.Text1.Text = POV(0)

                ' The first hat reads -1 when centred (image 0) and otherwise in hundredths of a
                ' degree. Each 4500 step selects the next image, so 9000 shows image 3. Any value
                ' between these steps shows no image.
                Select Case POV(0)
                    Case -1
                        JoystickAssign.Image1(0).Visible = True
                    Case 0
                        JoystickAssign.Image1(1).Visible = True
                    Case 4500
                        JoystickAssign.Image1(2).Visible = True
                    Case 9000
                        JoystickAssign.Image1(3).Visible = True
                    Case 13500
                        JoystickAssign.Image1(4).Visible = True
                    Case 18000
                        JoystickAssign.Image1(5).Visible = True
                    Case 22500
                        JoystickAssign.Image1(6).Visible = True
                    Case 27000
                        JoystickAssign.Image1(7).Visible = True
                    Case 31500
                        JoystickAssign.Image1(8).Visible = True
                End Select
				
				System.Windows.Forms.Application.DoEvents()
				
				' After the axes are refreshed, any control with no device or no axis (-1) is held
				' at the centre value 0.5.
				GetJoyAxisData()
				If JoyPitch.JoyNum = - 1 Or JoyPitch.Axis = - 1 Then JoyPitch.Value = 0.5
				If JoyRoll.JoyNum = - 1 Or JoyRoll.Axis = - 1 Then JoyRoll.Value = 0.5
				If JoyYaw.JoyNum = - 1 Or JoyYaw.Axis = - 1 Then JoyYaw.Value = 0.5
				If JoyTranslateX.JoyNum = - 1 Or JoyTranslateX.Axis = - 1 Then JoyTranslateX.Value = 0.5
				If JoyTranslateY.JoyNum = - 1 Or JoyTranslateY.Axis = - 1 Then JoyTranslateY.Value = 0.5
				If JoyTranslateZ.JoyNum = - 1 Or JoyTranslateZ.Axis = - 1 Then JoyTranslateZ.Value = 0.5
				
				
			Else
				' With no devices, every indicator is hidden and Init_Joysticks is retried on each
				' pass until a device appears.
				JoystickAssign.Check2.Visible = False
                For i = 0 To 8
                    JoystickAssign.Image1(i).Visible = False
                Next i
                For i = 0 To 27
                    JoystickAssign.Option2(i).Visible = False
                Next i
				
				Init_Joysticks()
				System.Windows.Forms.Application.DoEvents()
				
			End If
			
			' The preview is redrawn on every pass, whether or not a device is present.
			Draw_Joy_LM()
			
		Loop Until InputEngine.IsKeyPressed(MTV3D65.CONST_TV_KEY.TV_KEY_ESCAPE) Or ImDoneJoy
		
	End Sub
	
	''' <summary>
	''' While MovementCommand is set, each call grows MovementCount by factor times count divided by
	''' FPS, which is roughly that factor per second. Factor 1 applies below MovementBreak, factor 2
	''' above it, each with its own cap. For example, count 1, factor 2 and 50 FPS give 1.04. The
	''' flag is cleared on each call, so the caller must set it again every frame to keep
	''' accelerating.
	''' </summary>
	Public Sub Movement_Multiply()
		If MovementCommand Then
			If MovementCount < MovementBreak Then
                MovementCount = MovementCount + MovementFactor1 * MovementCount / publicFPS
				If MovementCount > MaxMovement1 Then
					MovementCount = MaxMovement1
				End If
			Else
                MovementCount = MovementCount + MovementFactor2 * MovementCount / publicFPS
				If MovementCount > MaxMovement2 Then
					MovementCount = MaxMovement2
				End If
			End If
			MovementMultiplier = MovementCount
			MovementCommand = False
		Else
			' Without a command the multiplier is neutral and the ramp restarts from
			' StartMovementSpeed.
			MovementMultiplier = 1
			MovementCount = StartMovementSpeed
		End If
	End Sub
	
	Public Sub P64_Recompute_Tracking_Line()
		' Both time arguments are passed in tenths of a second: elapsed time (total minus
		' time-to-go) and total time.
		Tracking_Powered_P64(PoweredLineInitialP64, AscentState, 10 * (P64TotalTime - P64FlightTGO), P64TotalTime * 10)
	End Sub
	
	''' <summary>
	''' The shift's sign picks a 2-second step, with zero treated as positive. A negative shift
	''' lengthens TGO, the total time and TimeTGO by 2 s, and a positive one shortens them. The
	''' tracking line is then rebuilt using TimeTGO's seconds, not P64FlightTGO.
	''' </summary>
	Public Sub P64_Tracking_Update_LPD(ByRef InplaneShiftVal As Single)
		Dim TimeAdjustment As Single
		
		If InplaneShiftVal < 0 Then
			TimeAdjustment = -2
		Else
			TimeAdjustment = 2
		End If
		
		P64FlightTGO = P64FlightTGO - TimeAdjustment
		
		P64TotalTime = P64TotalTime - TimeAdjustment
		
		TimeTGO.SecondsD = TimeTGO.SecondsD - TimeAdjustment
        Init_Timer_Structures(TimeTGO)

		
		Tracking_Powered_P64(PoweredLineInitialP64, AscentState, 10 * (P64TotalTime - TimeTGO.SecondsD), P64TotalTime * 10)
		
	End Sub
	
	''' <summary>
	''' Crater lines are fixed-width: name in columns 1-19, latitude in 20-24, longitude in 26-31,
	''' diameter in 33-38. NumCraters ends as the index of the last line read, one less than the
	''' count, and stays unchanged for an empty file. i starts at the Integer default of 0.
	''' </summary>
	Public Sub Read_Craters_and_Features()
		Dim i As Integer
		Dim TempString As String
		FileOpen(65, MainPath & "\craters.txt", OpenMode.Input)
		
		Do Until EOF(65)
            TempString = LineInput(65)
            Craters(i).Name = Trim(Left(TempString, 19))
            Craters(i).LatS = Trim(Mid(TempString, 20, 5))
            Craters(i).LonS = Trim(Mid(TempString, 26, 6))
            Craters(i).Diameter = Mid(TempString, 33, 6)
            Calculate_Radians_from_Lat_Long(Craters(i).LatS, Craters(i).LonS, Craters(i).Lat, Craters(i).Long_Renamed)
            NumCraters = i
            i = i + 1
		Loop 
		FileClose(65)
		
		
		
		' Exactly six landing-site lines are read into indices 0 to 5, using name columns 1-10,
		' latitude 11-20 and longitude 23-32. Each site gets a diameter of 1.
		FileOpen(65, MainPath & "\apollolandingsites.txt", OpenMode.Input)
		
		i = 0
		Do
            TempString = LineInput(65)
            LandingSites(i).Name = Trim(Left(TempString, 10))
            LandingSites(i).LatS = Trim(Mid(TempString, 11, 10))
            LandingSites(i).LonS = Trim(Mid(TempString, 23, 10))
            LandingSites(i).Diameter = 1
            Calculate_Radians_from_Lat_Long(LandingSites(i).LatS, LandingSites(i).LonS, LandingSites(i).Lat, LandingSites(i).Long_Renamed)

            i = i + 1
		Loop While i <= 5
		FileClose(65)
		
	End Sub
	
	
    ''' <summary>
    ''' The angle is wrapped by one turn at most: -1 becomes about 5.283 and 7 becomes about 0.717.
    ''' Angles more than one turn outside the range stay outside it.
    ''' </summary>
    Public Function Set_in_2PI(ByRef AngleIn As Single) As Single
        Dim ReturnVal As Single = AngleIn
        If AngleIn > 6.2831855F Then ReturnVal = AngleIn - 6.2831855F
        If AngleIn < 0 Then ReturnVal = AngleIn + 6.2831855F
        Return ReturnVal
    End Function

	Public Sub Set_Reference_Location()
		
		' In spot view, LocationNums 0-3 choose the ascent stage, CSM, descent stage or Moon
		' centre. Any other value leaves ReferenceLocation unchanged.
		If SpotView Then
			Select Case LocationNums
				Case 0
					ReferenceLocation = AscentState.Location
				Case 1
					ReferenceLocation = CSMState.Location
				Case 2
					ReferenceLocation = DescentState.Location
				Case 3
					ReferenceLocation = CenterOfMoon
            End Select
        Else
            ReferenceLocation = AscentState.Location
        End If
		
	End Sub
	
    Public Function SLD(ByRef TemDBL As Decimal) As Decimal
        Dim ReturnVal As Decimal = TemDBL
        ' Magnitudes below 1e-11 snap to zero, and magnitudes above 1e10 clamp to ±1e10 with the
        ' sign kept, so 3e10 becomes 1e10.
        If System.Math.Abs(TemDBL) < 0.00000000001 Then ReturnVal = 0
        If System.Math.Abs(TemDBL) > 10000000000.0# Then
            If TemDBL < 0 Then
                ReturnVal = -10000000000D
            Else
                ReturnVal = 10000000000D
            End If
        End If
        Return ReturnVal
    End Function
    ''' <summary>
    ''' Diffuse and specular colours are blended between the original material's values and its
    ''' ambient values (plus 0.1 for diffuse) by MultFact. The result is written to a separate
    ''' material with alpha 1, so repeated calls do not compound. For example, ambient r 0.2,
    ''' diffuse r 0.8 and factor 0.5 give 0.3 + 0.5 × 0.5 = 0.55. Factor 1 restores the original
    ''' colours.
    ''' </summary>
    Public Sub Sunline_Material_Modification( _
     ByRef MaterialtoModify As Integer, _
     ByRef OriginalMaterial As Integer, _
     ByRef MultFact As Single _
    )

        Dim TempAmbient, TempDiffuse, TempSpecular As MTV3D65.TV_COLOR

        TempAmbient = MatFactory.GetAmbient(OriginalMaterial)
        TempDiffuse = MatFactory.GetDiffuse(OriginalMaterial)
        TempSpecular = MatFactory.GetSpecular(OriginalMaterial)

        TempDiffuse.r = TempAmbient.r + 0.1F + (MultFact * (TempDiffuse.r - TempAmbient.r - 0.1F))
        TempDiffuse.g = TempAmbient.g + 0.1F + (MultFact * (TempDiffuse.g - TempAmbient.g - 0.1F))
        TempDiffuse.b = TempAmbient.b + 0.1F + (MultFact * (TempDiffuse.b - TempAmbient.b - 0.1F))

        TempSpecular.r = TempAmbient.r + (MultFact * (TempSpecular.r - TempAmbient.r))
        TempSpecular.g = TempAmbient.g + (MultFact * (TempSpecular.g - TempAmbient.g))
        TempSpecular.b = TempAmbient.b + (MultFact * (TempSpecular.b - TempAmbient.b))

        MatFactory.SetDiffuse(MaterialtoModify, TempDiffuse.r, TempDiffuse.g, TempDiffuse.b, 1)
        MatFactory.SetSpecular(MaterialtoModify, TempSpecular.r, TempSpecular.g, TempSpecular.b, 1)

    End Sub

    ''' <summary>
    ''' Holds the time accumulated since the last telemetry line was written.
    ''' </summary>
    Dim ai As Single
    Public Sub Telemetry_Output()
        Dim TempOut As String
        Dim i As Integer
        Dim s(30) As String
        TempOut = ""

        ' The format has separate positive and negative sections of fixed width, so the columns
        ' line up from row to row.
        Dim TempString1 As String = " 00000000.00000  ;-00000000.00000  "

        ' TimerDif accumulates until it exceeds TelemetryOn. The first field is that interval, not
        ' absolute time, and resetting to zero discards any overshoot.
        ai = ai + TimerDif
        If ai > TelemetryOn Then

            s(1) = VB6.Format(ai, TempString1)
            ' Attitude angles, rates and accelerations are stored in radians and converted to
            ' degrees here.
            s(2) = VB6.Format(AscentState.Pitch * 57.29578F, TempString1)
            s(3) = VB6.Format(AscentState.Roll * 57.29578F, TempString1)
            s(4) = VB6.Format(AscentState.Yaw * 57.29578F, TempString1)
            s(5) = VB6.Format(AscentState.VPitch * 57.2957795130823D, TempString1)
            s(6) = VB6.Format(AscentState.VRoll * 57.2957795130823D, TempString1)
            s(7) = VB6.Format(AscentState.VYaw * 57.2957795130823D, TempString1)

            s(8) = VB6.Format(AscentState.APitch * 57.2957795130823D, TempString1)
            s(9) = VB6.Format(AscentState.ARoll * 57.2957795130823D, TempString1)
            s(10) = VB6.Format(AscentState.AYaw * 57.2957795130823D, TempString1)

            s(11) = VB6.Format(AscentState.vx, TempString1)
            s(12) = VB6.Format(AscentState.vY, TempString1)
            s(13) = VB6.Format(AscentState.vZ, TempString1)

            s(14) = VB6.Format(AscentState.aX, TempString1)
            s(15) = VB6.Format(AscentState.aY, TempString1)
            s(16) = VB6.Format(AscentState.aZ, TempString1)

            s(17) = VB6.Format(AscentState.RadialV, TempString1)
            s(18) = VB6.Format(AscentState.HorizontalV, TempString1)
            s(19) = VB6.Format(AscentState.TotalV, TempString1)
            s(20) = VB6.Format(AscentState.TotalDeltaV, TempString1)

            s(21) = VB6.Format(AscentState.Altitude, TempString1)
            s(22) = VB6.Format(AscentState.DistancetoCenterofMoon, TempString1)
            s(23) = VB6.Format(AscentState.AngleFromLandingSite * 57.2957795130823D, TempString1)

            s(24) = VB6.Format(AscentState.Mass, TempString1)

            For i = 1 To 24
                TempOut = TempOut + s(i)
            Next

            ' All 24 fields are joined into one line on file number 88, which must already be open
            ' for output.
            PrintLine(88, TempOut)

            ai = 0
        End If
    End Sub
End Module
