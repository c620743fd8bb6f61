' Sets cockpit switch positions, advances and displays mission clocks, and draws numeric gauge
' textures. Each Set_ procedure maps an integer position to one enabled switch mesh and stores
' that mesh's index in a fixed slot of VirtualCockpit_MeshList. Several of them also update shared
' flight-control state such as rate limit, deadband, throttle mode and autopilot targets.
' Update_Timers steps MissionTime and EventTime forward through Update_Time_Structures, and in
' certain program modes steps TimeTGO backward, then renders the digit strings as textures onto
' timer panels. Init_Timer_Structures rebuilds a TimeBreak's digits from a raw seconds count, and
' Time_Subtract and Time_Add depend on it. Every drawing routine follows the same StartRender,
' Action_Begin2D, draw, Action_End2D, EndRender order before a surface texture is taken.
Imports Microsoft.VisualBasic.Compatibility

Partial Module Global_Renamed

    ''' <summary>
    ''' Positions 0, 1 and 2 select Off, Hold and Auto; exactly one of the three meshes ends up
    ''' enabled, and slot 69 of VirtualCockpit_MeshList points at it. Any other value leaves both
    ''' the meshes and the slot unchanged.
    ''' </summary>
    Public Sub Set_AGS_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_AGS_Off.Enable(True)
                SW_AGS_Hold.Enable(False)
                SW_AGS_Auto.Enable(False)
                VirtualCockpit_MeshList(69) = SW_AGS_Off.GetIndex
            Case 1
                SW_AGS_Off.Enable(False)
                SW_AGS_Hold.Enable(True)
                SW_AGS_Auto.Enable(False)
                VirtualCockpit_MeshList(69) = SW_AGS_Hold.GetIndex
            Case 2
                SW_AGS_Off.Enable(False)
                SW_AGS_Hold.Enable(False)
                SW_AGS_Auto.Enable(True)
                VirtualCockpit_MeshList(69) = SW_AGS_Auto.GetIndex
        End Select


    End Sub

    ''' <summary>
    ''' Shows the Off/Hold/Auto position in slot 70 and also drives the DAP OFF light. In Auto the
    ''' light is cleared and, in some program modes, the current attitude is captured as the
    ''' maneuver target.
    ''' </summary>
    Public Sub Set_PGNS_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_PGNS_Off.Enable(True)
                SW_PGNS_Hold.Enable(False)
                SW_PGNS_Auto.Enable(False)
                VirtualCockpit_MeshList(70) = SW_PGNS_Off.GetIndex

                ' In Off and Hold the light is on unless MinimumImpulseMode is set, in which case
                ' it is cleared.
                If MinimumImpulseMode = True Then
                    DSKY_Light_DAPOFF = False
                Else
                    DSKY_Light_DAPOFF = True
                End If

            Case 1
                SW_PGNS_Off.Enable(False)
                SW_PGNS_Hold.Enable(True)
                SW_PGNS_Auto.Enable(False)
                VirtualCockpit_MeshList(70) = SW_PGNS_Hold.GetIndex

                If MinimumImpulseMode = True Then
                    DSKY_Light_DAPOFF = False
                Else
                    DSKY_Light_DAPOFF = True
                End If


            Case 2
                SW_PGNS_Off.Enable(False)
                SW_PGNS_Hold.Enable(False)
                SW_PGNS_Auto.Enable(True)
                VirtualCockpit_MeshList(70) = SW_PGNS_Auto.GetIndex
                DSKY_Light_DAPOFF = False

                ' Copying the current AngVel angles into the FDAIAutoManuever targets makes Auto
                ' start by holding the present attitude instead of steering toward an old target.
                ' P63 does this only before P63Progress reaches 2, and every other mode keeps its
                ' existing targets.
                Select Case ProgramMode

                    Case ProgramModeType.P00
                        FDAIAutoManueverRoll = AngVelRoll.Angle
                        FDAIAutoManueverPitch = AngVelPitch.Angle
                        FDAIAutoManueverYaw = AngVelYaw.Angle
                    Case ProgramModeType.p63
                        If P63Progress < 2 Then
                            FDAIAutoManueverRoll = AngVelRoll.Angle
                            FDAIAutoManueverPitch = AngVelPitch.Angle
                            FDAIAutoManueverYaw = AngVelYaw.Angle
                        End If
                    Case Else

                End Select


        End Select

    End Sub

    ''' <summary>
    ''' Position 0 selects the Min scale and position 1 the Max scale; the Max value of
    ''' MaxCommandRadVel is four times the Min value.
    ''' </summary>
    Public Sub Set_Rate_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_RateScale_Max.Enable(False)
                SW_RateScale_Min.Enable(True)

                MaxCommandRadVel = 0.08726646F

                VirtualCockpit_MeshList(76) = SW_RateScale_Min.GetIndex
            Case 1
                SW_RateScale_Max.Enable(True)
                SW_RateScale_Min.Enable(False)
                VirtualCockpit_MeshList(76) = SW_RateScale_Max.GetIndex

                MaxCommandRadVel = 0.34906584F

        End Select

    End Sub

    ''' <summary>
    ''' Position 0, 1 or 2 enables the Off, Pulse or Cont mesh and updates slot 71.
    ''' </summary>
    Public Sub Set_Yaw_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_YawMode_Off.Enable(True)
                SW_YawMode_Pulse.Enable(False)
                SW_YawMode_Cont.Enable(False)
                VirtualCockpit_MeshList(71) = SW_YawMode_Off.GetIndex
            Case 1
                SW_YawMode_Off.Enable(False)
                SW_YawMode_Pulse.Enable(True)
                SW_YawMode_Cont.Enable(False)
                VirtualCockpit_MeshList(71) = SW_YawMode_Pulse.GetIndex
            Case 2
                SW_YawMode_Off.Enable(False)
                SW_YawMode_Pulse.Enable(False)
                SW_YawMode_Cont.Enable(True)
                VirtualCockpit_MeshList(71) = SW_YawMode_Cont.GetIndex


        End Select

        ' Setting is copied into SwitchOn even when it matched no Case, so the switch object can
        ' hold a position that has no enabled mesh.
        Switch_YawMode.SwitchOn = Setting

    End Sub

    ''' <summary>
    ''' Follows the same pattern as Set_Yaw_Mode, but for the pitch meshes and slot 72.
    ''' </summary>
    Public Sub Set_Pitch_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_PitchMode_Off.Enable(True)
                SW_PitchMode_Pulse.Enable(False)
                SW_PitchMode_Cont.Enable(False)
                VirtualCockpit_MeshList(72) = SW_PitchMode_Off.GetIndex
            Case 1
                SW_PitchMode_Off.Enable(False)
                SW_PitchMode_Pulse.Enable(True)
                SW_PitchMode_Cont.Enable(False)
                VirtualCockpit_MeshList(72) = SW_PitchMode_Pulse.GetIndex
            Case 2
                SW_PitchMode_Off.Enable(False)
                SW_PitchMode_Pulse.Enable(False)
                SW_PitchMode_Cont.Enable(True)
                VirtualCockpit_MeshList(72) = SW_PitchMode_Cont.GetIndex


        End Select

        Switch_PitchMode.SwitchOn = Setting
    End Sub

    ''' <summary>
    ''' Follows the same pattern as Set_Yaw_Mode, but for the roll meshes and slot 73.
    ''' </summary>
    Public Sub Set_Roll_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_RollMode_Off.Enable(True)
                SW_RollMode_Pulse.Enable(False)
                SW_RollMode_Cont.Enable(False)
                VirtualCockpit_MeshList(73) = SW_RollMode_Off.GetIndex
            Case 1
                SW_RollMode_Off.Enable(False)
                SW_RollMode_Pulse.Enable(True)
                SW_RollMode_Cont.Enable(False)
                VirtualCockpit_MeshList(73) = SW_RollMode_Pulse.GetIndex
            Case 2
                SW_RollMode_Off.Enable(False)
                SW_RollMode_Pulse.Enable(False)
                SW_RollMode_Cont.Enable(True)
                VirtualCockpit_MeshList(73) = SW_RollMode_Cont.GetIndex


        End Select

        Switch_RollMode.SwitchOn = Setting

    End Sub

    ''' <summary>
    ''' Position 0 selects manual throttle and position 1 auto throttle, and AutoThrottle follows
    ''' that choice.
    ''' </summary>
    Public Sub Set_Throttle_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_ThrottleControl_Auto.Enable(False)
                SW_ThrottleControl_Manual.Enable(True)
                AutoThrottle = False
                VirtualCockpit_MeshList(75) = SW_ThrottleControl_Manual.GetIndex
            Case 1
                SW_ThrottleControl_Auto.Enable(True)
                SW_ThrottleControl_Manual.Enable(False)
                AutoThrottle = True
                VirtualCockpit_MeshList(75) = SW_ThrottleControl_Auto.GetIndex

        End Select


        ' The message comes from AutoThrottle after the Select, so an unmatched Setting still
        ' announces the mode that was already active.
        Select Case AutoThrottle
            Case True
                Program_Message(AstrPMAutoThrottle, 1000, 0, 0)
            Case False
                Program_Message(AstrPMManualThrottle, 1000, 0, 0)

        End Select

    End Sub

    ''' <summary>
    ''' Position 0 is Min and position 1 is Max; the Max DeadBand is ten times the Min value.
    ''' </summary>
    Public Sub Set_DeadBand_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_DeadBand_Max.Enable(False)
                SW_DeadBand_Min.Enable(True)
                DeadBand = 0.00872664625997165D
                VirtualCockpit_MeshList(74) = SW_DeadBand_Min.GetIndex
            Case 1
                SW_DeadBand_Max.Enable(True)
                SW_DeadBand_Min.Enable(False)
                DeadBand = 0.0872664625997165D
                VirtualCockpit_MeshList(74) = SW_DeadBand_Max.GetIndex

        End Select


    End Sub

    ''' <summary>
    ''' HiMult holds 0 for the low multiplier and 1 for the high one, so other code can read the
    ''' selected scale as a number.
    ''' </summary>
    Public Sub Set_XPointer_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_XPointer_LoMult.Enable(True)
                SW_XPointer_HiMult.Enable(False)
                VirtualCockpit_MeshList(77) = SW_XPointer_LoMult.GetIndex
                HiMult = 0

            Case 1
                SW_XPointer_LoMult.Enable(False)
                SW_XPointer_HiMult.Enable(True)
                VirtualCockpit_MeshList(77) = SW_XPointer_HiMult.GetIndex
                HiMult = 1

        End Select

    End Sub

    ''' <summary>
    ''' Position 0 is the Safe (down) mesh and position 1 the Fire (up) mesh, shown through slot 78.
    ''' </summary>
    Public Sub Set_Stage_SafeFire_Mode(ByRef Setting As Integer)

        Select Case Setting
            Case 0
                SW_Stage_Safe_Down.Enable(True)
                SW_Stage_Fire_UP.Enable(False)
                VirtualCockpit_MeshList(78) = SW_Stage_Safe_Down.GetIndex
            Case 1
                SW_Stage_Safe_Down.Enable(False)
                SW_Stage_Fire_UP.Enable(True)
                VirtualCockpit_MeshList(78) = SW_Stage_Fire_UP.GetIndex


        End Select

        ' Setting is recorded on the switch object in all cases, including values that matched no
        ' Case.
        Switch_Stage_SafeFire.SwitchOn = Setting


    End Sub

    ''' <summary>
    ''' Position 0 is down and position 1 is up, shown through slot 80, and the value is mirrored
    ''' into Switch_EngAlt_Monitor.
    ''' </summary>
    Public Sub Set_EngAlt_Monitor_Mode(ByRef Setting As Integer)


        Select Case Setting
            Case 0
                SW_EngAlt_Monitor_down.Enable(True)
                SW_EngAlt_Monitor_up.Enable(False)
                VirtualCockpit_MeshList(80) = SW_EngAlt_Monitor_down.GetIndex
            Case 1
                SW_EngAlt_Monitor_down.Enable(False)
                SW_EngAlt_Monitor_up.Enable(True)
                VirtualCockpit_MeshList(80) = SW_EngAlt_Monitor_up.GetIndex


        End Select

        Switch_EngAlt_Monitor.SwitchOn = Setting


    End Sub

    ''' <summary>
    ''' This is a three-position switch: 0 is DPS (down), 1 is Off (middle) and 2 is APS (up), shown
    ''' through slot 81.
    ''' </summary>
    Public Sub Set_EngArm_Mode(ByRef Setting As Integer)


        Select Case Setting
            Case 0
                SW_EngineArmDPS_down.Enable(True)
                SW_EngineArmOff_mid.Enable(False)
                SW_EngineArmAPS_up.Enable(False)
                VirtualCockpit_MeshList(81) = SW_EngineArmDPS_down.GetIndex
            Case 1
                SW_EngineArmDPS_down.Enable(False)
                SW_EngineArmOff_mid.Enable(True)
                SW_EngineArmAPS_up.Enable(False)
                VirtualCockpit_MeshList(81) = SW_EngineArmOff_mid.GetIndex
            Case 2
                SW_EngineArmDPS_down.Enable(False)
                SW_EngineArmOff_mid.Enable(False)
                SW_EngineArmAPS_up.Enable(True)
                VirtualCockpit_MeshList(81) = SW_EngineArmAPS_up.GetIndex


        End Select

        Switch_EngineArm.SwitchOn = Setting


    End Sub


    ''' <summary>
    ''' Position 0 is Off (down) and position 1 is Fire (up), shown through slot 79, and the value
    ''' is mirrored into Switch_MasterArm_OffOn.
    ''' </summary>
    Public Sub Set_Master_Arm_Mode(ByRef Setting As Integer)


        Select Case Setting
            Case 0
                SW_MasterArmOff_Down.Enable(True)
                SW_MasterArmFire_UP.Enable(False)
                VirtualCockpit_MeshList(79) = SW_MasterArmOff_Down.GetIndex
            Case 1
                SW_MasterArmOff_Down.Enable(False)
                SW_MasterArmFire_UP.Enable(True)
                VirtualCockpit_MeshList(79) = SW_MasterArmFire_UP.GetIndex


        End Select

        Switch_MasterArm_OffOn.SwitchOn = Setting


    End Sub

    ''' <summary>
    ''' Each call advances the clocks by one TimerDif step and then redraws the mission and event
    ''' timer textures.
    ''' </summary>
    Public Sub Update_Timers()


        ' Direction 1 counts up; TimeTGO below uses -1 to count down.
        Update_Time_Structures(MissionTime, 1)
        Update_Time_Structures(EventTime, 1)

        Select Case ProgramMode

            ' Only these burn programs recompute TimeToIgnition. The recomputation happens after
            ' MissionTime has advanced, so it reflects the current tick.
            Case ProgramModeType.P12, ProgramModeType.p40, ProgramModeType.p63, ProgramModeType.p70, ProgramModeType.p71
                TimeToIgnition = Time_Subtract(TimeOfIgnition, MissionTime)

                Update_Time_Structures(TimeTGO, -1)


            ' P64 keeps counting TimeTGO down but stops updating TimeToIgnition.
            Case ProgramModeType.p64
                Update_Time_Structures(TimeTGO, -1)

            Case Else


        End Select


        'Mission Timer

        RenderSurfaceMTMS.StartRender()
        Screen2DImmediate.Action_Begin2D()
        ' Each digit field is a one-character string used as an index into TexNums, so it relies
        ' on implicit string-to-number conversion. Each digit fills one 64-pixel-wide cell across
        ' a 256-wide surface.
        Screen2DImmediate.Draw_Texture(TexNums(MissionTime.Minute2), 0, 0, 64, 64)
        Screen2DImmediate.Draw_Texture(TexNums(MissionTime.Minute1), 64, 0, 128, 64)
        Screen2DImmediate.Draw_Texture(TexNums(MissionTime.Second2), 128, 0, 192, 64)
        Screen2DImmediate.Draw_Texture(TexNums(MissionTime.Second1), 192, 0, 256, 64)
        Screen2DImmediate.Action_End2D()
        RenderSurfaceMTMS.EndRender()

        Mission_Timer_MinSec.SetTexture(RenderSurfaceMTMS.GetTexture)


        RenderSurfaceMTH.StartRender()

        Screen2DImmediate.Action_Begin2D()
        ' The leftmost hours cell always shows digit 0, followed by the three hour digits.
        Screen2DImmediate.Draw_Texture(TexNums(0), 0, 0, 64, 64)
        Screen2DImmediate.Draw_Texture(TexNums(MissionTime.Hour3), 64, 0, 128, 64)
        Screen2DImmediate.Draw_Texture(TexNums(MissionTime.Hour2), 128, 0, 192, 64)
        Screen2DImmediate.Draw_Texture(TexNums(MissionTime.Hour1), 192, 0, 256, 64)


        Screen2DImmediate.Action_End2D()

        RenderSurfaceMTH.EndRender()

        Mission_Timer_Hours.SetTexture(RenderSurfaceMTH.GetTexture)


        RenderSurfaceETMS.StartRender()

        Screen2DImmediate.Action_Begin2D()

        ' The event timer shows only minutes and seconds; its hours are kept in the structure but
        ' not drawn here.
        Screen2DImmediate.Draw_Texture(TexNums(EventTime.Minute2), 0, 0, 64, 64)
        Screen2DImmediate.Draw_Texture(TexNums(EventTime.Minute1), 64, 0, 128, 64)
        Screen2DImmediate.Draw_Texture(TexNums(EventTime.Second2), 128, 0, 192, 64)
        Screen2DImmediate.Draw_Texture(TexNums(EventTime.Second1), 192, 0, 256, 64)


        Screen2DImmediate.Action_End2D()

        RenderSurfaceETMS.EndRender()

        Event_Timer.SetTexture(RenderSurfaceETMS.GetTexture)


    End Sub

    ''' <summary>
    ''' Advances one TimeBreak by Direction times TimerDif and keeps its per-digit strings in step.
    ''' Minutes and hours are carried one step at a time, so each call can wrap at most one minute.
    ''' </summary>
    Public Sub Update_Time_Structures(ByRef TimeStructure As TimeBreak, ByRef Direction As Integer)


        Dim TempStr, tempstr2, tempStr3, TempstrS As String


        ' Int rounds toward negative infinity, so a SecondsD of -0.3 gives Seconds = -1, not 0.
        TimeStructure.SecondsD = TimeStructure.SecondsD + (Direction * TimerDif)
        TimeStructure.Seconds = Int(TimeStructure.SecondsD)

        ' The fractional part is formatted as two decimals. For example, 12.37 gives ".37", from
        ' which SecondH2 takes "3" and SecondH1 takes "7".
        TempstrS = VB6.Format(TimeStructure.SecondsD - TimeStructure.Seconds, ".00")

        ' SecondsTotalD accumulates without wrapping. Time_Subtract and Time_Add read this running
        ' total, not the digit fields.
        TimeStructure.SecondsTotalD = TimeStructure.SecondsTotalD + (Direction * TimerDif)
        TimeStructure.SecondsTotal = TimeStructure.SecondsTotalD

        TimeStructure.SecondH1 = Mid(TempstrS, 3, 1)
        TimeStructure.SecondH2 = Mid(TempstrS, 2, 1)


        ' The seconds digits are reformatted only when the whole second changes and is still in
        ' range. A value of 60 skips this block and is handled by the rollover below.
        If (TimeStructure.LastTime <> TimeStructure.Seconds) And (TimeStructure.Seconds < 60) Then


            'Calculate seconds display
            TempStr = VB6.Format(TimeStructure.Seconds, "00")
            TimeStructure.Second1 = Right(TempStr, 1)

            TimeStructure.Second2 = Left(TempStr, 1)


        End If

        ' Example: SecondsD goes from 59.9 to 60.1, becomes 0.1, and Minutes goes up by one. The
        ' seconds digits read "00" for this tick, and because LastTime is stored as 60, the next
        ' call sees a change and redraws them.
        If TimeStructure.SecondsD > 60 Then


            'Update minutes and hours
            TimeStructure.SecondsD = TimeStructure.SecondsD - 60
            TimeStructure.Second1 = "0"
            TimeStructure.Second2 = "0"
            TimeStructure.Minutes = TimeStructure.Minutes + 1

            ' At 60 minutes the counter wraps to 0 and Hours goes up. The three hour digits are
            ' rebuilt from a zero-padded "000" string, for example 7 gives "007".
            If TimeStructure.Minutes = 60 Then

                TimeStructure.Minutes = 0

                TimeStructure.Hours = TimeStructure.Hours + 1

                tempstr2 = VB6.Format(TimeStructure.Hours, "000")
                TimeStructure.Hour1 = Right(tempstr2, 1)


                TimeStructure.Hour2 = Mid(tempstr2, 2, 1)


                TimeStructure.Hour3 = Left(tempstr2, 1)
                ' Hour4 marks the sign of the hour count, "p" for zero or more and "m" for
                ' negative.
                If TimeStructure.Hours >= 0 Then
                    TimeStructure.Hour4 = "p"

                Else
                    TimeStructure.Hour4 = "m"

                End If

            End If

            'Calculate Minutes

            tempStr3 = VB6.Format(TimeStructure.Minutes, "00")
            TimeStructure.Minute1 = Right(tempStr3, 1)

            TimeStructure.Minute2 = Left(tempStr3, 1)


        End If


        ' This is the count-down mirror of the block above. A SecondsD of -0.3 becomes 59.7, and
        ' Minutes drops by one and wraps from -1 to 59 with a borrow from Hours.
        If TimeStructure.SecondsD < 0 Then

            'Update minutes and hours

            TimeStructure.SecondsD = TimeStructure.SecondsD + 60
            TimeStructure.Second1 = "0"
            TimeStructure.Second2 = "0"
            TimeStructure.Minutes = TimeStructure.Minutes - 1

            If TimeStructure.Minutes < 0 Then

                TimeStructure.Minutes = 59

                TimeStructure.Hours = TimeStructure.Hours - 1

                tempstr2 = VB6.Format(TimeStructure.Hours, "000")
                TimeStructure.Hour1 = Right(tempstr2, 1)

                TimeStructure.Hour2 = Mid(tempstr2, 2, 1)

                TimeStructure.Hour3 = Left(tempstr2, 1)

                If TimeStructure.Hours >= 0 Then
                    TimeStructure.Hour4 = "p"

                Else
                    TimeStructure.Hour4 = "m"

                End If

            End If

            'Calculate Minutes

            tempStr3 = VB6.Format(TimeStructure.Minutes, "00")
            TimeStructure.Minute1 = Right(tempStr3, 1)

            TimeStructure.Minute2 = Left(tempStr3, 1)


        End If


        ' LastTime keeps the whole second from before any wrap, which forces the seconds digits to
        ' refresh on the following call.
        TimeStructure.LastTime = TimeStructure.Seconds

    End Sub

    ''' <summary>
    ''' Rebuilds hours, minutes, seconds and all digit strings of a TimeBreak. When SecondsD is
    ''' nonzero, only SecondsD is used as input; when it is zero, the existing Seconds, Minutes and
    ''' Hours are used instead.
    ''' </summary>
    Public Sub Init_Timer_Structures(ByRef TimeStructure As TimeBreak)
        Dim NegativeSpan As Boolean = TimeStructure.SecondsD < 0
        If NegativeSpan Then TimeStructure.SecondsD = -TimeStructure.SecondsD

        ' A nonzero SecondsD replaces any stored minutes and hours. A zero SecondsD keeps them and
        ' takes SecondsD from Seconds.
        If TimeStructure.SecondsD <> 0 Then
            'Compute everything from the total seconds
            TimeStructure.Seconds = Int(TimeStructure.SecondsD)
            TimeStructure.Minutes = 0
            TimeStructure.Hours = 0

        Else
            'Initialize direct values from other values
            TimeStructure.SecondsD = TimeStructure.Seconds

        End If


        ' For example, a SecondsD of 3725 leaves 5 seconds and counts 62 minutes, which the
        ' rollover turns into 1 hour 2 minutes. A negative SecondsD is normalized by its size,
        ' and its sign is restored on the total.
        Do Until TimeStructure.SecondsD < 60

            TimeStructure.SecondsD = TimeStructure.SecondsD - 60
            TimeStructure.Second1 = "0"
            TimeStructure.Second2 = "0"
            TimeStructure.Seconds = Int(TimeStructure.SecondsD)
            TimeStructure.Minutes = TimeStructure.Minutes + 1

            If TimeStructure.Minutes = 60 Then

                TimeStructure.Minutes = 0
                TimeStructure.Hours = TimeStructure.Hours + 1

            End If

        Loop

        ' This catches Minutes already at 60 or more when the structure was built from direct
        ' values instead of from a seconds count.
        Do Until TimeStructure.Minutes < 60

            TimeStructure.Minutes = TimeStructure.Minutes - 60
            TimeStructure.Hours = TimeStructure.Hours + 1


        Loop

        'Calculate Total seconds from hours, minutes and seconds
        TimeStructure.SecondsTotalD = Math.Abs(TimeStructure.Hours) * 3600.0F + TimeStructure.Minutes * 60.0F + TimeStructure.SecondsD
        If NegativeSpan Then TimeStructure.SecondsTotalD = -TimeStructure.SecondsTotalD
        TimeStructure.SecondsTotal = TimeStructure.SecondsTotalD

        Dim TempStr, tempstr2, tempStr3 As String

        'Calculate seconds display
        TempStr = VB6.Format(TimeStructure.Seconds, "00")
        TimeStructure.Second1 = Right(TempStr, 1)
        TimeStructure.Second2 = Left(TempStr, 1)


        'Calculate Minutes
        tempStr3 = VB6.Format(TimeStructure.Minutes, "00")
        TimeStructure.Minute1 = Right(tempStr3, 1)
        TimeStructure.Minute2 = Left(tempStr3, 1)


        tempstr2 = VB6.Format(TimeStructure.Hours, "000")
        TimeStructure.Hour1 = Right(tempstr2, 1)
        TimeStructure.Hour2 = Mid(tempstr2, 2, 1)
        TimeStructure.Hour3 = Left(tempstr2, 1)

        ' The sign comes from the total, not from Hours, so a negative span under one hour still
        ' shows "m" and sets Negative.
        If TimeStructure.SecondsTotalD >= 0 Then
            TimeStructure.Hour4 = "p"
            TimeStructure.Negative = False

        Else
            TimeStructure.Hour4 = "m"
            TimeStructure.Negative = True
        End If

        TimeStructure.LastTime = TimeStructure.Seconds

    End Sub

    ''' <summary>
    ''' Builds a new TimeBreak from the difference of the two running totals and reads nothing else
    ''' from the arguments. A low value larger than the high one gives a negative, "m"-marked
    ''' result.
    ''' </summary>
    Public Function Time_Subtract(ByRef TimeHigh As TimeBreak, ByRef TimeLow As TimeBreak) As TimeBreak
        Dim Time1 As New TimeBreak

        Time1.SecondsD = TimeHigh.SecondsTotalD - TimeLow.SecondsTotalD

        Init_Timer_Structures(Time1)

        Return (Time1)

    End Function

    ''' <summary>
    ''' Adds the two running totals and normalizes the sum into a fresh TimeBreak through
    ''' Init_Timer_Structures.
    ''' </summary>
    Public Function Time_Add(ByRef Time1 As TimeBreak, ByRef Time2 As TimeBreak) As TimeBreak
        Dim Time3 As New TimeBreak

        Time3.SecondsD = Time1.SecondsTotalD + Time2.SecondsTotalD
        Init_Timer_Structures(Time3)

        Return (Time3)

    End Function

    ''' <summary>
    ''' Holds the last four-digit helium string drawn. It starts unset, so the first call always
    ''' renders.
    ''' </summary>
    Dim LastHeliumText As String

    Public Sub Display_Helium_Pressure()
        Dim TempStr, HPress1, HPress2, HPress3, HPress4 As String

        ' The "0000" format pads to four digits, and each character is converted back with Val to
        ' pick a digit texture.
        TempStr = VB6.Format(HeliumPressure, "0000")

        HPress1 = Left(TempStr, 1)
        HPress2 = Mid(TempStr, 2, 1)
        HPress3 = Mid(TempStr, 3, 1)
        HPress4 = Right(TempStr, 1)

        ' The panel is redrawn only when the formatted value differs from the previous call. Four-digit
        ' formatting gives "0835" for 835.
        If LastHeliumText <> TempStr Then


            RenderSurfaceHelium.StartRender()
            Screen2DImmediate.Action_Begin2D()
            Screen2DImmediate.Draw_Texture(TexNums(Val(HPress1)), 0, 0, 64, 64)
            Screen2DImmediate.Draw_Texture(TexNums(Val(HPress2)), 64, 0, 128, 64)
            Screen2DImmediate.Draw_Texture(TexNums(Val(HPress3)), 128, 0, 192, 64)
            Screen2DImmediate.Draw_Texture(TexNums(Val(HPress4)), 192, 0, 256, 64)
            Screen2DImmediate.Action_End2D()
            RenderSurfaceHelium.EndRender()

            Helium_Pressure.SetTexture(RenderSurfaceHelium.GetTexture)

        End If

        ' The value is stored after the comparison, so the next call redraws only if the formatted
        ' reading changes.
        LastHeliumText = TempStr

    End Sub

    Dim LastFuelDigit As Integer

    ''' <summary>
    ''' Renders the fuel percentage as two digits onto one surface, and both the fuel and oxidizer
    ''' gauges get that same texture.
    ''' </summary>
    Public Sub Draw_Fuel_LEDs()
        Dim PerFuelL As String
        Dim FuelL, FuelR As Integer


        ' The clamp writes back to the shared PerFuel, so callers see the bounded value afterward.
        If PerFuel > 99 Then PerFuel = 99
        If PerFuel < 0 Then PerFuel = 0

        ' Formatting rounds and pads the value. For example, 7.6 becomes "08", giving FuelL 0 and
        ' FuelR 8.
        PerFuelL = VB6.Format(PerFuel, "00")

        FuelL = Val(Left(PerFuelL, 1))
        FuelR = Val(Right(PerFuelL, 1))

        RenderSurfaceFuelLED.StartRender()
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_Texture(TexNums(FuelL), 0, 0, 64, 64)
        Screen2DImmediate.Draw_Texture(TexNums(FuelR), 64, 0, 128, 64)
        Screen2DImmediate.Action_End2D()
        RenderSurfaceFuelLED.EndRender()

        Fuel_Quantity.SetTexture(RenderSurfaceFuelLED.GetTexture)
        Oxy_Quantity.SetTexture(RenderSurfaceFuelLED.GetTexture)

        LastFuelDigit = FuelR

    End Sub

    ''' <summary>
    ''' Positions an arrow on the thrust-to-weight scale by mapping the ratio linearly over a fixed
    ''' pixel band of the surface.
    ''' </summary>
    Public Sub Draw_TW_Arrow()

        Dim TWRatio, TWScale, TWRange, y1, Y2, x1, x2, h, w As Single

        h = RenderSurfaceTW.GetHeight
        w = RenderSurfaceTW.GetWidth

        x1 = 0
        x2 = w
        y1 = 22
        Y2 = 262


        ' The travel range is (262 - 22) - 22 = 218 pixels, which keeps the 15-pixel arrow inside
        ' the scale.
        TWRange = (Y2 - y1) - 22

        TWRatio = Thrust2WeightRatio
        ' A ratio of 0 gives a scale of 1, which puts the arrow at the bottom. A ratio of 6 or
        ' more gives 0, which puts it at the top. For example, a ratio of 3 gives 0.5, so y1 = 22
        ' + 109 = 131.
        TWScale = 1 - (TWRatio / 6)

        If TWScale > 1 Then
            TWScale = 1
        End If

        If TWScale < 0 Then
            TWScale = 0
        End If

        ' Y2 is recomputed from the new y1, so the arrow keeps its 15-pixel height wherever it
        ' lands.
        y1 = y1 + (TWScale * TWRange)
        Y2 = y1 + 15

        RenderSurfaceTW.StartRender()

        Screen2DImmediate.Action_Begin2D()
        ' The background is stretched over the full surface before the arrow is drawn on top of
        ' it.
        Screen2DImmediate.Draw_Texture(TexTWBackground, 0, 0, w, h)
        Screen2DImmediate.Draw_Texture(TexLeftArrow, 40, y1, 62, Y2)
        Screen2DImmediate.Action_End2D()
        RenderSurfaceTW.EndRender()

    End Sub

    ''' <summary>
    ''' Disables every virtual, cockpit, ground, EVA and spot view object and clears each matching
    ''' flag, so no view is left active afterward.
    ''' </summary>
    Public Sub Turn_Off_All_Views()

        VirtualView1.Enabled = False
        VirtualView2.Enabled = False
        VirtualView3.Enabled = False
        VirtualViewHelp1.Enabled = False
        VirtualViewHelp2.Enabled = False
        VirtualView = False

        CockpitView1.Enabled = False
        CockpitView2.Enabled = False
        CockpitView3.Enabled = False
        CockpitView = False

        GroundView1.Enabled = False
        GroundView = False

        EVAView1.Enabled = False
        EVAView = False

        SpotView1.Enabled = False
        SpotView2.Enabled = False
        SpotView = False

    End Sub


End Module
