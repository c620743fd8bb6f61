' Integrates a powered climb one time step at a time, from segment StartSeg to EndSeg, and writes
' each step's position, velocity, acceleration, pitch, fuel, altitude and range into
' PoweredLineInitialP12. Until a crossover point, a pitch program steers the thrust, tilting it
' from vertical to -57 degrees over 17.3 seconds. After crossover, the thrust is split into a
' radial part, sized to brake the climb rate toward 60000 feet, and a horizontal remainder. Each
' step reads the stored record of the step before it, so entry StartSeg - 1 must already hold
' data. The mass, crossover-time and speed-cut globals are reset or set as the run goes.
Option Strict Off
Option Explicit On 
Imports MTV3D65
Partial Module Global_Renamed


    Public Sub Tracking_Powered_P12(ByRef SimState() As ShipState, ByRef StartState As ShipState, ByRef StartSeg As Decimal, ByRef EndSeg As Decimal, ByRef yfudge As Single, ByRef yfudge2 As Single, ByRef TimeIncrement As Decimal)
        Dim radialAccelNeeded As Single
        Dim accelX, accelY, accelZ As Decimal
        Dim targetTime, altitudeToGo, savedAscentFuel, radialSpeedLimit, centripetalAccel As Single
        Dim deltaVx, deltaVy, deltaVz, distX, distY, distZ, distToCenter, distFeet, deltaV As Decimal
        Dim netRadialAccel, speedFraction As Single
        Dim thrustAccel, forceX, forceY, forceZ As Decimal
        Dim fuelLeft As Single
        Dim gravityAccel As Decimal
        Dim horizontalThrust As Single
        Dim horizontalThrustVector As TV_3DVECTOR
        Dim segment, landIndex, blendIndex As Integer
        Dim heightAboveLand As Single
        Dim prevHorizontalV As Decimal
        Dim prevPosition As LocationDouble
        Dim prevPositionVector As TV_3DVECTOR
        Dim prevDistFeet, prevRadialV, prevVelX, prevVelY, prevVelZ As Decimal
        Dim passCount, index, skipCount As Integer
        Dim massNow As Single
        Dim position As LocationDouble
        Dim offLand As Boolean
        Dim landNumber As Integer
        Dim blend, pitchBlend, pitchDeg As Single
        Dim moveX, moveY, moveZ As Decimal
        Dim radialThrust As Single
        Dim radialThrustVector As TV_3DVECTOR
        Dim altitudeFromCenter As Single
        Dim decelNeeded As Single = 0
        Dim lateralThrust As Single = 0
        Dim throttle As Single
        ' StartSeg is used both as the first array index (rounded by CInt) and as the starting
        ' clock value, so segment numbers and simulated time begin equal.
        Dim currentTime As Decimal = StartSeg
        segment = CInt(StartSeg)
        ' The moon's centre sits MoonRadius below the origin, so the landing site at the origin is
        ' straight up from the centre, as landingSiteVector below encodes.
        CenterOfMoon.x = 0
        CenterOfMoon.y = -MoonRadius
        CenterOfMoon.z = 0
        Dim velocityVector, downVector, horizontalDir, zAxis As TV_3DVECTOR
        zAxis.x = 0
        zAxis.y = 0
        zAxis.z = 1
        Dim velX, velY, velZ As Decimal
        Dim crossedOver As Boolean
        Dim pitchStartTime, landHeight, timeToStop As Single
        Dim totalDeltaV As Decimal
        Dim thrustVector, fromCenter, landingSiteVector As TV_3DVECTOR
        landingSiteVector.x = 0
        landingSiteVector.y = MoonRadius
        landingSiteVector.z = 0
        skipCount = 0
        passCount = 0
        P12SpeedCut = 0
        velX = StartState.vx
        velY = StartState.vY
        velZ = StartState.vZ
        prevVelX = StartState.vx
        prevVelY = StartState.vY
        prevVelZ = StartState.vZ
        position.x = StartState.x
        position.y = StartState.y
        position.Z = StartState.Z
        prevPosition = position
        prevPositionVector.x = CSng(position.x)
        prevPositionVector.y = CSng(position.y)
        prevPositionVector.z = CSng(position.Z)
        PoweredLineInitialP12(segment).TotalDeltaV = 0
        ' Mass and inertia are set from the fuel globals before stepping. Ascent mode counts only
        ' the ascent stage and Fuel. Otherwise the descent stage and both fuels are added in. The
        ' moment uses the solid-sphere form 2/5 m r².
        If AscentMode Then
            LMMass = AscentMassEmpty + Fuel / 32
            Imoment = LMMass * RadRCS ^ 2 * 2 / 5
            AngAccRad = -RCSTorque / Imoment
            WeightLM = StartState.Gravity * LMMass
        Else
            LMMass = DescentMassEmpty + AscentMassEmpty + AscentFuel / 32 + Fuel / 32
            Imoment = LMMass * RadRCS ^ 2 * 2 / 5
            AngAccRad = -RCSTorque / Imoment
            WeightLM = StartState.Gravity * LMMass
        End If
        massNow = LMMass
        fuelLeft = Fuel
        savedAscentFuel = AscentFuel
        ' Puts the three terrain tiles back at their start positions, so the GetHeight queries
        ' later in the loop see the same layout on every run.
        For landIndex = 0 To 2
            DeveloperModule.LandPositionX(landIndex) = DeveloperModule.LandStartPositionX(landIndex)
            DeveloperModule.LandPositionY(landIndex) = DeveloperModule.LandStartPositionY(landIndex)
            DeveloperModule.LandPositionZ(landIndex) = DeveloperModule.LandStartPositionZ(landIndex)
            Land(landIndex).SetPosition(DeveloperModule.LandPositionX(landIndex), DeveloperModule.LandPositionY(landIndex), DeveloperModule.LandPositionZ(landIndex))
            Land(landIndex).Render()
        Next
        throttle = 1
        throttle = 1
        ' Sets the radial-speed threshold for crossover. It shrinks as the starting horizontal
        ' speed nears 5535. For example, HorizontalV 0 gives 60000/440 ≈ 136.4, and HorizontalV
        ' 2767.5 gives about 68.2.
        speedFraction = CSng(1 - StartState.HorizontalV / 5535)
        radialSpeedLimit = speedFraction * 60000 / 440
        totalDeltaV = 0
        pitchStartTime = 0
        Dim toCenter As TV_3DVECTOR
        Dim sinPitch As Single
        Dim pitchCommand As Decimal
        Dim cosPitch As Single
        Do
            index = segment
            ' Local frame for this step: downVector points at the moon's centre and horizontalDir
            ' is perpendicular to it in the x-y plane. Gravity falls with the inverse square of
            ' the distance in feet.
            fromCenter = Math.VSubtract(prevPositionVector, CenterOfMoon)
            downVector = Math.VNormalize(Math.VSubtract(CenterOfMoon, prevPositionVector))
            horizontalDir = Math.VCrossProduct(downVector, zAxis)
            distToCenter = Math.GetDistance3D(prevPositionVector.x, prevPositionVector.y, prevPositionVector.z, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
            distFeet = distToCenter * FtPerPixel
            gravityAccel = 173140500000000.0 / distFeet ^ 2
            ' Previous radial and horizontal speeds come from the last SimState entry, or from
            ' StartState on the first segment, where SimState(0)'s accelerations are seeded too.
            ' The radial speed is capped at 10000.
            If index > 0 Then
                prevDistFeet = SimState(index - 1).DistancetoCenterofMoon * CSng(FtPerPixel)
                prevHorizontalV = SimState(index - 1).HorizontalV
                prevRadialV = SimState(index - 1).RadialV
                prevHorizontalV = SimState(index - 1).HorizontalV
                If prevRadialV > 10000 Then
                    prevRadialV = 10000
                End If
            Else
                prevDistFeet = StartState.DistancetoCenterofMoon * CSng(FtPerPixel)
                prevRadialV = StartState.RadialV
                prevHorizontalV = StartState.HorizontalV
                SimState(index).RadialA = StartState.RadialA
                SimState(index).HorizontalA = StartState.HorizontalA
            End If
            ' Pitch program phase selection. Below 40 ft/s climb rate and under 5000 feet, the
            ' thrust stays vertical. Otherwise, until crossover, the tilt ramps in. Crossover
            ' comes once the time reaches 50 and the radial speed reaches twice radialSpeedLimit.
            If CSng(PoweredLineInitialP12(segment - 1).RadialV) < 40 And PoweredLineInitialP12(segment - 1).Altitude < 5000 Then
                pitchCommand = 0
                crossedOver = False
            ElseIf (currentTime < 50 Or CSng(PoweredLineInitialP12(segment - 1).RadialV) < 2 * radialSpeedLimit) And Not crossedOver Then
                If pitchStartTime = 0 Then
                    pitchStartTime = CSng(currentTime)
                End If
                ' The tilt ramps linearly. For example, 8.65 s after the ramp starts, pitchBlend
                ' is 0.5 and pitchCommand is -28.5 degrees. From 17.3 s on, it holds at -57.
                pitchBlend = (CSng(currentTime) - pitchStartTime) / 17.3F
                If pitchBlend > 1 Then
                    pitchBlend = 1
                End If
                If pitchBlend < 0 Then
                    pitchBlend = 0
                End If
                pitchCommand = -57 * pitchBlend
            Else
                ' These steps run only once, on the first step past crossover. The crossover time
                ' is recorded, and the stored pitch of the previous 100 SimState entries is
                ' blended from -57 degrees toward this entry's pitch in 0.01 steps.
                If Not crossedOver Then
                    crossedOver = True
                    P12CrossOverTime = CInt(currentTime)
                    pitchBlend = 0
                    For blendIndex = index - 100 To index
                        SimState(blendIndex).PitchAngle = 0.017453292F * (-57 * (1 - pitchBlend)) + SimState(index).PitchAngle * pitchBlend
                        pitchBlend = CSng(pitchBlend + 0.01)
                    Next
                    ' The braking rate comes from v² = 2ad toward 60000 feet. For example, at
                    ' altitude 30000 with RadialV 300, decelNeeded is -90000/60000 = -1.5, and
                    ' timeToStop is √(60000/1.5) = 200 s. Above 60000 feet the sign is flipped.
                    altitudeToGo = 60000 - SimState(index - 1).Altitude
                    decelNeeded = CSng(-SimState(index - 1).RadialV ^ 2 / 2 / altitudeToGo)
                    If altitudeToGo < 0 Then
                        decelNeeded = -decelNeeded
                    End If
                    timeToStop = CSng((2 * altitudeToGo / -decelNeeded) ^ 0.5)
                    targetTime = timeToStop + CSng(currentTime)
                End If
                If SimState(index - 1).RadialV < 10 Then
                    decelNeeded = 0
                End If
                ' The radial thrust must cancel the net of centripetal lift and gravity, plus add
                ' the braking term. Once the climb rate is under 10, braking is dropped and only
                ' the balance is held.
                centripetalAccel = CSng(prevHorizontalV ^ 2 / CDbl(prevDistFeet))
                netRadialAccel = centripetalAccel - CSng(gravityAccel)
                radialAccelNeeded = -(netRadialAccel - decelNeeded)
                radialThrust = massNow * radialAccelNeeded
            End If
            ' The horizontal part takes whatever engine thrust the radial part leaves, √(T² − R²),
            ' with a negative sign. If the radial demand reaches full thrust, the previous
            ' horizontal value is kept.
            If radialThrust ^ 2 < LEMthrust ^ 2 Then
                horizontalThrust = CSng(-(LEMthrust ^ 2 - radialThrust ^ 2) ^ 0.5)
            End If
            SimState(index).Thrust = 1
            throttle = 1
            ' The engine always runs at full throttle here. Fuel drops by 11.316 per second of
            ' step, so a 0.1 s step burns 1.1316, and the mass is recomputed from the remaining
            ' fuel.
            fuelLeft -= 11.316F * CSng(TimeIncrement) * 1
            massNow = AscentMassEmpty + fuelLeft / 32
            ' Before crossover, pitch tilts the thrust in the world x-y plane. After it, the
            ' radial and horizontal parts are built along the local up and horizontal directions.
            If Not crossedOver Then
                cosPitch = CSng(System.Math.Cos(CDbl(pitchCommand * 0.0174532925199433D)))
                thrustVector.y = cosPitch * LEMthrust
                sinPitch = CSng(System.Math.Sin(CDbl(pitchCommand * 0.0174532925199433D)))
                thrustVector.x = sinPitch * LEMthrust
                thrustVector.z = 0
            Else
                radialThrustVector = Math.VScale(downVector, -radialThrust)
                horizontalThrustVector = Math.VScale(horizontalDir, -horizontalThrust)
                thrustVector = Math.VAdd(radialThrustVector, horizontalThrustVector)
            End If
            ' Force is gravity times mass along downVector plus thrust, and acceleration is force
            ' over mass. Each axis follows the same pattern of displacement v·dt + ½a·dt².
            forceY = CSng(gravityAccel) * massNow * downVector.y + thrustVector.y
            accelY = CSng(forceY) / massNow
            distY = 0.5 * CDbl(accelY) * CDbl(TimeIncrement) ^ 2
            ' √(2·a·d) with d = ½a·dt² equals |a|·dt, and the branch restores the sign. For
            ' example, a = -5 and dt = 0.1 give d = -0.025 and deltaVy = -0.5.
            If accelY < 0 Then
                deltaVy = -(2 * CDbl(accelY) * CDbl(distY)) ^ 0.5
            Else
                deltaVy = (2 * CDbl(accelY) * CDbl(distY)) ^ 0.5
            End If
            ' Displacements are worked out in feet and divided by FtPerPixel to move the position
            ' in scene units.
            moveY = (velY * TimeIncrement + distY) / FtPerPixel
            forceX = CSng(gravityAccel) * massNow * downVector.x + thrustVector.x
            accelX = CSng(forceX) / massNow
            distX = 0.5F * CSng(accelX) * CDbl(TimeIncrement) ^ 2
            If accelX < 0 Then
                deltaVx = -(2 * CDbl(accelX) * CDbl(distX)) ^ 0.5
            Else
                deltaVx = (2 * CDbl(accelX) * CDbl(distX)) ^ 0.5
            End If
            moveX = (velX * TimeIncrement + distX) / FtPerPixel
            forceZ = CSng(gravityAccel) * massNow * downVector.z + thrustVector.z
            accelZ = CSng(forceZ) / massNow
            distZ = 0.5 * CDbl(accelZ) * CDbl(TimeIncrement) ^ 2
            If accelZ < 0 Then
                deltaVz = -(2 * CDbl(accelZ) * CDbl(distZ)) ^ 0.5
            Else
                deltaVz = (2 * CDbl(accelZ) * CDbl(distZ)) ^ 0.5
            End If
            moveZ = (velZ * TimeIncrement + distZ) / FtPerPixel
            position.x = prevPosition.x + moveX
            position.y = prevPosition.y + moveY
            position.Z = prevPosition.Z + moveZ
            velX = prevVelX + deltaVx
            velZ = prevVelZ + deltaVz
            velY = prevVelY + deltaVy
            velocityVector.x = CSng(velX)
            velocityVector.y = CSng(velY)
            velocityVector.z = CSng(velZ)
            index = segment
            PoweredLineInitialP12(index).AscentFuel = fuelLeft
            ' Accumulated delta-v sums thrust over mass times dt, whatever the thrust direction,
            ' so it measures engine effort rather than the change in speed.
            thrustAccel = LEMthrust / massNow
            deltaV = thrustAccel * TimeIncrement
            totalDeltaV = totalDeltaV + deltaV
            PoweredLineInitialP12(index).TotalDeltaV = totalDeltaV
            PoweredLineInitialP12(index).aX = accelX
            PoweredLineInitialP12(index).aY = accelY
            PoweredLineInitialP12(index).aZ = accelZ
            PoweredLineInitialP12(index).Location.x = CSng(position.x)
            PoweredLineInitialP12(index).Location.y = CSng(position.y)
            PoweredLineInitialP12(index).Location.z = CSng(position.Z)
            toCenter = Math.VNormalize(Math.VSubtract(CenterOfMoon, PoweredLineInitialP12(index).Location))
            fromCenter = Math.VSubtract(PoweredLineInitialP12(index).Location, CenterOfMoon)
            PoweredLineInitialP12(index).GravityVector = fromCenter
            PoweredLineInitialP12(index).Time = CSng(currentTime)
            PoweredLineInitialP12(index).x = position.x
            PoweredLineInitialP12(index).y = position.y
            PoweredLineInitialP12(index).Z = position.Z
            PoweredLineInitialP12(index).Xs = CSng(position.x)
            PoweredLineInitialP12(index).Ys = CSng(position.y)
            PoweredLineInitialP12(index).Zs = CSng(position.Z)
            DistToCenterofMoon = Math.GetDistance3D(PoweredLineInitialP12(index).Xs, PoweredLineInitialP12(index).Ys, PoweredLineInitialP12(index).Zs, CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
            PoweredLineInitialP12(index).DistancetoCenterofMoon = DistToCenterofMoon
            PoweredLineInitialP12(index).vx = velX
            PoweredLineInitialP12(index).vY = velY
            PoweredLineInitialP12(index).vZ = velZ
            PoweredLineInitialP12(index).ShipV.x = CSng(PoweredLineInitialP12(index).vx)
            PoweredLineInitialP12(index).ShipV.y = CSng(PoweredLineInitialP12(index).vY)
            PoweredLineInitialP12(index).ShipV.z = CSng(PoweredLineInitialP12(index).vZ)
            PoweredLineInitialP12(index).TotalV = Math.TVVec3Length(PoweredLineInitialP12(index).ShipV)
            ' Radial speed is the velocity component pointing away from the centre. Horizontal
            ' speed is the rest of the total, found by Pythagoras, and is zero if rounding makes
            ' the radial part exceed the total.
            PoweredLineInitialP12(index).RadialV = -Math.TVVec3Dot(toCenter, PoweredLineInitialP12(index).ShipV)
            If System.Math.Abs(PoweredLineInitialP12(index).RadialV) <= PoweredLineInitialP12(index).TotalV Then
                PoweredLineInitialP12(index).HorizontalV = (PoweredLineInitialP12(index).TotalV ^ 2 - PoweredLineInitialP12(index).RadialV ^ 2) ^ 0.5
            Else
                PoweredLineInitialP12(index).HorizontalV = 0
            End If
            SimState(index).RadialA = (SimState(index).RadialV - prevRadialV) / TimeIncrement
            SimState(index).HorizontalA = (SimState(index).HorizontalV - prevHorizontalV) / TimeIncrement
            ' The angle from the landing site is mirrored to 2π minus the angle when x > 0, so it
            ' runs around the full circle instead of stopping at π. Negative values are wrapped up
            ' by 2π.
            PoweredLineInitialP12(index).AngleFromLandingSite = Angle2Vec3D(landingSiteVector, fromCenter)
            If PoweredLineInitialP12(index).x > 0 Then
                PoweredLineInitialP12(index).AngleFromLandingSite = 6.28318530717959D - PoweredLineInitialP12(index).AngleFromLandingSite
            End If
            If PoweredLineInitialP12(index).AngleFromLandingSite < 0 Then
                PoweredLineInitialP12(index).AngleFromLandingSite = PoweredLineInitialP12(index).AngleFromLandingSite + 6.28318530717959D
            End If
            PoweredLineInitialP12(index).AngleFromLandingSiteDegLong = CInt(57.2957795130823D * PoweredLineInitialP12(index).AngleFromLandingSite)
            ' The range is the arc length (angle times MoonRadius, scaled to feet by FtPerPixel)
            ' divided by 6076.116 for the miles figure.
            PoweredLineInitialP12(index).DistanceMilesFromLandingSite = CSng(FtPerPixel * PoweredLineInitialP12(index).AngleFromLandingSite) * MoonRadius / 6076.116F
            If Not crossedOver Then
                PoweredLineInitialP12(index).PitchAngle = CSng(pitchCommand * 0.0174532925199433D)
            Else
                ' After crossover, the pitch is the direction of the thrust split in degrees,
                ' wrapped below 360, then stored negated in radians to match the sign of the
                ' pre-crossover pitch.
                pitchDeg = 57.29578F * Math.ATan2(radialThrust, -horizontalThrust)
                If pitchDeg > 360 Then
                    pitchDeg -= 360
                End If
                PoweredLineInitialP12(index).PitchAngle = -pitchDeg * 0.017453292F
            End If
            WhichLand_Shipstate(PoweredLineInitialP12(index), landNumber, offLand)
            altitudeFromCenter = PoweredLineInitialP12(index).DistancetoCenterofMoon - MoonRadius
            PoweredLineInitialP12(index).AltitudefromCenterofMoon = altitudeFromCenter
            ' Within 20000 scene units of the radius over a terrain tile, altitude blends height
            ' above the terrain (less 6) with spherical altitude by altitudeFromCenter/20000. For
            ' example, at 10000 the two count half each. Off the tiles, LandHeight is -1.
            If Not offLand Then
                If altitudeFromCenter < 20000 Then
                    landHeight = Land(landNumber).GetHeight(PoweredLineInitialP12(index).Xs, PoweredLineInitialP12(index).Zs)
                    blend = altitudeFromCenter / 20000
                    heightAboveLand = PoweredLineInitialP12(index).Ys - 6 - landHeight
                    PoweredLineInitialP12(index).Altitude = CSng(FtPerPixel) * (heightAboveLand * (1 - blend) + blend * altitudeFromCenter)
                    PoweredLineInitialP12(index).LandHeight = heightAboveLand
                Else
                    PoweredLineInitialP12(index).Altitude = CSng(FtPerPixel) * altitudeFromCenter
                End If
            Else
                PoweredLineInitialP12(index).Altitude = CSng(FtPerPixel) * altitudeFromCenter
                PoweredLineInitialP12(index).LandHeight = -1
            End If
            ' State is advanced after writing the record. Because index keeps the value from
            ' before the increment, the loop runs at least once and writes every segment up to the
            ' first one not below EndSeg.
            segment += 1
            currentTime = currentTime + TimeIncrement
            prevPosition = position
            prevPositionVector.x = CSng(position.x)
            prevPositionVector.y = CSng(position.y)
            prevPositionVector.z = CSng(position.Z)
            prevVelX = velX
            prevVelY = velY
            prevVelZ = velZ
            ' P12SpeedCut is zeroed at the start and set once, to the rounded clock time after the
            ' first step whose horizontal speed exceeds 5535.
            If PoweredLineInitialP12(index).HorizontalV > 5535 And P12SpeedCut = 0 Then
                P12SpeedCut = CInt(currentTime)
            End If
        Loop While index < EndSeg
    End Sub
End Module
