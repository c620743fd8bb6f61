' Helpers for the lunar lander simulation: staging the ascent stage away from the descent stage,
' placing the landing-spot markers, gimbal-lock warnings, mission list loading, screen-space and
' lat/long geometry, sunline shading of ships and stars, and per-view camera state. They all work
' through module-level globals (ship states, meshes, DSKY lights, view flags), so results go into
' those globals rather than return values. The sunline pair computes a 0–1 shading factor per ship
' and for the camera, and Sunline_Material_Calculation fans the ship factors out to their
' materials. The structures below hold ship, instrument, score, star and terrain data used across
' the program.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility

Partial Module Global_Renamed

	'Particle System Abort Stage



	'**********************************************************************************
	'Objects


	'*****************
	'LANDER VARIABLES
	'*****************
	'*******************
	'CAMERA/PERFORMANCE VARIABLES
	'*******************










	'System Information
	Private Structure OSVERSIONINFO
		''' <summary>
		''' Win32 version-info layout; by the usual Win32 rule dwOSVersionInfoSize must hold the
		''' structure size before it is passed to the OS.
		''' </summary>
		Dim dwOSVersionInfoSize As Integer
		Dim dwMajorVersion As Integer
		Dim dwMinorVersion As Integer
		Dim dwBuildNumber As Integer
		Dim dwPlatformId As Integer
		''' <summary>
		''' Marshalled inline as a fixed 128-character array, so the managed layout matches the
		''' native one.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=128), VBFixedString(128)> Dim szCSDVersion() As Char
	End Structure

	''' <summary>
	''' One-shot separation of the ascent stage: the Staged flag blocks a second run, and the
	''' message is shown on both paths.
	''' </summary>
	Public Sub Abort_Stage_Orbital()
		
		Dim sngLMFuel, sngLMFuelManual, sngLMDeltaV As Single
		Dim tmpReferenceLocation, tmpVector As MTV3D65.TV_3DVECTOR
		
		If Staged Then
            'LANGUAGE
            Program_Message(LanguageStrings.AstrPMAlreadyStaged, 2000, ORANGE, - 1)
			Exit Sub
		Else
            'LANGUAGE
			Program_Message(LanguageStrings.AstrPMStaged, 2000, ORANGE, - 1)
		End If
		
		' Cuts the engine and starts a camera location interpolation that runs from time 0 to 6.
		KillEngine = True
		StartLocationInterpolation = True
		LocationInterpolationTime = 0
		EndingInterpolationTime = 6
		
		' The pivot matrix is refreshed first so GetWorldPosition uses the current transform, not
		' last frame's.
		CameraPivot.ForceMatrixUpdate()
		' World position of a point 0.2 units above the camera pivot; its components are the
		' offset applied to both stages below.
		tmpReferenceLocation = CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0, 0.2, 0))

		Call Set_Vertical_Center(-3)
		AscentMode = True
		Particles.SetEmitterEnable(PartEmmitNum, True)
		Staged = True
		' From here on the fuel figure tracks the ascent stage's supply.
		Fuel = AscentFuel
		' The discarded descent stage keeps the current rates plus a random jitter, because Rnd is
		' in [0,1): a yaw rate of 1.0 becomes 0.98–1.02, and pitch and roll get ±0.03.
		AngVelDescentYaw = AngVelYaw.AngVel - 0.02 + (Rnd * 0.04)
		AngVelDescentPitch = AngVelPitch.AngVel - 0.03 + (Rnd * 0.06)
		AngVelDescentRoll = AngVelRoll.AngVel - 0.03 + (Rnd * 0.06)
		
		sngLMFuel = AscentState.vx
		sngLMFuelManual = AscentState.vY
		sngLMDeltaV = AscentState.vZ
		
		'Kill any velocity created by the SOFTdock
		If SoftDockLatch = True Or HardDockLatch = True Or HardDockShock = True Then
		Else
            ' The ascent state gains the offset only when no docking latch or shock flag is set.
            AscentState.vx = AscentState.vx + tmpReferenceLocation.x
            AscentState.vY = AscentState.vY + tmpReferenceLocation.y
            AscentState.vZ = AscentState.vZ + tmpReferenceLocation.z
		End If
		
		' The descent stage always gets the negated offset, so the two states move apart in
		' opposite directions.
		tmpVector.x = -tmpReferenceLocation.x
		tmpVector.y = -tmpReferenceLocation.y
		tmpVector.z = -tmpReferenceLocation.z
		DescentState.vx = DescentState.vx + tmpVector.x
		DescentState.vY = DescentState.vY + tmpVector.y
		DescentState.vZ = DescentState.vZ + tmpVector.z
		
		' Sound is optional; staging itself does not depend on it.
		If Soundit = True Then
			Call Start_Play(SndSeparate)
		End If
	End Sub
	
	''' <summary>
	''' Moves the landing-spot and arrow markers to the historic landing site and draws them at
	''' once.
	''' </summary>
	Public Sub Set_Spot()
		
		Dim tmpLocation As MTV3D65.TV_3DVECTOR
		
		' Positions are taken relative to ReferenceLocation, and terrain height is sampled from
		' Land(0) at that relative x/z, then raised by 1 unit.
		tmpLocation.y = 1 + Land(0).GetHeight(HistoricLandingSpot.x - ReferenceLocation.x, HistoricLandingSpot.z - ReferenceLocation.z)
		tmpLocation.x = HistoricLandingSpot.x - ReferenceLocation.x
		tmpLocation.z = HistoricLandingSpot.z - ReferenceLocation.z
		
		' The spot mesh is set 12.5 units back in x and z; the arrow sits 50 units above the spot
		' height.
		Spot.SetPosition(tmpLocation.x - 12.5, tmpLocation.y, tmpLocation.z - 12.5)
		ArrowSpot.SetPosition(tmpLocation.x, tmpLocation.y + 50, tmpLocation.z)
		Spot.Render()
		ArrowSpot.Render()
	End Sub
	
	''' <summary>
	''' Drives the gimbal-lock DSKY lights from the roll angle converted from radians to degrees.
	''' </summary>
	Public Sub Calculate_Gimbal_Lock()
        ' Errors are ignored, so a failing DSKY access leaves the lights as they were.
        On Error Resume Next
		Dim sngAngletoTest As Single
		
		sngAngletoTest = InternalAnglesRoll * 57.2957795130823D
		
		' VB's And binds tighter than Or, so this reads as (70–110) or (250–290) or routine 1;
		' e.g. 100° lights GIMBALLOCK only.
		If sngAngletoTest > 70 And sngAngletoTest < 110 Or sngAngletoTest > 250 And sngAngletoTest < 290 Or DSKY.DSKYRoutine = 1 Then
			'Turn the light on
			DSKY.DSKY_Light_GIMBALLOCK = True
			' A narrower ±5° band around 90° and 270° also sets NOATT and GimbalLocked; e.g. 92°
			' sets both.
			If sngAngletoTest > 85 And sngAngletoTest < 95 Or sngAngletoTest > 265 And sngAngletoTest < 275 Then
				GimbalLocked = True
				DSKY.DSKY_Light_NOATT = True
			End If
		Else
			' Outside the warning bands both lights are cleared; GimbalLocked is not touched here.
			DSKY.DSKY_Light_GIMBALLOCK = False
			DSKY.DSKY_Light_NOATT = False
		End If
	End Sub
	
	''' <summary>
	''' Fills the mission combo with the folder names under Missions, selects the current Mission,
	''' then refreshes the scenario combo.
	''' </summary>
	Public Sub Update_Mission_Combos()
		
		Dim strItem As String
		Dim intNum, ind As Integer
		Dim newdir, tmpAnswer As String
		
		DriverDialog.Combo1.Enabled = True
		DriverDialog.Combo2.Enabled = True
		' FromSub stays True for the whole refill, including Update_Scenario_Combo, and is lowered
		' only at the end.
		FromSub = True
		
		' First Dir call sets the pattern; each later bare Dir returns the next match and an empty
		' string ends the list.
		newdir = Dir(MainPath + "\Missions\*", FileAttribute.Directory)
		If Len(newdir) Then
			tmpAnswer = MainPath + "\Missions\" & newdir
			' Dir with the Directory attribute also returns plain files, so each name is checked
			' before it is added.
			If IsDirectory(tmpAnswer) = True Then DriverDialog.Combo1.Items.Add((newdir))
			
			Do 
				newdir = Dir
				If Len(newdir) Then
					tmpAnswer = MainPath + "\Missions\" & newdir
					If IsDirectory(tmpAnswer) = True Then DriverDialog.Combo1.Items.Add((newdir))
				End If
			Loop While Len(newdir)
			
		End If
		
		' Items are scanned by zero-based index; with duplicate names the last match wins, and no
		' match leaves the selection as it was.
		For intNum = 1 To DriverDialog.Combo1.Items.Count
			ind = intNum - 1
			strItem = VB6.GetItemString(DriverDialog.Combo1, ind)
			If strItem = Mission Then DriverDialog.Combo1.SelectedIndex = intNum - 1
		Next intNum
		
        '*********************
        'Scenario
        Update_Scenario_Combo()

        '*******************
        FromSub = False
	End Sub
	
	''' <summary>
	''' World position of a mesh-local point with every component at least 0.0001 in magnitude.
	''' </summary>
	Public Function Non_Zero_World(ByRef meshin As MTV3D65.TVMesh, ByRef VecIn As MTV3D65.TV_3DVECTOR) As MTV3D65.TV_3DVECTOR
		'Ensures non zero coordinates in world calculations
        'This is because any coordinate that is zero will return
        '0 in the world calculations
		
		Dim WorldVec As MTV3D65.TV_3DVECTOR
		Dim Zero As Single
        ' If GetWorldPosition fails, WorldVec stays at its zeroed default and every component
        ' becomes 0.0001.
        On Error Resume Next

		Zero = 0.0001
		
		WorldVec = meshin.GetWorldPosition(VecIn)
		
		' Small values are replaced by positive 0.0001, so the sign is lost: -0.00005 becomes
		' 0.0001.
		If System.Math.Abs(WorldVec.x) < Zero Then WorldVec.x = Zero
		If System.Math.Abs(WorldVec.y) < Zero Then WorldVec.y = Zero
		If System.Math.Abs(WorldVec.z) < Zero Then WorldVec.z = Zero
		
		Non_Zero_World = WorldVec
	End Function
	
	''' <summary>
	''' Converts a world point into the mesh's local space by inverting the mesh's world matrix; the
	''' mesh matrix must be current, as Calculate_Lat_Long ensures.
	''' </summary>
	Public Function WorldtoLocal(ByRef meshin As MTV3D65.TVMesh, ByRef worldVector As MTV3D65.TV_3DVECTOR) As MTV3D65.TV_3DVECTOR
		
		Dim WorldToLocalMatrix As MTV3D65.TV_3DMATRIX
		Dim WorldToLocalVector As MTV3D65.TV_3DVECTOR
		Dim Det As Single
		
		'Get the LocalToWorldMatrix and compute its inverse
		'the result is the WorldToLocalMatrix
		
		Math.TVMatrixInverse(WorldToLocalMatrix, Det, meshin.GetMatrix())
		
		'We can use that matrix to convert the worldVector
		'into a local point.
		Math.TVVec3TransformCoord(WorldToLocalVector, (worldVector), WorldToLocalMatrix)
		
		'Return the local coordinate
		WorldtoLocal = WorldToLocalVector
	End Function
	
	''' <summary>
	''' Turns the vertical field of view VVFrustram (degrees) into the angle stored in
	''' RenderSurfaceVVfrustram for the render surface.
	''' </summary>
	Public Sub Set_RenderSurface_VVfrustram()
		'Be Sure to add changes to VVFrustram code and internal code
		Dim A As Single
		Dim ViewFrustram2 As Single
		Dim Focus As Single
		Dim FocusInside As Single
		
		' Aspect ratio picks which screen half-extent is measured against the focal length below.
		A = ScreenWidth / ScreenHeight 'Viewport Aspect Ratio
		FocusInside = ScreenHeight / 2
		Focus = ScreenWidth / 2
		' A zero field of view is reset to 60 and written back into the global.
		If VVFrustram = 0 Then
			VVFrustram = 60 'Just to make sure that this is still set no matter what
		End If
		' Half the field of view, converted from degrees to radians.
		ViewFrustram2 = (0.017453292F * VVFrustram) / 2
		' Focal length in pixels: half the height divided by tan(half FOV).
		FocusInside = (FocusInside / (System.Math.Tan(ViewFrustram2)))
		' Result is 2·atan(Focus/FocusInside) in degrees. For 800×600 at 60°: FocusInside =
		' 300/tan 30° ≈ 519.6, atan(400/519.6) ≈ 37.6°, giving about 75.2°. When height ≥ width
		' the result equals VVFrustram.
		If A > 1 Then
			Focus = ScreenWidth / 2 'so the focus would be always the X and the aspect is... times that
			RenderSurfaceVVfrustram = (System.Math.Atan((Focus / FocusInside)) * (2 * 360 / (2 * System.Math.PI)))
		Else
			Focus = ScreenHeight / 2 'and here the focus is Y and aspect times that
			RenderSurfaceVVfrustram = (System.Math.Atan((Focus / FocusInside)) * (2 * 360 / (2 * System.Math.PI)))
		End If
	End Sub
	
	''' <summary>
	''' Sets Ship.MaterialMult to 1 when lit, fading toward 0 near the line used as the shadow
	''' boundary.
	''' </summary>
	Public Sub Sunline_Distance_Material_Calculation(ByRef Ship As ShipState)
		
		Dim sngDistance, sngDistanceLimit As Single
		Dim MoonPosB As MTV3D65.TV_3DVECTOR
		Dim sngM, sngY As Single
		
		sngM = 0.25881904F
		sngDistanceLimit = 4142483
		
		' The reference point sits on the line y = sngM·x − MoonRadius at the ship's x, with z =
		' 0; distance is full 3D to that point.
		sngY = (sngM * Ship.x) - MoonRadius
		MoonPosB.x = Ship.x
		MoonPosB.y = sngY
		MoonPosB.z = 0
		
		sngDistance = Math.GetDistance3D(Ship.x, Ship.y, Ship.Z, MoonPosB.x, MoonPosB.y, MoonPosB.z)
		' sngY is reused here as the x limit: −sngM·MoonRadius, negated again in the lower branch.
		sngY = -(sngM * MoonRadius)
		
		' Defaults to fully lit; only the branches below lower it.
		Ship.MaterialMult = 1
		' Below −MoonRadius the ship must be left of +sngM·MoonRadius; otherwise left of
		' −sngM·MoonRadius.
		If Ship.y < -MoonRadius Then
			If Ship.x < -sngY Then
				If sngDistance < sngDistanceLimit Then
					' Linear fade on d/limit: ratio 0.961 or less gives 0, ratio 0.98 gives 1 −
					' 25·0.021 = 0.475, and just under 1 gives about 0.975. At or beyond the limit
					' the value stays 1.
					Ship.MaterialMult = (1 - (25 * (1.001 - (sngDistance / sngDistanceLimit))))
					If Ship.MaterialMult < 0 Then Ship.MaterialMult = 0
					If Ship.MaterialMult > 1 Then Ship.MaterialMult = 1
				End If
			End If
		Else
			If Ship.x < sngY Then
				If sngDistance < sngDistanceLimit Then
					Ship.MaterialMult = (1 - (25 * (1.001 - (sngDistance / sngDistanceLimit))))
					If Ship.MaterialMult < 0 Then Ship.MaterialMult = 0
					If Ship.MaterialMult > 1 Then Ship.MaterialMult = 1
				End If
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Same shading test as the ship version, applied to the camera; the result goes to
	''' StarMultFact and the shadow colour.
	''' </summary>
	Public Sub Sunline_Distance_Camera_Calculation(ByRef CamLoc As MTV3D65.TV_3DVECTOR)
		
		Dim sngDistance, sngDistanceLimit As Single
		Dim CamWorld, MoonPosB As MTV3D65.TV_3DVECTOR
		Dim sngM, sngY As Single
		
		sngM = 0.25881904F
		sngDistanceLimit = 4142483
		' CamLoc is relative, so ReferenceLocation is added to get world coordinates comparable
		' with MoonRadius.
		CamWorld = Math.VAdd((CamLoc), (ReferenceLocation))
		
		sngY = (sngM * CamWorld.x) - MoonRadius
		MoonPosB.x = CamWorld.x
		MoonPosB.y = sngY
		MoonPosB.z = 0
		
		sngDistance = Math.GetDistance3D(CamWorld.x, CamWorld.y, CamWorld.z, MoonPosB.x, MoonPosB.y, MoonPosB.z)
		sngY = -(sngM * MoonRadius)
		
		StarMultFact = 1
		If CamWorld.y < -MoonRadius Then
			If CamWorld.x < -sngY Then
				If sngDistance < sngDistanceLimit Then
					StarMultFact = (1 - (25 * (1.001 - (sngDistance / sngDistanceLimit))))
					If StarMultFact < 0 Then StarMultFact = 0
					If StarMultFact > 1 Then StarMultFact = 1
				End If
			End If
		Else
			If CamWorld.x < sngY Then
				If sngDistance < sngDistanceLimit Then
					StarMultFact = (1 - (25 * (1.001 - (sngDistance / sngDistanceLimit))))
					If StarMultFact < 0 Then StarMultFact = 0
					If StarMultFact > 1 Then StarMultFact = 1
				End If
			End If
		End If
		
		' Shadow alpha scales with the factor, from 0.6 when lit to 0 at full fade; shadows are
		' enabled whenever ShadowVolume is non-zero.
		Scene.SetShadowParameters(UpgradeSupport.TVGlobals.RGBA(0, 0, 0, 0.6 * StarMultFact), ShadowVolume <> 0)
		
	End Sub
	
	''' <summary>
	''' The three multipliers are all computed first, then each ship's multiplier is applied to that
	''' ship's material pairs.
	''' </summary>
	Public Sub Sunline_Material_Calculation()
		
		Sunline_Distance_Material_Calculation(AscentState)
		Sunline_Distance_Material_Calculation(DescentState)
		Sunline_Distance_Material_Calculation(CSMState)
		
		Sunline_Material_Modification(MatRedFoilA, MatRedFoilAO, AscentState.MaterialMult)
		Sunline_Material_Modification(MatShipA, MatShipAO, AscentState.MaterialMult)
		
		Sunline_Material_Modification(MatRedFoil, MatRedFoilO, DescentState.MaterialMult)
		Sunline_Material_Modification(MatShipD, MatShipDO, DescentState.MaterialMult)
		Sunline_Material_Modification(MatGoldFoil, MatGoldFoilO, DescentState.MaterialMult)
		Sunline_Material_Modification(MatSilverFoil, MatSilverFoilO, DescentState.MaterialMult)
		Sunline_Material_Modification(MatLegFoil, MatLegFoilO, DescentState.MaterialMult)
		
		Sunline_Material_Modification(MatCMShiny, MatCMShinyO, CSMState.MaterialMult)
		Sunline_Material_Modification(MatCM, MatCMO, CSMState.MaterialMult)
		
	End Sub
	
	''' <summary>
	''' Gives latitude and longitude in degrees of a world position relative to the moon's centre.
	''' </summary>
	Public Sub Calculate_Lat_Long(ByRef Position As MTV3D65.TV_3DVECTOR, ByRef LatOut As Single, ByRef LongOut As Single)
		
		Dim LocB As MTV3D65.TV_3DVECTOR
		Dim Angle1 As Single
		Dim L1, L2, ASIN1 As Single
		
		
		' MoonCrust is moved to CenterOfMoon and its matrix forced current so WorldtoLocal inverts
		' the right transform.
		MoonCrust.SetPosition(CenterOfMoon.x, CenterOfMoon.y, CenterOfMoon.z)
		MoonCrust.ForceMatrixUpdate()
		
		LocB = WorldtoLocal(MoonCrust, Position)
		
		' After normalising, asin of local y is the latitude: local (0,1,0) gives 90.
		LocB = Math.VNormalize(LocB)
		ASIN1 = Math.ASin(LocB.y)
		
		Angle1 = Math.Direction2Ang(LocB.x, LocB.z)
		
		' Longitude is the negated direction angle of local x/z; both angles are scaled by the
		' same radians-to-degrees factor.
		L2 = -Angle1 * 57.29578F
		L1 = ASIN1 * 57.29578F
		LatOut = L1
		LongOut = L2
		
	End Sub
	
	
	''' <summary>
	''' Returns the rotation of the first enabled view in this fixed order; with none enabled the
	''' result is a zeroed vector.
	''' </summary>
	Public Function Get_Virtual_Rotation() As MTV3D65.TV_3DVECTOR
		If VirtualView1.Enabled = True Then
			Get_Virtual_Rotation = VirtualRotation1
		ElseIf VirtualView2.Enabled = True Then 
			Get_Virtual_Rotation = VirtualRotation2
		ElseIf VirtualView3.Enabled = True Then 
			Get_Virtual_Rotation = VirtualRotation3
		ElseIf VirtualViewHelp1.Enabled = True Then 
			Get_Virtual_Rotation = VirtualRotationHelp1
		ElseIf VirtualViewHelp2.Enabled = True Then 
			Get_Virtual_Rotation = VirtualRotationHelp2
		ElseIf EVAView1.Enabled = True Then 
			Get_Virtual_Rotation = VirtualRotationEVA
		End If
	End Function
	
	''' <summary>
	''' Same priority order as Get_Virtual_Rotation; returns a zeroed vector when no view is
	''' enabled.
	''' </summary>
	Public Function Get_Virtual_Point() As MTV3D65.TV_3DVECTOR
		If VirtualView1.Enabled = True Then
			Get_Virtual_Point = VirtualC1
		ElseIf VirtualView2.Enabled = True Then 
			Get_Virtual_Point = VirtualC2
		ElseIf VirtualView3.Enabled = True Then 
			Get_Virtual_Point = VirtualC3
		ElseIf VirtualViewHelp1.Enabled = True Then 
			Get_Virtual_Point = VirtualHelp1
		ElseIf VirtualViewHelp2.Enabled = True Then 
			Get_Virtual_Point = VirtualHelp2
		ElseIf EVAView1.Enabled = True Then 
			Get_Virtual_Point = VirtualEVA
		End If
	End Function
	
	''' <summary>
	''' Stores the rotation into the first enabled view's slot; FromVirtualRotation is updated even
	''' when no view is enabled.
	''' </summary>
	Public Sub Set_Virtual_Rotation(ByRef v As MTV3D65.TV_3DVECTOR)
		If VirtualView1.Enabled = True Then
			VirtualRotation1 = v
		ElseIf VirtualView2.Enabled = True Then 
			VirtualRotation2 = v
		ElseIf VirtualView3.Enabled = True Then 
			VirtualRotation3 = v
		ElseIf VirtualViewHelp1.Enabled = True Then 
			VirtualRotationHelp1 = v
		ElseIf VirtualViewHelp2.Enabled = True Then 
			VirtualRotationHelp2 = v
		ElseIf EVAView1.Enabled = True Then 
			VirtualRotationEVA = v
		End If
		
		FromVirtualRotation = v
	End Sub
	
	''' <summary>
	''' Stores the point for the first enabled virtual view, with an EVA exception below;
	''' FromVirtualPoint is always updated.
	''' </summary>
	Public Sub Set_Virtual_Point(ByRef v As MTV3D65.TV_3DVECTOR)
		If VirtualView1.Enabled = True Then
			VirtualC1 = v
		ElseIf VirtualView2.Enabled = True Then 
			VirtualC2 = v
		ElseIf VirtualView3.Enabled = True Then 
			VirtualC3 = v
		ElseIf VirtualViewHelp1.Enabled = True Then 
			VirtualHelp1 = v
		ElseIf VirtualViewHelp2.Enabled = True Then 
			VirtualHelp2 = v
		ElseIf EVAView1.Enabled = True Then 
			' In EVA the point is not stored: the signs of z and x set sngStrafe and sngWalk to
			' ±1, and a zero component leaves its value unchanged.
			If v.z < 0 Then sngStrafe = -1
			If v.z > 0 Then sngStrafe = 1
			If v.x < 0 Then sngWalk = -1
			If v.x > 0 Then sngWalk = 1
		End If
		
		FromVirtualPoint = v
	End Sub
	
	''' <summary>
	''' Centres the form on the primary screen and then clamps it; any error is shown in a message
	''' box and the sub exits.
	''' </summary>
	Public Sub CenterFormOnScreen(ByRef frm As Form)
		
		On Error GoTo ErrorHandler
		
        frm.Top = (Screen.PrimaryScreen.Bounds.Height / 2) - (frm.Height / 2)
        frm.Left = (Screen.PrimaryScreen.Bounds.Width / 2) - (frm.Width / 2)
		KeepFormOnScreen(frm)
		
