' Switches the camera between interior virtual views, EVA, cockpit, spot and fixed views, and
' records camera positions as path nodes in a binary file that can be saved and reloaded. It also
' runs per-axis reaction-control firing logic. An axis either holds an attitude or follows a
' commanded angle. Each routine changes the angular velocity of the AngVeloc passed to it by
' integrating AngAccRad over the frame time TimerDif. A burn started on one call is carried on
' over later calls through the axis's Direction, FireTime and TotalFireTime fields. Change_View
' and the path-node routines share module state such as the From* virtual-camera pose, PathNodeNum
' and IntroPathNode.
Imports MTV3D65

Partial Module Global_Renamed


    ''' <summary>
    ''' ViewName is passed ByRef, so setting its Enabled flag changes the caller's view variable.
    ''' The blocks below test the module's own view variables, so only a view passed as one of them
    ''' reaches its block.
    ''' </summary>
    Public Sub Change_View(ByRef ViewName As ViewType)
        Dim NewVirtualView As TV_3DVECTOR
        Dim NewVirtualRotation As TV_3DVECTOR
        Dim CameraMessage As String
        Dim Anymotion As Boolean
        ' This is sampled before the views are switched, so it describes the view being left. When
        ' leaving a cockpit, ground, EVA or spot view, a virtual view skips the animated
        ' transition.
        If CockpitView = True Or GroundView = True Or EVAView = True Or SpotView = True Then Anymotion = True
        LastView = CurrentView
        Turn_Off_All_Views()
        ' Enabling after the Turn_Off_All_Views call means the blocks below see the requested view
        ' as enabled, whatever that call does to the view flags.
        ViewName.Enabled = True
        AtLeastOneLoop = False
        ' This keeps the outgoing frustum before VVFrustram is overwritten at the end of the
        ' method.
        FromVVFrustram = VVFrustram

        If VirtualView1.Enabled Then
            VirtualView = True
            ' Coming from a moving view, only the sample counter restarts. Otherwise a transition
            ' array is built from the last virtual pose to this view's pose and frustum.
            If Anymotion = True Then
                ActualViewSamp = 0
            Else
                Build_View_Change_Array(FromVirtualPoint, FromVirtualRotation, VirtualC1, VirtualRotation1, VirtualView1.VVFrustram)
            End If

            ' This stores the new pose, so the next virtual-view change starts its transition from
            ' here.
            FromVirtualRotation = VirtualRotation1
            FromVirtualPoint = VirtualC1
            Program_Message(LanguageStrings.AstrVirtualView1, 1000, 0, 0)
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatInterior1")))
            ' In interior views, the open-hatch meshes show once EVA has been enabled. Otherwise
            ' only the inner closed hatch is visible.
            If EVAEnabled = True Then
                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(True)
            End If
        End If

        If VirtualView2.Enabled Then
            VirtualView = True
            Program_Message(LanguageStrings.AstrVirtualView2, 1000, 0, 0)
            If Anymotion = True Then
                ActualViewSamp = 0
            Else
                Build_View_Change_Array(FromVirtualPoint, FromVirtualRotation, VirtualC2, VirtualRotation2, VirtualView2.VVFrustram)
            End If

            FromVirtualRotation = VirtualRotation2
            FromVirtualPoint = VirtualC2
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatInterior1")))
            If EVAEnabled = True Then
                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(True)
            End If
        End If

        If VirtualView3.Enabled Then
            VirtualView = True
            NewVirtualRotation = VirtualRotation3
            NewVirtualView = VirtualC3
            CameraMessage = LanguageStrings.AstrVirtualView3
            Program_Message(CameraMessage, 1000, 0, 0)
            If Anymotion = True Then
                ActualViewSamp = 0
            Else
                Build_View_Change_Array(FromVirtualPoint, FromVirtualRotation, NewVirtualView, NewVirtualRotation, VirtualView3.VVFrustram)
            End If
            FromVirtualRotation = NewVirtualRotation
            FromVirtualPoint = NewVirtualView
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatInterior1")))
            If EVAEnabled = True Then
                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(True)
            End If
        End If

        If VirtualViewHelp1.Enabled Then
            VirtualView = True
            Program_Message("Control and Keyboard Help", 1000, 0, 0)
            If Anymotion = True Then
                ActualViewSamp = 0
            Else
                Build_View_Change_Array(FromVirtualPoint, FromVirtualRotation, VirtualHelp1, VirtualRotationHelp1, VirtualViewHelp1.VVFrustram)
            End If
            FromVirtualRotation = VirtualRotationHelp1
            FromVirtualPoint = VirtualHelp1
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatInterior1")))
            If EVAEnabled = True Then
                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(True)
            End If
        End If

        If VirtualViewHelp2.Enabled Then
            VirtualView = True
            Program_Message("AGC Program Help", 1000, 0, 0)
            If Anymotion = True Then
                ActualViewSamp = 0
            Else
                Build_View_Change_Array(FromVirtualPoint, FromVirtualRotation, VirtualHelp2, VirtualRotationHelp2, VirtualViewHelp2.VVFrustram)
            End If
            FromVirtualRotation = VirtualRotationHelp2
            FromVirtualPoint = VirtualHelp2
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatInterior1")))
            If EVAEnabled = True Then
                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(True)
            End If
        End If

        ' This sets EVAEnabled, and nothing in this method clears it. Every later view therefore
        ' shows the hatch open.
        If EVAView1.Enabled Then
            EVAView = True
            EVAEnabled = True
            Program_Message(LanguageStrings.AstrEVAView, 1000, 0, 0)
            HatchOpen.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatInterior1"))
            HatchOpenA.SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatInterior1"))
            HatchOpen.Enable(True)
            HatchOpenA.Enable(True)
            HatchClosedOuter.Enable(False)
            HatchClosedInner.Enable(False)
        End If

        If CockpitView1.Enabled Then
            Program_Message(LanguageStrings.AstrCockpitView1, 1000, 0, 0)
            CockpitView = True
        End If
        If CockpitView2.Enabled Then
            Program_Message(LanguageStrings.AstrCockpitView2, 1000, 0, 0)
            CockpitView = True
        End If
        If CockpitView3.Enabled Then
            Program_Message(LanguageStrings.AstrCockpitView3, 1000, 0, 0)
            CockpitView = True
        End If

        If SpotView1.Enabled Then
            Program_Message(LanguageStrings.AstrSpotView1, 1000, 0, 0)
            SpotView = True
            FixedChase = False
            ' Degrees are converted to radians. For example, PovH of 90 gives about 1.5708. The
            ' camera orbits the origin at radius PovR and has target (0,0,0).
            ChaseVector = Math.MoveAroundPoint(ZeroVector, PovR, PovH * 0.017453292F, PovV * 0.017453292F)
            Camera.SetCamera(ChaseVector.x, ChaseVector.y, ChaseVector.z, 0, 0, 0)
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatShipA")))
            If EVAEnabled = True Then
                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                ' Exterior views show the outer closed hatch, using the ship material set above.
                HatchClosedOuter.Enable(True)
                HatchClosedInner.Enable(False)
            End If
        End If

        If SpotView2.Enabled Then
            Program_Message(LanguageStrings.AstrSpotView2, 1000, 0, 0)
            SpotView = True
            FixedChase = True
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatShipA")))
            If EVAEnabled = True Then
                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                HatchClosedOuter.Enable(True)
                HatchClosedInner.Enable(False)
            End If
        End If

        If GroundView1.Enabled Then
            Program_Message("Fixed View", 1000, 0, 0)
            GroundView = True
            HatchClosedInner.SetMaterial((UpgradeSupport.TVGlobals.GetMat("Ambient")))
            HatchClosedOuter.SetMaterial((UpgradeSupport.TVGlobals.GetMat("MatShipA")))
            If EVAEnabled = True Then

                HatchOpen.Enable(True)
                HatchOpenA.Enable(True)
                HatchClosedOuter.Enable(False)
                HatchClosedInner.Enable(False)
            Else
                HatchOpen.Enable(False)
                HatchOpenA.Enable(False)
                HatchClosedOuter.Enable(True)
                HatchClosedInner.Enable(False)
            End If
        End If

        'See Current View
        If EVAView = True Then
            ' EVA takes precedence over spot views, and spot over virtual views. Cockpit and
            ' ground views leave the rear meshes as they were.
            If SimpleCockpit = True Then
                LMAscentRearBody.SetTexture(TexRearView_Floor)
            End If
            LMAscentRearPlane.Enable(False)
            LMAscentRearBody.Enable(True)
        ElseIf SpotView = True Then
            LMAscentRearPlane.SetTexture(TexRearView_Standing)
            LMAscentRearBody.Enable(False)
            LMAscentRearPlane.Enable(True)
        ElseIf VirtualView = True And SimpleCockpit = True Then
            LMAscentRearBody.SetTexture(TexRearView_from_CDR)
        End If
        CurrentView = ViewName
        ' The frustum comes from the view just selected and is then applied to the render surface.
        VVFrustram = ViewName.VVFrustram
        Set_RenderSurface_VVfrustram()
        Main_Display.TimerKeyPress.Enabled = True

    End Sub
    ''' <summary>
    ''' PathNodeNum is both the next free slot and the count. After three calls it is 3, and slots 0
    ''' to 2 hold camera positions.
    ''' </summary>
    Public Sub Build_Path_Node()
        IntroPathNode(PathNodeNum) = Camera.GetPosition()
        PathNodeNum = PathNodeNum + 1
        Program_Message(CStr(PathNodeNum), 500, 0, 0)
    End Sub
    Public Sub Write_Path_Nodes()
        Dim vbObjectDialog As Short
        Dim LoopNum As Integer
        vbObjectDialog = FreeFile()
        ' The file layout is the node count followed by each vector in order. Read_Path_Nodes must
        ' read it back with the same types.
        FileOpen(vbObjectDialog, MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".nde", OpenMode.Binary, OpenAccess.Write)
        FilePut(vbObjectDialog, PathNodeNum)
        For LoopNum = 0 To PathNodeNum - 1
            FilePut(vbObjectDialog, IntroPathNode(LoopNum))
        Next LoopNum
        ' FileClose with no arguments closes every file opened with FileOpen.
        FileClose()
        System.Windows.Forms.Application.DoEvents()
        Program_Message("Path Nodes Written", 2000, 0, 0)
    End Sub
    Public Sub Read_Path_Nodes()
        Dim LoopNum As Integer
        Dim FileString As String
        Dim FileLen2 As Integer
        Dim vbObjectDialog As Short

        ' The path is reset first, so a missing file leaves it empty.
        Path.ResetPath()
        ' Dir returns no name when the file is absent, so the length test skips loading.
        FileString = Dir(MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".nde")
        FileLen2 = Len(FileString)
        If FileLen2 > 0 Then
            vbObjectDialog = FreeFile()
            FileOpen(vbObjectDialog, MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".nde", OpenMode.Binary, OpenAccess.Read)
            ' The count sets both PathNodeNum and LastPathNodeNum, so Build_Path_Node would
            ' continue appending after the loaded nodes.
            FileGet(vbObjectDialog, PathNodeNum)
            LastPathNodeNum = PathNodeNum
            For LoopNum = 0 To PathNodeNum - 1
                FileGet(vbObjectDialog, IntroPathNode(LoopNum))
                Path.AddPathNode(IntroPathNode(LoopNum))
            Next LoopNum
            FileClose()
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' This drives one axis towards AngVelDesired. When the rate settles near zero, it latches the
    ''' current angle and then fires short pulses to stay within DeadBandtoUse of it. It is called
    ''' every frame, and a burn set up in the idle branch is executed on later calls.
    ''' </summary>
    Public Sub RCS_Fire_Attitude_Hold(ByRef RCSAxis As AngVeloc)

        Dim DiffAngle As Decimal
        Dim RequestedAngle As Decimal
        Dim MinAccel, MaxAccel As Decimal
        Dim OverShoot As Boolean
        Dim DT As Decimal

        ' These set a tolerance band 0.0087 either side of the desired rate. Rates inside it cause
        ' no burn.
        MinAccel = RCSAxis.AngVelDesired - 0.0087F '.015 practically no acceleration produced
        MaxAccel = RCSAxis.AngVelDesired + 0.0087F '.015 practically no acceleration produced
        ' Acceleration is cleared every call and is non-zero only on calls that fire.
        RCSAxis.Acceleration = 0.0
        If RCSAxis.HoldingOnAngle Then
            ' While holding, the error comes from the latched angle. The pitch axis has its sign
            ' flipped so that it matches the firing direction.
            RCSAxis.RelativeAngleRequested = -Difference_of_two_Angles(RCSAxis.AngleAttitudeHold, RCSAxis.InternalAngle)
            If RCSAxis.AxisName = AngAxis.PitchA Then
                RCSAxis.RelativeAngleRequested = -RCSAxis.RelativeAngleRequested
            End If

        End If

        DiffAngle = RCSAxis.RelativeAngleRequested
        RequestedAngle = RCSAxis.RelativeAngleRequested


        ' A burn is in progress. It ends when the pulse or the accumulated FireTime reaches
        ' TotalFireTime.
        If RCSAxis.Direction <> 0 Then
            If RCSAxis.HoldingOnAngle = False Then
                If RCSAxis.Direction = -1 Then
                    ' The time needed is the excess rate divided by the acceleration, plus 0.016.
                    ' For example, with AngVel 0.05, desired rate 0 and AngAccRad 0.1, this gives
                    ' 0.016 + (0.05 - 0.0087) / 0.1, which is about 0.429 s.
                    DT = (0.016 + (RCSAxis.AngVel - Convert.ToSingle(MaxAccel)) / AngAccRad)
                ElseIf RCSAxis.Direction = 1 Then
                    DT = (0.016 + (Convert.ToSingle(MinAccel) - RCSAxis.AngVel) / AngAccRad)
                End If
                ' Firing changes AngVel every frame, so DT usually differs and FireTime restarts.
                ' The burn then goes on until the time still needed fits in one frame.
                If DT <> RCSAxis.TotalFireTime Then
                    RCSAxis.TotalFireTime = DT
                    RCSAxis.FireTime = 0.0
                End If
            End If
            ' When the remaining time is shorter than one frame, a single fixed pulse replaces the
            ' timed burn. At 60 fps, 1/60 is about 0.0167, which beats a TotalFireTime of 0.014.
            If (1 / publicFPS) > RCSAxis.TotalFireTime Then
                DT = RCSAxis.TotalFireTime
                RCSAxis.FireOnce = True
            Else
                RCSAxis.FireTime = RCSAxis.FireTime + TimerDif
                DT = TimerDif
                RCSAxis.FireOnce = False
            End If

            If RCSAxis.FireOnce Then
                'Small Firing Loop
                RCSAxis.RCSFire = True
                RCSPlay()
                Enable_RCS_Jets()
                ' The pulse always applies 0.014 s of acceleration, whatever TotalFireTime was,
                ' and then ends the burn.
                RCSAxis.AngVel = RCSAxis.AngVel + Convert.ToSingle(RCSAxis.Direction * AngAccRad) * 0.014F
                RCSAxis.Acceleration = AngAccRad
                RCSAxis.FireTime = 0.0
                RCSAxis.Direction = 0
                RCSAxis.FireOnce = False
                RCSAxis.RCSFire = False
            ElseIf RCSAxis.FireTime >= RCSAxis.TotalFireTime Then
                RCSAxis.FireTime = 0.0
                RCSAxis.Direction = 0
                RCSAxis.RCSFire = False
            Else
                'Firing
                RCSAxis.RCSFire = True
                RCSPlay()
                Enable_RCS_Jets()
                RCSAxis.AngVel = RCSAxis.AngVel + Convert.ToSingle(RCSAxis.Direction * AngAccRad * DT)
                RCSAxis.Acceleration = AngAccRad
            End If
        Else
            ' The rate is outside the band, so a burn is scheduled and the angle hold is dropped.
            ' It is re-latched only after the rate settles.
            If RCSAxis.AngVel > MaxAccel Then
                RCSAxis.TotalFireTime = (0.016F + (RCSAxis.AngVel - Convert.ToSingle(MaxAccel)) / AngAccRad)
                RCSAxis.Direction = -1
                RCSAxis.HoldingOnAngle = False
            ElseIf RCSAxis.AngVel < MinAccel Then
                RCSAxis.TotalFireTime = (0.016F + (Convert.ToSingle(MinAccel) - RCSAxis.AngVel) / AngAccRad)
                RCSAxis.Direction = 1
                RCSAxis.HoldingOnAngle = False
            ElseIf RCSAxis.RelativeAngleRequested < -DeadBandtoUse And RCSAxis.HoldingOnAngle Then
                If RCSAxis.AngVel > 0.0 Then
                    RCSAxis.TotalFireTime = 0.014
                    RCSAxis.Direction = -1
                Else
                    RCSAxis.Direction = 0
                    RCSAxis.RCSFire = False
                    OverShoot = True
                End If

            ElseIf RCSAxis.RelativeAngleRequested > DeadBandtoUse And RCSAxis.HoldingOnAngle Then
                If RCSAxis.AngVel < 0.0 Then
                    RCSAxis.Direction = 1
                    RCSAxis.TotalFireTime = 0.014
                Else
                    RCSAxis.Direction = 0
                    RCSAxis.RCSFire = False
                    OverShoot = True
                End If
            Else
                RCSAxis.Direction = 0
                RCSAxis.FireTime = 0.0
                RCSAxis.RCSFire = False
            End If
        End If
        ' The hold angle is latched from InternalAngle only once the commanded rate is zero, no
        ' burn is pending and the rate magnitude is below DeadBandtoUse.
        If RCSAxis.AngVelDesired = 0.0 And RCSAxis.Direction = 0 And OverShoot = False Then
            If System.Math.Abs(RCSAxis.AngVel) < DeadBandtoUse Then
                If RCSAxis.HoldingOnAngle = False Then
                    RCSAxis.AngleAttitudeHold = RCSAxis.InternalAngle
                    RCSAxis.HoldingOnAngle = True
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' This steers one axis so that its rate follows the requested angle. It executes any pending
    ''' burn the same way as the attitude hold. It sets the module-wide RCSFire rather than the axis
    ''' flag.
    ''' </summary>
    Public Sub RCS_Fire_Program_Select(ByRef RCSAxis As AngVeloc)
        Dim MinAccel, MaxAccel, MinAccelRel, MaxAccelRel As Decimal
        Dim FiringOnce As Boolean
        Dim FlagF As Boolean
        Dim DT As Decimal
        Dim AngleMax As Single
        AngleMax = RCSMaxProgramAngVel

        RCSAxis.Acceleration = 0.0
        MinAccel = RCSAxis.AngVelDesired - 0.0087F '.015 practically no acceleration produced
        MaxAccel = RCSAxis.AngVelDesired + 0.0087F '.015 practically no acceleration produced
        MaxAccelRel = RCSAxis.RelativeAngleRequested + DeadBandtoUse
        MinAccelRel = RCSAxis.RelativeAngleRequested - DeadBandtoUse
        ' DAPUpdateValue is shared by all axes. Each call subtracts TimerDif, and the call that
        ' finds it below zero resets it and runs the update. Other axes wait until the next
        ' period.
        DAPUpdateValue = DAPUpdateValue - TimerDif

        If RCSAxis.Direction <> 0 Then
            If (1 / publicFPS) > RCSAxis.TotalFireTime Then
                DT = RCSAxis.TotalFireTime
                FiringOnce = True
            Else
                RCSAxis.FireTime = RCSAxis.FireTime + Convert.ToSingle(TimerDif)
                DT = TimerDif
                FiringOnce = False
            End If

            If FiringOnce Then
                'Small Firing Loop
                RCSFire = True
                RCSPlay()
                Enable_RCS_Jets()
                RCSAxis.AngVel = RCSAxis.AngVel + Convert.ToSingle(RCSAxis.Direction * AngAccRad) * 0.014F
                RCSAxis.Acceleration = AngAccRad
                RCSAxis.FireTime = 0.0
                RCSAxis.Direction = 0
                FiringOnce = False
                RCSFire = False
            ElseIf RCSAxis.FireTime >= RCSAxis.TotalFireTime Then
                RCSAxis.FireTime = 0.0
                RCSAxis.Direction = 0
                RCSFire = False
            Else
                'Firing
                RCSFire = True
                RCSPlay()
                Enable_RCS_Jets()
                RCSAxis.AngVel = (RCSAxis.AngVel + Convert.ToSingle(RCSAxis.Direction * AngAccRad * DT))
                RCSAxis.Acceleration = AngAccRad
            End If
        ElseIf DAPUpdateValue < 0.0 Then
            DAPUpdateValue = DAPUpdatePeriod
            If System.Math.Abs(RCSAxis.RelativeAngleRequested) > DeadBandtoUse Then
                ' The desired rate takes the numeric value of the angle error. For example, an
                ' error of 0.2 gives a desired rate of 0.2.
                RCSAxis.AngVelDesired = RCSAxis.RelativeAngleRequested
                FlagF = False
            Else
                ' Inside the deadband the previous AngVelDesired is kept, and the band below still
                ' corrects the rate towards it.
                FlagF = True
            End If

            ' The desired rate is clamped to RCSMaxProgramAngVel with its sign kept. An error of
            ' -0.5 with a maximum of 0.1 gives -0.1.
            If System.Math.Abs(RCSAxis.AngVelDesired) > AngleMax Then
                If RCSAxis.AngVelDesired < 0.0 Then
                    RCSAxis.AngVelDesired = -AngleMax
                Else
                    RCSAxis.AngVelDesired = AngleMax
                End If
            End If

            MinAccel = RCSAxis.AngVelDesired - 0.0087F '.015 practically no acceleration produced
            MaxAccel = RCSAxis.AngVelDesired + 0.0087F '.015 practically no acceleration produced

            If RCSAxis.AngVel > MaxAccel Then
                ' This uses the same burn-time formula as the attitude hold, with a 0.014 lead
                ' instead of 0.016.
                RCSAxis.TotalFireTime = (0.014F + (RCSAxis.AngVel - Convert.ToSingle(MaxAccel)) / AngAccRad)
                RCSAxis.Direction = -1
            ElseIf RCSAxis.AngVel < MinAccel Then
                RCSAxis.TotalFireTime = 0.014F + (Convert.ToSingle(MinAccel) - RCSAxis.AngVel) / AngAccRad
                RCSAxis.Direction = 1
            ElseIf FlagF = False Then
                RCSAxis.Direction = 0
                RCSAxis.FireTime = 0.0

            End If
        End If

    End Sub

    ''' <summary>
    ''' This works like RCS_Fire_Program_Select, but compares RCSAxis.Angle with a band of
    ''' RelativeAngleRequested ± DeadBandtoUse. It aims for half the overshoot per second. It
    ''' neither calls Enable_RCS_Jets nor updates Acceleration.
    ''' </summary>
    Public Sub RCS_Fire_Program_Select2(ByRef RCSAxis As AngVeloc)
        Dim MinAccel, MaxAccel, MinAccelRel, MaxAccelRel As Decimal
        Dim FirstStage As Boolean
        Dim DT As Decimal
        Dim DeltaAngle, AngleMax As Single
        AngleMax = 5

        MinAccel = RCSAxis.AngVelDesired - 0.0087F '.015 practically no acceleration produced
        MaxAccel = RCSAxis.AngVelDesired + 0.0087F '.015 practically no acceleration produced
        MinAccelRel = RCSAxis.RelativeAngleRequested - DeadBandtoUse
        MaxAccelRel = RCSAxis.RelativeAngleRequested + DeadBandtoUse
        DAPUpdateValue = DAPUpdateValue - TimerDif

        If RCSAxis.Direction <> 0 Then
            If (1 / publicFPS) > RCSAxis.TotalFireTime Then
                DT = RCSAxis.TotalFireTime
                FirstStage = True
            Else
                RCSAxis.FireTime = RCSAxis.FireTime + Convert.ToSingle(TimerDif)
                DT = TimerDif
                FirstStage = False
            End If

            If FirstStage Then
                'Small Firing Loop
                RCSFire = True
                RCSPlay()
                RCSAxis.AngVel = RCSAxis.AngVel + Convert.ToSingle(RCSAxis.Direction * AngAccRad) * 0.014F
                RCSAxis.FireTime = 0.0
                RCSAxis.Direction = 0
                FirstStage = False
                RCSFire = False
            ElseIf RCSAxis.FireTime >= RCSAxis.TotalFireTime Then
                RCSAxis.FireTime = 0.0
                RCSAxis.Direction = 0
                RCSFire = False
            Else
                'Firing
                RCSFire = True
                RCSPlay()
                RCSAxis.AngVel = RCSAxis.AngVel + Convert.ToSingle(RCSAxis.Direction * AngAccRad * DT)
            End If
        ElseIf DAPUpdateValue < 0.0 Then
            DAPUpdateValue = DAPUpdatePeriod
            ' Example: with Angle 0.3, requested 0.1 and deadband 0.05, the band edge is 0.15 and
            ' DeltaAngle is 0.15. The desired rate becomes -0.075, which is under the cap. Inside
            ' the band, AngVelDesired is left unchanged.
            If RCSAxis.Angle > MaxAccelRel Then
                DeltaAngle = RCSAxis.Angle - MaxAccelRel
                RCSAxis.AngVelDesired = -DeltaAngle / 2.0
                ' The cap is 5 degrees per second in radians, about 0.0873.
                If RCSAxis.AngVelDesired < -AngleMax * 0.017453292F Then
                    RCSAxis.AngVelDesired = -AngleMax * 0.017453292F
                End If
            ElseIf RCSAxis.Angle < MinAccelRel Then
                DeltaAngle = (MinAccelRel - RCSAxis.Angle)
                RCSAxis.AngVelDesired = DeltaAngle / 2.0
                If RCSAxis.AngVelDesired > AngleMax * 0.017453292F Then
                    RCSAxis.AngVelDesired = AngleMax * 0.017453292F
                End If
            End If

            MinAccel = RCSAxis.AngVelDesired - 0.0087F     '.015 practically no acceleration produced
            MaxAccel = RCSAxis.AngVelDesired + 0.0087F     '.015 practically no acceleration produced

            If RCSAxis.AngVel > MaxAccel Then
                RCSAxis.TotalFireTime = (0.014F + (RCSAxis.AngVel - Convert.ToSingle(MaxAccel)) / AngAccRad)
                RCSAxis.Direction = -1
            ElseIf RCSAxis.AngVel < MinAccel Then
                RCSAxis.TotalFireTime = 0.014F + (Convert.ToSingle(MinAccel) - RCSAxis.AngVel) / AngAccRad
                RCSAxis.Direction = 1
            Else
                RCSAxis.Direction = 0
                RCSAxis.FireTime = 0.0

            End If
        End If


    End Sub
End Module
