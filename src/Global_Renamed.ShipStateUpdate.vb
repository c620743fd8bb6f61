' Builds the scenario list from mission files and keeps the selected flight, advances the lander
' one time step under thrust plus inverse-square lunar gravity, parses numbers written with either
' a comma or a period, moves the EVA camera along a cockpit-to-ground spline or freely over
' terrain, and picks the RCS sound. Update_Shipstate reads and writes shared globals such as
' TimerDifM, FtPerPixel, MoonRadius, CenterOfMoon and the LandPosition arrays. Virtual_Movement
' keeps its jump and path state in Static locals and globals across frames, and builds its path
' only on the first call after EVAStarted is False.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports MTV3D65
Imports UpgradeSupport


Partial Module Global_Renamed
    ''' <summary>
    ''' Rebuilds DriverDialog.Combo2 from the .sit files in the mission folder named by Combo1,
    ''' filling ScenarioNames with file base names at the same index as each combo entry, then
    ''' selects the entry whose text equals Flight, or entry 0 if none matches; FromSub is True for
    ''' the whole rebuild.
    ''' </summary>
    Sub Update_Scenario_Combo()
        Dim InFlightList As Boolean
        Dim tl3 As String
        Dim j As String
        Dim j2 As String
        Dim FileName As String
        Dim position As Integer
        Dim holddir As String
        Dim temps As String
        Dim v As Integer
        Dim Ac As Integer
        Dim strPosition As Integer
        Dim Lang As String
        Dim v1 As Integer
        Static ScenarNo As Integer
        'Perform linear search through Combo2 items
        'looking for first list element that equals Flight.
        FileName = MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".sit"
        temps = ""
        ' GetPrivateProfileString writes into this 128-space buffer of length v and returns the
        ' number of characters copied, so Left(j2, strPosition) drops the padding.
        j2 = Space(128)
        v = Len(j2)
        ' The section name carries the language number, e.g. language 3 reads section "Mission
        ' Description 3".
        holddir = "Mission Description " & GlobalLanguageNumber
        FromSub = True
        DriverDialog.Combo2.Items.Clear()
        ' Each language number maps to a suffix with a leading space, stored in LangExt; any other
        ' number gives an empty suffix.
        Select Case GlobalLanguageNumber
            Case 2 'German
                Lang = " LDE"
            Case 3 'french
                Lang = " LFR"
            Case 4 'Spanish
                Lang = " LES"
            Case 5 'Italian
                Lang = " LIT"
            Case 6 'Russian
                Lang = " LRU"
            Case 7 'dutch
                Lang = " LNL"
            Case 8 'arabic
                Lang = " LAR"
            Case Else
                Lang = ""
        End Select
        v1 = Len(Lang)
        LangExt = Lang
        ' ScenarNo is Static, so it is reset here to make every rebuild start at index 0.
        ScenarNo = 0
        ' Dir with a pattern starts the file enumeration; each later argument-less Dir() returns
        ' the next match and "" once the matches run out.
        tl3 = Dir(MainPath & "\Missions\" & DriverDialog.Combo1.Text & "\*.sit")
        If Len(tl3) > 0 Then
            FileName = MainPath & "\Missions\" & DriverDialog.Combo1.Text & "\" & tl3
            ' Strips the four-character ".sit" extension, e.g. "abc.sit" becomes "abc".
            tl3 = Left(tl3, Len(tl3) - 4)
            ScenarioNames(ScenarNo) = tl3
            ' Takes the localized "Scenario Name"; when it is missing the call returns 0 and the
            ' file base name is shown instead.
            strPosition = GetPrivateProfileString(holddir, "Scenario Name", "", j2, v, FileName)
            If strPosition > 0 Then
                DriverDialog.Combo2.Items.Insert(ScenarNo, Left(j2, strPosition))
            Else
                DriverDialog.Combo2.Items.Insert(ScenarNo, tl3)
            End If
            ScenarNo = ScenarNo + 1
            Do
                tl3 = Dir()
                If Len(tl3) > 0 Then
                    FileName = MainPath & "\Missions\" & DriverDialog.Combo1.Text & "\" & tl3
                    tl3 = Left(tl3, Len(tl3) - 4)
                    ScenarioNames(ScenarNo) = tl3
                    strPosition = GetPrivateProfileString(holddir, "Scenario Name", "", j2, v, FileName)
                    If strPosition > 0 Then
                        DriverDialog.Combo2.Items.Insert(ScenarNo, Left(j2, strPosition))
                    Else
                        DriverDialog.Combo2.Items.Insert(ScenarNo, tl3)
                    End If

                End If
                ' ScenarNo also increments on the final pass that finds no file; the loop ends
                ' right after, so no slot is filled for it.
                ScenarNo = ScenarNo + 1
            Loop Until Len(tl3) = 0
        End If
        InFlightList = False
        ' Linear search: position counts from 1 while combo indices count from 0, hence position -
        ' 1.
        For position = 1 To DriverDialog.Combo2.Items.Count
            Ac = position - 1
            j = VB6.GetItemString(DriverDialog.Combo2, Ac)
            If j = Flight Then
                DriverDialog.Combo2.SelectedIndex = position - 1
                InFlightList = True
                Exit For
            End If
        Next
        If Not InFlightList And DriverDialog.Combo2.Items.Count > 0 Then
            DriverDialog.Combo2.SelectedIndex = 0
        End If

        ' The scoring label is shown only for these two scenarios with RegistrationOK; ScoreMe is
        ' set True here but left unchanged in the Else branch.
        If (DriverDialog.Combo2.Text = "P66 Landing Approach" Or DriverDialog.Combo1.Text = "LM Race") And RegistrationOK = True Then
            DriverDialog.Label17.Visible = True
            ScoreMe = True
        Else
            DriverDialog.Label17.Visible = False
        End If
        FromSub = False
    End Sub
    ''' <summary>
    ''' Advances Ship by one TimerDifM step: Force acts along ForceVector, gravity acts toward
    ''' CenterOfMoon, positions are in pixels and FtPerPixel turns them into feet; Mass must be
    ''' nonzero because every force is divided by it as a Decimal.
    ''' </summary>
    Sub Update_Shipstate(ByRef Ship As ShipState, ByRef ShipMesh As TVMesh, ByRef ForceVector As TV_3DVECTOR, ByRef Force As Single, ByRef Mass As Single)
        Dim ax1 As Decimal
        Dim ay1 As Decimal
        Dim az1 As Decimal
        Dim vx1 As Decimal
        Dim vy1 As Decimal
        Dim vz1 As Decimal
        Dim vx01 As Decimal
        Dim vy01 As Decimal
        Dim vz01 As Decimal
        Dim RadiusFromCenter As Decimal
        Dim DeltaV As Decimal
        Dim ReferencePoint As TV_3DVECTOR
        Dim AS2 As Decimal
        Dim FM As Decimal
        Dim VectorForce As LocationDouble
        Dim ForceX As Decimal
        Dim ForceY As Decimal
        Dim ForceZ As Decimal
        Dim horizontalv As Decimal
        Dim radialV As Decimal
        Dim VForceMass As Decimal
        Dim GradualH As Single
        Dim cOsx As Integer
        Dim HRatio As Decimal
        Dim vratio As Decimal
        Dim cOsz As Integer
        Dim zRatio As Decimal
        Dim GroundH0 As Single
        Dim gitest As Single
        Dim vn As TV_3DVECTOR
        Dim vnz As TV_3DVECTOR
        Dim vnlocal As TV_3DVECTOR
        Dim GravityVector As LocationDouble
        Dim TestCam As TV_3DVECTOR
        Dim ship1 As TV_3DVECTOR
        Dim ship2 As TV_3DVECTOR
        VectorForce.x = ForceVector.x
        VectorForce.y = ForceVector.y
        VectorForce.Z = ForceVector.z
        FM = CType(Force, Decimal)
        VForceMass = CType(Mass, Decimal)
        Ship.Xs = CType(Ship.x, Single)
        Ship.Ys = CType(Ship.y, Single)
        Ship.Zs = CType(Ship.Z, Single)
        Ship.Location.x = CType(Ship.x, Single)
        Ship.Location.y = CType(Ship.y, Single)
        Ship.Location.z = CType(Ship.Z, Single)
        ' Placing the moon's center at (0, -MoonRadius, 0) puts the surface point above the center
        ' at the world origin; vnlocal is the unit vector from the ship toward that center.
        CenterOfMoon.x = 0
        CenterOfMoon.y = -(MoonRadius)
        CenterOfMoon.z = 0
        Ship.Mass = Mass
        vnlocal = Math.VNormalize(Math.VSubtract(CenterOfMoon, Ship.Location))

        GravityVector.x = vnlocal.x
        GravityVector.y = vnlocal.y
        GravityVector.Z = vnlocal.z
        vnz.x = 0
        ' vnz points from the center straight up through the origin and is the reference direction
        ' for AngleFromLandingSite.
        vnz.y = MoonRadius
        vnz.z = 0
        vn = Math.VSubtract(Ship.Location, CenterOfMoon)

        Ship.GravityVector = vn
        DistToCenterofMoon = Math.GetDistance3D(Ship.Xs, Ship.Ys, Ship.Zs, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
        Ship.DistancetoCenterofMoon = DistToCenterofMoon
        RadiusFromCenter = DistToCenterofMoon * CType(FtPerPixel, Single)
        ' Inverse-square law on the distance in feet, so doubling the distance quarters the
        ' gravity.
        GravityComputed = 1.731405E+14 / RadiusFromCenter ^ 2
        Ship.Gravity = CType(GravityComputed, Single)

        ' AS2 is thrust acceleration alone, and TotalDeltaV accumulates its magnitude times the
        ' step whatever the thrust direction.
        AS2 = FM / VForceMass
        DeltaV = AS2 * TimerDifM
        Ship.TotalDeltaV = Ship.TotalDeltaV + DeltaV

        ' Per axis, net force is the thrust component plus mass times gravity times the inward
        ' unit component; dividing by mass gives the axis acceleration.
        ForceY = FM * VectorForce.y + VForceMass * GravityComputed * vnlocal.y
        ay1 = ForceY / VForceMass
        Ship.aY = ay1
        ' vy01 is the 1/2 a dt^2 displacement, and sqrt(2 a vy01) with a's sign equals a dt, e.g.
        ' a = -2, dt = 0.5 gives vy01 = -0.25, 2 a vy01 = 1, so vy1 = -1.
        vy01 = 0.5F * ay1 * TimerDifM ^ 2
        If ay1 < 0 Then
            vy1 = -((2 * CType(ay1, Single) * vy01) ^ 0.5)
        Else
            vy1 = (2 * CType(ay1, Single) * vy01) ^ 0.5
        End If
        ' Displacement v dt + 1/2 a dt^2 uses the velocity from before this step, converted from
        ' feet to pixels by FtPerPixel.
        vratio = (Ship.vY * TimerDifM + vy01) / FtPerPixel

        ForceX = FM * VectorForce.x + VForceMass * GravityComputed * vnlocal.x
        ax1 = ForceX / VForceMass
        Ship.aX = ax1
        vx01 = 0.5F * ax1 * TimerDifM ^ 2
        If ax1 < 0 Then
            vx1 = -((2 * CType(ax1, Single) * vx01) ^ 0.5)
        Else
            vx1 = (2 * CType(ax1, Single) * vx01) ^ 0.5
        End If
        HRatio = (Ship.vx * TimerDifM + vx01) / FtPerPixel
        cOsx = CInt(HRatio)

        ForceZ = FM * VectorForce.Z + VForceMass * GravityComputed * vnlocal.z
        az1 = ForceZ / VForceMass
        vz01 = 0.5F * az1 * TimerDifM ^ 2
        Ship.aZ = az1
        If az1 < 0 Then
            vz1 = -((2 * CType(az1, Single) * vz01) ^ 0.5)
        Else
            vz1 = (2 * CType(az1, Single) * vz01) ^ 0.5
        End If
        zRatio = (Ship.vZ * TimerDifM + vz01) / FtPerPixel
        cOsz = CInt(zRatio)

        ' Velocities are updated only after all three displacements were computed from the old
        ' ones.
        Ship.vx = Ship.vx + vx1
        Ship.vZ = Ship.vZ + vz1
        Ship.vY = Ship.vY + vy1
        Ship.x = Ship.x + HRatio
        Ship.y = Ship.y + vratio
        Ship.Z = Ship.Z + zRatio

        Ship.ShipV.x = CType(Ship.vx, Single)
        Ship.ShipV.y = CType(Ship.vY, Single)
        Ship.ShipV.z = CType(Ship.vZ, Single)
        Ship.TotalV = CType(Math.TVVec3Length(Ship.ShipV), Decimal)

        Ship.ShipA.x = CType(Ship.aX, Single)
        Ship.ShipA.y = CType(Ship.aY, Single)
        Ship.ShipA.z = CType(Ship.aZ, Single)
        Ship.Location.x = CType(Ship.x, Single)
        Ship.Location.y = CType(Ship.y, Single)
        Ship.Location.z = CType(Ship.Z, Single)
        Ship.Xs = CType(Ship.x, Single)
        Ship.Ys = CType(Ship.y, Single)
        Ship.Zs = CType(Ship.Z, Single)

        radialV = Ship.RadialV
        horizontalv = Ship.HorizontalV
        ' Negating the projection on the inward unit vector makes RadialV positive when the ship
        ' moves away from the center; the previous RadialV and HorizontalV were saved first for
        ' the finite differences below.
        Ship.RadialV = CType(-Math.TVVec3Dot(vnlocal, Ship.ShipV), Decimal)

        ' Horizontal speed is sqrt(TotalV^2 - RadialV^2); the guard sets 0 when rounding makes
        ' |RadialV| reach TotalV, which keeps the root's argument from going negative.
        If System.Math.Abs(Ship.RadialV) < Ship.TotalV Then
            Ship.HorizontalV = CType(((Ship.TotalV ^ 2 - Ship.RadialV ^ 2) ^ 0.5), Decimal)
        Else
            Ship.HorizontalV = 0
        End If
        If Ship.vx > 0 Then
            Ship.HorizontalV = -Ship.HorizontalV
        End If

        ' Accelerations are finite differences against the previous step; with a zero step they
        ' are skipped and keep their old values.
        If TimerDifM > 0 Then
            Ship.RadialA = (Ship.RadialV - radialV) / TimerDifM
            Ship.HorizontalA = (Ship.HorizontalV - horizontalv) / TimerDifM
        End If

        ' World positions of points one unit along the mesh's local x, z and y axes; dotting them
        ' with velocity and acceleration gives body-frame components, with the x sign reversed.
        TestCam = ShipMesh.GetWorldPosition(TVGlobals.Vector3(1.0F, 0, 0))
        ship1 = ShipMesh.GetWorldPosition(TVGlobals.Vector3(0, 0, 1.0F))
        ship2 = ShipMesh.GetWorldPosition(TVGlobals.Vector3(0, 1.0F, 0))

        Ship.BodyVec.x = TestCam.x
        Ship.BodyVec.z = ship1.z
        Ship.BodyVec.y = ship2.y
        Ship.VelBody.x = -Math.TVVec3Dot(TestCam, Ship.ShipV)
        Ship.VelBody.z = Math.TVVec3Dot(ship1, Ship.ShipV)
        Ship.VelBody.y = Math.TVVec3Dot(ship2, Ship.ShipV)
        Ship.AccelBody.x = -Math.TVVec3Dot(TestCam, Ship.ShipA)
        Ship.AccelBody.z = Math.TVVec3Dot(ship1, Ship.ShipA)
        Ship.AccelBody.y = Math.TVVec3Dot(ship2, Ship.ShipA)

        ' The angle between two vectors only spans 0 to pi, so for x > 0 it is mirrored to 2 pi
        ' minus the angle to cover the full circle, and a negative result is wrapped by adding 2
        ' pi.
        Ship.AngleFromLandingSite = Angle2Vec3D(vnz, vn)
        If Ship.x > 0 Then
            Ship.AngleFromLandingSite = 6.28318530717959D - Ship.AngleFromLandingSite
        End If

        If Ship.AngleFromLandingSite < 0 Then
            Ship.AngleFromLandingSite = Ship.AngleFromLandingSite + 6.28318530717959D
        End If
        ' Arc length (2 pi - angle) times MoonRadius, times FtPerPixel for feet, divided by
        ' 6076.116 feet per nautical mile.
        Ship.DistanceMilesFromLandingSite = FtPerPixel * (6.28318530717959D - Ship.AngleFromLandingSite) * MoonRadius / 6076.116F

        ' 57.2957795 converts radians to degrees, and CInt rounds to a whole degree.
        Ship.AngleFromLandingSiteDegLong = CInt(57.2957795130823D * Ship.AngleFromLandingSite)
        Ship.Cameradistance = Math.GetDistance3D(CameraLocation.x, CameraLocation.y, CameraLocation.z, Ship.Xs - ReferenceLocation.x, Ship.Ys - ReferenceLocation.y, Ship.Zs - ReferenceLocation.z)
        Ship.Thrust = PThrust
        ReferencePoint = Ship.FocusAltitudeBody
        GroundH0 = Ship.DistancetoCenterofMoon - MoonRadius

        ' Below 20000 pixels above the sphere, the terrain patch CLand is shifted so the ship sits
        ' over its (0, 0), and altitude blends terrain-relative and spherical height by GroundH0 /
        ' 20000, e.g. GroundH0 = 5000 gives 0.75 of (ReferencePoint.y - gitest) plus 0.25 of 5000,
        ' all times FtPerPixel.
        If NoLand = False And GroundH0 < 20000 Then
            LandPositionX(CLand) = LandStartPositionX(CLand) - Ship.Xs
            LandPositionY(CLand) = LandStartPositionY(CLand) - Ship.Ys
            LandPositionZ(CLand) = LandStartPositionZ(CLand) - Ship.Zs
            Land(CLand).SetPosition(LandPositionX(CLand), LandPositionY(CLand), LandPositionZ(CLand))
            gitest = Land(CLand).GetHeight(0, 0)
            GradualH = GroundH0 / 20000
            Ship.Altitude = FtPerPixel * ((ReferencePoint.y - gitest) * (1 - GradualH) + GradualH * GroundH0)
        Else
            Ship.Altitude = FtPerPixel * GroundH0
        End If
        ' Latitude and longitude are derived from the location as it stands after this step.
        Calculate_Lat_Long(Ship.Location, Ship.Latitude, Ship.Longitude)
    End Sub
    ''' <summary>
    ''' Parses S to a Single treating "," and "." alike as separators, so "3,25" and "3.25" both
    ''' give 3 + 25/100 = 3.25; digits are grouped into Segments(1) to (6), and only one group
    ''' (plain Val) or two groups (whole plus fraction) give a value, so "1,234,567" returns 0.
    ''' </summary>
    Function ValiS(ByRef S As String) As Single
        Dim NoOfSegments As Integer 'Number of segments (digit groups)
        Dim Segments(5) As String 'Segments
        Dim SegmentNo As Integer 'Segment number
        Dim SS As Integer
        Dim i As Integer
        Dim sDig As String
        Dim Length As Integer
        Dim DecimalExp As Integer
        Dim Temp2 As String
        Dim Expval As Single
        Dim VS As Single
        Dim Base As Single
        ' A leading separator means a pure fraction: ".5" puts "5" in Segments(2) and "0" in
        ' Segments(1), giving 0.5.
        If Left(S, 1) <> "," And Left(S, 1) <> "." Then
            NoOfSegments = 6
            SegmentNo = 0
            SS = 0
            Length = Len(S)
            For i = 1 To Length
                sDig = Mid(S, i, 1)
                If sDig <> "," And sDig <> "." Then
                    ' SS holds True (-1) or 0; a new group starts at the first digit after a
                    ' separator, and a seventh group stops the scan.
                    If Not SS Then
                        If SegmentNo = NoOfSegments Then Exit For
                        SegmentNo = SegmentNo + 1
                        SS = True
                    End If
                    Segments(SegmentNo) = Segments(SegmentNo) + sDig
                Else
                    SS = 0
                End If
            Next i
        Else
            SegmentNo = 2
            Segments(2) = Right(S, Len(S) - 1)
            Segments(1) = 0
        End If
        If SegmentNo = 2 Then
            ' Only an uppercase "E" is matched with binary compare; "1.5E3" splits into base 1,
            ' fraction "5" = 0.5 and exponent 3, giving 1.5 * 10^3 = 1500.
            DecimalExp = InStr(Segments(2), "E", CompareMethod.Binary)
            If Not (DecimalExp = 0) Then
                Temp2 = Right(Segments(2), Len(Segments(2)) - DecimalExp)
                Segments(2) = Left(Segments(2), DecimalExp - 1)
                Expval = Val(Temp2)
                VS = Val(Segments(2))
                VS = VS / (10 ^ Len(Segments(2)))
                Base = Val(Segments(1))
                If Base < 0 Or Left(Segments(1), 1) = "-" Then
                    ValiS = ((Base - VS) * (10 ^ Expval))
                Else
                    ValiS = (Base + VS) * (10 ^ Expval)
                End If
                Exit Function
            End If
        End If
        Select Case SegmentNo
            Case 1
                ValiS = Val(Segments(1))
            Case 2
                VS = Val(Segments(2))
                VS = VS / (10 ^ Len(Segments(2)))
                Base = Val(Segments(1))
                ' The "-" test covers "-0.5", where Val("-0") is 0 and the sign would otherwise be
                ' lost: 0 - 0.5 = -0.5.
                If Base < 0 Or Left(Segments(1), 1) = "-" Then
                    ValiS = Base - VS
                Else
                    ValiS = Base + VS
                End If
            Case Else
                ValiS = 0
        End Select
    End Function
    ''' <summary>
    ''' Moves the EVA camera each frame: on the spline (OnPath) walk input moves sTime along it and
    ''' going past 3.9 switches to free walking; free walking moves over the higher of two terrain
    ''' patches with a jump offset, and stepping back near the ladder foot while heading inward
    ''' rejoins the spline at 3.9.
    ''' </summary>
    Sub Virtual_Movement()
        Dim VVUH As Decimal
        Dim tl3 As Single
        Dim tl0 As Single
        Dim tl1 As Single
        Static uh As Boolean
        Static uv As Single
        Dim uh2 As Boolean
        Dim DistanceFromPath As Single
        Dim PathPosition As TV_3DVECTOR
        Dim t0 As Decimal
        Dim t1 As Decimal
        Dim v1 As Decimal
        Dim PR As Decimal
        Static fForce As Single
        Static UpSpeed As Single
        Static OrVHuh As Single
        Static Plua As Single
        Dim TempPosition As TV_3DVECTOR
        Dim GroundBelow As Single
        Dim TimeFactor As Single
        Dim TotalDisplacement As Single
        Dim CircleAngle As Single
        Dim CircleRadius0 As Single
        Dim CircleRadius1 As Single
        Dim CircleRadius2 As Single
        Dim OuX As Single
        Dim OuX1 As Single
        Dim OuZ As Single
        Dim OuZ1 As Single

        If EVAStarted = False Then
            ' The cockpit matrix is refreshed before its local offsets are turned into world
            ' positions for the five path nodes.
            VirtualCockpit.ForceMatrixUpdate()
            EVAStartPosition = VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-2.5F, 2.5F, 0))
            EVAStarted = True
            Path.ResetPath()
            Path.SetPathType(CType(0, CONST_TV_PATHTYPE))
            Camera.SetPosition(EVAStartPosition.x, EVAStartPosition.y, EVAStartPosition.z)
            Path.AddPathNode(EVAStartPosition)
            Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-4.85F, 2.5F, 0)))
            Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-9.0F, -0.5F, 0)))
            Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-12.0F, -4.0F, 0)))
            Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-13.25F, -4.0F, 0)))
            VirtualRotationEVA.y = AngVelYaw.Angle - 1.5707964F
            VirtualRotationEVA.x = AngVelPitch.Angle
            OnPath = True
            sTime = 0.0!
        End If
        If sngWalk Or sngStrafe Then
            uh2 = True
        End If
        ' Avel is milliseconds per frame, e.g. 50 fps gives 20, so movement per frame scales with
        ' frame time.
        Dim Avel As Single = 1000 / publicFPS
        Dim VirtualHold As TV_3DVECTOR
        ' Forward motion follows the yaw angle and strafing yaw + pi/2; walk input is divided by
        ' 400 and strafe input by 500.
        VirtualHold.z = VirtualEVA.z + System.Math.Cos(VirtualRotationEVA.y) * sngWalk / 400 * Avel + System.Math.Cos(VirtualRotationEVA.y + 1.5707964F) * sngStrafe / 500 * Avel
        VirtualHold.x = VirtualEVA.x + System.Math.Sin(VirtualRotationEVA.y) * sngWalk / 400 * Avel + System.Math.Sin(VirtualRotationEVA.y + 1.5707964F) * sngStrafe / 500 * Avel
        tl1 = Land(0).GetHeight(VirtualHold.x, VirtualHold.z)
        OuX = LandPositionX(0)
        OuX1 = LandPositionX(0) + LandWidth0
        OuZ = LandPositionZ(0)
        OuZ1 = LandPositionZ(0) + LandWidth0
        ' A height of 0 or a point outside the patch square [position, position + width] marks the
        ' patch as -99999 so the other patch wins; when both heights are equal neither If below
        ' fires and GroundBelow keeps its initial 0.
        If tl1 = 0 Or VirtualHold.x < OuX Or VirtualHold.x > OuX1 Or VirtualHold.z < OuZ Or VirtualHold.z > OuZ1 Then
            tl1 = -99999
        End If
        tl0 = Land(1).GetHeight(VirtualHold.x, VirtualHold.z)
        OuX = LandPositionX(1)
        OuX1 = LandPositionX(1) + LandWidth1
        OuZ = LandPositionZ(1)
        OuZ1 = LandPositionZ(1) + LandWidth1
        If tl0 = 0 Or VirtualHold.x < OuX Or VirtualHold.x > OuX1 Or VirtualHold.z < OuZ Or VirtualHold.z > OuZ1 Then
            tl0 = -99999
        End If
        If tl0 > tl1 Then
            GroundBelow = tl0
        End If
        If tl1 > tl0 Then
            GroundBelow = tl1
        End If
        uv = 180
        fForce = 100
        ' A jump pushes with force 100 while movement input is held and uh is False, for up to 0.2
        ' s of summed TimerDif; uh then blocks further pushing until landing clears it.
        If uh2 = True And uh = False Then
            VVUH = CType(fForce, Decimal)
            UpSpeed = UpSpeed + TimerDif
            If UpSpeed > 0.2F Then
                UpSpeed = 0.0!

                uh = True

            End If
        Else
            VVUH = 0
        End If

        tl3 = CType(VVUH, Single)
        ' Net vertical force is push - 180/6 = push - 30, scaled by 180/32 = 5.625: pushing gives
        ' (100 - 30) / 5.625, about 12.44, and not pushing gives -30 / 5.625, about -5.33.
        VVUH = CType(CType(VVUH, Single) - uv / 6, Decimal)
        t1 = CType(CType(VVUH, Single) / (uv / 32), Decimal)

        ' Same square-root form as Update_Shipstate, so v1 = t1 dt; Plua is vertical speed and
        ' OrVHuh height above ground, both kept across frames in Static locals.
        t0 = CType(0.5F * t1 * TimerDif ^ 2, Decimal)
        If t1 < 0 Then
            v1 = -((2 * CType(t1, Single) * t0) ^ 0.5)
        Else
            v1 = (2 * CType(t1, Single) * t0) ^ 0.5
        End If
        PR = CType(((Plua * CType(TimerDif, Single)) + CType(t0, Single)) / FtPerPixel, Decimal)
        OrVHuh = OrVHuh + CType(PR, Single)
        Plua = Plua + CType(v1, Single)

        VirtualHold.y = CType((GroundBelow + OrVHuh) + 4, Single)
        ' Falling below ground + 4 means landing: height, speed and uh reset so the next input can
        ' jump again.
        If VirtualHold.y < GroundBelow + 4 Then
            OrVHuh = 0
            Plua = 0
            uh = False
        End If

        ' Look-at point one unit ahead along the yaw, tilted by the tangent of the pitch.
        snglookatX = CType(VirtualHold.x + System.Math.Cos(VirtualRotationEVA.y - 1.5707964F), Single)
        snglookatY = CType(VirtualHold.y - System.Math.Tan(VirtualRotationEVA.x), Single)
        snglookatZ = CType(VirtualHold.z + System.Math.Sin(VirtualRotationEVA.y + 1.5707964F), Single)
        TempPosition = VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-12.0F, -4.5F, 0))
        PathPosition = VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-12.0F, -4.0F, 0))
        DistanceFromPath = Math.GetDistance2D(PathPosition.x, PathPosition.z, 0, 0)
        CircleAngle = Math.GetDistance2D(VirtualHold.x, VirtualHold.z, 0, 0)
        CircleRadius1 = Math.GetDistance2D(VirtualEVA.x, VirtualEVA.z, 0, 0)
        CircleRadius0 = Math.GetDistance2D(VirtualHold.x, VirtualHold.z, TempPosition.x, TempPosition.z)
        ' Rejoining the path needs the candidate within 0.56 of the point just under the ladder
        ' foot, being off the path, and lying farther from the world origin than the ladder foot;
        ' it then happens only if the move brings the candidate closer to the origin than the
        ' previous position.
        If CircleRadius0 < 0.56F And OnPath = False And CircleAngle > DistanceFromPath Then

            If uh2 = True Then
                CircleRadius2 = Math.GetDistance2D(VirtualEVA.x, VirtualEVA.z, TempPosition.x, TempPosition.z)
                If CircleAngle < CircleRadius1 Then
                    OnPath = True
                    Path.ResetPath()
                    sTime = 3.9
                    Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-2.5F, 2.5F, 0)))
                    Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-4.85F, 2.5F, 0)))
                    Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-9.0F, -0.5F, 0)))
                    Path.AddPathNode(VirtualCockpit.GetWorldPosition(TVGlobals.Vector(-12.0F, -4, 0)))
                    ' The last node is the current position, so the spline ends where the walker
                    ' stands and sTime 3.9 starts there.
                    Path.AddPathNode(VirtualHold)
                    VirtualEVA = VirtualHold
                    ReadyToJump = False
                    EVACameraLocation = Path.GetSplinePoint(sTime)
                    Camera.SetCamera(EVACameraLocation.x, EVACameraLocation.y, EVACameraLocation.z, 0, 0, 0)
                    Camera.SetRotation(VirtualRotationEVA.x, VirtualRotationEVA.y, VirtualRotationEVA.z)
                    EVACameraRotation = VirtualRotationEVA
                Else

                    OnPath = False
                    VirtualEVA = VirtualHold
                    Scene.SetCamera(VirtualEVA.x, VirtualEVA.y, VirtualEVA.z, snglookatX, snglookatY, snglookatZ)
                    EVACameraLocation = (VirtualEVA)
                    EVACameraLookAt.x = snglookatX
                    EVACameraLookAt.y = snglookatY
                    EVACameraLookAt.z = snglookatZ
                End If
            End If
        Else


            If OnPath = True Then
                If sngWalk = 0 Then
                    EVACameraLocation = Path.GetSplinePoint(sTime)
                    Camera.SetCamera(EVACameraLocation.x, EVACameraLocation.y, EVACameraLocation.z, 0, 0, 0)
                    Camera.SetRotation(VirtualRotationEVA.x, VirtualRotationEVA.y, VirtualRotationEVA.z)
                Else
                    ' The sign of yaw sets which way walk input moves along the spline; steps are
                    ' 0.0005 up to sTime 3 and 0.002 beyond, e.g. walk 1 at Avel 20 below 3 adds 1
                    ' * 20 / 3 * 0.0005, about 0.0033 per frame.
                    If VirtualRotationEVA.y < 0 Then
                        TimeFactor = sngWalk * 1
                    Else
                        TimeFactor = sngWalk * -1
                    End If
                    If sTime > 3 Then
                        TotalDisplacement = 0.002
                    Else
                        TotalDisplacement = 0.0005
                    End If
                    sTime = sTime + TimeFactor * Avel / 3 * TotalDisplacement
                    If sTime < 0 Then
                        sTime = 0
                    End If
                    If sTime > 3.9F Then
                        ReadyToJump = False
                        VirtualEVA = VirtualHold
                        Scene.SetCamera(VirtualEVA.x, VirtualEVA.y, VirtualEVA.z, snglookatX, snglookatY, snglookatZ)
                        EVACameraLocation = (VirtualEVA)
                        EVACameraLookAt.x = snglookatX
                        EVACameraLookAt.y = snglookatY
                        EVACameraLookAt.z = snglookatZ
                        AstronautPosition = VirtualEVA
                        OnPath = False

                    Else
                        EVACameraLocation = Path.GetSplinePoint(sTime)
                        Camera.SetCamera(EVACameraLocation.x, EVACameraLocation.y, EVACameraLocation.z, 0, 0, 0)
                        Camera.SetRotation(VirtualRotationEVA.x, VirtualRotationEVA.y, VirtualRotationEVA.z)
                    End If
                    ' Reading the camera back keeps VirtualEVA at the spline point so free walking
                    ' resumes from there.
                    VirtualEVA = Camera.GetPosition()
                End If
            Else
                VirtualEVA = VirtualHold
                Scene.SetCamera(VirtualEVA.x, VirtualEVA.y, VirtualEVA.z, snglookatX, snglookatY, snglookatZ)
            End If

        End If
        VCameraLookAt = Camera.GetLookAt()
        ' EVAStartPosition and AstronautPosition follow the current position every frame.
        EVAStartPosition = VirtualEVA
        AstronautPosition = VirtualEVA

        If Soundit Then Virtual_Movement_Sound()

    End Sub
    ''' <summary>
    ''' Plays the bong sound when RCSTime has reached 0 or below, otherwise the plain RCS sound;
    ''' every call with sound on resets RCSTime to 0.2.
    ''' </summary>
    Sub RCSPlay()
        If Soundit Then
            If RCSTime <= 0 Then
                Start_Play(SndRCSBong)
            Else
                Start_Play(SndRCS)
            End If
            RCSTime = 0.2
        End If
    End Sub
End Module