ErrorExit:
Exit Sub
ErrorHandler: 
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
		Resume ErrorExit
		
	End Sub
	
	''' <summary>
	''' Disables every rock and boulder; the arrays are walked from index 1, so element 0 is not
	''' touched.
	''' </summary>
	Public Sub Rock_Boulder_Shadow_Kill()
		
		Dim a As Integer
		
		For a = 1 To NumRocks
			Rocks(a).Enable(False)
		Next a
		
		For a = 1 To NumBoulders
			Boulders(a).Enable(False)
		Next a
	End Sub
	
	''' <summary>
	''' Pulls a form back inside the primary screen on each axis where it fits. E.g. width 800 at
	''' Left 1500 on a 1920 screen moves to 1120; a form larger than the screen is left where it is.
	''' </summary>
	Public Sub KeepFormOnScreen(ByRef frm As Form)
		
		On Error GoTo ErrorHandler
		
        If frm.Width <= Screen.PrimaryScreen.Bounds.Width Then
            If frm.Left + frm.Width > Screen.PrimaryScreen.Bounds.Width Then
                frm.Left = Screen.PrimaryScreen.Bounds.Width - frm.Width
            End If
            If frm.Left < 0 Then frm.Left = 0
        End If

        If frm.Height <= Screen.PrimaryScreen.Bounds.Height Then
            If frm.Top + frm.Height > Screen.PrimaryScreen.Bounds.Height Then
                frm.Top = Screen.PrimaryScreen.Bounds.Height - frm.Height
            End If
            If frm.Top < 0 Then frm.Top = 0
        End If
		
