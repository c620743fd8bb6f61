' Simulates a powered descent from a starting ship state to a low gate and provides angle
' conversion helpers and two routines that turn requested attitude angles into reaction-control
' demands. Tracking_Powered_P64 runs in two phases. First it plans a per-second radial
' deceleration table A by repeated trial. Then it integrates the motion in 0.1 s steps, looking up
' A for the current second and writing one ShipState per step into SimState. The two RCS routines
' share the AngVelPitch, AngVelRoll and AngVelYaw records and PerformRCSThrustingFinished with the
' rest of the module; they only set that flag to True and never clear it.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualC
Imports MTV3D65
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Module Global_Renamed


    ''' <summary>
    ''' Fills SimState from index StartSeg through EndSeg, with StartState itself at StartSeg. Entry
    ''' T64S is built from entry T64S-1, so the step order matters. Each step is 0.1 s, and ten
    ''' steps share one entry of the plan table A. The routine also moves the three landscape tiles
    ''' back to their start positions. It leaves P64TotalTime equal to P64FlightTGO, which the
    ''' retargeting inside the loop reads as the total time budget.
    ''' </summary>
    Public Sub Tracking_Powered_P64(ByRef SimState() As ShipState, ByRef StartState As ShipState, ByRef StartSeg As Decimal, ByRef EndSeg As Decimal)

        Dim RequiredAccel As Decimal
        Dim A() As Single
        Dim AltitudeError As Single
        Dim VelError As Single
        Dim ax As Decimal
        Dim ay As Decimal
        Dim az As Decimal
        Dim TargetAltitude As Decimal
        Dim AltitudeAboveLowGate As Single
        Dim LandSpeed As Single
        Dim CurrentAscentFuel As Single
        Dim AverageRadialV As Single
        Dim CentripetalAccel As Decimal
        Dim DeltaVx As Decimal
        Dim DeltaVy As Decimal
        Dim DeltaVz As Decimal
        Dim DistanceX As Decimal
        Dim DistanceY As Decimal
        Dim DistanceZ As Decimal
        Dim TempVectorLength As Decimal
        Dim DistanceToCenterofMoon As Decimal
        Dim StepDeltaV As Decimal
        Dim NetRadialAccel As Decimal
        Dim ThrustAccel As Decimal
        Dim rthrustx As Decimal
        Dim rthrusty As Decimal
        Dim rthrustz As Decimal
        Dim ADjust As Single
        Dim FuelRemaining As Single
        Dim GravityAccel As Decimal
        Dim StartingGate As Single
        Dim HorizontalForce As Decimal
        Dim HorizontalForceVector As TV_3DVECTOR
        Dim DistanceToLowGate As Single
        Dim StepCount As Integer
        Dim J As Integer
        Dim seg As Integer
        Dim I As Integer
        Dim Lasts As Integer
        Dim Segs As Integer
        Dim ZeroAccelStart As Integer
        Dim LandAlt As Single
        Dim HorizontalV As Decimal
        Dim LastT64Location As LocationDouble
        Dim ShipLocation As TV_3DVECTOR
        Dim DistToCenteredTemp As Decimal 'Center of Moon to Lander
        Dim VerticalV As Decimal
        Dim LastT64Vx As Decimal
        Dim LastT64Vy As Decimal
        Dim LastT64Vz As Decimal
        Dim j2 As Integer
        Dim T64S As Integer
        Dim I2 As Integer
        Dim CurrentMass As Single
        Dim HorizontalaccelLast As Single
        Dim SmallValue As Single
        Dim A64 As Single
        Dim highestAltitudeAsent As Single
        Dim T64Location As LocationDouble
        Dim CrossAccel As Single
        Dim DesiredCrossVelocity As Single
        Dim CrossForce As Single
        Dim TempVector As TV_3DVECTOR
        Dim OnTheGround As Boolean
        Dim LandPoint As Integer
        Dim TempR As Single
        Dim VelocityAngle As Single
        Dim NewStartingGate As Single
        Dim dAX As Decimal
        Dim dAY As Decimal
        Dim dAZ As Decimal
        Dim RadialForce As Decimal
        Dim RadialForceVector As TV_3DVECTOR
        Dim AltitudeTemp As Single
        Dim SmallVelocityR As Single
        Dim HorizontalGate As Single
        Dim CurrentThrust As Single
        Dim Time1Index As Decimal
        Dim VelocityVector As TV_3DVECTOR
        Dim ShipDistvectornorm As TV_3DVECTOR
        Dim VDAPNormalized As TV_3DVECTOR
        Dim ZAxis As TV_3DVECTOR
        Dim Vx As Decimal
        Dim Vy As Decimal
        Dim Vz As Decimal
        Dim UpwardsVelocity As Single
        Dim ascentadjust As Single
        Dim LandTemp As Single
        Dim StoppingTime As Single
        Dim deltaT As Decimal
        Dim TotalDeltaV As Decimal
        Dim TotalMeasuredAltitude As Single
        Dim RequestedThrust As Single
        Dim CloseEnoughTocalculate As Boolean
        Dim ShipVector As TV_3DVECTOR
        Dim LandingSiteVector As TV_3DVECTOR
        Dim TempVector5 As TV_3DVECTOR

        ' The same centre point is used for gravity direction, radial velocity and
        ' distance-to-centre, so all of them assume the moon lies straight down the y axis from
        ' the origin.
        CenterOfMoon.x = 0.0!
        CenterOfMoon.y = -3932483.0!
        CenterOfMoon.z = 0.0!

        ZAxis.x = 0.0!
        ZAxis.y = 0.0!
        ZAxis.z = 1.0!

        ' The landing site is taken to lie on the +y axis from the centre; AngleFromLandingSite is
        ' measured against this vector.
        LandingSiteVector.x = 0.0!
        LandingSiteVector.y = MoonRadius
        LandingSiteVector.z = 0.0!

        I2 = 0
        j2 = 0
        ' The step length is fixed at 0.1 s. The slot arithmetic below (step / 10) relies on this,
        ' because ten steps make one one-second entry of A.
        deltaT = 0.1D

        Vx = StartState.vx
        Vy = StartState.vY
        Vz = StartState.vZ
        LastT64Vx = StartState.vx
        LastT64Vy = StartState.vY
        LastT64Vz = StartState.vZ

        T64Location.x = StartState.x
        T64Location.y = StartState.y
        T64Location.Z = StartState.Z
        LastT64Location = T64Location
        ShipLocation.x = CSng(T64Location.x)
        ShipLocation.y = CSng(T64Location.y)
        ShipLocation.z = CSng(T64Location.Z)

        ' Mass, descent fuel and ascent fuel are copied into locals from the module-level values,
        ' so the simulation never changes the globals.
        CurrentMass = LMMass
        FuelRemaining = Fuel
        CurrentAscentFuel = AscentFuel
        UpwardsVelocity = CSng(StartState.RadialV)
        ' Time1Index starts at the simulated time of StartSeg; for example, StartSeg 300 gives 30
        ' s.
        Time1Index = StartSeg * deltaT
        T64S = CInt(StartSeg)
        SimState(CInt(StartSeg)) = StartState

        'Put the landscape tiles back at their start positions
        For I = 0 To 2
            ' The tiles must be at their start positions before GetHeight is called, or the
            ' terrain heights below would come from wherever the tiles were last moved.
            DeveloperModule.LandPositionX(I) = DeveloperModule.LandStartPositionX(I)
            DeveloperModule.LandPositionY(I) = DeveloperModule.LandStartPositionY(I)
            DeveloperModule.LandPositionZ(I) = DeveloperModule.LandStartPositionZ(I)
            Land(I).SetPosition(DeveloperModule.LandPositionX(I), DeveloperModule.LandPositionY(I), DeveloperModule.LandPositionZ(I))
        Next I

        StartP64DescentSpeed = CSng(StartState.RadialV)
        StartP64DescentAltitude = StartState.Altitude

        SmallVelocityR = 0.0!
        HorizontalGate = 0.0!
        ' HorizontalGate is the constant horizontal deceleration that changes the start horizontal
        ' speed to -P64LowGateVelocityH over P64FlightTGO. For example, HorizontalV 100,
        ' P64LowGateVelocityH -20 and TGO 40 give 80 / 40 = 2.
        HorizontalGate = (StartState.HorizontalV + P64LowGateVelocityH) / P64FlightTGO
        ' Gives the distance covered under that deceleration: s = v·t − ½·a·t². With the numbers
        ' above, 4000 − 0.5·2·1600 = 2400.
        DistanceToLowGate = P64FlightTGO * StartState.HorizontalV - 0.5 * HorizontalGate * P64FlightTGO ^ 2

        'Find the land below the point where the lander reaches the low gate
        TempVector = StartState.Location
        ' Moves the probe point back along -x by that distance converted to pixels, so the terrain
        ' lookup happens where the low gate is expected.
        TempVector.x = TempVector.x - DistanceToLowGate / CSng(FtPerPixel)

        ' A result of -1 means no tile lies under the point. In that case no terrain height is
        ' read and LandSpeed is 0.
        LandPoint = WhichLand_from_Position(TempVector)
        If LandPoint > -1 Then
            LandTemp = Land(LandPoint).GetHeight(TempVector.x, TempVector.z)
            LandAlt = StartState.Ys - 6.0! - LandTemp
            ' LandSpeed holds the terrain height at the low-gate point scaled by FtPerPixel, and
            ' it is subtracted from every target altitude below.
            LandSpeed = FtPerPixel * LandTemp
        Else
            LandSpeed = 0.0!
        End If

        ' A holds one deceleration value per one-second slot. Lasts (EndSeg / 10) must not exceed
        ' 1500.
        ReDim A(1500)

        A64 = CSng(P64FlightTGO)
        ' TargetAltitude is the height still to be lost above the low gate and terrain, plus
        ' P64LowGateVelocityR·TGO. The StartingGate that follows comes from v² = 2·a·d. For
        ' example, RadialV -50, P64LowGateVelocityR -10 and TargetAltitude 800 give (-40)² / 800 /
        ' 2 = 1.
        TargetAltitude = StartState.Altitude - P64LowGateHeight - LandSpeed + P64LowGateVelocityR * A64

        'constant deceleration to reach the low gate velocity at the low gate height
        StartingGate = (StartState.RadialV - P64LowGateVelocityR) ^ 2 / TargetAltitude / 2

        HorizontalaccelLast = 0.0!

        'set to 10 second slots
        Segs = StartSeg / 10
        ' Both slot indices are converted implicitly to Integer, which rounds to nearest with
        ' halves going to even. StartSeg 305 gives slot 30, and StartSeg 315 gives slot 32.
        Lasts = EndSeg / 10

        ' Vtarget is the descent speed at which the plan stops decelerating. VelError counts
        ' downward speed as positive, so it is compared against the negated gate velocity.
        Dim Vtarget As Single = -P64LowGateVelocityR
        AltitudeAboveLowGate = StartState.Altitude - P64LowGateHeight - LandSpeed
        AltitudeError = StartState.Altitude

        SmallValue = 0.8

        ' Each pass simulates the whole plan one second per slot, starting from the current
        ' altitude and downward speed. If the plan ends above P64LowGateHeight, StartingGate is
        ' reduced by 0.01% and the pass repeats. The loop exits on the first plan that ends below
        ' the gate height.
        Do
            AltitudeError = StartState.Altitude
            VelError = -StartState.RadialV
            ZeroAccelStart = 0
            For J = Segs To Lasts
                ' Every slot gets the same trial deceleration, so the plan is constant
                ' deceleration until the speed target is reached.
                A(J) = StartingGate
                VelError = VelError - A(J)
                AltitudeError = AltitudeError - VelError - 0.5 * A(J)

                ' Once the downward speed falls below the target, this slot and every later one
                ' get no deceleration. ZeroAccelStart keeps the first such slot. VelError has
                ' already been reduced by this slot's value before the value is zeroed.
                If VelError < Vtarget Then
                    'only allows positive velocities
                    A(J) = 0.0!
                    If ZeroAccelStart = 0 Then
                        'Selects the start of A set to zero
                        ZeroAccelStart = J
                    End If
                End If

                If J = Lasts Then
                    AltitudeError = AltitudeError
                End If

                ' The 0.08 margin is added after VelError and AltitudeError are computed, so the
                ' trial loop never sees it. Only the integrator feels the extra deceleration.
                If A(J) <> 0.0! Then
                    A(J) = A(J) + 0.08
                End If
            Next J

            If AltitudeError > P64LowGateHeight Then
                highestAltitudeAsent = AltitudeError
                'too far above the low gate, reduce the deceleration
                StartingGate = StartingGate * 0.9999
            End If

            If AltitudeError < P64LowGateHeight Then
                StartingGate = StartingGate
            End If

        Loop Until (AltitudeError < P64LowGateHeight)

        'Integrate the descent in steps of deltaT
        Do
            ' T64S increases before use, so the first step written is StartSeg+1. The step reads
            ' its predecessor at T64S-1.
            T64S = T64S + 1
            ' CInt rounds halves to even, so the slot changes partway through a tenth of steps.
            ' Steps 14, 15 and 25 map to slots 1, 2 and 2.
            seg = CInt(T64S / 10)

            ShipVector = Math.VSubtract(ShipLocation, CenterOfMoon)
            TempVectorLength = Math.GetDistance3D(ShipLocation.x, ShipLocation.y, ShipLocation.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
            ShipDistvectornorm = Math.VNormalize(Math.VSubtract(CenterOfMoon, ShipLocation))
            VDAPNormalized = Math.VCrossProduct(ShipDistvectornorm, ZAxis)
            DistanceToCenterofMoon = TempVectorLength * FtPerPixel

            'gravitational acceleration at this distance from the center of the moon
            GravityAccel = 1.731405E+14 / DistanceToCenterofMoon ^ 2
            ' ThrustAccel uses CurrentThrust from the previous step (zero on the first one), and
            ' it only feeds the TotalDeltaV running sum.
            ThrustAccel = CurrentThrust * LEMthrust / CurrentMass
            StepDeltaV = ThrustAccel * deltaT
            TotalDeltaV = TotalDeltaV + StepDeltaV

            ' Cross-track control: the desired z velocity comes from the previous x velocity and
            ' RequestedHeading. The gap is closed with a 20 s time constant, so a 4 ft/s gap gives
            ' 0.2 ft/s².
            DesiredCrossVelocity = SimState(T64S - 1).vx * Sin(RequestedHeading - 3.1415927!)
            CrossAccel = (DesiredCrossVelocity - SimState(T64S - 1).vZ) / 20.0!

            If T64S > 0 Then
                DistToCenteredTemp = SimState(T64S - 1).DistancetoCenterofMoon * CSng(FtPerPixel)
                HorizontalV = SimState(T64S - 1).HorizontalV
                VerticalV = SimState(T64S - 1).RadialV
                HorizontalV = SimState(T64S - 1).HorizontalV

                If SimState(T64S - 1).RadialV > P64LowGateVelocityR Then
                    SmallVelocityR = 0.0!
                End If

                ' Until retargeting latches, the required deceleration and the time to stop are
                ' recomputed each step from the last state. StoppingTime = √(2d/a) is the time to
                ' cover TargetAltitude at constant deceleration a. The first time it exceeds the
                ' remaining time budget, CloseEnoughTocalculate latches True. HorizontalGate is
                ' then recomputed so the horizontal speed reaches the gate value in the remaining
                ' time.
                If Not CloseEnoughTocalculate Then
                    TargetAltitude = SimState(T64S - 1).Altitude - P64LowGateHeight - LandSpeed + P64LowGateVelocityR * CSng(P64TotalTime - Time1Index)
                    NewStartingGate = (SimState(T64S - 1).RadialV - P64LowGateVelocityR) ^ 2 / TargetAltitude / 2
                    StoppingTime = (2 * TargetAltitude / NewStartingGate) ^ 0.5

                    If StoppingTime > CSng(P64TotalTime - Time1Index) Then
                        CloseEnoughTocalculate = True
                        SmallVelocityR = NewStartingGate
                        HorizontalGate = (SimState(T64S - 1).HorizontalV + P64LowGateVelocityH) / (P64TotalTime - Time1Index)
                    End If
                End If
            Else
                DistToCenteredTemp = StartState.DistancetoCenterofMoon * CSng(FtPerPixel)
                VerticalV = StartState.RadialV
                HorizontalV = StartState.HorizontalV
                SimState(T64S).RadialA = StartState.RadialA
                SimState(T64S).HorizontalA = StartState.HorizontalA
            End If

            'units slugs divide by gravity factor
            CurrentMass = DescentMassEmpty + AscentMassEmpty + CurrentAscentFuel / 32.0! + FuelRemaining / 32.0!

            ' Mass is rebuilt each step from the empty masses plus both fuels divided by 32, as
            ' the comment above says. The net radial acceleration is centripetal minus gravity, so
            ' a fast horizontal speed lowers the thrust needed to hold the plan.
            CentripetalAccel = HorizontalV ^ 2 / DistToCenteredTemp
            NetRadialAccel = CentripetalAccel - GravityAccel
            ' The radial force asked of the engine is whatever makes the total radial acceleration
            ' equal the planned A for this slot, after gravity and centripetal acceleration are
            ' allowed for.
            RequiredAccel = A(seg) - NetRadialAccel
            RadialForce = CurrentMass * RequiredAccel
            HorizontalForce = -CurrentMass * HorizontalGate
            CrossForce = CurrentMass * CrossAccel

            ' The thrust magnitude is the hypotenuse of the radial and horizontal force demands,
            ' capped at LEMthrust. It is stored as a fraction of LEMthrust, so SimState().Thrust
            ' stays between 0 and 1.
            RequestedThrust = (HorizontalForce ^ 2 + RadialForce ^ 2) ^ 0.5
            If RequestedThrust > LEMthrust Then
                RequestedThrust = LEMthrust
            End If

            SimState(T64S).Thrust = RequestedThrust / LEMthrust
            CurrentThrust = SimState(T64S).Thrust
            ' Descent fuel falls in proportion to the throttle fraction and the step length.
            FuelRemaining = FuelRemaining - 34.0! * deltaT * CurrentThrust

            ' ShipDistvectornorm points toward the centre, so the radial force is scaled by
            ' -RadialForce to push away from it. The horizontal force acts along the cross product
            ' of that direction with the z axis.
            RadialForceVector = Math.VScale(ShipDistvectornorm, -RadialForce)
            HorizontalForceVector = Math.VScale(VDAPNormalized, HorizontalForce)

            'Y axis
            rthrusty = GravityAccel * CurrentMass * ShipDistvectornorm.y + RadialForceVector.y + HorizontalForceVector.y
            ay = rthrusty / CurrentMass
            ' DistanceY is the ½·a·dt² term of the step. The velocity change √(2·a·d), with the
            ' sign of a, equals a·dt. For example, a -2 gives d -0.01, √0.04 = 0.2 and ΔV -0.2.
            ' The X and Z blocks repeat this pattern, and Z also adds the cross-track force.
            DistanceY = 0.5 * ay * deltaT ^ 2
            If ay < 0 Then
                DeltaVy = -(2.0 * ay * DistanceY) ^ 0.5
            Else
                DeltaVy = (2.0 * ay * DistanceY) ^ 0.5
            End If
            ' The position change is v·dt + ½·a·dt² in feet, then converted to pixels because
            ' locations are kept in pixel units.
            dAY = (Vy * deltaT + DistanceY) / FtPerPixel

            'X axis
            rthrustx = GravityAccel * CurrentMass * ShipDistvectornorm.x + RadialForceVector.x + HorizontalForceVector.x
            ax = rthrustx / CurrentMass
            DistanceX = 0.5! * ax * deltaT ^ 2
            If ax < 0 Then
                DeltaVx = -(2.0 * ax * DistanceX) ^ 0.5
            Else
                DeltaVx = (2.0 * ax * DistanceX) ^ 0.5
            End If
            dAX = (Vx * deltaT + DistanceX) / FtPerPixel

            'Z axis
            rthrustz = GravityAccel * CurrentMass * ShipDistvectornorm.z + RadialForceVector.z + HorizontalForceVector.z + CrossForce
            az = rthrustz / CurrentMass
            DistanceZ = 0.5 * az * deltaT ^ 2
            If az < 0 Then
                DeltaVz = -(2.0 * az * DistanceZ) ^ 0.5
            Else
                DeltaVz = (2.0 * az * DistanceZ) ^ 0.5
            End If
            dAZ = (Vz * deltaT + DistanceZ) / FtPerPixel

            ' The new position and velocity both come from the previous step's values, so the
            ' update is a constant-acceleration step over dt.
            T64Location.x = LastT64Location.x + dAX
            T64Location.y = LastT64Location.y + dAY
            T64Location.Z = LastT64Location.Z + dAZ

            Vx = LastT64Vx + DeltaVx
            Vz = LastT64Vz + DeltaVz
            Vy = LastT64Vy + DeltaVy

            VelocityVector.x = CSng(Vx)
            VelocityVector.y = CSng(Vy)
            VelocityVector.z = CSng(Vz)

            SimState(T64S).DescentFuel = FuelRemaining
            SimState(T64S).TotalDeltaV = TotalDeltaV

            SimState(T64S).aX = ax
            SimState(T64S).aY = ay
            SimState(T64S).aZ = az

            SimState(T64S).Location.x = CSng(T64Location.x)
            SimState(T64S).Location.y = CSng(T64Location.y)
            SimState(T64S).Location.z = CSng(T64Location.Z)

            ' RadialV is the negated projection of velocity on the toward-centre unit vector, so a
            ' positive value means moving away from the centre.
            TempVector5 = Math.VNormalize(Math.VSubtract(CenterOfMoon, SimState(T64S).Location))
            ShipVector = Math.VSubtract(SimState(T64S).Location, CenterOfMoon)
            SimState(T64S).GravityVector = ShipVector

            SimState(T64S).Time = Time1Index

            SimState(T64S).x = T64Location.x
            SimState(T64S).y = T64Location.y
            SimState(T64S).Z = T64Location.Z

            SimState(T64S).Xs = CSng(T64Location.x)
            SimState(T64S).Ys = CSng(T64Location.y)
            SimState(T64S).Zs = CSng(T64Location.Z)

            DistToCenterofMoon = Math.GetDistance3D(SimState(T64S).Xs, SimState(T64S).Ys, SimState(T64S).Zs, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
            SimState(T64S).DistancetoCenterofMoon = DistToCenterofMoon

            SimState(T64S).vx = Vx
            SimState(T64S).vY = Vy
            SimState(T64S).vZ = Vz

            SimState(T64S).ShipV.x = SimState(T64S).vx
            SimState(T64S).ShipV.y = SimState(T64S).vY
            SimState(T64S).ShipV.z = SimState(T64S).vZ

            SimState(T64S).TotalV = Math.TVVec3Length(SimState(T64S).ShipV)
            SimState(T64S).RadialV = -Math.TVVec3Dot(TempVector5, SimState(T64S).ShipV)

            TotalMeasuredAltitude = TotalMeasuredAltitude + SimState(T64S).RadialV

            ' Rounding can make |RadialV| reach TotalV. The guard sets HorizontalV to 0 in that
            ' case instead of taking the square root of a negative number.
            If Abs(SimState(T64S).RadialV) < SimState(T64S).TotalV Then
                SimState(T64S).HorizontalV = (SimState(T64S).TotalV ^ 2 - SimState(T64S).RadialV ^ 2) ^ 0.5
            Else
                SimState(T64S).HorizontalV = 0
            End If

            ' The radial and horizontal accelerations are finite differences against the previous
            ' step's speeds captured at the top of this step.
            SimState(T64S).RadialA = (SimState(T64S).RadialV - VerticalV) / deltaT
            SimState(T64S).HorizontalA = (SimState(T64S).HorizontalV - HorizontalV) / deltaT
            ' Angle2Vec3D returns an unsigned angle. Ship positions with x > 0 are mirrored to 2π
            ' minus the angle, and negatives are wrapped, so the result covers a full turn from 0
            ' to 2π.
            SimState(T64S).AngleFromLandingSite = Angle2Vec3D(LandingSiteVector, ShipVector)

            If SimState(T64S).x > 0 Then
                SimState(T64S).AngleFromLandingSite = 6.28318530717959D - SimState(T64S).AngleFromLandingSite
            End If

            If SimState(T64S).AngleFromLandingSite < 0 Then
                SimState(T64S).AngleFromLandingSite = SimState(T64S).AngleFromLandingSite + 6.28318530717959D
            End If

            SimState(T64S).AngleFromLandingSiteDegLong = 57.2957795130823D * SimState(T64S).AngleFromLandingSite
            SimState(T64S).DistanceMilesFromLandingSite = CSng(FtPerPixel * SimState(T64S).AngleFromLandingSite) * MoonRadius / 6076.116!

            ' The pitch is the direction of the commanded force in the radial/horizontal plane,
            ' worked out in degrees and stored in radians.
            VelocityAngle = 57.29578! * Math.ATan2(RadialForce, -HorizontalForce)
            SimState(T64S).PitchAngle = VelocityAngle * 0.017453292!

            WhichLand_Shipstate(SimState(T64S), LandPoint, OnTheGround)

            ' AltitudeTemp is the height above MoonRadius in pixel units, and it is scaled by
            ' FtPerPixel only when stored.
            AltitudeTemp = SimState(T64S).DistancetoCenterofMoon - MoonRadius
            SimState(T64S).AltitudefromCenterofMoon = AltitudeTemp

            If Not OnTheGround Then
                If AltitudeTemp < 20000.0! Then
                    LandTemp = Land(LandPoint).GetHeight(SimState(T64S).Xs, SimState(T64S).Zs)
                    ' Below 20000 the stored altitude blends height above terrain with height
                    ' above the radius, weighted by TempR. At AltitudeTemp 5000, TempR is 0.25,
                    ' giving 75% terrain height and 25% radius height. At 0 it is all terrain
                    ' height. At or above 20000 while not on the ground, Altitude and LandHeight
                    ' are left unchanged for this entry.
                    TempR = AltitudeTemp / 20000.0!
                    LandAlt = SimState(T64S).Ys - 6.0! - LandTemp
                    'blend the height above the land and the height above the moon radius
                    SimState(T64S).Altitude = CSng(FtPerPixel) * (LandAlt * (1.0! - TempR) + TempR * AltitudeTemp)
                    SimState(T64S).LandHeight = LandAlt
                End If
            Else
                ' When WhichLand_Shipstate reports OnTheGround, the height above the radius is
                ' stored and LandHeight is set to -1.
                SimState(T64S).Altitude = CSng(FtPerPixel) * AltitudeTemp
                SimState(T64S).LandHeight = -1.0!
            End If

            Time1Index = Time1Index + deltaT
            StepCount = StepCount + 1

            ' These values become the "previous" position and velocity for the next step. Without
            ' them every step would integrate from the start state.
            LastT64Location = T64Location
            ShipLocation.x = CSng(T64Location.x)
            ShipLocation.y = CSng(T64Location.y)
            ShipLocation.z = CSng(T64Location.Z)
            LastT64Vx = Vx
            LastT64Vy = Vy
            LastT64Vz = Vz

        Loop While T64S < EndSeg

        ' Gives the mean radial speed over all steps counted from index 0, because T64S is the
        ' final index and not the number of steps simulated.
        AverageRadialV = TotalMeasuredAltitude / T64S

        ascentadjust = AverageRadialV + 5.0!
        ADjust = AverageRadialV + 5.0!

        ' Restores the total time budget used by the retargeting test for the next call.
        P64TotalTime = P64FlightTGO
    End Sub

    ''' <summary>
    ''' Converts radians to degrees, adding 360 to negative inputs and mapping exactly 360 to 0. For
    ''' example, -π/2 gives 270. Inputs from -2π to 2π land in 0 to 360.
    ''' </summary>
    Public Function Radto360(ByRef AngleRadIn As Single) As Single

		If AngleRadIn < 0 Then
			Radto360 = 360.0! + 57.29578! * AngleRadIn
		Else
			Radto360 = 57.29578! * AngleRadIn
		End If

        If Radto360 = 360.0! Then
            Radto360 = 0.0!
        End If

    End Function
    ''' <summary>
    ''' Maps a 0–360° heading onto -180..180 and converts it to radians. For example, 270 becomes
    ''' -90, which is about -1.5708.
    ''' </summary>
    Public Function D360toRad2(ByRef angleDegIn As Single) As Single

        Dim TempRadAngle As Single

        If angleDegIn > 180 Then

            TempRadAngle = angleDegIn - 360.0!

        Else
            TempRadAngle = angleDegIn
        End If

        D360toRad2 = TempRadAngle * 0.017453292!

    End Function
    ''' <summary>
    ''' Performs the same conversion as D360toRad2: values above 180 are shifted down by 360 before
    ''' scaling to radians.
    ''' </summary>
    Public Function D360toRad(ByRef angleDegIn As Single) As Single

        Dim TempRadAngle As Single

        If angleDegIn > 180 Then

            TempRadAngle = angleDegIn - 360.0!

        Else
            TempRadAngle = angleDegIn

        End If

        D360toRad = TempRadAngle * 0.017453292!

    End Function
    ''' <summary>
    ''' Sets the relative attitude requests and the AError demands for roll, pitch and yaw from the
    ''' FDAI auto-manoeuvre angles, and posts both the requested and the actual angles to the screen
    ''' buffer. Yaw is worked only once pitch and roll are within half a degree.
    ''' PerformRCSThrustingFinished is set only when yaw is also within that limit.
    ''' </summary>
    Public Sub RCS_Calculate_Angle_Requested_DAP_New()

        'x is the west east direction
        'y is vertical
        'z is north south

        Dim ystarsign As Integer
        Dim tempvector As TV_3DVECTOR
        Dim vector2 As TV_3DVECTOR
        Dim newX As TV_3DVECTOR
        Dim newY As TV_3DVECTOR
        Dim newZ As TV_3DVECTOR
        Dim AngPitch As Decimal
        Dim AngRoll As Decimal
        Dim vector As TV_3DVECTOR
        Dim SinRoll As Decimal
        Dim YawSign As Single
        Dim Magnitude As Single
        Dim SinPitch As Decimal


        ' These are the world positions of the points one unit along the CameraPivot's local axes.
        ' Only their y coordinates are used below, to pick the yaw sign.
        newX = CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(1.0!, 0.0!, 0.0!))
        newY = CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0.0!, 1.0!, 0.0!))
        newZ = CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0.0!, 0.0!, 1.0!))

        ScreenBuf("FDAIAutoManueverPitch", 57.29578! * FDAIAutoManueverPitch, "", -1, BLACK, 0.0!, 0.0!)
        ScreenBuf("FDAIAutoManueverRoll", 57.29578! * FDAIAutoManueverRoll, "", -1, BLACK, 0.0!, 0.0!)
        ScreenBuf("FDAIAutoManueveryaw", 57.29578! * FDAIAutoManueverYaw, "", -1, BLACK, 0.0!, 0.0!)

        ScreenBuf("Actual Pitch", 57.29578! * AngVelPitch.Angle, "", -1, BLACK, 0.0!, 0.0!)
        ScreenBuf("Actual Roll", 57.29578! * AngVelRoll.Angle, "", -1, BLACK, 0.0!, 0.0!)
        ScreenBuf("Actual Yaw", 57.29578! * AngVelYaw.Angle, "", -1, BLACK, 0.0!, 0.0!)

        SinPitch = Sin(FDAIAutoManueverPitch)
        SinRoll = Sin(FDAIAutoManueverRoll)

        ' The vertical component is negated when the requested pitch is between 90° and 270°.
        If FDAIAutoManueverPitch * 57.29578! > 90.0! And FDAIAutoManueverPitch * 57.29578! < 270.0! Then
            ystarsign = -1
        Else
            ystarsign = 1
        End If

        ' Magnitude is capped at 1 so that 1 − Magnitude² can never be negative under the square
        ' root.
        Magnitude = (SinPitch ^ 2 + SinRoll ^ 2) ^ 0.5
        If Magnitude > 1.0! Then
            Magnitude = 1.0!
        End If

        vector.x = SinPitch
        vector.y = ystarsign * (1 - Magnitude ^ 2) ^ 0.5
        vector.z = SinRoll

        vector2 = Math.VNormalize(WorldtoLocal(CameraPivot, vector))
        tempvector = vector2

        AngVelRoll.FinalAngleRequested = FDAIAutoManueverRoll
        AngVelPitch.FinalAngleRequested = FDAIAutoManueverPitch
        AngVelYaw.FinalAngleRequested = FDAIAutoManueverYaw

        AngVelRoll.RelativeAngleRequested = Difference_of_two_Angles(AngVelRoll.Angle, FDAIAutoManueverRoll)
        AngVelPitch.RelativeAngleRequested = Difference_of_two_Angles(AngVelPitch.Angle, FDAIAutoManueverPitch)

        ScreenBuf("Roll Relative", 57.29578! * AngVelRoll.RelativeAngleRequested, "", -1, BLACK, 0.0!, 0.0!)
        ScreenBuf("Pitch Relative", 57.29578! * AngVelPitch.RelativeAngleRequested, "", -1, BLACK, 0.0!, 0.0!)

        AngPitch = Abs(AngVelPitch.RelativeAngleRequested)
        AngRoll = Abs(AngVelRoll.RelativeAngleRequested)

        'yaw is only corrected once pitch and roll are within half a degree
        If AngPitch < 0.00872664625997165 And AngRoll < 0.00872664625997165 Then

            ' YawSign is -1 when the y coordinates of the local-Y and local-Z points have the same
            ' sign, and +1 when they differ. This flips the yaw correction with the pivot's
            ' orientation.
            If newY.y < 0.0! Then
                If newZ.y < 0.0! Then
                    YawSign = -1.0!
                Else
                    YawSign = 1.0!
                End If
            ElseIf newZ.y < 0.0! Then
                YawSign = 1.0!
            Else
                YawSign = -1.0!
            End If

            AngVelYaw.RelativeAngleRequested = YawSign * Difference_of_two_Angles(AngVelYaw.Angle, AngVelYaw.FinalAngleRequested)

            ScreenBuf("YawRelative", 57.29578! * AngVelYaw.RelativeAngleRequested, "", -1, BLACK, 0.0!, 0.0!)

            If Abs(AngVelYaw.RelativeAngleRequested) < 0.00872664625997165 Then
                PerformRCSThrustingFinished = True
            End If
        Else
            ' While pitch or roll is still off, the yaw request is held at zero, so yaw sits at
            ' the neutral AError of 0.5.
            AngVelYaw.RelativeAngleRequested = 0.0!
        End If

        ' AError is 0.5 plus half the relative angle, clamped to 0.35..0.65, with 0.5 meaning no
        ' correction. For example, a relative angle of 0.2 rad gives 0.6, 0.5 rad is clamped to
        ' 0.65, and -0.4 rad is clamped to 0.35.
        AngVelRoll.AError = 0.5! + 0.5! * AngVelRoll.RelativeAngleRequested
        If AngVelRoll.AError > 0.65! Then
            AngVelRoll.AError = 0.65!
        End If

        If AngVelRoll.AError < 0.35! Then
            AngVelRoll.AError = 0.35!
        End If

        AngVelPitch.AError = 0.5! + 0.5! * AngVelPitch.RelativeAngleRequested
        If AngVelPitch.AError > 0.65! Then
            AngVelPitch.AError = 0.65!
        End If

        If AngVelPitch.AError < 0.35! Then
            AngVelPitch.AError = 0.35!
        End If

        AngVelYaw.AError = 0.5! + 0.5! * AngVelYaw.RelativeAngleRequested
        If AngVelYaw.AError > 0.65! Then
            AngVelYaw.AError = 0.65!
        End If

        If AngVelYaw.AError < 0.35! Then
            AngVelYaw.AError = 0.35!
        End If

    End Sub

    ''' <summary>
    ''' Sets the relative requests and AError demands for all three axes at once. Yaw uses the
    ''' negated directional difference, and the finish flag is set only when all three axes are
    ''' within half a degree.
    ''' </summary>
    Public Sub RCS_Calculate_Angle_Requested_DAP()

        Dim AngleRelative As Decimal

        AngVelRoll.FinalAngleRequested = FDAIAutoManueverRoll
		AngVelPitch.FinalAngleRequested = FDAIAutoManueverPitch
		AngVelYaw.FinalAngleRequested = FDAIAutoManueverYaw

        AngVelPitch.RelativeAngleRequested = Difference_of_two_Angles(AngVelPitch.Angle, FDAIAutoManueverPitch)
		' Yaw alone uses Difference_of_two_Angles_Direction, and the result is negated before use.
		AngVelYaw.RelativeAngleRequested = -Difference_of_two_Angles_Direction(AngVelYaw.Angle, FDAIAutoManueverYaw)
		AngVelRoll.RelativeAngleRequested = CSng(Difference_of_two_Angles(AngVelRoll.Angle, FDAIAutoManueverRoll))

        Dim AngPitch As Decimal
		Dim AngRoll As Decimal
		AngPitch = Abs(AngVelPitch.RelativeAngleRequested)
		AngRoll = Abs(AngVelRoll.RelativeAngleRequested)
		AngleRelative = Abs(AngVelYaw.RelativeAngleRequested)

        'finished when all three axes are within half a degree
        If AngPitch < 0.00872664625997165 And AngRoll < 0.00872664625997165 And AngleRelative < 0.00872664625997165 Then
            PerformRCSThrustingFinished = True
        End If

        ' Uses the same 0.35..0.65 clamping as the routine above, centred on 0.5 for no
        ' correction.
        AngVelRoll.AError = 0.5! + 0.5! * AngVelRoll.RelativeAngleRequested
        If AngVelRoll.AError > 0.65! Then
            AngVelRoll.AError = 0.65!
        End If

        If AngVelRoll.AError < 0.35! Then
            AngVelRoll.AError = 0.35!
        End If

        AngVelPitch.AError = 0.5! + 0.5! * AngVelPitch.RelativeAngleRequested
        If AngVelPitch.AError > 0.65! Then
            AngVelPitch.AError = 0.65!
        End If

        If AngVelPitch.AError < 0.35! Then
            AngVelPitch.AError = 0.35!
        End If

		AngVelYaw.AError = 0.5! + 0.5! * AngVelYaw.RelativeAngleRequested
		If AngVelYaw.AError > 0.65! Then
			AngVelYaw.AError = 0.65!
		End If

        If AngVelYaw.AError < 0.35! Then
            AngVelYaw.AError = 0.35!
        End If

    End Sub
End Module
