' Holds the simulator's shared state as module-level arrays and constants: terrain, surface
' features and their marker meshes, RCS jet assignments, trajectory buffers, stars, craters,
' camera-path points and textures. It also holds helper routines that read and write these globals
' directly. They cover angle math, joystick dead-zone remapping, parsing latitude and longitude
' text, a periapsis/apoapsis scan, per-view FPS averaging, crash handling, mouse-cursor picking
' and drawing a sky grid. The drawing routines must run between the engine's scene begin and end
' each frame, because they render or draw lines immediately.
Option Strict Off
Option Explicit On
Imports MTV3D65
Imports System.math

Partial Module Global_Renamed
    '-----
    '-----
    '-----
    '---------------------------------------------------------------------------------------
    '-----
    '-----
    Public ScrnPrntBuf(50) As ScrnPrnt
    ''' <summary>
    ''' VB array bounds are upper indexes, so each of these buffers has 51 slots, 0 to 50.
    ''' </summary>
    Public ScrnPrntBufSimple(50) As ScrnPrnt
    '-----
    '-----
    Public Land(2) As TVLandscape
    ''' <summary>
    ''' These upper bounds (6, 5000, 5000, 10000) match the Feature_*_Sticks mesh arrays below, so
    ''' any index valid in one draw list is also valid in its mesh list.
    ''' </summary>
    Public FeatureDraw_LandingSites(6) As FeatureDraw
    Public FeatureDraw_Large(5000) As FeatureDraw
    Public FeatureDraw_Medium(5000) As FeatureDraw
    Public FeatureDraw_Small(10000) As FeatureDraw
    Public Feature_Large_Sticks(5000) As TVMesh
    Public Feature_Medium_Sticks(5000) As TVMesh
    Public Feature_Small_Sticks(10000) As TVMesh
    Public Feature_LandingSite_Sticks(6) As TVMesh
    Public TexLand(2) As Integer
    Public Bezels(10) As InstrumentPositions
    ''' <summary>
    ''' Created with New when the module loads, so these regression objects exist before any routine
    ''' reads them.
    ''' </summary>
    Public Reg1 As New RegressionObject
    Public Reg2 As New RegressionObject
    Public Reg3 As New RegressionObject
    Public RegPos1 As New RegressionObject
    Public RegPos2 As New RegressionObject
    Public RegPos3 As New RegressionObject
    '-----
    Public Const Pi As Decimal = 3.14159265358979D
    ''' <summary>
    ''' DegtoRad is Pi/180 and RadtoDeg is 180/Pi, held as Decimal; callers wrap products in CSng
    ''' where a Single is needed, as Draw_Ecliptic does.
    ''' </summary>
    Public Const DegtoRad As Decimal = 0.0174532925199433D
    Public Const RadtoDeg As Decimal = 57.2957795130823D
    Public Const HalfPi As Decimal = 1.5707963267949D
    Public Const TwoPi As Decimal = 6.28318530717959D
    '-----
    Public AscentOrbitalLineMiniState(60000) As MiniState
    Public PoweredLineInitialP63(6000) As ShipState
    Public PoweredLineInitialP64(6000) As ShipState
    Public PoweredLineInitialP12(6000) As ShipState
    Public ScoreData(10) As ScoreCard
    Public vData(100000) As VDataType
    Public ColCount(3) As Integer
    '---------------------------------------------------------------------------------------
    'reaction control system (RCS, or "little rockets" to aid in maneauvering
    '   Typically 16 RCS are in LM, 4 in each 4 quadrants, consistent names are used below
    '   All thrusters fire a common amount (param.f24)
    'Tried with all posible combinations, and even more so, some combinations were blocked
    'to prevent the user from pressing these keys and causing a major upset in 
    'translatory motion, even though they are a realistic option
    '* Some combinations could fire more rockets in each quadrant but a constant preasure
    '  is assumed, therefore, only one thruster is assigned to control the yaw/pitch or roll
    '  for any of the quadrants used.
    '* not every combination of rockets can be used with others firing. Therefore it will
    '  be impossible for some rockets to be used in the AGC logic
    Public PitchForeRCSAssign(16) As JetArrayAB
    Public PitchBackRCSAssign(16) As JetArrayAB
    Public YawLeftRCSAssign(16) As JetArrayAB
    Public YawRightRCSAssign(16) As JetArrayAB
    Public RollLeftRCSAssign(16) As JetArrayAB
    Public RollRightRCSAssign(16) As JetArrayAB
    Public TranslateUllage(16) As JetArrayAB
    Public TranslateUpPXRCSAssign(16) As JetArrayAB
    Public TranslateDownMXRCSAssign(16) As JetArrayAB
    Public TranslateLeftMYRCSAssign(16) As JetArrayAB
    Public TranslateRightPYRCSAssign(16) As JetArrayAB
    Public TranslateForwardPZRCSAssign(16) As JetArrayAB
    Public TranslateBackwardMZRCSAssign(16) As JetArrayAB
    Public Const GM As Decimal = 173140500000000D 'for lunar orbit
    '-----
    Public StarFileData(10000) As StarFiletype 'make sure to match up the version below
    ''' <summary>
    ''' StarData has the same bound as StarFileData, so each record read from the file has a
    ''' matching slot.
    ''' </summary>
    Public StarData(10000) As Startype
    Public Craters(9000) As LunarFeatureType
    Public Features(1000) As LunarFeatureType
    Public LandingSites(6) As LunarFeatureType
    Public PThrustAvg(50) As Single
    Public ScoreGraphActual(500) As TV_3DVECTOR
    Public ScoreGraphRegress(500) As TV_3DVECTOR
    Public ScoreGraphActualLT100(200) As TV_3DVECTOR
    Public VirtualCockpit_MeshList(100) As Integer
    Public LMDescent_MeshList(20) As Integer
    Public LMAscent_MeshList(20) As Integer
    Public CM_MeshList(20) As Integer
    Public MoonPiece(32) As TVMesh
    Public RCSPlume(16) As TVMesh
    Public FootMask(3) As TVMesh
    ''' <summary>
    ''' A two-dimensional grid of 41 by 21 points.
    ''' </summary>
    Public VertPoint(40, 20) As TV_3DVECTOR
    Public DockVerts(5) As TV_3DVECTOR
    Public DockEnd(5) As TV_3DVECTOR
    Public DockVertsBody(5) As TV_3DVECTOR
    Public DockCollide(4) As Integer
    Public Dist2Impact(4) As Decimal
    Public IntroPathNode(40) As TV_3DVECTOR
    Public VertexAlt(3) As Single
    Public ShipFoc(10) As TV_3DVECTOR
    Public ShadowXPoint(10) As TV_3DVECTOR
    Public ShadowZPoint(10) As TV_3DVECTOR
    Public ShadowXZPoint(10) As ShadowMat
    Public ChangeViewPoint(500) As TV_3DVECTOR
    Public ChangeViewRotation(500) As TV_3DVECTOR
    Public ChangeViewFrustram(500) As Single
    Public TitleDescription(15) As String
    Public ScenarioNames(20) As String
    Public NoAlt(20) As Short
    Public LandInfo(2) As LandInfoType
    Public BoulderArray(2000) As RockType
    Public BoulderDistance(2000) As Integer
    Public TexHelpInstruments(6) As Integer
    Public TexNums(13) As Integer
    Public TexRCSPlumes(5) As Integer
    Public TexFoilDebri(5) As Integer
    Public mat(2) As Integer
    Public MatRock(5) As Integer
    Public MatRockS(5) As Integer
    Public Verts(3) As TV_3DVECTOR
    Public VertsBody(3) As TV_3DVECTOR
    Public BoulderOffset(3) As Single
    Public PadTouch(3) As Boolean
    Public UserRock1D(1000) As UserRockType
    Public RollAverage(20) As Single
    Public PitchAverage(20) As Single
    Public YawAverage(20) As Single
    '-----
    '---------------------------------------------------------------------------------------
    '-----
    '-----
    '-----
    '-----
    '-----
    '-----
    '-----
    ''' <summary>
    ''' Gives the angle in radians between two vectors from their normalised dot product. If either
    ''' vector has zero length, the function returns the Decimal default of 0.
    ''' </summary>
    Public Function Angle2Vec3D(ByRef [vec1] As MTV3D65.TV_3DVECTOR, ByRef [vec2] As MTV3D65.TV_3DVECTOR) As Decimal
        Dim radLength1 As Single
        Dim radLength2 As Single
        Dim radProduct As Single
        ' The lengths and dot product are held as Singles and the arccosine is converted to
        ' Decimal on return, so precision is limited to Single.
        radLength1 = Math.TVVec3Length([vec1])
        radLength2 = Math.TVVec3Length([vec2])
        radProduct = Math.VDotProduct([vec1], [vec2])
        If radLength1 > 0 And radLength2 > 0 Then
            Angle2Vec3D = Math.ACos(radProduct / (radLength1 * radLength2))
        End If
    End Function
    ''' <summary>
    ''' Computes arccosine with the identity acos(x) = pi/2 - atan(x/sqrt(1-x²)), where 2*Atan(1)
    ''' supplies pi/2. For v = 0.5, Atan(-0.5/0.866) = -0.5236, plus 1.5708 gives 1.0472 (60
    ''' degrees). Inputs of 1 or more return 0, which is acos(1). On Error Resume Next makes any
    ''' runtime error continue with the next statement rather than raise.
    ''' </summary>
    Public Function ArcCos(ByRef v As Single) As Single
        On Error Resume Next
        Dim Tw As Decimal
        Dim x As Decimal
        x = v
        If x < 1 Then 'normally use x<=1, but Visual BASIC has an overload error so they said
            Tw = System.Math.Atan(-x / System.Math.Sqrt(-x * x + 1)) + 2 * System.Math.Atan(1) : ArcCos = Tw
        Else : ArcCos = 0
        End If
    End Function
    ''' <summary>
    ''' Picks the 3D point under the mouse. The mouse is unprojected at near depth 0.01 and far
    ''' depth 0.99 to make a ray, which is tested against the scene. The cursor mesh is placed at
    ''' the hit point, turned toward the far end, textured yellow when a label is requested and
    ''' white otherwise, and then rendered.
    ''' </summary>
    Public Sub Draw_Cursor_Pointer()
        Dim collision As TV_COLLISIONRESULT
        Dim Colision_Return_Vector As TV_3DVECTOR
        '-----
        'read the mouse position
        Dim Ray_Start_Point As TV_3DVECTOR
        Dim Ray_End_Point As TV_3DVECTOR
        Dim ResultToUse As Boolean
        ResultToUse = Math.Project2DPointTo3D(MouseX, MouseY, 0.01, Ray_Start_Point)
        ResultToUse = Math.Project2DPointTo3D(MouseX, MouseY, 0.99, Ray_End_Point)
        Scene.AdvancedCollision(Ray_Start_Point, Ray_End_Point, collision, 1, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
        If collision.bHasCollided Then
            ' When nothing is hit, this vector keeps the value it was declared with, and the
            ' cursor is placed there.
            Colision_Return_Vector = collision.vCollisionImpact
        End If
        Cursor_Pointer.SetPosition(Colision_Return_Vector.x, Colision_Return_Vector.y, Colision_Return_Vector.z)
        Cursor_Pointer.LookAtPoint(Ray_End_Point)
        ' The negative X and Z scales mirror the mesh on those axes, and 0.001 shrinks it to
        ' marker size.
        Cursor_Pointer.SetScale(-0.001, 0.001, -0.001)
        If DrawCursorLabel Then
            Cursor_Pointer.SetTexture(TexCursorYellow)
        Else
            Cursor_Pointer.SetTexture(TexCursorWhite)
        End If
        Cursor_Pointer.Render()
        If DrawCursorLabel = True Then
            ' Labels whose text begins with "Key" are not drawn, though the flag is still cleared
            ' below.
            If Left(CursorText, 3) <> "Key" Then
                Call Screen2DText.Action_BeginText()
                Dim BillboardPosition As TV_3DVECTOR = Cursor_Pointer.GetPosition
                Dim StringHeight, StringWidth As Single
                StringHeight = 0.01
                StringWidth = 0.01
                ' The label position comes from the cursor position and CameraLocation through
                ' Rescale, and is then raised 0.05 in y.
                BillboardPosition.x = Rescale(0, 1, BillboardPosition.x, CameraLocation.x, 0.1)
                BillboardPosition.y = Rescale(0, 1, BillboardPosition.y, CameraLocation.y, 0.1) + 0.05
                BillboardPosition.z = Rescale(0, 1, BillboardPosition.z, CameraLocation.z, 0.1)
                Screen2DText.TextureFont_DrawBillboardText(CursorText, BillboardPosition.x, BillboardPosition.y, BillboardPosition.z, UpgradeSupport.TVGlobals.RGBA(1, 1, 0.1, 1), LargeFont, StringHeight, StringWidth)
                Call Screen2DText.Action_EndText()
            End If
            ' The flag is cleared on every labelled call, so the label shows only in frames where
            ' other code sets DrawCursorLabel again.
            DrawCursorLabel = False
        End If
    End Sub
    ''' <summary>
    ''' Computes arcsine as atan(x/sqrt(1-x²)). For v = 0.5, Atan(0.5774) gives 0.5236 (30 degrees).
    ''' Inputs of 1 or more return 0 rather than pi/2.
    ''' </summary>
    Public Function ArcSin(ByRef v As Single) As Single
        '-----
        On Error Resume Next
        Dim Tw As Decimal
        Dim x As Decimal
        x = v
        If x < 1 Then
            Tw = System.Math.Atan(x / System.Math.Sqrt(-x * x + 1)) : ArcSin = Tw
        Else : ArcSin = 0
        End If
    End Function
    ''' <summary>
    ''' Keeps running means of publicFPS for two view groups, cockpit/virtual and spot/ground. Each
    ''' active group adds one sample per call: frames of 30 and 60 give a sum of 90 over 2 and a
    ''' mean of 45.
    ''' </summary>
    Public Sub Average_FPS_per_view()
        If CockpitView = True Or VirtualView = True Then
            AverageCockpitViewFPSTotal += 1
            ' The count is raised before this check, so once it passes 2,000,000 the sub returns
            ' at once. Returning here also skips the spot-view branch and the fallbacks below.
            If AverageCockpitViewFPSTotal > 2000000 Then Exit Sub
            AverageCockpitViewFPSSum += publicFPS
            AverageCockpitViewFPS = AverageCockpitViewFPSSum / AverageCockpitViewFPSTotal
        End If
        If SpotView = True Or GroundView = True Then
            AverageSpotViewFPSTotal += 1
            If AverageSpotViewFPSTotal > 2000000 Then Exit Sub
            AverageSpotViewFPSSum += publicFPS
            AverageSpotViewFPS = AverageSpotViewFPSSum / AverageSpotViewFPSTotal
        End If
        ' A group with no samples yet shows the current FPS instead of an undefined mean.
        If AverageCockpitViewFPSTotal = 0 Then AverageCockpitViewFPS = publicFPS
        If AverageSpotViewFPSTotal = 0 Then AverageSpotViewFPS = publicFPS
        Exit Sub
    End Sub
    ''' <summary>
    ''' For each of the four Verts points, casts a ray to the point 5 units straight below it and
    ''' runs an accurate scene collision test along it.
    ''' </summary>
    Public Sub Boulder_Collision_Test()
        Dim collision As TV_COLLISIONRESULT
        ' Collision result instance this can also be false
        Dim vectors(3) As TV_3DVECTOR
        ' "downward" vector calculated below.
        Dim i As Integer
        For i = 0 To 3
            vectors(i) = Verts(i)
            vectors(i).y = vectors(i).y - 5
            Scene.AdvancedCollision(Verts(i), vectors(i), collision, 1, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
            If collision.bHasCollided Then
            End If
        Next
    End Sub
    ''' <summary>
    ''' Scans samples 1 to nsamp, skipping index 0, and keeps the smallest and largest Radius above
    ''' MoonRadius. Both are then scaled by FtPerPixel. For radii 1000, 1100 and 1050 with
    ''' MoonRadius 900, the periapsis is 1000 and the apoapsis is 1100 before scaling. If no sample
    ''' is above MoonRadius, the ±100000000 starting values are what get scaled and returned.
    ''' </summary>
    Public Sub Calculate_Aposis_Periopis(ByRef sdata() As MiniState, ByRef nsamp As Integer, ByRef aAposis As Single, ByRef aPeriop As Single)
        Dim i As Integer
        aPeriop = 100000000
        aAposis = -100000000
        For i = 1 To nsamp
            If sdata(i).Radius > MoonRadius Then
                If sdata(i).Radius < aPeriop Then
                    aPeriop = sdata(i).Radius
                End If
                If sdata(i).Radius > aAposis Then
                    aAposis = sdata(i).Radius
                End If
            End If
        Next i
        aPeriop = aPeriop * FtPerPixel
        aAposis = aAposis * FtPerPixel
    End Sub
    ''' <summary>
    ''' Each input is a number followed by one hemisphere letter, in either case. West longitudes
    ''' become 2π minus the angle, so longitude lands in 0 to 2π, and south latitudes become
    ''' negative. For "45.5W", 45.5 × 0.017453292 = 0.7941, and 6.2831855 - 0.7941 = 5.4891. A
    ''' letter other than E/W or N/S leaves that output unchanged.
    ''' </summary>
    Public Sub Calculate_Radians_from_Lat_Long(ByRef LatIn As String, ByRef LongIn As String, ByRef LatOut As Single, ByRef LongOut As Single)
        Dim Lat As String
        Dim LatDegree As Single
        Dim Long_Renamed As String
        Dim LongDegree As Single
        Lat = UCase(Right(LatIn, 1))
        Long_Renamed = UCase(Right(LongIn, 1))
        LatDegree = CSng(Left(LatIn, Len(LatIn) - 1))
        LongDegree = CSng(Left(LongIn, Len(LongIn) - 1))
        Select Case Long_Renamed
            Case "E" : LongOut = LongDegree * 0.017453292F
            Case "W" : LongOut = 6.2831855F - LongDegree * 0.017453292F
        End Select
        Select Case Lat
            Case "N" : LatOut = LatDegree * 0.017453292F
            Case "S" : LatOut = -LatDegree * 0.017453292F
        End Select
    End Sub
    ''' <summary>
    ''' Stops pitch and roll rates and horizontal velocity, and sets the landed, stationary, crashed
    ''' and engine-kill flags. It records which cockpit or virtual sub-view was active before
    ''' Change_View switches to SpotView2. It then plays the explosion sound when sound is on,
    ''' resets both crater debris meshes and starts the explosion timer.
    ''' </summary>
    Public Sub Crash()
        AngVelPitch.AngVel = 0
        AngVelRoll.AngVel = 0
        VelocityX = 0
        VelocityZ = 0
        Landed = True
        ReplayOn = False
        DescentStationary = True
        Crashed = True
        KillEngine = True
        ' Every return flag is cleared first, so after the checks below only flags for views
        ' enabled at crash time remain set.
        CockpitViewReturn1 = False
        CockpitViewReturn2 = False
        CockpitViewReturn3 = False
        VirtualViewReturn1 = False
        VirtualViewReturn2 = False
        VirtualViewReturn3 = False
        If CockpitView = True And StartFlying = True Then
            If CockpitView1.Enabled Then
                CockpitViewReturn1 = True
            End If
            If CockpitView2.Enabled Then
                CockpitViewReturn2 = True
            End If
            If CockpitView3.Enabled Then
                CockpitViewReturn3 = True
            End If

        End If
        If VirtualView = True And StartFlying = True Then
            If VirtualView1.Enabled Then
                VirtualViewReturn1 = True
            End If
            If VirtualView2.Enabled Then
                VirtualViewReturn2 = True
            End If
            If VirtualView3.Enabled Then
                VirtualViewReturn3 = True
            End If
            ' Both help views record into VirtualViewReturn3, the same flag as VirtualView3.
            If VirtualViewHelp1.Enabled Then
                VirtualViewReturn3 = True
            End If
            If VirtualViewHelp2.Enabled Then
                VirtualViewReturn3 = True
            End If

        End If

        Call Change_View(SpotView2)

        If Soundit Then
            Call Start_Play(SndBoom)
        End If
        CraterMatNum = 100
        CraterDebri.SetScale(-0.025, 0.025, -0.025)
        CraterDebri.SetRotation(0, 0, 0)
        CraterDebriDescent.SetScale(-0.025, 0.025, -0.025)
        CraterDebriDescent.SetRotation(0, 0, 0)
        Main_Display.TimerExplosion.Enabled = True

        Exit Sub
    End Sub
    ''' <summary>
    ''' Remaps an axis reading on 0 to 1 with a centred dead zone of width dz. Readings inside the
    ''' zone output 0.5, and the ranges on either side are stretched linearly to 0–0.5 and 0.5–1.
    ''' With dz = 0.2, the zone is 0.4 to 0.6: 0.2 maps to 0.25, 0.45 to 0.5 and 0.8 to 0.75. With
    ''' dz = 0 the mapping is unchanged, and a dz below 1 keeps both divisors positive.
    ''' </summary>
    Public Function Dead_Zone_Correction(ByRef dz As Single, ByRef AxisIn As Single) As Single
        Dim DZLowPoint As Single
        Dim DZHighPoint As Single
        Dim LowMult As Single
        Dim HighMult As Single
        Dim AxisOut As Single
        DZLowPoint = 0.5 - dz / 2
        DZHighPoint = 0.5 + dz / 2
        If AxisIn <= 0.5 Then
            LowMult = AxisIn / DZLowPoint
            If LowMult > 1 Then LowMult = 1
            AxisOut = LowMult * 0.5
        Else
            HighMult = (AxisIn - DZHighPoint) / (1 - DZHighPoint)
            If HighMult < 0 Then HighMult = 0
            AxisOut = 0.5 + HighMult * 0.5
        End If
        Dead_Zone_Correction = AxisOut
    End Function
    ''' <summary>
    ''' Returns Angle2 - Angle1 for differences within ±Pi. For 1 and 0.5 it returns -0.5. When the
    ''' raw difference exceeds +Pi, this branch gives TwoPi minus it, which is positive. As a
    ''' result, after negation both wrap cases return a negative value: (0.1, 6.2) and (6.2, 0.1)
    ''' both give -0.1832.
    ''' </summary>
    Public Function Difference_of_two_Angles(ByRef Angle1 As Single, ByRef Angle2 As Single) As Single
        Dim WrkAngle1 As Decimal
        Dim WrkAngle2 As Decimal
        Dim WrkAngle3 As Decimal
        Dim DiffAngle As Single
        WrkAngle1 = Angle1
        WrkAngle2 = Angle2
        WrkAngle3 = Angle1 - Angle2
        If Abs(WrkAngle3) > Pi Then
            If WrkAngle3 < 0 Then
                WrkAngle3 = WrkAngle3 + TwoPi
            Else
                WrkAngle3 = TwoPi - WrkAngle3
            End If
        End If
        DiffAngle = -WrkAngle3
        Difference_of_two_Angles = DiffAngle
    End Function
    ''' <summary>
    ''' Same as Difference_of_two_Angles, except that the positive wrap is negated. The result is
    ''' Angle2 - Angle1 wrapped into ±Pi with its sign kept: (6.2, 0.1) gives +0.1832 and (0.1, 6.2)
    ''' gives -0.1832.
    ''' </summary>
    Public Function Difference_of_two_Angles_Direction(ByRef Angle1 As Single, ByRef Angle2 As Single) As Single
        Dim WrkAngle1 As Decimal
        Dim WrkAngle2 As Decimal
        Dim WrkAngle3 As Decimal
        Dim DiffAngle As Single
        WrkAngle1 = Angle1
        WrkAngle2 = Angle2
        WrkAngle3 = Angle1 - Angle2
        If Abs(WrkAngle3) > Pi Then
            If WrkAngle3 < 0 Then
                WrkAngle3 = WrkAngle3 + TwoPi
            Else
                WrkAngle3 = TwoPi - WrkAngle3
                WrkAngle3 = -WrkAngle3
            End If
        End If
        DiffAngle = -WrkAngle3
        Difference_of_two_Angles_Direction = DiffAngle
    End Function
    ''' <summary>
    ''' Draws a reference grid on a sphere of radius 5000 around ZeroVector, with points moved into
    ''' world space by the StarField mesh's transform so the grid turns with the stars. After
    ''' drawing, the arrow keys nudge EarthAngle by half a degree per call, the angles are shown in
    ''' degrees, and EarthPosition is recomputed.
    ''' </summary>
    Public Sub Draw_Ecliptic()
        Dim WrkAngle1 As Single
        Dim WrkAngle2 As Single
        Dim j As Integer
        Dim k As Integer
        Dim XLine1 As TV_3DVECTOR
        Dim XLine2 As TV_3DVECTOR
        Dim DrawColor As Integer
        DrawColor = UpgradeSupport.TVGlobals.RGBA(1, 1, 0, 1)
        Call Screen2DImmediate.Action_Begin2D()
        ' Thirteen circles of latitude, from -90 to 90 in 15-degree steps, each made of 180
        ' two-degree segments. The 30-degree circle is red and the rest are yellow.
        For j = -90 To 90 Step 15
            If j = 30 Then
                DrawColor = UpgradeSupport.TVGlobals.RGBA(1, 0, 0, 1)
            Else
                DrawColor = UpgradeSupport.TVGlobals.RGBA(1, 1, 0, 1)

            End If
            ' Each segment runs from k to k+2, so the last one, 358 to 360, closes the circle.
            For k = 0 To 358 Step 2
                WrkAngle1 = CSng(DegtoRad * k)
                WrkAngle2 = CSng(DegtoRad * j)
                XLine1 = Math.MoveAroundPoint(ZeroVector, 5000, WrkAngle1, WrkAngle2)
                XLine1 = StarField.GetWorldPosition(XLine1) '<--- use this to transform mesh points to world coordinates
                WrkAngle1 = CSng(DegtoRad * (k + 2))
                WrkAngle2 = CSng(DegtoRad * j)
                XLine2 = Math.MoveAroundPoint(ZeroVector, 5000, WrkAngle1, WrkAngle2)
                XLine2 = StarField.GetWorldPosition(XLine2) '<--- use this to transform mesh points to world coordinates
                Call Screen2DImmediate.Draw_Line3D(XLine1.x, XLine1.y, XLine1.z, XLine2.x, XLine2.y, XLine2.z, DrawColor)
            Next k
        Next j
        ' k steps through 0, 2, …, 22 and 360*k/24 turns that into twelve meridians 30 degrees
        ' apart. The k = 0 meridian is green and the rest are blue.
        For k = 0 To 22 Step 2
            If k = 0 Then
                DrawColor = UpgradeSupport.TVGlobals.RGBA(0, 1, 0, 1)
            Else
                DrawColor = UpgradeSupport.TVGlobals.RGBA(0, 0, 1, 1)
            End If
            ' Each meridian is built from 15-degree segments from j to j+15, so starting at 75 the
            ' last segment reaches 90.
            For j = -90 To 75 Step 15
                WrkAngle1 = CSng(DegtoRad * 360 * k / 24)
                WrkAngle2 = CSng(DegtoRad * j)
                XLine1 = Math.MoveAroundPoint(ZeroVector, 5000, WrkAngle1, WrkAngle2)
                XLine1 = StarField.GetWorldPosition(XLine1) '<--- use this to transform mesh points to world coordinates
                WrkAngle1 = CSng(DegtoRad * 360 * k / 24)
                WrkAngle2 = CSng(DegtoRad * (j + 15))
                XLine2 = Math.MoveAroundPoint(ZeroVector, 5000, WrkAngle1, WrkAngle2)
                XLine2 = StarField.GetWorldPosition(XLine2) '<--- use this to transform mesh points to world coordinates
                Call Screen2DImmediate.Draw_Line3D(XLine1.x, XLine1.y, XLine1.z, XLine2.x, XLine2.y, XLine2.z, DrawColor)
            Next j
        Next k
        Call Screen2DImmediate.Action_End2D()

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_DOWN) Then
            EarthAngle.Vangle = EarthAngle.Vangle - DegtoRad * 0.5
        End If
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_UP) Then
            EarthAngle.Vangle = EarthAngle.Vangle + DegtoRad * 0.5
        End If
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFT) Then
            EarthAngle.Hangle = EarthAngle.Hangle - DegtoRad * 0.5
        End If
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RIGHT) Then
            EarthAngle.Hangle = EarthAngle.Hangle + DegtoRad * 0.5
        End If
        Call ScreenBuf("Vert", EarthAngle.Vangle * RadtoDeg, -1, -1, BLACK, 0, 0)
        Call ScreenBuf("Horz", EarthAngle.Hangle * RadtoDeg, -1, -1, BLACK, 0, 0)
        ' EarthPosition is rebuilt every call from the current EarthAngle, so a key change moves
        ' it in the same frame.
        EarthPosition = Math.MoveAroundPoint(ZeroVector, EarthAngle.Radius, EarthAngle.Hangle, EarthAngle.Vangle)

    End Sub


End Module