ErrorExit:
Exit Sub
ErrorHandler: 
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
		Resume ErrorExit
		
	End Sub
	
	''' <summary>
	''' True when Dir finds a match; wildcards in the argument count, and the Normal attribute
	''' leaves out hidden and system files.
	''' </summary>
	Public Function File_Exists(ByRef FiletoTest As String) As Boolean
		
		Dim sngAnswer As String
		
		sngAnswer = Dir(FiletoTest, FileAttribute.Normal)
		If Len(sngAnswer) Then
			File_Exists = True
		Else
			File_Exists = False
		End If
		
	End Function

	''' <summary>
	''' Values count up from Undefined = 0 (off = 1, P00 = 2 … p71 = 15), so inserting a member
	''' shifts every later value.
	''' </summary>
	Public Enum ProgramModeType
		Undefined = 0
		off
		P00
		P12 '"Fire Ullage Rockets for Launch Escape Tower Separation"
		p20
		p30
		p40
		P41
		P51
		p63
		p64
		p65
		p66
		P68
		p70
		p71
	End Enum
	
	''' <summary>
	''' One flag per RCS control channel.
	''' </summary>
	Structure RCSDAPState
		Dim Roll1 As Boolean
		Dim Yaw As Boolean
		Dim Pitch As Boolean
		Dim Roll2 As Boolean
	End Structure
	
	''' <summary>
	''' Per-axis rotation state; Abort_Stage_Orbital reads AngVel from the yaw, pitch and roll
	''' instances.
	''' </summary>
	Structure AngVeloc 'Rotational Structure
		Dim Acceleration As Single 'Units Degrees/Second/Second acc/dec in body
		Dim AngVel As Single 'Units Degrees/Second original in body
		Dim Direction As Integer '1/-1 - indicates the direction of applied acceleration (+/-) - -1 In the negative direction
		Dim AngVelDesired As Single 'any angle velocity other than +/- 10
		Dim AError As Single 'internal current error
        Dim AVGError As Single 'Average Error
		Dim TotalFireTime As Single 'firing time for FIXED Relative Angle
		Dim FireTime As Single 'firing time for FIXED Relative Angle
		Dim RelativeAngleRequested As Single 'used to determine the difference between current angle and TEST
		Dim HoldingOnAngle As Boolean 'used to determine if the angle has been dealt with
		Dim FinalAngleRequested As Single 'Actual angle applied - used to rotate properly when the angles wrap around 360
		Dim FinalInternalAngleRequested As Single 'Added for NASA flight controller display, used for Attitude
		Dim AngleAttitudeHold As Single 'angle after desired angle reached - used to hold if call attitude hold
		Dim Angle As Single 'Angles Degrees
		Dim Error_Renamed As Single 'Units Degrees - replaces Yaw_Error
		Dim ControllerReset As Boolean
		Dim FireOnce As Boolean
		Dim RCSFire As Boolean
		Dim InternalAngle As Decimal 'Absolute angle in all its glory
		Dim VerticalAngle As Single 'True pitch due to the true shooting vector (lands can be vertical even on earth)

        Dim AxisName As Integer

	End Structure
	''' <summary>
	''' Landing and race score components for one pilot.
	''' </summary>
	Structure ScoreCard
		Dim Pilot As String
		Dim Smooth As Integer
		Dim Smooth100 As Integer
		Dim Velocity As Integer
		Dim Accuracy As Integer
		Dim Historical As Integer
		Dim Angle As Integer
		Dim Total As Integer
		Dim TotalRace As Integer
		Dim TotalManualFlightScoreTime As Single
		Dim ManualThrottleTime As Single
		Dim RaceManualThrottleTime As Single
		Dim RaceHighScore As Integer
		Dim RaceTimeScore As Single
		Dim RaceAltitudeScore As Single
	End Structure
	''' <summary>
	''' A voice call played while the value is between Low and High, lasting Duration.
	''' </summary>
	Structure DescentCallType
		Dim Name As String
		Dim Low As Integer
		Dim High As Integer
		Dim Duration As Integer
        Dim PlayOnce As Boolean 'Play only once or Played Flag for PlayOnce Calls
		Dim Played As Boolean
	End Structure
	''' <summary>
	''' A voice call tied to a single altitude.
	''' </summary>
	Structure AltitudeCallType
		Dim Name As String
		Dim Altitude As Integer
		Dim Duration As Integer
		Dim Descent As Boolean 'Reset on Ascent Throttle; Set on Ignition
		Dim PlayOnce As Boolean 'Play only once or Played Flag for PlayOnce Calls
		Dim Played As Boolean
	End Structure
	Structure FormSizes
		Dim Width As Integer
		Dim Height As Integer
		Dim top As Integer
		Dim left_Renamed As Integer
	End Structure
	''' <summary>
	''' Pair of flags for the A and B sides of a jet.
	''' </summary>
	Structure JetArrayAB
		Dim a As Boolean
		Dim b As Boolean
	End Structure
	Structure Angle3DDouble
		Dim x As Decimal
		Dim y As Decimal
		Dim Z As Decimal
	End Structure
	
	Structure ControlState
		Dim Roll As Short
		Dim Pitch As Short
		Dim Yaw As Short
		Dim Throttle As Short
	End Structure
	''' <summary>
	''' Decimal triplet, kept apart from the Single-based library vectors.
	''' </summary>
	Structure XYZDouble
		Dim x As Decimal
		Dim y As Decimal
		Dim Z As Decimal
	End Structure
	Structure PRYDouble
		Dim Pitch As Decimal
		Dim Roll As Decimal
		Dim Yaw As Decimal
		Dim LastPitch As Decimal
		Dim LastRoll As Decimal
		Dim LastYaw As Decimal
	End Structure
	
	Structure POINTAPI
		Dim x As Integer
		Dim y As Integer
	End Structure
	Structure tagpoint
		Dim x As Short
		Dim y As Short
	End Structure
	Structure floatpoint
		Dim x As Single
		Dim y As Single
	End Structure
	''' <summary>
	''' Position and rotation of an object, all in Single.
	''' </summary>
	Structure ObjectPosition
		Dim x As Single
		Dim y As Single
		Dim Z As Single
		Dim RotateX As Single
		Dim RotateY As Single
		Dim RotateZ As Single
	End Structure
	
	Structure BitMapLocation
		Dim X1 As Single
		Dim X2 As Single
		Dim Y1 As Single
		Dim Y2 As Single
	End Structure
	Structure GimbleA
		Dim Inner As Single
		Dim Middle As Single
		Dim Outer As Single
	End Structure
	Structure vhangle
		Dim Vangle As Single
		Dim Hangle As Single
		Dim Radius As Single
	End Structure
	Structure ShadowMat
		Dim Xpoint As MTV3D65.TV_3DVECTOR
		Dim Zpoint As MTV3D65.TV_3DVECTOR
	End Structure
	'Instrument Display Variable Holding Structure
	Structure InstrumentPositions
		Dim left_Renamed As Single 'left side of preset bitmap
		Dim top As Single 'top of preset bitmap
		Dim Bottom As Single 'bottom of preset bitmap
		Dim Right_Renamed As Single 'right side of present bitmap
		Dim Enabled As Boolean 'model bitmap enabled
		Dim SwitchOn As Integer
		Dim BezelType As Boolean
		Dim ToggleName As String
	End Structure
	
	''' <summary>
	''' A time split into digit strings for display alongside its numeric parts; Negative marks a
	''' negative time.
	''' </summary>
	Structure TimeBreak
		Dim Hour1 As String
		Dim Hour2 As String
		Dim Hour3 As String
		Dim Hour4 As String
		Dim Minute1 As String
		Dim Minute2 As String
		Dim Second1 As String
		Dim Second2 As String
		Dim SecondH1 As String
		Dim SecondH2 As String
		Dim Hours As Integer
		Dim Minutes As Integer
		Dim Seconds As Integer
		Dim SecondsH As Integer
		Dim SecondsD As Decimal
		Dim LastTime As Integer
		Dim SecondsTotal As Integer
		Dim SecondsTotalD As Decimal
		Dim Negative As Boolean
	End Structure
	
	''' <summary>
	''' One lunar feature label to draw, with its size and alpha.
	''' </summary>
	Structure FeatureDraw
		Dim FNum As Integer
		Dim Text As String
		Dim LabelLocation As MTV3D65.TV_3DVECTOR
		Dim TextWidth As Single
		Dim Textheight As Single
		Dim TextSizeMult As Single
		Dim Alpha As Single
	End Structure
	
	Structure LocationDouble
		Dim x As Decimal
		Dim y As Decimal
		Dim Z As Decimal
	End Structure
	
	''' <summary>
	''' Full state of one ship. Position and velocity are Decimal; Location and the vector fields
	''' use the 3D library type. MaterialMult is written in the 0–1 range by
	''' Sunline_Distance_Material_Calculation.
	''' </summary>
	Structure ShipState
		Dim Location As MTV3D65.TV_3DVECTOR
		Dim Xs As Single
		Dim Ys As Single
		Dim Zs As Single
		Dim x As Decimal
		Dim y As Decimal
		Dim Z As Decimal
		Dim vx As Decimal
		Dim vY As Decimal
		Dim vZ As Decimal
		Dim aX As Decimal
		Dim aY As Decimal
		Dim aZ As Decimal
		Dim Latitude As Single
		Dim Longitude As Single
		Dim MaterialMult As Single
		Dim VRoll As Decimal
		Dim VPitch As Decimal
		Dim VYaw As Decimal
		Dim ARoll As Decimal
		Dim APitch As Decimal
		Dim AYaw As Decimal
		Dim Roll As Single
		Dim Pitch As Single
		Dim Yaw As Single
		Dim LandHeight As Single
		Dim FocusAltitudeBody As MTV3D65.TV_3DVECTOR
		Dim FocusDockingBody As MTV3D65.TV_3DVECTOR
		Dim AccelBody As MTV3D65.TV_3DVECTOR
		Dim VelBody As MTV3D65.TV_3DVECTOR
		Dim ShipV As MTV3D65.TV_3DVECTOR
		Dim ShipA As MTV3D65.TV_3DVECTOR
		Dim BodyVec As MTV3D65.TV_3DVECTOR
		Dim Altitude As Single
		Dim Mass As Single
		Dim AngleFromLandingSite As Decimal
		Dim AngleOutPlane As Decimal
		Dim OutofPlaneOffset As Decimal
		Dim AngleFromLandingSiteDegLong As Integer
		Dim DistanceMilesFromLandingSite As Single
		Dim GravityVector As MTV3D65.TV_3DVECTOR
		Dim Gravity As Single
		Dim DistancetoCenterofMoon As Single
		Dim TotalV As Decimal
		Dim RadialV As Decimal
		Dim HorizontalV As Decimal
		Dim RadialA As Decimal
		Dim HorizontalA As Decimal
        Dim Cameradistance As Single
		Dim TotalDeltaV As Decimal
		Dim Time As Single
		Dim AltitudefromCenterofMoon As Single
		Dim PitchAngle As Single
		Dim AscentFuel As Single
		Dim DescentFuel As Single
		Dim Thrust As Single
		Dim Aposis As Single
		Dim Periapsis As Single
	End Structure
	
	''' <summary>
	''' Starting orbit for a ship: altitude, angles and velocities in and out of plane, and
	''' attitude.
	''' </summary>
	Structure ShipOrbitalStartParams
		Dim Altitude As Single
		Dim AngleInPlane As Single
		Dim AngleOutPlane As Single
		Dim OutofPlaneOffset As Decimal
		Dim VInplane As Single
		Dim VOutplane As Single
		Dim VelocityR As Single
		Dim Pitch As Single
		Dim Roll As Single
		Dim Yaw As Single
	End Structure
	
	
	''' <summary>
	''' One flight-data record; the fields after the header comment are the ones stored only in the
	''' header.
	''' </summary>
	Structure VDataType
		Dim VelX As Decimal
		Dim Vely As Decimal
		Dim VelZ As Decimal
		Dim AbsolutePitch As Decimal
		Dim AbsoluteYaw As Decimal
		Dim AbsoluteRoll As Decimal
		Dim DeltaPitch As Decimal
		Dim DeltaYaw As Decimal
		Dim DeltaRoll As Decimal
		Dim PThrust As Single
		Dim Throttle As Short
		Dim Time As Decimal
		Dim ShipLocationD As LocationDouble
		Dim DescentSpeed As Single
		Dim RCSFire As Boolean
		Dim ProgramMessage As String
		Dim RCSPitch As Integer
		Dim RCSRoll As Integer
		Dim RCSYaw As Integer
		'Saved only Header File
		Dim Altitude As Single
		Dim Mass As Single
		Dim AngleFromLandingSite As Decimal
		Dim AngleFromLandingSiteDegLong As Integer
		Dim GravityVector As MTV3D65.TV_3DVECTOR
		Dim Gravity As Single
		Dim DistancetoCenterofMoon As Single
		Dim TotalV As Decimal
		Dim RadialV As Decimal
		Dim HorizontalV As Decimal
		Dim Cameradistance As Single
		Dim TotalDeltaV As Decimal
		Dim LPD As Integer
		Dim AltitudefromCenterofMoon As Single
		Dim PitchAngle As Single
		Dim AscentFuel As Single
		Dim DescentFuel As Single
	End Structure
	
	''' <summary>
	''' Per-view mode, visibility, text display and field of view.
	''' </summary>
	Structure ViewType
		Dim Mode As Integer
		Dim Enabled As Boolean
		Dim TextDisplay As Integer
		Dim VVFrustram As Single
	End Structure
	
	'Star Location Structure
	Structure StarFiletype
		Dim RA As Single
		Dim De As Single
		Dim MAG As Single
		Dim Number As Integer
		Dim Name As String
		Dim Constellation As String
	End Structure
	
	'Structure used for Screen Print
	Structure ScrnPrnt
		Dim Stext1 As String
		Dim Stext2 As String
		Dim Stext3 As String
		Dim Color As Integer
		Dim BackColor As Integer
		Dim x As Single
		Dim y As Single
	End Structure
	
	''' <summary>
	''' A star ready to render, with its world position and the magnitude actually used.
	''' </summary>
	Structure Startype
		Dim MAG As Single
		Dim Position As MTV3D65.TV_3DVECTOR
		Dim Enabled As Boolean
		Dim UseMag As Single
		Dim Name As String
	End Structure
	
	Structure MiniState
		Dim Radius As Single
		Dim Angle As Single
	End Structure
	
	
	'Lunar Landmark Designation Structure
	Structure LunarFeatureType
		Dim Name As String
		Dim LatS As String
		Dim LonS As String
		Dim Lat As Single
		Dim Long_Renamed As Single
		Dim Diameter As Single
	End Structure
	
	''' <summary>
	''' Description and Color arrays stay Nothing until Initialize runs.
	''' </summary>
	Structure Program_Description 'For the program descriptions
		Dim FileName As String
		Dim Description() As String
		Dim Color() As Integer
		Dim NumLines As Integer
		Public Sub Initialize()
			' ReDim(80) gives 81 slots, indices 0 to 80; NumLines tracks how many are used.
			ReDim Description(80)
			ReDim Color(80)
		End Sub
	End Structure
	
	''' <summary>
	''' Parameters for building a terrain block: chunks, position, scale, precision, width and
	''' source names.
	''' </summary>
	Structure LandInfoType
		Dim Chunks As Decimal
		Dim OriginalPosition As MTV3D65.TV_3DVECTOR
		Dim Scale As MTV3D65.TV_3DVECTOR
		Dim Precision As Decimal
		Dim UnitsWidth As Decimal
		Dim Width As Decimal
		Dim Texture As String
		Dim Height As String
	End Structure
	
	''' <summary>
	''' A placed rock: current and start position, scale, rotation, and a pointer to its
	''' user-defined rock entry.
	''' </summary>
	Structure RockType
		Dim RockPosition As MTV3D65.TV_3DVECTOR
		Dim RockStartPosition As MTV3D65.TV_3DVECTOR
		Dim RockScale As Single
		Dim RockRotation As Single
		Dim UserRockPointer As Integer
		Dim Enabled As Boolean
	End Structure
	
	Structure UserRockType
		Dim RockStartPosition As MTV3D65.TV_3DVECTOR
		Dim RockScale As Single
		Dim RockRotation As Single
		Dim Enabled As Boolean
	End Structure
	
End Module
