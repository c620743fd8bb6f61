' Steps the lander's powered descent forward in fixed time increments and writes one ShipState per
' step into SimState, from index StartSeg until the index reaches EndSeg. Each step first picks a
' throttle level from the elapsed time. It then splits thrust into a radial force, which follows a
' constant-acceleration path to a point above the high gate, and a horizontal braking force.
' Inverse-square gravity is added, position and velocity are integrated, and derived values are
' stored: speeds, landing-site angle and distance, pitch, and altitude. Each step reads the entry
' written before it, so entries must be produced in order.
Option Strict Off
Option Explicit On
Partial Module Global_Renamed



    '-----CALCULATE SIMULATION OF THE LANDER POWERED FLIGHT:-----

    Sub Tracking_Powered_P63(ByRef SimState() As ShipState, ByRef StartState As ShipState, ByRef StartSeg As Decimal, ByRef EndSeg As Decimal, ByRef TimeIncrement As Decimal)
        Dim i, SegIndex, CIncrement As Integer
        Dim SegInt, RadialA, NetGrav, DTGrav, TotalThrust As Decimal
        Dim DistancetoCenterofMoon, DistFeet, RadiusPrevious, HorizontalVPrevious, RadialVPrevious As Decimal
        Dim CentripetalAccel, ApparentAccel, RadialAccelCommand, RadialForce, HorizontalForce As Decimal
        Dim AltitudeAboveGate, RadialAccelTarget As Decimal
        Dim ShipVX, ShipVY, ShipVZ, VelX0, VelY0, VelZ0 As Decimal
        Dim ForceX, ForceY, ForceZ, AccelX, AccelY, AccelZ As Decimal
        Dim DistX, DistY, DistZ, deltaVX, deltaVY, deltaVZ, deltaX, deltaY, deltaZ As Decimal
        Dim PitchAngleBurn, AngleDegrees As Decimal
        Dim NewVector, HorizontalDirection, AltHelp, Dif, LandingSiteVector, GravityVector As MTV3D65.TV_3DVECTOR
        Dim RadialForceVector, HorizontalForceVector, ShipPositionSingle As MTV3D65.TV_3DVECTOR
        Dim ShipPosition0, Location As LocationDouble
        Dim FuelHelp, FuelHelp1, LMMasscommand As Single
        Dim ThrusterLevelMoonP64, ThrustHelpNew As Single
        Dim X1, X2, H2 As Single
        Dim LandNumber As Integer
        Dim LandingSitePowered As Boolean
        Dim LandHeightDetermine, GroundHeight, LandAltitude, HeightBlend As Single


        ' SegInt counts elapsed time and grows by TimeIncrement, while SegIndex counts array
        ' entries and grows by one; they stay equal only when TimeIncrement is 1.
        SegInt = StartSeg
        SegIndex = CInt(StartSeg)

        ' The moon's center lies MoonRadius below the origin, so the landing site vector set below
        ' points straight up from the center through the origin.
        CenterOfMoon.x = 0
        CenterOfMoon.y = -MoonRadius
        CenterOfMoon.z = 0

        AltHelp.x = 0
        AltHelp.y = 0
        AltHelp.z = 1

        LandingSiteVector.x = 0
        LandingSiteVector.y = MoonRadius
        LandingSiteVector.z = 0

        ShipVX = StartState.vx
        ShipVY = StartState.vY
        ShipVZ = StartState.vZ

        'start velocities at thruster cutoff

        VelX0 = StartState.vx
        VelY0 = StartState.vY
        VelZ0 = StartState.vZ

        Location.x = StartState.x
        Location.y = StartState.y
        Location.Z = StartState.Z

        ShipPosition0 = Location

        ShipPositionSingle.x = CSng(Location.x)
        ShipPositionSingle.y = CSng(Location.y)
        ShipPositionSingle.z = CSng(Location.Z)

        SimState(SegIndex).TotalDeltaV = 0

        ' Fuel terms are divided by 32 before being added to the empty masses; the moment of
        ' inertia uses the solid-sphere form 2/5·m·r².
        LMMass = DescentMassEmpty + AscentMassEmpty + (AscentFuel / 32) + (Fuel / 32)
        Imoment = LMMass * (RadRCS ^ 2) * 2 / 5
        AngAccRad = -RCSTorque / Imoment
        WeightLM = AscentState.Gravity * LMMass

        LMMasscommand = LMMass
        FuelHelp1 = Fuel
        FuelHelp = AscentFuel


        ' Returns the three land tiles to their start X and Y, keeping Z, so terrain heights
        ' sampled later come from the start layout.
        For i = 0 To 2
            LandPositionX(i) = LandStartPositionX(i)
            LandPositionY(i) = LandStartPositionY(i)


            Land(i).SetPosition(LandPositionX(i), LandPositionY(i), LandPositionZ(i))
            Land(i).Render()
        Next i


        AltitudeAboveGate = CDec(StartState.Altitude - P64HighGateHeight)

        ' A zero target means it has not been set yet. It is then computed once, on the first step
        ' with SegInt above 2; X2 works the same way from 384 on.
        RadialAccelTarget = 0
        X2 = 0

        Do
            CIncrement = SegIndex

            ' Throttle schedule: 0.08 below 26, full from 26 to 384, then the previous entry's
            ' value; from 506 on it keeps what the last step set. It only feeds the delta-v sum
            ' and, before 384, the horizontal force, since the stored throttle is recomputed from
            ' the forces.
            If SegInt < 26 Then
                ThrusterLevelMoonP64 = 0.08
            ElseIf SegInt < 506 Then
                If SegInt < 384 Then
                    ThrusterLevelMoonP64 = 1
                Else
                    ThrusterLevelMoonP64 = SimState(CIncrement - 1).Thrust
                End If
            End If

            'Gravity vector points to the center of the moon
            NewVector = Math.VNormalize(Math.VSubtract(CenterOfMoon, ShipPositionSingle))
            ' The horizontal direction is perpendicular to both the inward vector and +Z, so the
            ' forces stay in the X-Y plane while the ship's Z and Z velocity are zero.
            HorizontalDirection = Math.VCrossProduct(NewVector, AltHelp)

            DistancetoCenterofMoon = CDec(Math.GetDistance3D(ShipPositionSingle.x, ShipPositionSingle.y, ShipPositionSingle.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z))

            ' Past 385, whenever an earlier entry exists, the level is taken again from that
            ' entry.
            If CIncrement > 0 And SegInt > 385 Then
                ThrusterLevelMoonP64 = SimState(CIncrement - 1).Thrust
            End If

            DistFeet = DistancetoCenterofMoon * FtPerPixel
            ' Gravity falls with the square of the distance converted from pixels to feet, and is
            ' applied along the inward vector.
            RadialA = 1.731405E+14 / DistFeet ^ 2


            NetGrav = ThrusterLevelMoonP64 * LEMthrust / LMMasscommand
            DTGrav = NetGrav * TimeIncrement

            ' TotalThrust starts at zero and sums thrust acceleration times step length, stored
            ' below as the running delta-v.
            TotalThrust = TotalThrust + DTGrav

            ' The first step has no earlier entry, so its previous radius and velocities come from
            ' StartState.
            If CIncrement > 0 Then
                RadiusPrevious = SimState(CIncrement - 1).DistancetoCenterofMoon * FtPerPixel
                RadialVPrevious = SimState(CIncrement - 1).RadialV
                HorizontalVPrevious = SimState(CIncrement - 1).HorizontalV
            Else
                RadiusPrevious = StartState.DistancetoCenterofMoon * FtPerPixel
                RadialVPrevious = StartState.RadialV
                HorizontalVPrevious = StartState.HorizontalV
                SimState(CIncrement).RadialA = StartState.RadialA
                SimState(CIncrement).HorizontalA = StartState.HorizontalA
            End If

            ' Radial force stays zero for the first two time units; after that, the steps read
            ' SimState(CIncrement - 1), so an earlier entry must exist.
            If SegInt > 2 Then

                If RadialAccelTarget = 0 Then
                    AltitudeAboveGate = CDec(SimState(CIncrement - 1).Altitude - P64HighGateHeight - 200)

                    ' Solves h + vT + aT²/2 = 0 for the constant acceleration a that removes
                    ' height h, measured from 200 above the gate, over T = 506 − SegInt. Example:
                    ' h = 5000, v = 0, SegInt = 406 gives T = 100 and a = −1.
                    RadialAccelTarget = -2 * (AltitudeAboveGate + SimState(CIncrement - 1).RadialV * (506 - SegInt)) / (506 - SegInt) ^ 2
                End If

                ' Mass now follows the descent fuel burned in earlier steps; the ascent fuel term
                ' keeps its starting value.
                LMMasscommand = DescentMassEmpty + AscentMassEmpty + (FuelHelp / 32) + (FuelHelp1 / 32)

                CentripetalAccel = HorizontalVPrevious ^ 2 / RadiusPrevious
                ApparentAccel = CentripetalAccel - RadialA
                ' The command is the target minus what curvature and gravity already supply.
                ' Example: centripetal 1 and gravity 5.3 give −4.3, so a target of −1 needs +3.3,
                ' which becomes an outward force.
                RadialAccelCommand = RadialAccelTarget - ApparentAccel

                If SegInt >= 384 And X2 = 0 Then
                    X1 = CSng(SimState(CIncrement - 1).HorizontalV)
                    H2 = 122
                    ' Set once at 384: X1 plus P64HighGateVelocityH spread over 122 time units.
                    ' Example: 1000 + 220 gives 10 per unit, applied as mass times 10 against the
                    ' horizontal direction.
                    X2 = (X1 + P64HighGateVelocityH) / H2
                End If
                RadialForce = LMMasscommand * CSng(RadialAccelCommand)
            Else
                RadialForce = 0
            End If

            If SegInt < 384 Then
                ' Before 384, the horizontal part takes the thrust the radial part leaves,
                ' sqrt(thrust² − RadialForce²). It is negative, so it points against
                ' HorizontalDirection.
                HorizontalForce = -(((ThrusterLevelMoonP64 * LEMthrust) ^ 2 - RadialForce ^ 2) ^ 0.5)
            Else
                HorizontalForce = -LMMasscommand * X2
            End If

            ThrustHelpNew = (HorizontalForce ^ 2 + RadialForce ^ 2) ^ 0.5

            ' The combined magnitude is capped at full thrust, so the stored throttle fraction
            ' never exceeds 1.
            If ThrustHelpNew > LEMthrust Then
                ThrustHelpNew = LEMthrust
            End If

            SimState(CIncrement).Thrust = ThrustHelpNew / LEMthrust
            ThrusterLevelMoonP64 = SimState(CIncrement).Thrust
            ' Descent fuel drops by 34 per unit time at full throttle, scaled by the throttle just
            ' computed.
            FuelHelp1 = FuelHelp1 - 34 * CSng(TimeIncrement) * ThrusterLevelMoonP64

            RadialForceVector = Math.VScale(NewVector, CSng(-RadialForce))
            HorizontalForceVector = Math.VScale(HorizontalDirection, CSng(HorizontalForce))

            ' Each axis sums gravity along the inward vector with the radial and horizontal thrust
            ' vectors, then divides by mass. Dist is the constant-acceleration displacement
            ' a·dt²/2 in feet.
            ForceY = RadialA * LMMasscommand * NewVector.y + RadialForceVector.y + HorizontalForceVector.y
            AccelY = ForceY / LMMasscommand
            DistY = 0.5 * AccelY * TimeIncrement ^ 2

            ' sqrt(2·a·Dist) equals |a|·dt, and the sign is restored from a. Example: a = −2, dt =
            ' 1 gives Dist = −1, root of 4 is 2, deltaVY = −2.
            If AccelY < 0 Then deltaVY = -((2.0 * AccelY * DistY) ^ 0.5) Else deltaVY = (2.0 * AccelY * DistY) ^ 0.5

            ' Displacement v·dt + a·dt²/2 is in feet and is divided by FtPerPixel because
            ' positions are kept in pixels.
            deltaY = (ShipVY * TimeIncrement + DistY) / FtPerPixel

            ForceX = RadialA * LMMasscommand * NewVector.x + RadialForceVector.x + HorizontalForceVector.x
            AccelX = ForceX / LMMasscommand
            DistX = 0.5F * AccelX * TimeIncrement ^ 2

            If AccelX < 0 Then deltaVX = -((2.0 * AccelX * DistX) ^ 0.5) Else deltaVX = (2.0 * AccelX * DistX) ^ 0.5

            deltaX = (ShipVX * TimeIncrement + DistX) / FtPerPixel

            ForceZ = RadialA * LMMasscommand * NewVector.z + RadialForceVector.z + HorizontalForceVector.z
            AccelZ = ForceZ / LMMasscommand
            DistZ = 0.5 * AccelZ * TimeIncrement ^ 2

            If AccelZ < 0 Then deltaVZ = -((2.0 * AccelZ * DistZ) ^ 0.5) Else deltaVZ = (2.0 * AccelZ * DistZ) ^ 0.5

            deltaZ = (ShipVZ * TimeIncrement + DistZ) / FtPerPixel


            Location.x = ShipPosition0.x + deltaX
            Location.y = ShipPosition0.y + deltaY
            Location.Z = ShipPosition0.Z + deltaZ

            ShipVX = VelX0 + deltaVX
            ShipVZ = VelZ0 + deltaVZ
            ShipVY = VelY0 + deltaVY


            SimState(CIncrement).DescentFuel = FuelHelp1
            SimState(CIncrement).TotalDeltaV = TotalThrust
            SimState(CIncrement).aX = AccelX
            SimState(CIncrement).aY = AccelY
            SimState(CIncrement).aZ = AccelZ

            SimState(CIncrement).Location.x = CSng(Location.x)
            SimState(CIncrement).Location.y = CSng(Location.y)
            SimState(CIncrement).Location.z = CSng(Location.Z)

            ' GravityVector points from the ship to the center, while Dif points from the center
            ' to the ship and is what gets stored.
            GravityVector = Math.VNormalize(Math.VSubtract(CenterOfMoon, SimState(CIncrement).Location))
            Dif = Math.VSubtract(SimState(CIncrement).Location, CenterOfMoon)
            SimState(CIncrement).GravityVector = Dif


            'Calculating the velocity vector, gravity and the components:

            SimState(CIncrement).Time = CSng(SegInt)
            SimState(CIncrement).x = Location.x
            SimState(CIncrement).y = Location.y
            SimState(CIncrement).Z = Location.Z

            SimState(CIncrement).Xs = CSng(Location.x)
            SimState(CIncrement).Ys = CSng(Location.y)
            SimState(CIncrement).Zs = CSng(Location.Z)

            DistToCenterofMoon = Math.GetDistance3D(SimState(CIncrement).Xs, SimState(CIncrement).Ys, SimState(CIncrement).Zs, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)

            SimState(CIncrement).DistancetoCenterofMoon = DistToCenterofMoon

            SimState(CIncrement).vx = ShipVX
            SimState(CIncrement).vY = ShipVY
            SimState(CIncrement).vZ = ShipVZ

            SimState(CIncrement).ShipV.x = CSng(SimState(CIncrement).vx)
            SimState(CIncrement).ShipV.y = CSng(SimState(CIncrement).vY)
            SimState(CIncrement).ShipV.z = CSng(SimState(CIncrement).vZ)

            SimState(CIncrement).TotalV = CDec(Math.TVVec3Length(SimState(CIncrement).ShipV))
            ' Negating the dot product with the inward unit vector gives outward-positive radial
            ' speed.
            SimState(CIncrement).RadialV = CDec(-Math.TVVec3Dot(GravityVector, SimState(CIncrement).ShipV))

            ' The guard yields zero when rounding makes the radial part reach the total, avoiding
            ' the root of a negative number.
            If System.Math.Abs(SimState(CIncrement).RadialV) < SimState(CIncrement).TotalV Then
                SimState(CIncrement).HorizontalV = CDec((SimState(CIncrement).TotalV ^ 2 - SimState(CIncrement).RadialV ^ 2) ^ 0.5)
            Else
                SimState(CIncrement).HorizontalV = 0
            End If

            ' Finite differences against the previous entry, or StartState on the first step,
            ' replace the seeded accelerations.
            SimState(CIncrement).RadialA = (SimState(CIncrement).RadialV - RadialVPrevious) / TimeIncrement
            SimState(CIncrement).HorizontalA = (SimState(CIncrement).HorizontalV - HorizontalVPrevious) / TimeIncrement

            ' Angle between the landing site's up and the ship's up, turned into 2π minus itself
            ' when x is positive, so it spans a full turn.
            SimState(CIncrement).AngleFromLandingSite = Angle2Vec3D(LandingSiteVector, Dif)

            If SimState(CIncrement).x > 0 Then
                SimState(CIncrement).AngleFromLandingSite = 6.28318530717959D - SimState(CIncrement).AngleFromLandingSite
            End If
            If SimState(CIncrement).AngleFromLandingSite < 0 Then
                SimState(CIncrement).AngleFromLandingSite = SimState(CIncrement).AngleFromLandingSite + 6.28318530717959D
            End If

            SimState(CIncrement).AngleFromLandingSiteDegLong = CInt(57.2957795130823D * SimState(CIncrement).AngleFromLandingSite)

            ' Arc length in feet divided by 6076.116, the feet in a nautical mile.
            SimState(CIncrement).DistanceMilesFromLandingSite = CSng(FtPerPixel * SimState(CIncrement).AngleFromLandingSite) * MoonRadius / 6076.116F

            PitchAngleBurn = CDec(Math.ATan2(CSng(RadialForce), -CSng(HorizontalForce)))

            ' Shifts the local thrust pitch by the angle travelled around the moon and stores it
            ' in radians. Example: pitch 10° and angle 5° give 365, wrapped to 5.
            AngleDegrees = 57.2957795130823D * PitchAngleBurn + 360 - 57.2957795130823D * SimState(CIncrement).AngleFromLandingSite

            If AngleDegrees > 360 Then AngleDegrees = AngleDegrees - 360

            SimState(CIncrement).PitchAngle = CSng(AngleDegrees * 0.0174532925199433D)

            Call WhichLand_Shipstate(SimState(CIncrement), LandNumber, LandingSitePowered)

            LandHeightDetermine = SimState(CIncrement).DistancetoCenterofMoon - MoonRadius
            SimState(CIncrement).AltitudefromCenterofMoon = LandHeightDetermine

            ' Off the landing site and below 20000, terrain-relative height is blended with sphere
            ' height in proportion to the height. Example: at 5000 the blend is 0.25, giving 75%
            ' terrain and 25% sphere. At 20000 or more, Altitude and LandHeight are left as they
            ' were.
            If Not LandingSitePowered Then
                If LandHeightDetermine < 20000 Then
                    GroundHeight = Land(LandNumber).GetHeight(SimState(CIncrement).Xs, SimState(CIncrement).Zs)
                    HeightBlend = LandHeightDetermine / 20000
                    LandAltitude = SimState(CIncrement).Ys - 6 - GroundHeight
                    SimState(CIncrement).Altitude = FtPerPixel * (LandAltitude * (1 - HeightBlend) + (HeightBlend * LandHeightDetermine))
                    SimState(CIncrement).LandHeight = LandAltitude
                End If

            Else
                SimState(CIncrement).Altitude = FtPerPixel * LandHeightDetermine
                SimState(CIncrement).LandHeight = -1
            End If

            ' The loop tests CIncrement, the entry just written, and the body always runs at least
            ' once.
            SegIndex = SegIndex + 1
            SegInt = SegInt + TimeIncrement

            ShipPosition0 = Location

            ShipPositionSingle.x = CSng(Location.x)
            ShipPositionSingle.y = CSng(Location.y)
            ShipPositionSingle.z = CSng(Location.Z)

            VelX0 = ShipVX
            VelY0 = ShipVY
            VelZ0 = ShipVZ
        Loop While CIncrement < EndSeg


    End Sub


End Module
