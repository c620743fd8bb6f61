' Updates the lander scene each frame. Boulder_Placement places, scales and picks materials for
' the rock meshes near the camera, and checks descent collisions against those rocks. The rotation
' routines turn the ascent and descent stages, their shadows, the camera pivot, the virtual
' cockpit, the exhaust plumes and the attitude ball by this frame's roll, pitch and yaw
' differences. For replay, Set_Replay_Playback_Data interpolates between two recorded samples and
' writes into the shared ascent state and angular-velocity records, whose angles
' Rotate_Meshes_Replay reads. All routines share module-level state, and Save_Screenshot writes a
' numbered JPEG of the frame.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports MTV3D65
Imports System.Threading


Partial Module Global_Renamed
	
	
	'Mesh Location w.r.t. LMDescent
	
	' Replay Vector Data

	' Moon Rock Array Data
	
	' Moon Rock Graphic Data
	
	Public Sub Boulder_Placement()

		Dim N As Integer
		Dim CL As TV_3DVECTOR
		
		Dim Ct As Integer
		Dim Distance As Single
		Dim DistCamera As Single
		Dim DistOfCenter As Single
		
		Dim P(3) As Single
		
		Dim CL1 As TV_3DVECTOR
		
		Dim RockSc As Single
		Dim A As Integer
		
		' MCount is the fill index of Boulder_MeshList, so resetting it means only this call's
		' near boulders are counted; entries beyond MCount keep whatever an earlier call wrote.
		MCount = 0
		
		Dim CL2 As TV_3DVECTOR
		CL2 = Camera.GetLookAt
		
		If CockpitView Or VirtualView Or EVAView Then
			CL1 = Math.VNormalize(CL2)
			CL = CameraLocation
		Else
			CL1 = Math.VNormalize(Math.VSubtract(ZeroVector, CameraLocation))
			CL = CameraLocation
		End If
		
		For N = 1 To NumBoulders
			' Every rock mesh is disabled first. It is re-enabled below only when shadows are on
			' and the rock is very close; other near rocks are only recorded in Boulder_MeshList.
			Boulders(N).Enable(False)
			If BoulderArray(N).Enabled = True Then
				' The position is rebuilt from the fixed start position minus ReferenceLocation on
				' every call, so it never accumulates drift.
				BoulderArray(N).RockPosition.x = BoulderArray(N).RockStartPosition.x - ReferenceLocation.x
				BoulderArray(N).RockPosition.y = BoulderArray(N).RockStartPosition.y - ReferenceLocation.y
				BoulderArray(N).RockPosition.z = BoulderArray(N).RockStartPosition.z - ReferenceLocation.z
				
				' Capping the scale at 10 also bounds the crash radii (5× and 3× scale) and the
				' mesh scale set below.
				If BoulderArray(N).RockScale > 10 Then
					BoulderArray(N).RockScale = 10
				End If
				
				DistCamera = Math.GetDistance3D(CL.x, CL.y, CL.z, BoulderArray(N).RockPosition.x, BoulderArray(N).RockPosition.y, BoulderArray(N).RockPosition.z)
				' Distance is expressed in rock sizes, so bigger rocks are drawn from farther
				' away: a camera 200 units from a scale-4 rock gives 50.
				DistOfCenter = DistCamera / BoulderArray(N).RockScale
				
				' Collisions are tested only while airborne and below the VK_CAPITAL altitude,
				' measured from the origin of the relative frame; e.g. a scale-2 rock crashes
				' within 10 units.
				If Landed = False Then
					If Altitude < VK_CAPITAL Then
						Distance = Math.GetDistance3D(ZeroVector.x, ZeroVector.y, ZeroVector.z, BoulderArray(N).RockPosition.x, BoulderArray(N).RockPosition.y, BoulderArray(N).RockPosition.z)
						If Distance <= BoulderArray(N).RockScale * 5 Then
							'crash here
							' code for detecting if you hit a rock
							Crash()
						End If
						
						' Each of the four Verts points is tested against a 3× scale radius. A hit
						' stores that radius in BoulderOffset before Calculate_Landing_Angle runs,
						' and an Angle above 2 crashes. Nothing exits after Crash, so later
						' corners and rocks are still tested in the same call.
						For Ct = 0 To 3 'Ct is compenents and does corners of Rectangle
							P(Ct) = Math.GetDistance3D(Verts(Ct).x, Verts(Ct).y, Verts(Ct).z, BoulderArray(N).RockPosition.x, BoulderArray(N).RockPosition.y, BoulderArray(N).RockPosition.z)
							If P(Ct) <= BoulderArray(N).RockScale * 3 Then
								' code for detecting if you hit a rock or landed on a rock
								BoulderOffset(Ct) = BoulderArray(N).RockScale * 3 'Change landing gear parameters
								
								'do angle stuff
								Calculate_Landing_Angle()
								If Angle > 2 Then
									Crash()
								End If
							End If
						Next Ct
					End If
				End If
				
				' Draw range in rock-size units: with RockGraphic 2, RockSc is 30, so a scale-4
				' rock is placed once the camera is within 120 units.
				RockSc = 15 * RockGraphic
				If DistOfCenter < RockSc Then
					' A comes from Rescale over DistOfCenter between RockSc and 0.8×RockSc with
					' bounds 1 and 5. It indexes both MatRock and MatRockS, so both arrays need
					' entries for each value it can yield.
					A = Rescale(RockSc, 0.8 * RockSc, 1, 5, DistOfCenter)
					' The negative X and Z factors mirror the mesh on those axes while keeping its
					' size at RockScale.
					Boulders(N).SetScale(-BoulderArray(N).RockScale, BoulderArray(N).RockScale, -BoulderArray(N).RockScale)
					Boulders(N).SetPosition(BoulderArray(N).RockPosition.x, BoulderArray(N).RockPosition.y, BoulderArray(N).RockPosition.z)
					Boulders(N).SetRotation(BoulderArray(N).RockRotation, BoulderArray(N).RockRotation, BoulderArray(N).RockRotation)
					
					BouldersEnable(N) = False
					Boulders(N).SetMaterial(MatRock(A))
					
					If UseShadows Then
						' Enabling and the shadowed material apply only within a quarter of the
						' range, e.g. 7.5 rock sizes when RockSc is 30.
						If DistOfCenter < RockSc / 4 Then
							Boulders(N).Enable(True)
							Boulders(N).SetMaterial(MatRockS(A))
						End If
					End If
					
					Boulder_MeshList(MCount) = Boulders(N).GetIndex
					MCount = MCount + 1
				End If
			End If 'BoulderArray(N).Enabled=true
		Next N
		
	End Sub
	
	''' <summary>
	''' Turns the attitude-ball pivot by the negated frame differences, so the ball counter-rotates
	''' against the craft, and then lets Calculate_Rotation_FDAI_Angles read the result. The turns
	''' are relative (True), so they accumulate across frames.
	''' </summary>
	Public Sub Rotate_FDAI_Ball()
		Dim RollFDAI As Single
		Dim PitchFDAI As Single
		Dim YawFDAI As Single
		
		CameraPivot.ForceMatrixUpdate()
		
		RollFDAI = RollDiff
		PitchFDAI = PitchDiff
		YawFDAI = YawDiff
		
		FDAIBallCameraPivot.RotateX(-PitchFDAI, True)
		FDAIBallCameraPivot.RotateY(-YawFDAI, True)
		FDAIBallCameraPivot.RotateZ(-RollFDAI, True)
		Calculate_Rotation_FDAI_Angles()
	End Sub
	
	
	''' <summary>
	''' Applies this frame's attitude change to the ascent stage, which acts as the master: the
	''' shadows, descent stage, camera pivot, virtual cockpit and plumes all copy its matrix or
	''' rotation.
	''' </summary>
	Public Sub Rotate_Meshes_Normal()
		
		
		Dim D As Single
		Dim E As Single
		Dim RGX As Single
		Dim RGZ As Single
		
		
		' Taken before CameraPivot gets this frame's rotation at the end, so both vectors reflect
		' last frame's orientation.
		WorldtoLocalUp = WorldtoLocal(CameraPivot, UpgradeSupport.TVGlobals.Vector(0, 1, 0))
		WorldtoLocalFront = WorldtoLocal(CameraPivot, UpgradeSupport.TVGlobals.Vector(-1, 0, 0))
		
		' RollDiff is applied about X, PitchDiff about Z and YawDiff about Y, in Y, X, Z order.
		RGX = RollDiff
		E = PitchDiff
		RGZ = YawDiff

		LMAscent.RotateY(RGZ, True)
		LMAscent.RotateX(RGX, True)
		LMAscent.RotateZ(E, True)
		LMAscent.ForceMatrixUpdate()
		
		LMAscentShadow_Mesh.SetMatrix(LMAscent.GetMatrix)
		
		
		' While the stages are joined, the descent stage copies the whole ascent matrix, position
		' included.
		If AscentMode = False Then
			
			LMDescent.SetMatrix(LMAscent.GetMatrix)
			LMDescent.ForceMatrixUpdate()
			
			If FakeShadowOn = True Then
				' Fake-shadow tilt is scaled by AltitudeF/5 clamped to 0–1: at 2.5 the x and z
				' angles are halved, and at 5 or more they are full; y is never scaled.
				D = AltitudeF / 5
				
				If D > 1 Then D = 1
				If D < 0 Then D = 0
				
				LMDescentShadow_Mesh.SetRotation(D * ActualOrientation.x, ActualOrientation.y, D * ActualOrientation.z)
			End If
			
			LMDescentShadow_Mesh.SetMatrix(LMDescent.GetMatrix)
			
		ElseIf DescentState.Altitude > -3 Then
			
			' After separation the descent stage spins on its own at angular velocity × TimerDif,
			' e.g. 10 per second over 0.05 s gives 0.5 per frame. It stops updating once its
			' altitude is -3 or lower.
			LMDescent.RotateY(AngVelDescentYaw * TimerDif, True)
			LMDescent.RotateX(AngVelDescentRoll * TimerDif, True)
			LMDescent.RotateZ(AngVelDescentPitch * TimerDif, True)
			
			LMDescentShadow_Mesh.SetMatrix(LMDescent.GetMatrix)
			
		End If
		

		Dim RMT As TV_3DMATRIX

		' Only the rotation part is copied, so the camera pivot and cockpit keep their own
		' positions.
		RMT = LMAscent.GetRotationMatrix
		CameraPivot.SetRotationMatrix((RMT))
		CameraPivot.ForceMatrixUpdate()
		
		' The ball stays frozen during calibration or gimbal lock.
		If (FDAICalibrate = False) And (GimbalLocked = False) Then
			Rotate_FDAI_Ball()
		End If
		
		VirtualCockpit.SetRotationMatrix(RMT)
		VirtualCockpit.ForceMatrixUpdate()
		
		ExhaustPlumes.SetMatrix(LMAscent.GetMatrix)
		ExhaustPlumes.ForceMatrixUpdate()
		
	End Sub
	
	Public Sub Rotate_Meshes_Replay()
		
		
		Dim RGX As Single
		Dim E As Single
		Dim RGZ As Single
		Dim D As Single
		
		RGX = RollDiff
		E = PitchDiff
		RGZ = YawDiff

		' For the first 300 units of TotalTime the interpolated absolute angles are set directly.
		' After that, the frame differences are applied relatively, as in normal play.
		If CType(TotalTime, Single) > 300 Then

			LMAscent.RotateY(RGZ, True)
			LMAscent.RotateX(RGX, True)
			LMAscent.RotateZ(E, True)

			If UseShadows Then
				LMAscentShadow_Mesh.RotateY(RGZ, True)
				LMAscentShadow_Mesh.RotateX(RGX, True)
				LMAscentShadow_Mesh.RotateZ(E, True)
			End If
			
			If AscentMode = False Then

				LMDescent.RotateY(RGZ, True)
				LMDescent.RotateX(RGX, True)
				LMDescent.RotateZ(E, True)

				If FakeShadowOn = True Then
					D = AltitudeF / 5

					If D > 1 Then D = 1
					If D < 0 Then D = 0

					LMDescentShadow_Mesh.SetRotation(D * ActualOrientation.x, ActualOrientation.y, D * ActualOrientation.z)
				End If

				If UseShadows Then LMDescentShadow_Mesh.SetMatrix(LMDescent.GetMatrix)

			Else

				LMDescent.RotateY(AngVelDescentYaw * TimerDif, True)
				LMDescent.RotateX(AngVelDescentRoll * TimerDif, True)
				LMDescent.RotateZ(AngVelDescentPitch * TimerDif, True)

				If UseShadows Then LMDescentShadow_Mesh.SetMatrix(LMDescent.GetMatrix)

			End If
			
			CameraPivot.RotateY(RGZ, True)
			CameraPivot.RotateX(RGX, True)
			CameraPivot.RotateZ(E, True)

			' Unlike normal play, GimbalLocked is not consulted here.
			If FDAICalibrate = False Then Rotate_FDAI_Ball()
			
			VirtualCockpit.RotateY(RGZ, True)
			VirtualCockpit.RotateX(RGX, True)
			VirtualCockpit.RotateZ(E, True)

		Else

			LMAscent.SetRotation(AngVelRoll.Angle, AngVelYaw.Angle, -AngVelPitch.Angle)
			LMDescent.SetRotation(AngVelRoll.Angle, AngVelYaw.Angle, -AngVelPitch.Angle)
			CameraPivot.SetRotation(AngVelRoll.Angle, AngVelYaw.Angle, -AngVelPitch.Angle)
			' The ball pivot takes pitch first and negated roll last, the reverse of the order
			' used for the other meshes.
			FDAIBallCameraPivot.SetRotation(AngVelPitch.Angle, AngVelYaw.Angle, -AngVelRoll.Angle)
			VirtualCockpit.SetRotation(AngVelRoll.Angle, AngVelYaw.Angle, -AngVelPitch.Angle)

			If UseShadows = True Then

				LMAscentShadow_Mesh.SetRotation(AngVelRoll.Angle, AngVelYaw.Angle, -AngVelPitch.Angle)
				LMDescentShadow_Mesh.SetRotation(AngVelRoll.Angle, AngVelYaw.Angle, -AngVelPitch.Angle)

			End If

		End If

		ExhaustPlumes.SetMatrix(LMAscent.GetMatrix)
		
	End Sub
	
	Public Sub Save_Screenshot()
		
		Dim FormattedName As String
		Dim FileName As String
		
		
		' Returns without capturing and leaves ScreenShotOn set.
		If DeveloperNodeMake = True Then Exit Sub
		
		' Any directory error is swallowed, so the capture is still attempted.
		Try
			Directory.CreateDirectory(MyPicturesPath & "\Eagle Lander 3D Screenshots")
		Catch
		End Try
		
		' The counter is incremented before use and padded to four digits: DumpNum 7 gives Mission
		' & "0007.jpg", and values past 9999 simply get more digits.
		DumpNum = DumpNum + 1
		FormattedName = VB6.Format(DumpNum, "0000")
		
		FileName = MyPicturesPath & "\Eagle Lander 3D Screenshots\" & Mission & FormattedName & ".jpg"
		
		If CaptureMovie = False Then
			Program_Message((LanguageStrings.AstrScreenDumpFileName & "= " & Mission & FormattedName & ".jpg"), 2000, BLACK, ORANGE)
		End If
		
		
		' Lets pending window messages be processed before and after the engine grabs the frame.
		System.Windows.Forms.Application.DoEvents()
		TV8.Screenshot((FileName), CONST_TV_IMAGEFORMAT.TV_IMAGE_JPG)
		System.Windows.Forms.Application.DoEvents()
		
		' Clearing the flag limits capture to one per request.
		ScreenShotOn = False
		
	End Sub
	
	
	Public Sub Set_Replay_Playback_Data()
		Dim OldX As Decimal
		Dim DeltaX As Decimal
		Dim OldY As Decimal
		Dim DeltaY As Decimal
		
		Dim OldZ As Decimal
		Dim DeltaZ As Decimal
		
		Dim R As Decimal
		
		' R is the fraction between sample ReplayCount and the next one: with samples at 10 and 12
		' and TotalTime 10.5, R is 0.25. The next sample must exist and the two times must differ,
		' and R is not clamped, so times outside the pair extrapolate.
		R = (TotalTime - vData(ReplayCount).Time) / (vData(ReplayCount + 1).Time - vData(ReplayCount).Time)
		
		AngVelYaw.AngVel = CType(vData(ReplayCount).DeltaYaw + (R * (vData(ReplayCount + 1).DeltaYaw - vData(ReplayCount).DeltaYaw)), Single)
		AngVelRoll.AngVel = CType(vData(ReplayCount).DeltaRoll + (R * (vData(ReplayCount + 1).DeltaRoll - vData(ReplayCount).DeltaRoll)), Single)
		AngVelPitch.AngVel = CType(vData(ReplayCount).DeltaPitch + (R * (vData(ReplayCount + 1).DeltaPitch - vData(ReplayCount).DeltaPitch)), Single)
		
		AngVelYaw.Angle = CType(vData(ReplayCount).AbsoluteYaw + (R * (vData(ReplayCount + 1).AbsoluteYaw - vData(ReplayCount).AbsoluteYaw)), Single)
		AngVelRoll.Angle = CType(vData(ReplayCount).AbsoluteRoll + (R * (vData(ReplayCount + 1).AbsoluteRoll - vData(ReplayCount).AbsoluteRoll)), Single)
		AngVelPitch.Angle = CType(vData(ReplayCount).AbsolutePitch + (R * (vData(ReplayCount + 1).AbsolutePitch - vData(ReplayCount).AbsolutePitch)), Single)
		
		VelocityX = vData(ReplayCount).VelX + (R * (vData(ReplayCount + 1).VelX - vData(ReplayCount).VelX))
		VelocityY = vData(ReplayCount).Vely + (R * (vData(ReplayCount + 1).Vely - vData(ReplayCount).Vely))
		VelocityZ = vData(ReplayCount).VelZ + (R * (vData(ReplayCount + 1).VelZ - vData(ReplayCount).VelZ))

		AscentState.vx = VelocityX
		AscentState.vY = VelocityY
		AscentState.vZ = VelocityZ

		OldX = AscentState.x
		' Positions use Decimal and are copied into Xs/Ys/Zs and Location so that every consumer
		' sees the same values.
		AscentState.x = vData(ReplayCount).ShipLocationD.x + R * (vData(ReplayCount + 1).ShipLocationD.x - vData(ReplayCount).ShipLocationD.x)
		DeltaX = AscentState.x - OldX

		OldY = AscentState.y
		AscentState.y = vData(ReplayCount).ShipLocationD.y + R * (vData(ReplayCount + 1).ShipLocationD.y - vData(ReplayCount).ShipLocationD.y)
		DeltaY = AscentState.y - OldY

		OldZ = AscentState.Z
		AscentState.Z = vData(ReplayCount).ShipLocationD.Z + R * (vData(ReplayCount + 1).ShipLocationD.Z - vData(ReplayCount).ShipLocationD.Z)
		DeltaZ = AscentState.Z - OldZ

		AscentState.Xs = AscentState.x
		AscentState.Ys = AscentState.y
		AscentState.Zs = AscentState.Z

		AscentState.Location.x = AscentState.x
		AscentState.Location.y = AscentState.y
		AscentState.Location.z = AscentState.Z
				
		' Thrust, RCS directions, message and LPD are step values, taken from the earlier sample
		' without interpolation.
		PThrustR = vData(ReplayCount).PThrust
		DescentSpeed = vData(ReplayCount).DescentSpeed
		RCSFire = vData(ReplayCount).RCSFire
		AngVelPitch.Direction = vData(ReplayCount).RCSPitch
		AngVelRoll.Direction = vData(ReplayCount).RCSRoll
		AngVelYaw.Direction = vData(ReplayCount).RCSYaw
		
		Program_Message_String = vData(ReplayCount).ProgramMessage
		
		LPDAngle = vData(ReplayCount).LPD
		
		' Single-typed fields convert R to Single before blending.
		AscentState.Altitude = vData(ReplayCount).Altitude + CType(R, Single) * (vData(ReplayCount + 1).Altitude - vData(ReplayCount).Altitude)
		AscentState.Mass = vData(ReplayCount).Mass + CType(R, Single) * (vData(ReplayCount + 1).Mass - vData(ReplayCount).Mass)
		
		AscentState.AngleFromLandingSite = vData(ReplayCount).AngleFromLandingSite + (R * (vData(ReplayCount + 1).AngleFromLandingSite - vData(ReplayCount).AngleFromLandingSite))
		AscentState.AngleFromLandingSiteDegLong = vData(ReplayCount).AngleFromLandingSiteDegLong + (R * (vData(ReplayCount + 1).AngleFromLandingSiteDegLong - vData(ReplayCount).AngleFromLandingSiteDegLong))
		
		AscentState.Gravity = vData(ReplayCount).Gravity + CType(R, Single) * (vData(ReplayCount + 1).Gravity - vData(ReplayCount).Gravity)
		AscentState.DistancetoCenterofMoon = vData(ReplayCount).DistancetoCenterofMoon + CType(R, Single) * (vData(ReplayCount + 1).DistancetoCenterofMoon - vData(ReplayCount).DistancetoCenterofMoon)
		
		AscentState.TotalV = vData(ReplayCount).TotalV + (R * (vData(ReplayCount + 1).TotalV - vData(ReplayCount).TotalV))
		AscentState.RadialV = vData(ReplayCount).RadialV + (R * (vData(ReplayCount + 1).RadialV - vData(ReplayCount).RadialV))
		AscentState.HorizontalV = vData(ReplayCount).HorizontalV + (R * (vData(ReplayCount + 1).HorizontalV - vData(ReplayCount).HorizontalV))
		AscentState.TotalDeltaV = vData(ReplayCount).TotalDeltaV + (R * (vData(ReplayCount + 1).TotalDeltaV - vData(ReplayCount).TotalDeltaV))
		
		AscentState.AltitudefromCenterofMoon = vData(ReplayCount).AltitudefromCenterofMoon + CType(R, Single) * (vData(ReplayCount + 1).AltitudefromCenterofMoon - vData(ReplayCount).AltitudefromCenterofMoon)
		
		AscentState.PitchAngle = vData(ReplayCount).PitchAngle + CType(R, Single) * (vData(ReplayCount + 1).PitchAngle - vData(ReplayCount).PitchAngle)
		
		AscentState.AscentFuel = vData(ReplayCount).AscentFuel + CType(R, Single) * (vData(ReplayCount + 1).AscentFuel - vData(ReplayCount).AscentFuel)
		AscentState.DescentFuel = vData(ReplayCount).DescentFuel + CType(R, Single) * (vData(ReplayCount + 1).DescentFuel - vData(ReplayCount).DescentFuel)
		
		' The Or is nonzero whenever at least one axis direction is nonzero, which then drives the
		' RCS sound and jet display.
		If (AngVelPitch.Direction Or AngVelRoll.Direction Or AngVelYaw.Direction) <> 0 Then
			RCSPlay()
			Enable_RCS_Jets()
		End If
		
	End Sub
	
End Module
