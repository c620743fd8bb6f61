' Predicts the lander's path around the moon with a fixed-step integrator. In each step, each
' axis's gravity acceleration is an inverse-square term scaled by that axis's share of the unit
' vector toward CenterOfMoon. Tracking_Orbital keeps its run in Static variables and fills a ring
' of orbit points indexed 0 to 360 by whole degrees of angle from the landing site, so a call with
' StartSeg 0 must come before calls that continue the run. Tracking_Time_to_Angle runs the same
' unpowered two-stage step from a given ShipState and returns the time elapsed before that angle
' passes a limit. Tracking_Powered adds thrust on a pitch schedule, burns fuel and records one
' ShipState per 0.01 step; it also resets the shared CenterOfMoon that the other two read.
Imports MTV3D65
Imports UpgradeSupport.TVGlobals

Partial Module Global_Renamed

    ''new solar system model
    Sub Tracking_Orbital(ByRef OrbitalLine() As TV_3DVECTOR, ByRef MState() As MiniState, ByRef StartSeg As Integer, ByRef EndSeg As Integer, ByRef PeriodTime As Single)

        '    ascentstate -- passes the x,y,velocities from the orbitalstate to initalize with then continues the simulation

        Static AX As Boolean, RFlag As Boolean
        ' These Static locals keep position, velocity, masses and the per-seg shares between
        ' calls, so a call with StartSeg above 0 resumes from where the previous call's last step
        ' stopped; only a call with StartSeg 0 resets them.
        Static Seg1 As Integer, Seg As Integer, Segs As Integer
        Static Cons1 As Decimal
        Static VWX As Decimal, VWY As Decimal, VWZ As Decimal
        Static UnitRadial As TV_3DVECTOR, ScreenVector As TV_3DVECTOR
        Static OrgVel As TV_3DVECTOR, GravityVector As TV_3DVECTOR, LandingSiteV As TV_3DVECTOR
        Static Dist2CenterOfMoon As Decimal, AngleToRadians As Decimal, Angle2Moon As Decimal
        Static Delt As Single, F1 As Single, F2 As Single
        Static InPos As LocationDouble, InstPos As LocationDouble, InstPosDub As LocationDouble
        Static MMass As Single, fuel21 As Single, VD2 As Single

        If StartFlying = False Then Exit Sub 'dont simulate if we dont call a PAUSE all the time.

        '    assume that the center of the moon is at the juncture of the x, y and z planes for
        '    the orbital plane, and y is vertical from the center of the moon to the landing site

        LandingSiteV.x = 0 : LandingSiteV.y = MoonRadius : LandingSiteV.z = 0

        Dim Acceleration As Decimal
        Dim AccelX As Decimal
        Dim AccelY As Decimal
        Dim AccelZ As Decimal
        Dim DeltaY As Decimal
        Dim DeltaX As Decimal
        Dim DeltaZ As Decimal
        Dim x As Decimal
        Dim InstantPos As TV_3DVECTOR
        Dim VelRotAngleX As Decimal, VelRotAngleY As Decimal, VelRotAngleZ As Decimal
        Dim YMotion As Decimal, XMotion As Decimal, ZMotion As Decimal
        Dim InstVec As TV_3DVECTOR
        Dim InstOrbitV As TV_3DVECTOR
        Dim Xseg As Int32, LineSeg As Integer
        Dim VD1 As Single

        '    initialize
        If StartSeg = 0 Then
            ' StartSeg 0 starts a new run: the ring is cleared and position, velocity and fuel
            ' figures are reloaded from the globals; calls for later ranges skip this block
            ' entirely.
            RFlag = True
            AX = False
            PeriodTime = 0
            For Xseg = 0 To 360
                ' -999 marks a ring slot as not yet filled; the loop below writes a slot only
                ' while it still holds this value, so the first step to reach each degree is the
                ' one kept. Indices 0 to 360 are touched, so OrbitalLine needs at least 361
                ' entries.
                OrbitalLine(Xseg).x = -999
                OrbitalLine(Xseg).y = -999
                OrbitalLine(Xseg).z = -999
            Next Xseg

            Seg1 = 0
            Seg = 0
            ' Cons1 is the time step used in both the displacement and the velocity change, and
            ' PeriodTime grows by it once per seg.
            Cons1 = 0.2 'so X 5  its 1 at 5 timer. per pass
            VWX = VelocityX
            VWY = VelocityY
            VWZ = VelocityZ
            ' Position comes from AscentState while velocity comes from the separate VelocityX/Y/Z
            ' globals.
            InPos.x = AscentState.x
            InPos.y = AscentState.y 'starting point for this sim
            InPos.Z = AscentState.Z 'negative at this point in the system
            GravityVector = CameraPivot.GetWorldPosition(Vector3(0, 1, 0))  'starting gravity vector is the lander pivot point

            MMass = LMMass 'X5
            fuel21 = Fuel 'X5
            VD2 = AscentFuel 'X5
            ' Segs spans the whole run and the three ratios are per-seg shares of the starting
            ' GravityVector; if EndSeg equals StartSeg, Segs is zero and these divisions give
            ' non-finite values.
            Segs = EndSeg - StartSeg
            Delt = GravityVector.x / Segs
            F1 = GravityVector.y / Segs
            F2 = GravityVector.z / Segs
        End If

        For Xseg = StartSeg To EndSeg

            ' The amount removed scales with Xseg, so at Xseg 3 the x component drops by three
            ' times Delt in that pass.
            GravityVector.x = GravityVector.x - Xseg * Delt
            GravityVector.y = GravityVector.y - Xseg * F1
            GravityVector.z = GravityVector.z - Xseg * F2

            OrgVel.x = InPos.x : OrgVel.y = InPos.y : OrgVel.z = InPos.Z

            ' First stage of a two-stage step: gravity is evaluated at the seg's start position
            ' InPos to predict where the ship will be one Cons1 later.
            ScreenVector = Math.VSubtract(OrgVel, CenterOfMoon) 'this is from moon center to ship.
            Angle2Moon = Angle2Vec3D(LandingSiteV, ScreenVector)

            ' UnitRadial points from the ship toward CenterOfMoon, so its components give each
            ' axis's share of the pull and carry its sign.
            UnitRadial = Math.VNormalize(Math.VSubtract(CenterOfMoon, OrgVel))
            Dist2CenterOfMoon = Math.GetDistance3D(OrgVel.x, OrgVel.y, OrgVel.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
            ' Mass is recomputed each seg but is multiplied into Acceleration and divided back
            ' out, so apart from rounding it does not change this gravity-only path.
            If AscentMode = True Then
                MMass = AscentMassEmpty + (fuel21 / 32)
            Else
                MMass = DescentMassEmpty + AscentMassEmpty + (VD2 / 32) + Fuel / 32
            End If


            x = Dist2CenterOfMoon * FtPerPixel 'pull the fudge factor back out
            ' The pull falls with the square of distance: doubling x cuts AngleToRadians to a
            ' quarter.
            AngleToRadians = (1.731405E+14 / (x ^ 2)) ' /pixels per mile
            Acceleration = (AngleToRadians * MMass) * UnitRadial.y 'this should be the gravity force in Y
            AccelY = Acceleration / MMass ' = force / mass  ..= grarity constant
            ' DeltaY is the gravity part of the step's displacement, 0.5 a t^2; with Cons1 at 0.2
            ' it is 0.02 times AccelY.
            DeltaY = 0.5 * AccelY * Cons1 ^ 2
            If AccelY < 0 Then
                ' 2*AccelY*DeltaY equals (AccelY*Cons1)^2 and is never negative, so the root has
                ' the size of AccelY*Cons1 and the branch restores the sign: AccelY -5 gives
                ' DeltaY -0.1, root 1, YMotion -1.
                YMotion = -(2.0 * AccelY * DeltaY) ^ 0.5
            Else
                YMotion = (2.0 * AccelY * DeltaY) ^ 0.5
            End If
            ' VelRotAngleY holds the step's Y displacement, v t plus 0.5 a t^2, divided by
            ' FtPerPixel to go from feet to pixels.
            VelRotAngleY = (VWY * Cons1 + DeltaY) / FtPerPixel

            Acceleration = (AngleToRadians * MMass) * UnitRadial.x 'this should be the Gravity force in x
            AccelX = Acceleration / MMass ' = force / mass
            DeltaX = 0.5! * AccelX * Cons1 ^ 2
            If AccelX < 0 Then
                XMotion = -(2.0 * AccelX * DeltaX) ^ 0.5
            Else
                XMotion = (2.0 * AccelX * DeltaX) ^ 0.5
            End If
            VelRotAngleX = (VWX * Cons1 + DeltaX) / FtPerPixel


            Acceleration = (AngleToRadians * MMass) * UnitRadial.z ' this should be the gravity force in z
            AccelZ = Acceleration / MMass ' = force / mass  ..= grarity constant
            DeltaZ = 0.5 * AccelZ * Cons1 ^ 2
            If AccelZ < 0 Then
                ZMotion = -(2.0 * AccelZ * DeltaZ) ^ 0.5
            Else
                ZMotion = (2.0 * AccelZ * DeltaZ) ^ 0.5
            End If
            VelRotAngleZ = (VWZ * Cons1 + DeltaZ) / FtPerPixel


            ' The predicted position uses gravity at the start point; it is used only to sample
            ' gravity again below and is never stored.
            InstPosDub.x = InPos.x + VelRotAngleX
            InstPosDub.y = InPos.y + VelRotAngleY
            InstPosDub.Z = InPos.Z + VelRotAngleZ

            ' The predicted point is narrowed to Single for the TV_3DVECTOR calls, while InPos
            ' keeps its LocationDouble value.
            InstantPos.x = CSng(InstPosDub.x)
            InstantPos.y = CSng(InstPosDub.y)
            InstantPos.z = CSng(InstPosDub.Z)

            ScreenVector = Math.VSubtract(InstantPos, CenterOfMoon) 'this is from moon center to ship.
            Angle2Moon = Angle2Vec3D(LandingSiteV, ScreenVector)


            ' Second stage: gravity is recomputed at the predicted point, and these values, not
            ' the first-stage ones, drive the velocity and position update.
            UnitRadial = Math.VNormalize(Math.VSubtract(CenterOfMoon, InstantPos)) 'vector pointing toward the center of the moon
            Dist2CenterOfMoon = Math.GetDistance3D(InstantPos.x, InstantPos.y, InstantPos.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)

            ' MState gets the radius and angle of the predicted point, one entry per seg, so it
            ' must hold indices StartSeg to EndSeg.
            MState(Xseg).Radius = Dist2CenterOfMoon
            MState(Xseg).Angle = Angle2Moon

            x = Dist2CenterOfMoon * FtPerPixel 'pull the fudge factor back out
            AngleToRadians = (1.731405E+14 / (x ^ 2)) ' /pixels per mile
            Acceleration = (AngleToRadians * MMass) * UnitRadial.y
            AccelY = Acceleration / MMass ' = force / mass  ..= grarity constant
            DeltaY = 0.5! * AccelY * Cons1 ^ 2
            If AccelY < 0 Then
                YMotion = -(2.0 * AccelY * DeltaY) ^ 0.5
            Else
                YMotion = (2.0 * AccelY * DeltaY) ^ 0.5
            End If
            VelRotAngleY = (VWY * Cons1 + DeltaY) / FtPerPixel

            Acceleration = (AngleToRadians * MMass) * UnitRadial.x
            AccelX = Acceleration / MMass ' = force / mass  ..= grarity constant
            DeltaX = 0.5 * AccelX * Cons1 ^ 2
            If AccelX < 0 Then
                XMotion = -(2.0 * AccelX * DeltaX) ^ 0.5
            Else
                XMotion = (2.0 * AccelX * DeltaX) ^ 0.5
            End If
            VelRotAngleX = (VWX * Cons1 + DeltaX) / FtPerPixel


            Acceleration = (AngleToRadians * MMass) * UnitRadial.z
            AccelZ = Acceleration / MMass ' = force / mass  ..= grarity constant
            DeltaZ = 0.5! * AccelZ * Cons1 ^ 2
            If AccelZ < 0 Then
                ZMotion = -(2.0 * AccelZ * DeltaZ) ^ 0.5
            Else
                ZMotion = (2.0 * AccelZ * DeltaZ) ^ 0.5
            End If
            VelRotAngleZ = (VWZ * Cons1 + DeltaZ) / FtPerPixel
            ' Each velocity component gains its Motion value, which is acceleration times Cons1 at
            ' the predicted point.
            VWX = VWX + XMotion
            VWZ = VWZ + ZMotion
            VWY = VWY + YMotion
            InstOrbitV.x = VWX : InstOrbitV.y = VWY : InstOrbitV.z = VWZ

            ' The second-stage displacement is applied to the seg's start position, and InPos
            ' takes the result so the next seg, or the next call, continues from here.
            InstPos.x = VelRotAngleX + InPos.x
            InstPos.y = VelRotAngleY + InPos.y
            InstPos.Z = VelRotAngleZ + InPos.Z

            InPos = InstPos

            InstVec.x = InstPos.x : InstVec.y = InstPos.y : InstVec.z = InstPos.Z

            ' The angle comes from ScreenVector, which still holds the predicted point rather than
            ' the final InstPos.
            VD1 = Angle2Vec3D(LandingSiteV, ScreenVector)
            ' Points with x at or above zero are mirrored to 2π minus the angle, so the two sides
            ' of the y axis get distinct values.
            If InstPos.x >= 0 Then
                VD1 = 6.2831855! - VD1
            End If

            PeriodTime = PeriodTime + Cons1
            ' Assigning the Single to an Integer rounds to the nearest degree; for example 1.0 rad
            ' mirrored to 5.2832 becomes 302.7 and lands in slot 303.
            LineSeg = VD1 * 57.29578! ' change to degrees
            ' Only the first step to reach a degree slot is recorded; a later step landing on a
            ' filled slot leaves it and sets the Static AX flag instead.
            If OrbitalLine(LineSeg).x = -999 Then

                OrbitalLine(LineSeg).x = InstPos.x
                OrbitalLine(LineSeg).y = InstPos.y
                OrbitalLine(LineSeg).z = InstPos.Z

                ' Slot 360 copies slot 0 so that the last ring entry matches the first and the
                ' ring closes.
                If LineSeg = 0 Then
                    OrbitalLine(360).x = InstPos.x
                    OrbitalLine(360).y = InstPos.y
                    OrbitalLine(360).z = InstPos.Z
                End If
            Else
                AX = True
            End If
        Next Xseg

    End Sub

    ''' <summary>
    ''' Tracking_Time_to_Angle = runs the orbit simulation from the start state and
    ''' returns the time passed until the angle from the landing site goes beyond EndAngle.
    ''' </summary>
    ''' <param name="EndAngle">Radians to End</param>
    Public Function Tracking_Time_to_Angle(ByRef StartState As ShipState, ByRef EndAngle As Single, ByRef MaxTime As Integer) As Single


        Dim VelRotAngleY As Decimal, VelRotAngleX As Decimal, VelRotAngleZ As Decimal
        Dim AY1 As Decimal, MY1 As Decimal, DY1 As Decimal, Acceleration1 As Decimal
        Dim AY2 As Decimal, MY2 As Decimal, DY2 As Decimal, Acceleration2 As Decimal
        Dim AY3 As Decimal, MY3 As Decimal, DY3 As Decimal, Acceleration3 As Decimal
        Dim Mass As Single
        Dim newangle As Single
        Dim AngleToRadians As Decimal
        Dim total As Decimal
        Dim DistToCenterOfMoon As Decimal
        Dim VWX As Decimal, VWY As Decimal, fuel21 As Single
        Dim VWZ As Decimal, Cons1 As Decimal
        Dim VD2 As Single
        Dim Time As Integer

        Dim InstM As TV_3DVECTOR, ScreenV As TV_3DVECTOR, UnitRadial As TV_3DVECTOR
        Dim VelWorld As TV_3DVECTOR, LDub As LocationDouble
        Dim Angle2Moon As Decimal
        Dim BG As TV_3DVECTOR, OPos As LocationDouble, OPos0 As LocationDouble
        Dim InstOrbitV As TV_3DVECTOR
        Dim x As Decimal

        Dim LandingSiteV As TV_3DVECTOR


        LandingSiteV.x = 0
        LandingSiteV.y = MoonRadius
        LandingSiteV.z = 0
        total = 0

        ' All state here is local, so each call is independent of Tracking_Orbital's Static run,
        ' though the step is the same two-stage gravity update with Cons1 at 0.2.
        Cons1 = 0.2
        VWX = StartState.vx
        VWY = StartState.vY
        VWZ = StartState.vZ
        LDub.x = StartState.x
        LDub.y = StartState.y 'starting point for this sim
        LDub.Z = StartState.Z 'negative at this point in the system

        Mass = LMMass

        fuel21 = Fuel
        VD2 = AscentFuel
        ' The loop runs MaxTime + 1 steps; if the angle never passes EndAngle, the function ends
        ' without assigning a result and returns 0, the same value a crossing on the very first
        ' step gives.
        For Time = 0 To MaxTime

            ' LDub is the double-precision position carried between steps; it is narrowed to
            ' Single only for the vector calls.
            VelWorld.x = LDub.x : VelWorld.y = LDub.y : VelWorld.z = LDub.Z
            ScreenV = Math.VSubtract(VelWorld, CenterOfMoon) 'this is from moon center to ship.
            Angle2Moon = Angle2Vec3D(LandingSiteV, ScreenV)
            UnitRadial = Math.VNormalize(Math.VSubtract(CenterOfMoon, VelWorld))
            DistToCenterOfMoon = Math.GetDistance3D(VelWorld.x, VelWorld.y, VelWorld.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)

            If AscentMode = True Then
                Mass = AscentMassEmpty + (fuel21 / 32)
            Else
                Mass = DescentMassEmpty + AscentMassEmpty + (VD2 / 32) + Fuel / 32
            End If


            x = DistToCenterOfMoon * FtPerPixel
            AngleToRadians = (1.731405E+14 / (x ^ 2)) ' /pixels per mile

            AY1 = (AngleToRadians * Mass) * UnitRadial.y
            Acceleration1 = AY1 / Mass
            DY1 = 0.5 * Acceleration1 * Cons1 ^ 2
            If Acceleration1 < 0 Then
                MY1 = -(2.0 * Acceleration1 * DY1) ^ 0.5
            Else
                MY1 = (2.0 * Acceleration1 * DY1) ^ 0.5
            End If

            VelRotAngleY = (VWY * Cons1 + DY1) / FtPerPixel
            AY2 = (AngleToRadians * Mass) * UnitRadial.x
            Acceleration2 = AY2 / Mass
            DY2 = 0.5! * Acceleration2 * Cons1 ^ 2
            If Acceleration2 < 0 Then
                MY2 = -(2.0 * Acceleration2 * DY2) ^ 0.5
            Else
                MY2 = (2.0 * Acceleration2 * DY2) ^ 0.5
            End If

            VelRotAngleX = (VWX * Cons1 + DY2) / FtPerPixel
            AY3 = (AngleToRadians * Mass) * UnitRadial.z
            Acceleration3 = AY3 / Mass
            DY3 = 0.5 * Acceleration3 * Cons1 ^ 2
            If Acceleration3 < 0 Then
                MY3 = -(2.0 * Acceleration3 * DY3) ^ 0.5
            Else
                MY3 = (2.0 * Acceleration3 * DY3) ^ 0.5
            End If
            'must devide by mass then we have VELOCITY of the ship in each axis each tie for another x seconds (cons1) later.

            VelRotAngleZ = (VWZ * Cons1 + DY3) / FtPerPixel

            ' OPos0 is the predicted point for the second gravity sample; LDub does not move until
            ' OPos is built below.
            OPos0.x = LDub.x + VelRotAngleX
            OPos0.y = LDub.y + VelRotAngleY
            OPos0.Z = LDub.Z + VelRotAngleZ

            InstM.x = CSng(OPos0.x) : InstM.y = CSng(OPos0.y) : InstM.z = CSng(OPos0.Z)

            ScreenV = Math.VSubtract(InstM, CenterOfMoon) 'this is from moon center to ship.
            Angle2Moon = Angle2Vec3D(LandingSiteV, ScreenV)
            UnitRadial = Math.VNormalize(Math.VSubtract(CenterOfMoon, InstM))
            DistToCenterOfMoon = Math.GetDistance3D(InstM.x, InstM.y, InstM.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)

            x = DistToCenterOfMoon * FtPerPixel
            AngleToRadians = (1.731405E+14 / (x ^ 2)) ' /pixels per mile

            AY1 = (AngleToRadians * Mass) * UnitRadial.y
            Acceleration1 = AY1 / Mass
            DY1 = 0.5! * Acceleration1 * Cons1 ^ 2
            If Acceleration1 < 0 Then
                MY1 = -(2.0 * Acceleration1 * DY1) ^ 0.5
            Else
                MY1 = (2.0 * Acceleration1 * DY1) ^ 0.5
            End If

            VelRotAngleY = (VWY * Cons1 + DY1) / FtPerPixel
            AY2 = (AngleToRadians * Mass) * UnitRadial.x
            Acceleration2 = AY2 / Mass
            DY2 = 0.5 * Acceleration2 * Cons1 ^ 2
            If Acceleration2 < 0 Then
                MY2 = -(2.0 * Acceleration2 * DY2) ^ 0.5
            Else
                MY2 = (2.0 * Acceleration2 * DY2) ^ 0.5
            End If

            VelRotAngleX = (VWX * Cons1 + DY2) / FtPerPixel
            AY3 = (AngleToRadians * Mass) * UnitRadial.z
            Acceleration3 = AY3 / Mass
            DY3 = 0.5! * Acceleration3 * Cons1 ^ 2
            If Acceleration3 < 0 Then
                MY3 = -(2.0 * Acceleration3 * DY3) ^ 0.5
            Else
                MY3 = (2.0 * Acceleration3 * DY3) ^ 0.5
            End If

            VelRotAngleZ = (VWZ * Cons1 + DY3) / FtPerPixel

            ' Velocity gains acceleration times Cons1 from the second sample, matching
            ' Tracking_Orbital's update.
            VWX = VWX + MY2
            VWZ = VWZ + MY3
            VWY = VWY + MY1

            InstOrbitV.x = CSng(VWX) : InstOrbitV.y = CSng(VWY) : InstOrbitV.z = CSng(VWZ)

            ' The move applies the second-stage displacements to the unmoved LDub, and then LDub
            ' takes the new position for the next step.
            OPos.x = LDub.x + VelRotAngleX
            OPos.y = LDub.y + VelRotAngleY
            OPos.Z = LDub.Z + VelRotAngleZ
            LDub = OPos

            BG.x = CSng(OPos.x) : BG.y = CSng(OPos.y) : BG.z = CSng(OPos.Z)

            ' ScreenV still holds the predicted point from the second stage, so the angle comes
            ' from that point while the mirror test uses OPos.
            newangle = Angle2Vec3D(LandingSiteV, ScreenV)
            If OPos.x >= 0 Then
                newangle = 6.2831855! - newangle 'invert because the were not a Lander at this point and we have to be pointing down
            End If
            ' The result is total before this step is added: a crossing on the third step, Time 2,
            ' returns 0.4.
            If newangle > EndAngle Then
                Tracking_Time_to_Angle = total
                Exit For
            End If
            total = total + Cons1

        Next Time

    End Function


    ''' <summary>
    ''' Integrates a powered burn from AscentState in steps of 0.01 and writes one SimState entry
    ''' per step from StartSeg + 1 until Seg reaches EndSeg. Being a Do...Loop While, it writes at
    ''' least one entry even when StartSeg is not below EndSeg.
    ''' </summary>
    Sub Tracking_Powered(ByRef SimState() As ShipState, ByRef StartSeg As Decimal, ByRef EndSeg As Decimal, ByRef yfudge As Single, ByRef yfudge2 As Single)
        Dim VelRotAngleY As Decimal, VelRotAngleX As Decimal, VelRotAngleZ As Decimal
        Dim AY1 As Decimal, MY1 As Decimal, DY1 As Decimal, Acceleration1 As Decimal
        Dim AY2 As Decimal, MY2 As Decimal, DY2 As Decimal, Acceleration2 As Decimal
        Dim AY3 As Decimal, MY3 As Decimal, DY3 As Decimal, Acceleration3 As Decimal
        Dim MMass As Single
        Dim AngleToRadians As Decimal
        Dim DistToCenterOfMoon As Decimal, DistFt As Decimal
        Dim VWX As Decimal, VWY As Decimal, fuel21 As Single
        Dim VWZ As Decimal, xrate As Decimal
        Dim VD2 As Single
        Dim XD As Decimal, AccT As Decimal
        Dim AccT2 As Single, Xx As Integer
        Dim X As Integer, Xc As Integer, xx1 As Integer, Seg As Integer
        Dim A123 As Decimal, b123 As Decimal
        Dim AX As Decimal, Merge1 As Single, AngleRad As Single
        Dim LDub As LocationDouble, OPos As LocationDouble
        Dim ShipPos As TV_3DVECTOR, ScreenV As TV_3DVECTOR, UnitRadial As TV_3DVECTOR
        Dim UnitV As TV_3DVECTOR, InstOrbitV As TV_3DVECTOR, LandingSiteV As TV_3DVECTOR

        If StartFlying = False Then Exit Sub 'dont simulate if we dont call a PAUSE all the time

        X = -9
        ' Setting CenterOfMoon here changes the shared value read by Tracking_Orbital and
        ' Tracking_Time_to_Angle; the center sits MoonRadius below the origin while LandingSiteV
        ' points MoonRadius up.
        CenterOfMoon.x = 0
        CenterOfMoon.y = -MoonRadius
        CenterOfMoon.z = 0
        LandingSiteV.x = 0
        LandingSiteV.y = MoonRadius
        LandingSiteV.z = 0
        Xx = 0 : Xc = 0
        ' xrate is the step length; it scales displacement, velocity change and fuel burn, and XD
        ' grows by it on each pass.
        xrate = 0.01
        VWX = AscentState.vx
        VWY = AscentState.vY
        VWZ = AscentState.vZ
        ' AX, b123 and A123 hold the previous step's velocity; each step adds its change to them
        ' and then copies the new velocity back.
        AX = AscentState.vx : b123 = AscentState.vY : A123 = AscentState.vZ
        LDub.x = AscentState.x
        LDub.y = AscentState.y 'starting point for this sim
        LDub.Z = AscentState.Z 'negative at this point in the system
        OPos = LDub
        ShipPos.x = CSng(LDub.x) : ShipPos.y = CSng(LDub.y) : ShipPos.z = CSng(LDub.Z)
        MMass = LMMass
        fuel21 = Fuel
        VD2 = AscentFuel
        ' XD is the schedule clock fed to the pitch table, rising 0.01 per step, while xx1 and Seg
        ' count whole steps, so after 100 steps XD has risen by 1 and Seg by 100.
        XD = StartSeg
        ' Assigning the Decimal to an Integer rounds it to the nearest whole number, ties to even,
        ' which sets the first index used.
        xx1 = StartSeg 'get it converted to integer from decimal
        Do
            ' AccT is a pitch angle in degrees and AccT2 a throttle factor, both taken from
            ' piecewise curves in XD, with one table for MissionNum 11 and another for all other
            ' missions. When XD is past every band, neither is assigned and both keep the previous
            ' step's values, or 0 on the first step.
            Select Case MissionNum
                Case 11
                    If XD < 26 Then
                        AccT = 108 + yfudge  '108'ok for descent' ok for ascent 100  '104 best so far--
                        AccT2 = 0.1
                    ElseIf XD < 320 Then 'was 180
                        ' At XD 100 this gives 1.912 - 15.966 + 108.068, about 94.01 degrees plus
                        ' yfudge.
                        AccT = 0.000191231 * XD ^ 2 - 0.159662 * XD + 108.068 + yfudge 'worked for lm
                        AccT2 = 1
                    ElseIf XD < 506 Then 'was 550
                        ' yfudge2 enters only here, so it shifts the curve only for XD from 320 up
                        ' to 506.
                        AccT = 0.000500874 * XD ^ 2 - 0.530754 * XD + 195.962 + yfudge + yfudge2
                        If XD < 384 Then
                            AccT2 = 1
                        Else
                            AccT2 = 0.55
                        End If
                    End If
                Case Else
                    If XD < 30 Then
                        AccT = 110 + yfudge  '108'ok for descent' ok for ascent 100
                        AccT2 = 0.1
                    ElseIf XD < 400 Then 'was 180
                        ' At XD 100 this gives 2.644 - 21.207 + 115.5, about 96.94 degrees plus
                        ' yfudge.
                        AccT = 0.000264354 * XD ^ 2 + -0.212071 * XD + 115.5 + yfudge 'worked for lm
                        AccT2 = 1
                    ElseIf XD < 468 Then 'was 550
                        AccT = -0.169118 * XD + 140.147 + yfudge
                        If XD < 450 Then
                            AccT2 = 1
                        Else
                            AccT2 = 0.6
                        End If
                    ElseIf XD < 550 Then

                        ' This band sets no AccT2, so the throttle carries over from the previous
                        ' step.
                        AccT = 0.000339786 * XD ^ 2 + -0.420971 * XD + 183.696 + yfudge

                    End If
            End Select
            ' Degrees become radians; the cosine feeds the Y thrust and the sine the X thrust, so
            ' AccT 0 pushes along +Y, AccT 90 along +X, and there is never thrust in Z.
            AngleRad = System.Math.Cos(AccT * 0.0174532925199433D) : Merge1 = System.Math.Sin(AccT * 0.0174532925199433D)


            ' Gravity, ScreenV and distance are taken once per step at the start position; unlike
            ' the other two routines, there is no second sample.
            ScreenV = Math.VSubtract(ShipPos, CenterOfMoon) 'this is from moon center to ship.
            UnitRadial = Math.VNormalize(Math.VSubtract(CenterOfMoon, ShipPos))
            DistToCenterOfMoon = Math.GetDistance3D(ShipPos.x, ShipPos.y, ShipPos.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)

            If AscentMode = True Then
                ' The burn per step is rate times xrate times throttle: in descent at AccT2 1 that
                ' is 0.34 per step, or 34 per unit of XD, and at AccT2 0.1 it is a tenth of that.
                fuel21 = fuel21 - (11.316! * xrate * AccT2)
            Else
                fuel21 = fuel21 - (34! * xrate * AccT2)
            End If
            If AscentMode = True Then
                ' Ascent mass is the empty ascent mass plus fuel21 over 32, so it falls as this
                ' loop burns.
                MMass = AscentMassEmpty + ((fuel21) / 32)
            Else
                ' In descent the mass reads fuel21, which this loop burns down. The mass
                ' therefore falls with the recorded DescentFuel.
                MMass = DescentMassEmpty + AscentMassEmpty + (VD2 / 32) + (fuel21 / 32)
            End If


            ' The distance is turned back into feet before the inverse-square term, as in the
            ' other routines.
            DistFt = DistToCenterOfMoon * FtPerPixel
            AngleToRadians = (1.731405E+14 / (DistFt ^ 2)) ' /pixels per mile
            '                                            mass       gravity      radial vector
            '                                           /force       constant     y elem of unit vector
            AY1 = (AngleToRadians * MMass * UnitRadial.y) + (AngleRad * AccT2 * LEMthrust)
            Acceleration1 = AY1 / MMass
            DY1 = 0.5 * Acceleration1 * xrate ^ 2
            If Acceleration1 < 0 Then ' we are forced into accelerate also......
                MY1 = -(2.0 * Acceleration1 * DY1) ^ 0.5
            Else
                MY1 = (2.0 * Acceleration1 * DY1) ^ 0.5
            End If
            '                               get distance from last second instead of total leng of move.
            VelRotAngleY = ((VWY * xrate) + DY1) / FtPerPixel

            AY2 = (AngleToRadians * MMass * UnitRadial.x) + (Merge1 * AccT2 * LEMthrust)
            Acceleration2 = AY2 / MMass
            DY2 = 0.5! * Acceleration2 * xrate ^ 2
            If Acceleration2 < 0 Then ' we are forced into accelerate also......
                MY2 = -(2.0 * Acceleration2 * DY2) ^ 0.5
            Else
                MY2 = (2.0 * Acceleration2 * DY2) ^ 0.5
            End If

            VelRotAngleX = ((VWX * xrate) + DY2) / FtPerPixel

            AY3 = (AngleToRadians * MMass * UnitRadial.z)
            Acceleration3 = AY3 / MMass
            DY3 = 0.5 * Acceleration3 * xrate ^ 2
            If Acceleration3 < 0 Then ' we are forced into accelerate also......
                MY3 = -(2.0 * Acceleration3 * DY3) ^ 0.5
            Else
                MY3 = (2.0 * Acceleration3 * DY3) ^ 0.5
            End If
            'must devide by mass then we have VELOCITY of the ship in each axis each tie for another x seconds (xrate) later.

            VelRotAngleZ = ((VWZ * xrate) + DY3) / FtPerPixel

            LDub.x = OPos.x + VelRotAngleX
            LDub.y = OPos.y + VelRotAngleY
            LDub.Z = OPos.Z + VelRotAngleZ
            ' The new velocity is the previous one plus acceleration times xrate; the position
            ' above was moved using the velocity from before this change.
            VWX = AX + MY2
            VWZ = A123 + MY3
            VWY = b123 + MY1

            InstOrbitV.x = CSng(VWX) : InstOrbitV.y = CSng(VWY) : InstOrbitV.z = CSng(VWZ)

            OPos = LDub
            ShipPos.x = CSng(LDub.x) : ShipPos.y = CSng(LDub.y) : ShipPos.z = CSng(LDub.Z)
            AX = VWX : b123 = VWY : A123 = VWZ 'get ready to go out next loop

            ' Seg runs one ahead of the index it started from, so the first record goes to
            ' StartSeg + 1, and with a whole EndSeg the last record written is EndSeg.
            xx1 = xx1 + 1 : Seg = xx1
            If AscentMode = True Then
                ' Only the fuel field for the current mode is written; the other field keeps
                ' whatever SimState already held.
                SimState(Seg).AscentFuel = fuel21
            Else
                SimState(Seg).DescentFuel = fuel21
            End If
            SimState(Seg).Mass = MMass
            SimState(Seg).Location.x = LDub.x
            SimState(Seg).Location.y = LDub.y
            SimState(Seg).Location.z = LDub.Z

            ' GravityVector is stored as ScreenV, which points from the moon's center to the
            ' ship's position at the start of this step.
            SimState(Seg).GravityVector = ScreenV
            SimState(Seg).DistancetoCenterofMoon = DistToCenterOfMoon

            ' UnitV is taken at the new position and points toward the center, so negating its dot
            ' product with the velocity gives the outward speed stored in RadialV.
            UnitV = Math.VNormalize(Math.VSubtract(CenterOfMoon, SimState(Seg).Location))
            SimState(Seg).Time = XD

            SimState(Seg).x = LDub.x
            SimState(Seg).y = LDub.y
            SimState(Seg).Z = LDub.Z
            SimState(Seg).Xs = LDub.x
            SimState(Seg).Ys = LDub.y
            SimState(Seg).Zs = LDub.Z


            SimState(Seg).vx = VWX : SimState(Seg).vY = VWY : SimState(Seg).vZ = VWZ
            SimState(Seg).ShipV.x = CSng(SimState(Seg).vx) : SimState(Seg).ShipV.y = CSng(SimState(Seg).vY) : SimState(Seg).ShipV.z = CSng(SimState(Seg).vZ)

            SimState(Seg).TotalV = Math.TVVec3Length(SimState(Seg).ShipV)
            SimState(Seg).RadialV = -Math.TVVec3Dot(UnitV, SimState(Seg).ShipV)
            ' The guard keeps the square root from a negative argument when rounding makes
            ' |RadialV| reach TotalV, in which case the horizontal speed is 0; for TotalV 5 and
            ' RadialV 3 it is 4.
            If System.Math.Abs(SimState(Seg).RadialV) < SimState(Seg).TotalV Then
                SimState(Seg).HorizontalV = ((SimState(Seg).TotalV ^ 2) - (SimState(Seg).RadialV ^ 2)) ^ 0.5
            Else
                SimState(Seg).HorizontalV = 0
            End If

            ' The angle comes from ScreenV at the step's start, while the mirror test uses the new
            ' x; x exactly 0 is not mirrored here, unlike the >= tests in the other routines.
            SimState(Seg).AngleFromLandingSite = Angle2Vec3D(LandingSiteV, ScreenV)
            If SimState(Seg).x > 0 Then
                SimState(Seg).AngleFromLandingSite = 6.28318530717959D - SimState(Seg).AngleFromLandingSite
            End If
            ' A negative angle is wrapped by adding 2π so the stored value is not below 0.
            If SimState(Seg).AngleFromLandingSite < 0 Then SimState(Seg).AngleFromLandingSite = SimState(Seg).AngleFromLandingSite + 6.28318530717959D

            ' This uses the value just stored in SimState(Seg).
            SimState(Seg).DistanceMilesFromLandingSite = (FtPerPixel * SimState(Seg).AngleFromLandingSite * MoonRadius) / 6076.116!
            ' The same angle in degrees: 0.5 rad gives about 28.65.
            SimState(Seg).AngleFromLandingSiteDegLong = 57.2957795130823D * SimState(Seg).AngleFromLandingSite

            ' XD advances only after the record is written, so each entry's Time is the clock at
            ' the start of its step.
            XD = XD + xrate
        Loop While Seg < EndSeg

    End Sub

End Module
