' Works out per-axis attitude errors for the reaction control thrusters and the attitude
' indicator. It also holds general game helpers: value rescaling, restoring saved settings,
' restarting, screen bounds checks, distance scaling, stopping timers and sounds, undocking, and
' clearing the previous mission's objects. Each angle routine reads the shared AngVelRoll,
' AngVelPitch and AngVelYaw records, sets their RelativeAngleRequested values, and ends by turning
' each one into an AError value clamped to 0.35–0.65. The staged routine also drives the shared
' RCSDAPStatus flags and RCSDAPHold, so successive calls step through roll, yaw, pitch and a final
' roll before it switches itself into hold.
Option Strict Off
Option Explicit On

Imports MTV3D65
Imports UpgradeSupport.TVGlobals
Imports VB = Microsoft.VisualBasic
Imports System.IO
Partial Module Global_Renamed


    ' New LM Descent part

    'regular race START and FiNISH meshes

    '
    ' 2.0.5k  To use Vertical Yaw or Lander Yaw
    '
    '
    ' 2.0.6      Need to see if we have to check these
    '

    '
    ' 2.0.6r ... for the Surveyor ...
    '

    Public Sub RCS_Calculate_Angle_Requested_DAP_Old()
        ' The pivot's world positions for its local X and Y unit points give its current
        ' orientation; the signs of their components pick ReverseYaw, which sets the pitch error's
        ' sign below.
        Dim CameraPivotCurrentX_Vector As TV_3DVECTOR
        Dim CameraPivotCurrentY_Vector As TV_3DVECTOR
        Dim CameraPivotCurrentZ_Vector As TV_3DVECTOR
        CameraPivotCurrentX_Vector = CameraPivot.GetWorldPosition(Vector3(1, 0, 0))
        CameraPivotCurrentY_Vector = CameraPivot.GetWorldPosition(Vector3(0, 1, 0))
        CameraPivotCurrentZ_Vector = CameraPivot.GetWorldPosition(Vector3(0, 0, 1))
        Dim ReverseYaw As Integer

        ' ReverseYaw is +1 when Y.y is below zero and X.x is at or below zero, or when Y.y is zero
        ' or above and X.x is above zero; the other two combinations give -1.
        If (CameraPivotCurrentY_Vector.y < 0) Then
            If (CameraPivotCurrentX_Vector.x <= 0) Then
                ReverseYaw = 1
            Else
                ReverseYaw = -1
            End If
        Else
            If (CameraPivotCurrentX_Vector.x <= 0) Then
                ReverseYaw = -1
            Else
                ReverseYaw = 1
            End If
        End If
        ' While not holding, the RCSDAPStatus flags form a sequence: Roll1, then Yaw, then Pitch,
        ' then Roll2. Each call runs only the first unfinished stage, and a flag set true here
        ' changes the stage only on the next call.
        If (RCSDAPHold = False) Then
            Dim LocalYawFinalAngle As Single
            If (RCSDAPStatus.Roll1 = False) Then
                ' Clearing the later flags restarts the sequence whenever Roll1 is false. Roll is
                ' driven to zero from InternalAnglesRoll, and the stage ends when the error is
                ' under 0.004363 rad, about a quarter degree.
                RCSDAPStatus.Pitch = False
                RCSDAPStatus.Yaw = False
                RCSDAPStatus.Roll2 = False
                AngVelRoll.RelativeAngleRequested = -Difference_of_two_Angles(0, CSng(InternalAnglesRoll))
                If (System.Math.Abs(AngVelRoll.RelativeAngleRequested) < 0.004363323129985825) Then
                    RCSDAPStatus.Roll1 = True
                End If
                ScreenBuf("Rolling 1...", AngVelRoll.Angle * TV_180_DIVPI, CStr(-1), -1, BLACK, 0, 0)
            ElseIf (RCSDAPStatus.Yaw = False) Then
                AngVelRoll.RelativeAngleRequested = -Difference_of_two_Angles(0, CSng(InternalAnglesRoll))
                ' Roll is still held toward zero. 4.712388980384685 is 3π/2, so when the requested
                ' final roll lies between π/2 and 3π/2 the yaw target is turned by π; a yaw
                ' request of 0.5 becomes 0.5 + π.
                If (AngVelRoll.FinalAngleRequested > TV_2PI / 4 And AngVelRoll.FinalAngleRequested < 4.712388980384685) Then
                    LocalYawFinalAngle = (AngVelYaw.FinalAngleRequested + TV_2PI / 2)
                Else
                    LocalYawFinalAngle = (AngVelYaw.FinalAngleRequested)
                End If
                AngVelYaw.RelativeAngleRequested = -Difference_of_two_Angles(LocalYawFinalAngle, AngVelYaw.Angle)
                ' This tolerance is about half a degree. When the stage finishes, the yaw's
                ' internal angle is saved so the pitch stage can hold yaw there.
                If (System.Math.Abs(AngVelYaw.RelativeAngleRequested) < 0.00872664625997165) Then
                    AngVelYaw.FinalInternalAngleRequested = CSng(AngVelYaw.InternalAngle)
                    RCSDAPStatus.Yaw = True
                End If
                ScreenBuf("Yawing...", AngVelYaw.RelativeAngleRequested * TV_180_DIVPI, CStr(-1), -1, BLACK, 0, 0)
                ScreenBuf("Yaw=", AngVelYaw.Angle * TV_180_DIVPI, CStr(-1), -1, BLACK, 0, 0)
                If (AngVelYaw.RelativeAngleRequested < 0) Then
                    ScreenBuf("YIKES", AngVelYaw.RelativeAngleRequested * TV_180_DIVPI, CStr(-1), -1, BLACK, 0, 0)
                End If
            ElseIf (RCSDAPStatus.Pitch = False) Then
                ' Roll is kept at zero and yaw at the saved internal angle while pitching. The
                ' pitch error takes the ReverseYaw sign instead of a fixed one.
                AngVelRoll.RelativeAngleRequested = -Difference_of_two_Angles(0, CSng(InternalAnglesRoll))
                AngVelYaw.RelativeAngleRequested = -Difference_of_two_Angles(AngVelYaw.FinalInternalAngleRequested, CSng(AngVelYaw.InternalAngle))
                AngVelPitch.RelativeAngleRequested = ReverseYaw * Difference_of_two_Angles(AngVelPitch.FinalAngleRequested, AngVelPitch.Angle)
                If (System.Math.Abs(AngVelPitch.RelativeAngleRequested) < 0.00872664625997165) Then
                    RCSDAPStatus.Pitch = True
                End If
                ScreenBuf("Pitching...", AngVelPitch.RelativeAngleRequested * TV_180_DIVPI, CStr(-1), -1, BLACK, 0, 0)
            Else
                ' In the final stage all three axes track their final requests at once, and yaw's
                ' sign flips while the current roll is between π/2 and 3π/2.
                AngVelPitch.RelativeAngleRequested = -Difference_of_two_Angles(AngVelPitch.FinalAngleRequested, AngVelPitch.Angle)
                If (AngVelRoll.Angle > TV_2PI / 4 And AngVelRoll.Angle < 4.712388980384685) Then
                    AngVelYaw.RelativeAngleRequested = Difference_of_two_Angles(AngVelYaw.FinalAngleRequested, AngVelYaw.Angle)
                Else
                    AngVelYaw.RelativeAngleRequested = -Difference_of_two_Angles(AngVelYaw.FinalAngleRequested, AngVelYaw.Angle)
                End If
                AngVelRoll.RelativeAngleRequested = -Difference_of_two_Angles(AngVelRoll.FinalAngleRequested, AngVelRoll.Angle)
                ' TV_PI/90 is two degrees. Reaching it clears the DSKY routine, stops thrusting,
                ' sets the finished flag and turns on RCSDAPHold, so later calls take the hold
                ' branch.
                If (System.Math.Abs(AngVelRoll.RelativeAngleRequested) < TV_PI / 90) Then
                    RCSDAPStatus.Roll2 = True
                    DSKY.DSKYRoutine = 0
                    PerformRCSThrusting = False
                    RCSDAPHold = True
                    PerformRCSThrustingFinished = True
                End If
                ScreenBuf("Roll 2...", AngVelRoll.Angle * TV_180_DIVPI, CStr(-1), -1, BLACK, 0, 0)
            End If
        Else
            ' The hold branch keeps correcting all three axes toward their final requests on every
            ' call, with the same roll-based yaw flip and ReverseYaw pitch sign.
            AngVelPitch.RelativeAngleRequested = ReverseYaw * Difference_of_two_Angles(AngVelPitch.FinalAngleRequested, AngVelPitch.Angle)
            AngVelRoll.RelativeAngleRequested = -Difference_of_two_Angles(AngVelRoll.FinalAngleRequested, AngVelRoll.Angle)
            If (AngVelRoll.Angle > TV_2PI / 4 And AngVelRoll.Angle < 4.712388980384685) Then
                AngVelYaw.RelativeAngleRequested = Difference_of_two_Angles(AngVelYaw.FinalAngleRequested, AngVelYaw.Angle)
            Else
                AngVelYaw.RelativeAngleRequested = -Difference_of_two_Angles(AngVelYaw.FinalAngleRequested, AngVelYaw.Angle)
            End If
        End If
        ' AError is 0.5 plus half the relative error, clamped to 0.35–0.65, so errors beyond ±0.3
        ' saturate. For example, 0.2 gives 0.6; 0.5 gives 0.75, which clamps to 0.65; -1 gives 0,
        ' which clamps to 0.35.
        AngVelRoll.AError = 0.5 + 0.5 * AngVelRoll.RelativeAngleRequested
        If (AngVelRoll.AError > 0.65) Then AngVelRoll.AError = 0.65
        If (AngVelRoll.AError < 0.35) Then AngVelRoll.AError = 0.35
        AngVelPitch.AError = 0.5 + 0.5 * AngVelPitch.RelativeAngleRequested
        If (AngVelPitch.AError > 0.65) Then AngVelPitch.AError = 0.65
        If (AngVelPitch.AError < 0.35) Then AngVelPitch.AError = 0.35
        AngVelYaw.AError = 0.5 + 0.5 * AngVelYaw.RelativeAngleRequested
        If (AngVelYaw.AError > 0.65) Then AngVelYaw.AError = 0.65
        If (AngVelYaw.AError < 0.35) Then AngVelYaw.AError = 0.35
    End Sub

    ''' <summary>
    ''' Rotates the pitch and yaw errors into the roll frame, and lets attitude-hold values replace
    ''' the requested angles when the PGNS switch is on.
    ''' </summary>
    Public Sub RCS_Calculate_Angle_Requested_older()
        Dim RollError As Single
        Dim PitchError As Single
        Dim YawError As Single
        Dim CosRollAngle As Decimal
        Dim SinRollAngle As Decimal
        RollError = -Difference_of_two_Angles(AngVelRoll.FinalAngleRequested, AngVelRoll.Angle)
        PitchError = Difference_of_two_Angles(AngVelPitch.FinalAngleRequested, AngVelPitch.Angle)
        Dim RollAngle As Decimal
        ' Here the yaw error is the final request itself, not a difference from the current yaw.
        YawError = AngVelYaw.FinalAngleRequested
        RollAngle = CDec(AngVelRoll.Angle)
        SinRollAngle = System.Math.Sin(RollAngle)
        CosRollAngle = System.Math.Cos(RollAngle)
        If (Switch_PGNS.SwitchOn = 1) Then
            ' Any axis whose AngleAttitudeHold is not the -9999 marker uses that hold value. Roll
            ' and pitch then become plain subtractions from the current angle.
            If (AngVelRoll.AngleAttitudeHold <> -9999) Then
                RollError = AngVelRoll.AngleAttitudeHold - AngVelRoll.Angle
            End If
            If (AngVelPitch.AngleAttitudeHold <> -9999) Then
                PitchError = AngVelPitch.AngleAttitudeHold - AngVelPitch.Angle
            End If
            If (AngVelYaw.AngleAttitudeHold <> -9999) Then
                YawError = AngVelYaw.AngleAttitudeHold
            End If
        End If
        AngVelRoll.RelativeAngleRequested = RollError
        ' This rotates the errors by roll angle r: pitch' = P·cos r − Y·sin r, and yaw' = P·sin r
        ' + Y·cos r. At r = π/2, pitch' becomes −Y and yaw' becomes P; at r = 0 both are
        ' unchanged.
        AngVelPitch.RelativeAngleRequested = PitchError * CosRollAngle - YawError * SinRollAngle
        AngVelYaw.RelativeAngleRequested = PitchError * SinRollAngle + YawError * CosRollAngle

        AngVelRoll.AError = 0.5 + 0.5 * AngVelRoll.RelativeAngleRequested
        If (AngVelRoll.AError > 0.65) Then AngVelRoll.AError = 0.65
        If (AngVelRoll.AError < 0.35) Then AngVelRoll.AError = 0.35
        AngVelPitch.AError = 0.5 + 0.5 * AngVelPitch.RelativeAngleRequested
        If (AngVelPitch.AError > 0.65) Then AngVelPitch.AError = 0.65
        If (AngVelPitch.AError < 0.35) Then AngVelPitch.AError = 0.35
        AngVelYaw.AError = 0.5 + 0.5 * AngVelYaw.RelativeAngleRequested
        If (AngVelYaw.AError > 0.65) Then AngVelYaw.AError = 0.65
        If (AngVelYaw.AError < 0.35) Then AngVelYaw.AError = 0.35
    End Sub

    Public Sub RCS_Calculate_Angle_Requested()
        ' On Error Resume Next makes a failing statement fall through to the next one, so that
        ' axis can keep its previous request.
        On Error Resume Next
        ' A final request of -9999 leaves the roll request, and below it the pitch request, as the
        ' previous call set it. Yaw has no such check.
        If (AngVelRoll.FinalAngleRequested <> -9999) Then
            AngVelRoll.RelativeAngleRequested = -Difference_of_two_Angles(AngVelRoll.FinalAngleRequested, AngVelRoll.Angle)

        End If

        If (AngVelPitch.FinalAngleRequested <> -9999) Then
            AngVelPitch.RelativeAngleRequested = Difference_of_two_Angles(AngVelPitch.FinalAngleRequested, AngVelPitch.Angle)
        End If

        Dim CameraPivotCurrentY_Vector As TV_3DVECTOR
        CameraPivotCurrentY_Vector = CameraPivot.GetWorldPosition(Vector3(0, 1, 0))
        Dim YawAngle As Single
        Dim ReverseYaw As Integer
        ' With vertical yaw, the error is measured from VerticalAngle, and its sign follows the x
        ' component of the pivot's world Y point: positive x gives -1. Otherwise the ordinary yaw
        ' angle is used with a fixed sign of -1.
        If (UseVerticalYaw) Then
            YawAngle = AngVelYaw.VerticalAngle
            If (CameraPivotCurrentY_Vector.x > 0) Then
                ReverseYaw = -1
            Else
                ReverseYaw = 1
            End If
        Else
            YawAngle = AngVelYaw.Angle
            ReverseYaw = -1
        End If
        Dim WorldYawAngleError As Single
        WorldYawAngleError = ReverseYaw * Difference_of_two_Angles(AngVelYaw.FinalAngleRequested, YawAngle)
        AngVelYaw.RelativeAngleRequested = WorldYawAngleError

        AngVelRoll.AError = 0.5 + 0.5 * AngVelRoll.RelativeAngleRequested
        If (AngVelRoll.AError > 0.65) Then AngVelRoll.AError = 0.65
        If (AngVelRoll.AError < 0.35) Then AngVelRoll.AError = 0.35

        AngVelPitch.AError = 0.5 + 0.5 * AngVelPitch.RelativeAngleRequested
        If (AngVelPitch.AError > 0.65) Then AngVelPitch.AError = 0.65
        If (AngVelPitch.AError < 0.35) Then AngVelPitch.AError = 0.35

        AngVelYaw.AError = 0.5 + 0.5 * AngVelYaw.RelativeAngleRequested
        If (AngVelYaw.AError > 0.65) Then AngVelYaw.AError = 0.65
        If (AngVelYaw.AError < 0.35) Then AngVelYaw.AError = 0.35
    End Sub

    ''' <summary>
    ''' Works like the older rotating routine but without attitude hold; here the yaw error is the
    ''' negated difference between the final request and the current yaw, taken before the roll
    ''' rotation.
    ''' </summary>
    Public Sub FDAI_Calculate_Angle_Requested()
        Dim RollError As Single
        Dim PitchError As Single
        Dim YawError As Single
        Dim CosRollAngle As Decimal
        Dim SinRollAngle As Decimal
        RollError = -Difference_of_two_Angles(AngVelRoll.FinalAngleRequested, AngVelRoll.Angle)
        PitchError = Difference_of_two_Angles(AngVelPitch.FinalAngleRequested, AngVelPitch.Angle)
        Dim WorldYawAngleError As Single
        Dim RollAngle As Decimal
        WorldYawAngleError = AngVelYaw.FinalAngleRequested
        YawError = -Difference_of_two_Angles(WorldYawAngleError, AngVelYaw.Angle)
        RollAngle = CDec(AngVelRoll.Angle)
        SinRollAngle = System.Math.Sin(RollAngle)
        CosRollAngle = System.Math.Cos(RollAngle)
        AngVelRoll.RelativeAngleRequested = RollError
        AngVelPitch.RelativeAngleRequested = PitchError * CosRollAngle - YawError * SinRollAngle
        AngVelYaw.RelativeAngleRequested = PitchError * SinRollAngle + YawError * CosRollAngle

        AngVelRoll.AError = 0.5 + 0.5 * AngVelRoll.RelativeAngleRequested
        If (AngVelRoll.AError > 0.65) Then AngVelRoll.AError = 0.65
        If (AngVelRoll.AError < 0.35) Then AngVelRoll.AError = 0.35

        AngVelPitch.AError = 0.5 + 0.5 * AngVelPitch.RelativeAngleRequested
        If (AngVelPitch.AError > 0.65) Then AngVelPitch.AError = 0.65
        If (AngVelPitch.AError < 0.35) Then AngVelPitch.AError = 0.35

        AngVelYaw.AError = 0.5 + 0.5 * AngVelYaw.RelativeAngleRequested
        If (AngVelYaw.AError > 0.65) Then AngVelYaw.AError = 0.65
        If (AngVelYaw.AError < 0.35) Then AngVelYaw.AError = 0.35

    End Sub

    Public Sub Render_Bump_Rendersurface()
    End Sub

    'rescale a number between a range of numbers
    Public Function Rescale(ByRef StartOld As Single, ByRef EndOld As Single, ByRef StartNew As Single, ByRef EndNew As Single, ByRef OldVal As Single) As Single
        Dim NewVal, fraction As Single

        ' When the old endpoints are equal, the function returns 0 and does not divide by zero.
        If (EndOld = StartOld) Then
            Rescale = 0
        Else
            ' This is a linear map followed by a clamp into the new range, whichever way that
            ' range runs. For example, Rescale(0,10,100,200,5) gives 150; OldVal 12 gives 220,
            ' which clamps to 200.
            fraction = (OldVal - StartOld) / (EndOld - StartOld)
            NewVal = StartNew + fraction * (EndNew - StartNew)

            If (StartNew < EndNew) Then
                If (NewVal > EndNew) Then NewVal = EndNew
                If (NewVal < StartNew) Then NewVal = StartNew
            Else
                If (NewVal < EndNew) Then NewVal = EndNew
                If (NewVal > StartNew) Then NewVal = StartNew
            End If
            Rescale = NewVal
        End If
    End Function

    Public Sub Reset_to_old_Paramaters()
        '
        '   Just make our form advance ready to reflect the new change to the parameter
        '
        If CheckOldSimpleCockpit Then
            ' Each setting is restored only when its CheckOld flag is set, and the matching
            ' checkbox is then synced to the restored value.
            SimpleCockpit = OldSimpleCockpit
            If SimpleCockpit Then
                Advanced.Check1.CheckState = CheckState.Checked
            Else
                Advanced.Check1.CheckState = CheckState.Unchecked
            End If
        End If
        '
        '   Just make our form advance ready to reflect the new change to the parameter
        '
        If CheckOldTextureQuality Then
            TextureQuality = OldTextureQuality
            ' Only the qualities 0.25, 0.5, 0.75 and 1 move the slider, to positions 0–3; any
            ' other value leaves the slider where it was.
            Select Case TextureQuality
                Case 0.25
                    DriverDialog.HScroll1.Value = 0
                Case 0.5
                    DriverDialog.HScroll1.Value = 1
                Case 0.75
                    DriverDialog.HScroll1.Value = 2
                Case 1
                    DriverDialog.HScroll1.Value = 3
            End Select
        End If

        If CheckOldMoonTextureQuality Then
            MoonTextureQuality = OldMoonTextureQuality

            Select Case MoonTextureQuality
                Case 0.25
                    DriverDialog.HScroll3.Value = 0
                Case 0.5
                    DriverDialog.HScroll3.Value = 1
                Case 0.75
                    DriverDialog.HScroll3.Value = 2
                Case 1
                    DriverDialog.HScroll3.Value = 3
            End Select
        End If

        If CheckOldSimpleLM Then
            SimpleLM = OldSimpleLM
            If SimpleLM Then
                Advanced.Check2.CheckState = CheckState.Checked
            Else
                Advanced.Check2.CheckState = CheckState.Unchecked
            End If
        End If
    End Sub

    '   This re-starts the entire game

    Public Sub Restart_Eagle3D()
        Dim NormalShutdown As Boolean
        ' If the engine was started, everything is unloaded first; otherwise a normal shutdown is
        ' recorded and the dialog values are read before relaunching.
        If TVIntialized Then
            Unload_Everything()
        Else
            NormalShutdown = True
            INI.Write_Normal_Shutdown(NormalShutdown)
            Get_Driver_Dialog_Widget_Values()
        End If
        ' The new process runs the program from its folder under Mono, so the restart does not
        ' depend on the working directory. End then stops this process at once, and nothing after
        ' this call runs.
        System.Diagnostics.Process.Start("mono", """" & My.Application.Info.DirectoryPath & "/EagleLander3D.exe""")
        End
    End Sub

    'Facility to check to make sure that a vector (potential new location) is within the
    'bounds of the monitor so it can be seen by the user.
    Public Function Screen_Limit_Check(ByRef VtoCheckX As Single, ByRef VtoCheckY As Single) As Boolean
        On Error GoTo Screen_Limit_Check_Bad
        Screen_Limit_Check = False
        ' The bounds are strict, so a point at exactly 0, ScreenWidth or ScreenHeight counts as
        ' off screen; the error handler also returns False.
        If VtoCheckX > 0 And VtoCheckX < ScreenWidth Then
            If VtoCheckY > 0 And VtoCheckY < ScreenHeight Then
                Screen_Limit_Check = True
            Else
                Screen_Limit_Check = False
            End If
        Else
            Screen_Limit_Check = False
        End If
        Exit Function
Screen_Limit_Check_Bad:
        Screen_Limit_Check = False
    End Function

    Public Sub Set_Distance_Scales()
        Dim PovRDisplay As Single
        ' Above 10000, the scale drops 0.004 for each further 10000. For example, 50000 gives a
        ' display value of 5 and a scale of 1 − 0.004×4 = 0.984. At exactly 10000 both branches
        ' give 1.
        If PovREffective > 10000 Then
            PovRDisplay = (PovREffective / 10000)
            DistanceScale = 1 - 0.004 * (PovRDisplay - 1)
        Else
            DistanceScale = 1
        End If

        ' The same uniform scale goes to all three spacecraft meshes.
        CM.SetScale(DistanceScale, DistanceScale, DistanceScale)
        LMAscent.SetScale(DistanceScale, DistanceScale, DistanceScale)
        ' New LM Descent part
        LMDescent.SetScale(DistanceScale, DistanceScale, DistanceScale)
        ScreenBuf("PovREffective", PovREffective, CStr(RED), -1, BLACK, 0, 0)
        ScreenBuf("CameraDistance", CameraDistance, CStr(RED), -1, BLACK, 0, 0)
        ScreenBuf("DistanceScale", DistanceScale, CStr(RED), -1, BLACK, 0, 0)
    End Sub

    Public Sub Shadow_Warning_Message()
        If UseShadows Then
            If ShadowWarning Then
                ' The flag is cleared before the dialog, so the prompt appears once until
                ' ShadowWarning is set again. A Yes answer restarts the program.
                ShadowWarning = False
                Dim FinalMessage As String
                FinalMessage = "You have selected a hardware accelerated shadowing technique" & Chr(13)
                FinalMessage = FinalMessage & "Many older video adapters are not capable of properly performing this technique" & Chr(13)
                FinalMessage = FinalMessage & "and in some cases strange behavior or even a blank screen can occur " & Chr(13)
                FinalMessage = FinalMessage & Chr(13) & Chr(10)

                FinalMessage = FinalMessage & "To get the most reliable display from this enhanced mode, you should let" & Chr(13)
                FinalMessage = FinalMessage & "Eagle Lander 3D restart." & Chr(13)
                FinalMessage = FinalMessage & Chr(13) & Chr(10)

                FinalMessage = FinalMessage & "Would you like to quit now so Eagle Lander 3D can restart with this new technique?"
                Dim xxCounter As Integer
                xxCounter = MsgBox(FinalMessage, MsgBoxStyle.YesNo, "Enhanced Shadow Support")
                If xxCounter = MsgBoxResult.Yes Then
                    Restart_Eagle3D()
                End If
            End If
        End If
    End Sub

    Public Sub Turn_Off_All_Timers()
        Main_Display.ButtonTimer.Enabled = False
        Main_Display.DSKY_Display_Update.Enabled = False
        Main_Display.DSKYFlash.Enabled = False
        Main_Display.DSKYReset.Enabled = False
        Main_Display.DSKYStartProgram.Enabled = False
        Main_Display.Timer_Ascent_Particle.Enabled = False
        Main_Display.Timer_Test_Exit.Enabled = False
        Main_Display.Timer_Program_Message.Enabled = False
        Main_Display.Timer_Program_Message2.Enabled = False
        Main_Display.Timer_Replay.Enabled = False
        Main_Display.TimerAutoNode.Enabled = False
        Main_Display.TimerExplosion.Enabled = False
        Main_Display.TimerAverage.Enabled = False
        Main_Display.TimerKeyPress.Enabled = False
        Main_Display.TimerP64.Enabled = False
        Main_Display.TimerRCSP64.Enabled = False
        Main_Display.TimerSpecialCharacter.Enabled = False
        Main_Display.TimerTVPause.Enabled = False
    End Sub

    Public Sub Turn_Off_Any_Sounds()
        If Soundit Then
            stopFlying_Theme() '  Music should stop
            ' Mission 98 skips the surface, landed and ascent sounds. Missions 11, 12 and
            ' HH_HELP_CONTEXT also stop their ladder sounds. Sounds_Reset runs after all the
            ' stops.
            If MissionNum <> 98 Then
                SndSurface.StopAudio()
                SndLanded.StopAudio()
            End If
            If MissionNum = 11 Then
                SndOnthePorch.StopAudio()
                SndDowntheLadder.StopAudio()
                SndFootofLadder.StopAudio()
            End If
            If MissionNum = 12 Then
                SndDowntheLadder.StopAudio()
                SndFootofLadder.StopAudio()
            End If
            If MissionNum = HH_HELP_CONTEXT Then
                SndDowntheLadder.StopAudio()
            End If
            SndStarted.StopAudio()
            SndDPSEngine.StopAudio()
            SndRCS.StopAudio()
            If MissionNum <> 98 Then
                SndAscent.StopAudio()
            End If
            Sounds_Reset()
        End If
    End Sub

    Public Sub Undock()
        Dim vunit As TV_3DVECTOR

        ' Only a hard-docked craft can undock; otherwise a message is shown and no state changes.
        If Not HardDockLatch Then
            Program_Message(LanguageStrings.AstrPMYouarealeadyundocked, 2000, BLACK, ORANGE)
            Exit Sub
        End If

        HardDockLatch = False
        SoftDockLatch = False
        HardDockShock = False
        Program_Message(LanguageStrings.AstrUndock, 2000, BLACK, ORANGE)
        If Soundit Then Start_Play(SndDockHarddock)
        If Soundit Then SndDockScrape.StopAudio()
        ' The matrix is refreshed first so that GetWorldPosition reflects the pivot's current
        ' orientation. The ascent velocity then loses 0.3 times each component of the normalized
        ' world point for local (0,1,0).
        CameraPivot.ForceMatrixUpdate()
        vunit = Math.VNormalize(CameraPivot.GetWorldPosition(Vector3(0, 1, 0)))
        AscentState.vx = AscentState.vx - vunit.x * 0.3
        AscentState.vY = AscentState.vY - vunit.y * 0.3
        AscentState.vZ = AscentState.vZ - vunit.z * 0.3

    End Sub

    Public Sub Unload_Old_Mission_Elements()
        FlightFileName = Get_Flight()
        Mission = DriverDialog.Combo1.Text
        Flight = DriverDialog.Combo2.Text

        Dim Counter3 As Integer
        ' Mission names not listed here set MissionNum to 0.
        Select Case Mission
            Case "Apollo 11"
                MissionNum = 11
            Case "Apollo 12"
                MissionNum = 12
            Case "Apollo 13"
                MissionNum = 13
            Case "Apollo 14"
                MissionNum = HH_DISPLAY_TEXT_POPUP
            Case "Apollo 15"
                MissionNum = HH_HELP_CONTEXT
            Case "Apollo 16"
                MissionNum = HH_TP_HELP_CONTEXTMENU
            Case "Apollo 17"
                MissionNum = HH_TP_HELP_WM_HELP
            Case "Orbital"
                MissionNum = 99
            Case "LM Race"
                MissionNum = 98
            Case Else
                MissionNum = 0
        End Select

        ' The start and finish meshes are destroyed only when leaving mission 98 for a different
        ' mission, and Surveyor only when leaving 12. OldMissionNum is read here but not updated.
        Select Case OldMissionNum
            Case 98
                If MissionNum <> 98 Then
                    Start_Mesh.Destroy()
                    System.Windows.Forms.Application.DoEvents()
                    Finish_Mesh.Destroy()
                End If
            Case 12
                If MissionNum <> 12 Then
                    Surveyor.Destroy()
                End If
        End Select
        '
        ' The next three routines need to be safely destroyed here to avoid considerable memory leaks.  Surprising,
        ' but you would randomly run out of memory without these.
        '
        If NumRocks > 0 Then
            ' Both arrays are walked from index 1 up to the count, and FakeRocks is indexed with
            ' the same count as Rocks.
            For Counter3 = 1 To NumRocks
                Rocks(Counter3).Destroy()
                FakeRocks(Counter3).Destroy()
            Next
        End If
        If NumBoulders > 0 Then
            For Counter3 = 1 To NumBoulders
                Boulders(Counter3).Destroy()
            Next Counter3
        End If
        ' Sounds are disposed and the path is reset after the meshes are destroyed.
        Sounds_Dispose()
        Path.ResetPath()

    End Sub

End Module
