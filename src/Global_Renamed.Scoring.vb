' Computes landing and race scores from the recorded flight samples in vData, and re-initializes
' the program after the settings dialog closes. Re_Init_Program asks for a restart when model or
' texture settings changed, resets views, camera and mission state, rebuilds the graphics and
' calls Startit. Score calls SmoothScoreR to sample the descent, then sums accuracy, velocity,
' angle, smoothness, historical-distance and manual-time terms. Score_Race scores race flights the
' same way. When ReplayScoreOK is set, recorded replay indices and ReplayScoreData replace live
' values, and neither method updates best scores or writes score.dat.
Option Strict Off
Option Explicit On
Imports ESELLERATECONTROL365Lib
Imports MTV3D65
Imports System.IO
Partial Module Global_Renamed


    Private n As Single

    Public Sub Re_Init_Program()
        Dim iResult As Integer

        Get_Driver_Dialog_Widget_Values()

        Dim Msg As String
        ' One message is built once and reused for all four prompts; Chr(13) followed by vbCrLf
        ' leaves a blank line between its sentences.
        Msg = "Changing texture quality requires a restart." & Chr(13)

        Msg = Msg & vbCrLf
        Msg = Msg & "'Yes' will restart Eagle Lander 3D with the new texture settings." & Chr(13)

        Msg = Msg & vbCrLf
        Msg = Msg & "'No' will continue without restart and restore the old settings."

        ' A prompt appears only when the matching CheckOld flag is set and the value really
        ' changed. Each answered No prompts again at the next changed setting, so one call can
        ' show up to four dialogs.
        If CheckOldSimpleLM = True And OldSimpleLM <> SimpleLM Then
            iResult = MsgBox(Msg, MsgBoxStyle.YesNo, "Restart Required")
            If iResult = MsgBoxResult.Yes Then
                Restart_Eagle3D()
            Else
                Reset_to_old_Paramaters()
            End If
        End If

        If CheckOldSimpleCockpit = True And OldSimpleCockpit <> SimpleCockpit Then
            iResult = MsgBox(Msg, MsgBoxStyle.YesNo, "Restart Required")
            If iResult = MsgBoxResult.Yes Then
                Restart_Eagle3D()
            Else
                Reset_to_old_Paramaters()
            End If

        End If

        If CheckOldTextureQuality = True And OldTextureQuality <> TextureQuality Then
            iResult = MsgBox(Msg, MsgBoxStyle.YesNo, "Restart Required")
            If iResult = MsgBoxResult.Yes Then
                Restart_Eagle3D()
            Else
                Reset_to_old_Paramaters()
                ' After Reset_to_old_Paramaters the current value is also set back explicitly, so
                ' Write_Ini later in this method saves the old texture setting.
                TextureQuality = OldTextureQuality
            End If
        End If

        If CheckOldMoonTextureQuality = True And OldMoonTextureQuality <> MoonTextureQuality Then
            iResult = MsgBox(Msg, MsgBoxStyle.YesNo, "Restart Required")
            If iResult = MsgBoxResult.Yes Then
                Restart_Eagle3D()
            Else
                Reset_to_old_Paramaters()
                MoonTextureQuality = OldMoonTextureQuality
            End If
        End If

        ' Clearing the flags stops a later call from prompting again unless something sets them
        ' once more.
        CheckOldSimpleLM = False
        CheckOldSimpleCockpit = False

        CheckOldTextureQuality = False
        CheckOldMoonTextureQuality = False

        Init_Program_Description_Strings()

        StarForm.Hide()
        Advanced.Hide()
        DriverDialog.Hide()

        ' When GraphicsDebug is set, TV8 logs to GraphicDebug.txt under AppDataPath; otherwise
        ' debug mode is switched off.
        If GraphicsDebug = True Then
            'Turn on debug logging
            TV8.SetDebugFile(AppDataPath & "\GraphicDebug.txt")
            TV8.SetDebugMode(True)
        Else
            'Turn off Debug log
            TV8.SetDebugFile("")
            TV8.SetDebugMode(False)
        End If

        ' Every view flag is cleared, so no view is active until later code selects one.
        SpotView = False
        GroundView = False
        CockpitView = False
        VirtualView = False

        ' The chosen video mode is copied into the fullscreen settings before the display is shown
        ' and Re_Init_TV runs.
        FullScreenColorDepth = SelectedVideoModeColorFormat
        FullScreenWidth = SelectedVideoModeWidth
        FullScreenHeight = SelectedVideoModeHeight

        'Start and activate the main graphics window
        Main_Display.Show()
        Main_Display.Activate()
        ' DoEvents lets the window handle its show and activate messages before the slower
        ' reinitialization below starts.
        Application.DoEvents()

        ViewDistance = 8

        Get_Joystick_or_Keyboard_Ini()

        FlightFileName = Get_Flight()

        Mission = DriverDialog.Combo1.Text

        Flight = DriverDialog.Combo2.Text

        ' Text from the first combo box becomes MissionNum: 11 to 17 for the numbered missions, 99
        ' for Orbital, 98 for LM Race, and 0 for anything unrecognized.
        Select Case Mission
            Case "Apollo 11"
                MissionNum = 11
            Case "Apollo 12"
                MissionNum = 12
            Case "Apollo 13"
                MissionNum = 13
            Case "Apollo 14"
                MissionNum = 14
            Case "Apollo 15"
                MissionNum = 15
            Case "Apollo 16"
                MissionNum = 16
            Case "Apollo 17"
                MissionNum = 17
            Case "Orbital"
                MissionNum = 99
            Case "LM Race"
                MissionNum = 98
            Case Else
                MissionNum = 0
        End Select

        ' For every mission except 99, rock points per cell are NumRocks / 2.5 rounded by CInt
        ' (100 rocks gives 40). For 99, NumRocks is set to 0 and NumPointsperCellRocks keeps its
        ' previous value.
        If MissionNum <> 99 Then
            NumPointsperCellRocks = CInt(NumRocks / 2.5)
        Else
            NumRocks = 0
        End If

        Get_Title_Description()

        Get_Situation_Data()

        DebugFile("Starting Re_Init_TV from Reinit", False, 0)
        Re_Init_TV()

        ' These values record what this initialization used, for later comparison.
        OldMissionNum = MissionNum
        OldNumRocks = NumRocks

        'Initialize Camera Angles
        PovR = 45
        PovH = 90
        PovV = 0
        VVFrustram = 60

        ' The effective radius starts equal to PovR, with no zoom applied yet.
        PovREffective = PovR            'Radius with no + or - zoom

        StarForm.Hide()
        Advanced.Hide()
        DriverDialog.Hide()

        Write_Ini()

        ' Together these flags leave the program on the intro screen, paused and not flying, with
        ' FromReInit marking that the start came through this path.
        FromReInit = True
        IntroScreen = True
        DrawMenu = False
        StartFlying = False
        SimPaused = True

        Scene.SetShadeMode(CType(3, CONST_TV_SHADEMODE))
        ' Maximum anisotropy 16 is set only when TextureFilter3D is 3.
        If TextureFilter3D = 3 Then
            Scene.SetMaxAnisotropy(16)
        End If


        LandFixed = False
        DebugFile("Starting Startit from Reinit", False, 0)
        Startit()
    End Sub

    ''' <summary>
    ''' Sets FwdVel and LatVel. The points for local X and Z pass through
    ''' CameraPivot.GetWorldPosition, and the ship velocity in AscentState.ShipV is projected onto
    ''' each result by dot product. Forward is negated, so motion along the pivot's positive X axis
    ''' gives a negative FwdVel.
    ''' </summary>
    Public Sub CalcFwdLatVel()

        Dim Fv, Lv, Uv, Fw, Lw, Uw As TV_3DVECTOR

        'Local velocities
        Fw = UpgradeSupport.TVGlobals.Vector3(1, 0, 0)
        Lw = UpgradeSupport.TVGlobals.Vector3(0, 0, 1)
        Uw = UpgradeSupport.TVGlobals.Vector3(0, 1, 0)

        Fv = CameraPivot.GetWorldPosition(Fw)
        Lv = CameraPivot.GetWorldPosition(Lw)
        Uv = CameraPivot.GetWorldPosition(Uw)
        FwdVel = -Math.TVVec3Dot(Fv, AscentState.ShipV)
        LatVel = Math.TVVec3Dot(Lv, AscentState.ShipV)

    End Sub

    ''' <summary>
    ''' Scores a landing and keeps each pilot's best value per category. Accuracy, velocity and
    ''' angle come from values at touchdown, smoothness from SmoothScoreR, and historical from
    ''' horizontal distance to HistoricLandingSpot.
    ''' </summary>
    Public Sub Score()


        Dim VelScore, AngleScore, AccuracyScore As Integer
        Dim dblTScor, dblAScor, dblVScor, HistoricalScore As Single
        Dim Qdeg As Single
        Dim TotalRunScore As Integer
        Dim K As Integer
        Dim FN As Short

        dblTScor = 1000 'Range 0 to dblTScor
        dblAScor = 500 '0 to dblAScor
        dblVScor = 1000 '0 to dblVScor
        HistoricalScore = 1000
        K = 0

        '-------------------------------

        If ReplayScoreOK = True Then
            LandingAccuracy = ReplayLandingAccuracy
            Angle = ReplayAngle
            TouchPoint2 = ReplayTouchPoint2
        End If

        ' Scales linearly down to zero at 100: LandingAccuracy 20 gives (1 - 0.2) * 500 = 400, and
        ' anything at or above 100 clamps to 0.
        AccuracyScore = CInt((1 - (LandingAccuracy / 100)) * dblAScor)
        If AccuracyScore < 0 Then AccuracyScore = 0

        'Velocity Score calculation
        TVelocity = CSng(((((vData(TouchPoint2).VelX ^ 2) + (vData(TouchPoint2).Vely ^ 2) + (vData(TouchPoint2).VelZ ^ 2)) ^ 0.5)))

        ' TVelocity is the speed magnitude at TouchPoint2. A speed of 2.5 gives (1 - 0.25) * 1000
        ' = 750, and 10 or more clamps to 0.
        VelScore = CInt((1 - (TVelocity / 10)) * dblVScor)
        If VelScore < 0 Then VelScore = 0

        '-------------------------------

        'Angle score calculation
        Qdeg = 1 - (Angle / 3)

        ' Qdeg is clamped to 0..1. An angle of 1.5 gives 0.5 and an AngleScore of 250, a negative
        ' angle still gives the full 500, and 3 or more gives 0.
        If Qdeg > 1 Then Qdeg = 1
        If Qdeg < 0 Then Qdeg = 0

        AngleScore = CInt(Qdeg * dblAScor)
        If AngleScore < 0 Then AngleScore = 0

        ' SmoothScoreR must run here because it sets SmoothScore and SmoothScore100, which are
        ' read below.
        SmoothScoreR()

        'Historical score
        Dim HistoricalDistance As Single
        ' Only x and z count. A ship 150 units from the historic spot scores 400 - 150 = 250, and
        ' 400 or more units away scores 0.
        HistoricalDistance = 400 - Math.GetDistance2D(HistoricLandingSpot.x, HistoricLandingSpot.z, ShipLocation.x, ShipLocation.z)
        If HistoricalDistance < 0 Then HistoricalDistance = 0

        ScoreData2.Accuracy = AccuracyScore
        ScoreData2.Smooth = CInt(SmoothScore)
        ScoreData2.Smooth100 = SmoothScore100
        ScoreData2.Angle = AngleScore
        ScoreData2.Velocity = VelScore
        ScoreData2.Historical = CInt(HistoricalDistance)

        ScoreData2.Pilot = ScoreData(PilotNum).Pilot
        ' Manual throttle and manual flight times are multiplied by 10 before they enter the
        ' total.
        ScoreData2.ManualThrottleTime = CSng(10 * ManualThrottleTime)

        ScoreData2.TotalManualFlightScoreTime = CSng(10 * TotalManualFlightScoreTime)

        ' The total is the plain sum of all eight terms. For example, 750 + 250 + 400 + 600 + 700
        ' + 250 plus manual terms 30 and 50 gives 3030.
        TotalRunScore = CInt(VelScore + AngleScore + AccuracyScore + SmoothScore + SmoothScore100 + ScoreData2.Historical + ScoreData2.ManualThrottleTime + ScoreData2.TotalManualFlightScoreTime)
        ScoreData2.Total = TotalRunScore

        ' In a replay the recorded score replaces everything just computed in ScoreData2. The
        ' branch below is skipped, so best scores and score.dat stay unchanged.
        If ReplayScoreOK = True Then
            ScoreData2 = ReplayScoreData
        End If

        If ReplayScoreOK = False Then

            ' Each category in ScoreData(PilotNum) only ever increases and is compared on its own,
            ' so a stored Total and a stored Velocity may come from different runs.
            If VelScore > ScoreData(PilotNum).Velocity Then
                ScoreData(PilotNum).Velocity = CInt(VelScore)
            End If

            If AngleScore > ScoreData(PilotNum).Angle Then
                ScoreData(PilotNum).Angle = CInt(AngleScore)
            End If

            If AccuracyScore > ScoreData(PilotNum).Accuracy Then
                ScoreData(PilotNum).Accuracy = AccuracyScore
            End If

            If HistoricalDistance > ScoreData(PilotNum).Historical Then
                ScoreData(PilotNum).Historical = CInt(HistoricalDistance)
            End If

            If SmoothScore > ScoreData(PilotNum).Smooth Then
                ScoreData(PilotNum).Smooth = CInt(SmoothScore)
            End If

            If SmoothScore100 > ScoreData(PilotNum).Smooth100 Then
                ScoreData(PilotNum).Smooth100 = SmoothScore100
            End If

            If TotalRunScore > ScoreData(PilotNum).Total Then
                ScoreData(PilotNum).Total = CInt(TotalRunScore)
            End If

            'Write to the scoreboard hard drive file
            FN = FreeFile()
            FileOpen(FN, AppDataPath & "\score.dat", OpenMode.Binary, OpenAccess.Write)

            For K = 1 To 10
                FilePut(FN, ScoreData(K))
                PilotList.Text1(K).Text = ScoreData(K).Pilot
                PilotList.Label4(K).Text = CStr(ScoreData(K).Total)
                PilotList.Label5(K).Text = CStr(ScoreData(K).TotalRace)
            Next K

            FileClose(FN)

            Application.DoEvents()
        End If

    End Sub

    ''' <summary>
    ''' Scores a race flight from samples StartScorePoint through TouchPoint2. Three terms are
    ''' summed: manual throttle fraction, altitude and elapsed time. The pilot's stored race values
    ''' are updated, and score.dat is rewritten only when TotalRace improves.
    ''' </summary>
    Public Sub Score_Race()
        Dim TotalThrottleTime As Single
        Dim RaceManualThrottleTimeScore, TotalRace As Single
        Dim FN As Short
        Dim i, id As Integer
        Dim ptime As Single
        Dim MinVelX, MaxVelX, MinVelY, MaxVelY, MinVelZ, MaxVelZ As Single
        Dim Vel As Single
        Dim MaxTT, MaxTotalRace As Single

        MaxVelX = -9999999
        MinVelX = 9999999

        MaxVelY = -9999999
        MinVelY = 9999999

        MaxVelZ = -9999999
        MinVelZ = 9999999

        Dim RaceTimeScore As Single
        Dim RaceAltitudeScore As Single
        Dim LandedTime As Single

        If ReplayScoreOK = True Then
            TouchPoint2 = ReplayTouchPoint2
            StartScorePoint = ReplayStartScorePoint
        End If

        Dim Tp, ThrottleTime As Integer
        Dim AvgAlt As Single

        For Tp = StartScorePoint To TouchPoint2
            ' Each sample adds 1 - (y - 118) / 100, so y = 168 adds 0.5 and samples above 218
            ' subtract. Throttle above 1 counts as a throttled sample.
            AvgAlt = AvgAlt + (1 - ((vData(Tp).ShipLocationD.y - 118) / 100))
            If vData(Tp).Throttle > 1 Then ThrottleTime = ThrottleTime + 1
        Next

        ' The loop visits one more sample than the divisor counts. Equal start and touchdown
        ' indices make the divisor zero and give a non-finite result.
        TotalThrottleTime = CSng(ThrottleTime / (TouchPoint2 - StartScorePoint))

        ' An average contribution of 0.5 gives 4000 * 0.5 = 2000.
        RaceAltitudeScore = 4000 * (AvgAlt / (TouchPoint2 - StartScorePoint))

        ' Time is 5000 minus the elapsed time divided by 50; an elapsed difference of 50000 in
        ' vData time gives 4000.
        RaceTimeScore = CSng(5000 - ((vData(TouchPoint2).Time - vData(StartScorePoint).Time) / 50))

        For i = 1 To 500
            ptime = i
            ' Point i is i/500 of the way through the span, so the graph gets 500 evenly spaced
            ' positions. With start 1000 and touchdown 6000, i = 1 reads sample 1010 and i = 500
            ' reads 6000.
            id = CInt(StartScorePoint + ptime * (TouchPoint2 - StartScorePoint) / 500)
            ScoreGraphActual(i).x = CSng(vData(id).ShipLocationD.x)
            ScoreGraphActual(i).y = CSng(vData(id).ShipLocationD.y)
            ScoreGraphActual(i).z = CSng(vData(id).ShipLocationD.Z)

        Next i

        ' Landing-only fields are zeroed, so ScoreData2 carries just the race parts and the pilot
        ' name.
        ScoreData2.Pilot = ScoreData(PilotNum).Pilot
        ScoreData2.Accuracy = 0
        ScoreData2.Smooth = 0
        ScoreData2.Smooth100 = 0
        ScoreData2.Angle = 0
        ScoreData2.Velocity = 0
        ScoreData2.Historical = 0
        ScoreData2.ManualThrottleTime = 0
        ScoreData2.TotalManualFlightScoreTime = 0
        ' The throttle fraction is scaled by 1000, so throttle above 1 on 30% of samples adds 300.
        ScoreData2.RaceManualThrottleTime = 1000 * TotalThrottleTime
        ScoreData2.RaceAltitudeScore = RaceAltitudeScore
        ScoreData2.RaceTimeScore = CSng(RaceTimeScore)

        ScoreData2.TotalRace = CInt(ScoreData2.RaceManualThrottleTime + ScoreData2.RaceAltitudeScore + ScoreData2.RaceTimeScore)

        Dim NewTotalRace As Boolean
        If ReplayScoreOK = True Then
            ScoreData2 = ReplayScoreData
        End If


        If ReplayScoreOK = False Then

            ' NewTotalRace is set only when the race total beats the stored one. The three race
            ' sub-scores below still update in memory either way, but they reach the file only
            ' when the total improved.
            If ScoreData2.TotalRace > ScoreData(PilotNum).TotalRace Then
                ScoreData(PilotNum).TotalRace = CInt(ScoreData2.TotalRace)
                NewTotalRace = True
            Else
                NewTotalRace = False
            End If

            If ScoreData2.RaceManualThrottleTime > ScoreData(PilotNum).RaceManualThrottleTime Then
                ScoreData(PilotNum).RaceManualThrottleTime = ScoreData2.RaceManualThrottleTime
            End If

            If ScoreData2.RaceAltitudeScore > ScoreData(PilotNum).RaceAltitudeScore Then
                ScoreData(PilotNum).RaceAltitudeScore = ScoreData2.RaceAltitudeScore
            End If

            If ScoreData2.RaceTimeScore > ScoreData(PilotNum).RaceTimeScore Then
                ScoreData(PilotNum).RaceTimeScore = ScoreData2.RaceTimeScore
            End If

            FN = CInt(FreeFile())

            If NewTotalRace = True Then
                FileOpen(FN, AppDataPath & "\score.dat", OpenMode.Binary, OpenAccess.Write)

                For i = 1 To 10
                    FilePut(FN, ScoreData(i))
                    PilotList.Text1(i).Text = ScoreData(i).Pilot
                    PilotList.Label4(i).Text = CStr(ScoreData(i).Total)
                    PilotList.Label5(i).Text = CStr(ScoreData(i).TotalRace)
                Next
            End If

            FileClose(FN)

            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Sets SmoothScore and SmoothScore100 and fills the score graphs. It takes 500 evenly spaced
    ''' samples from StartScorePoint to LandingPoint and feeds velocity to Reg1 through Reg3 and
    ''' position to RegPos1 through RegPos3, with the sample index as x. Each velocity component is
    ''' compared with its regression value, and a later window from LandingPoint to TouchPoint2
    ''' measures the remaining speed.
    ''' </summary>
    Public Sub SmoothScoreR()
        Dim LandingThrottleTime As Single
        Dim TotalThrottleTime As Integer

        Dim T, Dev, TotalDev As Single
        Dim Tp As Integer
        Dim TimeUsed As Integer
        Dim Throttle(500) As Short, TotalDevPos, TotalDevNeg As Integer
        Dim Velx(500) As Decimal, Vely(500) As Decimal, Velz(500) As Decimal
        Dim MaxX, MaxY, MaxZ, MinX, MinY, MinZ As Single
        Reg1.Degree = 2
        Reg2.Degree = 2
        Reg3.Degree = 2
        RegPos1.Degree = 2
        RegPos2.Degree = 2
        RegPos3.Degree = 2
        MaxX = -9999999
        MinX = 9999999
        MaxY = -9999999
        MinY = 9999999
        MaxZ = -9999999
        MinZ = 9999999

        If ReplayScoreOK = True Then
            LandingPoint = ReplayLandingPoint
            StartScorePoint = ReplayStartScorePoint
        End If

        TotalThrottleTime = 0
        For Tp = 1 To 500
            T = Tp
            ' TimeUsed spreads 500 samples over the span; with start 1000 and landing point 3000,
            ' Tp = 250 reads sample 2000.
            TimeUsed = CInt(StartScorePoint + (T * (LandingPoint - StartScorePoint) / 500))
            Velx(Tp) = vData(TimeUsed).VelX
            Vely(Tp) = vData(TimeUsed).Vely
            Velz(Tp) = vData(TimeUsed).VelZ
            Throttle(Tp) = vData(TimeUsed).Throttle
            ' LandingThrottleTime below is the fraction of the 500 samples with throttle above 1.
            If Throttle(Tp) > 1 Then TotalThrottleTime = TotalThrottleTime + 1
            If Velx(Tp) > MaxX Then MaxX = Velx(Tp)
            If Velx(Tp) < MinX Then MinX = Velx(Tp)
            If Vely(Tp) > MaxY Then MaxY = Vely(Tp)
            If Vely(Tp) < MinY Then MinY = Vely(Tp)
            If Velz(Tp) > MaxZ Then MaxZ = Velz(Tp)
            If Velz(Tp) < MinZ Then MinZ = Velz(Tp)

            ScoreGraphActual(Tp).x = CSng(vData(TimeUsed).ShipLocationD.x)
            ScoreGraphActual(Tp).y = CSng(vData(TimeUsed).ShipLocationD.y)
            ScoreGraphActual(Tp).z = CSng(vData(TimeUsed).ShipLocationD.Z)

            RegPos1.XYAdd(CDec(Tp), vData(TimeUsed).ShipLocationD.x)
            RegPos2.XYAdd(CDec(Tp), vData(TimeUsed).ShipLocationD.y)
            RegPos3.XYAdd(CDec(Tp), vData(TimeUsed).ShipLocationD.Z)

            Reg1.XYAdd(CDec(Tp), Velx(Tp))
            Reg2.XYAdd(CDec(Tp), Vely(Tp))
            Reg3.XYAdd(CDec(Tp), Velz(Tp))
        Next Tp
        LandingThrottleTime = TotalThrottleTime / 500

        Dim M As Single
        Dim RegT As Decimal
        Dim RegX As Single
        Dim Wt As Single
        Dim myBias, RegDevY, RegDevZ, RegDevX, TotDevX, TotDevY, TotDevZ As Single
        Dim tv3df As TV_3DVECTOR

        tv3df.x = CSng((vData(StartScorePoint + 1).ShipLocationD.x + vData(LandingPoint).ShipLocationD.x) / 2)
        tv3df.y = CSng((vData(StartScorePoint + 1).ShipLocationD.y + vData(LandingPoint).ShipLocationD.y) / 2)
        tv3df.z = CSng((vData(StartScorePoint + 1).ShipLocationD.Z + vData(LandingPoint).ShipLocationD.Z) / 2)

        For RegT = 1 To 500
            M = RegT

            'Wt is the weight of the regression line vs the ship's actual line as time runs out
            If RegT > 400 Then Wt = (RegT - 400) / 100 Else Wt = 0

            RegX = (1 - Wt) * CSng(Reg1.RegVal(RegT))
            ' Deviation is the absolute gap between the weighted regression velocity and the
            ' actual sampled velocity, summed over all 500 samples per axis.
            RegDevX = System.Math.Abs(RegX - Velx(CInt(M)))
            TotDevX = TotDevX + RegDevX

            ScoreGraphRegress(CInt(RegT)).x = Wt * CSng(vData(LandingPoint).ShipLocationD.x) + (1 - Wt) * CSng(RegPos1.RegVal(RegT))
        Next RegT

        For RegT = 1 To 500
            M = RegT

            If RegT > 400 Then Wt = (RegT - 400) / 100 Else Wt = 0

            RegX = (1 - Wt) * CSng(Reg2.RegVal(RegT))
            RegDevY = System.Math.Abs(RegX - Vely(CInt(M)))
            TotDevY = TotDevY + RegDevY

            ScoreGraphRegress(CInt(RegT)).y = Wt * CSng(vData(LandingPoint).ShipLocationD.y) + (1 - Wt) * CSng(RegPos2.RegVal(RegT))
        Next RegT

        For RegT = 1 To 500
            M = RegT

            If RegT > 400 Then Wt = (RegT - 400) / 100 Else Wt = 0

            RegX = (1 - Wt) * CSng(Reg3.RegVal(RegT))
            RegDevZ = System.Math.Abs(RegX - Velz(CInt(M)))
            TotDevZ = TotDevZ + RegDevZ

            ScoreGraphRegress(CInt(RegT)).z = Wt * CSng(vData(LandingPoint).ShipLocationD.Z) + (1 - Wt) * CSng(RegPos3.RegVal(RegT))
        Next RegT

        Dim dblTScor As Single = 1000

        ' SmoothScore is 1000 minus the average of the three axis totals; totals of 300, 600 and
        ' 300 average 400 and give 600, and it is clamped at 0.
        SmoothScore = dblTScor - ((TotDevX + TotDevY + TotDevZ) / 3)
        If SmoothScore < 0 Then SmoothScore = 0

        'SmoothScore 100 has been split from overall smoothness
        'It treats every flight as being on target - has been added to accomodate different landing targets each run

        TotDevZ = 0
        TotDevX = 0
        TotDevY = 0

        ' Here the target speed is zero on every axis instead of a regression value. The 200
        ' samples run from LandingPoint to TouchPoint2, and their positions also fill
        ' ScoreGraphActualLT100.
        For Tp = 1 To 200
            TimeUsed = CInt(LandingPoint + (Tp * (TouchPoint2 - LandingPoint) / 200))
            TotDevX = TotDevX + System.Math.Abs(vData(TimeUsed).VelX)
            TotDevY = TotDevY + System.Math.Abs(vData(TimeUsed).Vely)
            TotDevZ = TotDevZ + System.Math.Abs(vData(TimeUsed).VelZ)

            ScoreGraphActualLT100(Tp).x = CSng(vData(TimeUsed).ShipLocationD.x)
            ScoreGraphActualLT100(Tp).y = CSng(vData(TimeUsed).ShipLocationD.y)
            ScoreGraphActualLT100(Tp).z = CSng(vData(TimeUsed).ShipLocationD.Z)

        Next Tp

        ' The summed absolute velocities are halved and subtracted from 1000, so a sum of 600
        ' gives 700; the result is clamped at 0.
        SmoothScore100 = CInt(1000 - ((TotDevX + TotDevY + TotDevZ) / 2))
        If SmoothScore100 < 0 Then SmoothScore100 = 0

    End Sub

    Public Sub Check_Max_Camera_Distance()

    End Sub
End Module
