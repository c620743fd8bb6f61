' Draws the lunar map feature markers (small, medium and large craters and six landing sites) as
' coloured sticks with billboard labels that fade with camera distance. It also renders the
' joystick preview of the LM into a form's picture box, draws orbital and powered-flight
' trajectory segments offset from a reference point, and takes the difference of two ship
' positions. The last routine steps the FDAI ball toward its requested attitude at a limited rate.
' The routines share module-level globals such as camera locations, ReferenceLocation,
' JoystickData and the AngVel records. Draw_Features keeps Static counters between calls, so it
' must be called once per frame. FDAI_Calibrate_Main must be called repeatedly until it clears
' FDAICalibrate.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.DirectX
Imports Microsoft.DirectX.DirectInput
Imports System
Imports System.Math
Imports MTV3D65
Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility
Partial Module Global_Renamed

    ''' <summary>
    ''' Each feature size keeps two index lists in Static arrays. One list is filled over several
    ''' frames by testing a slice of features per frame, while the other, completed on the previous
    ''' full pass, is drawn. The roles swap when a pass reaches the end of the feature array.
    ''' </summary>
    Sub Draw_Features()

        Dim Pos3d As TV_3DVECTOR, i As Integer
        Static Holder_Small(5000) As Integer
        Static Holder_Small_Reserve(5000) As Integer
        Static Holder_Medium(5000) As Integer
        Static Holder_Medium_Reserve(5000) As Integer
        Static Holder_Large(5000) As Integer
        Static Holder_Large_Reserve(5000) As Integer
        Static ChL, ChLC, ChLR As Integer
        Static LBS, LBL As Boolean
        Static ChM, ChMC, ChMR As Integer
        Static MBS, MBL As Boolean
        Static ChS, ChSC, ChSR As Integer
        Static SBS, SBL As Boolean

        Dim field_of_view_multiplier As Single
        Dim alp As Single
        Dim AlphaTemp As Single
        Dim DistanceTemp As Single
        Dim Plimit(6) As Integer
        Dim HolderP(6) As Integer

        ' Scales the visibility ranges by how far the camera is from the origin, clamped to
        ' 0.01..1. For example, a camera 250000 units out gives 0.5, so MaxR becomes 2 for small,
        ' 5 for medium and 7 for large features.
        field_of_view_multiplier = Math.TVVec3Length(CameraLocation) / 500000
        If field_of_view_multiplier < 0.01 Then field_of_view_multiplier = 0.01
        If field_of_view_multiplier > 1 Then field_of_view_multiplier = 1
        ' On the first call both Static flags are False, so the first pass fills the main holder
        ' list and draws the (still empty) reserve list.
        If LBS = False And LBL = False Then LBS = True
        If MBS = False And MBL = False Then MBS = True
        If SBS = False And SBL = False Then SBS = True

        ' The common scale for sticks and label sizes; it shrinks as CamScl grows.
        Dim SCl As Single = 1.0! * MoonCrustScale / CamScl
        Dim I2 As Integer
        Dim vPos As TV_3DVECTOR
        Dim PosX As Single, PosY As Single, Int3 As Integer
        Dim DoSmall1, DoSmall2 As Boolean,
            DoMedium1, DoMedium2,
            DoLarge1, DoLarge2 As Boolean
        Dim W!, X!, Y!, Z!
        Dim Int1 As Integer
        Dim MaxR As Single
        Dim Col1 As Single, Col2 As Single, Col3 As Single

        'SMALL

        'reduce processing load. check ~150 craters per frame
        i = ChS
        ' The loop covers indices ChS through ChS+150 inclusive, which is 151 features, matching
        ' the +151 advance below. It stops early at the last feature.
        Do
            ' The world matrix is refreshed before the vertex is read, so GetWorldPosition uses
            ' the stick's current transform.
            Feature_Small_Sticks(i).ForceMatrixUpdate()
            ' Vertex 9 of the stick mesh is the anchor for the label; only its local position is
            ' used, and the other outputs are discarded.
            Feature_Small_Sticks(i).GetVertex(9, vPos.x, vPos.y, vPos.z, X, Y, Z, W, Col1, Col3, Col2, Int1)
            Pos3d = Feature_Small_Sticks(i).GetWorldPosition(vPos)

            ' The world distance is converted to the same units as MaxR by multiplying by CamScl
            ' and dividing by 500000.
            DistanceTemp = CamScl * Math.GetDistanceVec3D(PlanetaryCameraLocation, Pos3d) / 500000.0!
            MaxR = 4 * field_of_view_multiplier

            If DistanceTemp < MaxR Then
                If DistanceTemp < 0.0! Then DistanceTemp = 0.0!
                ' The fade is computed by Rescale from MaxR and 0.6*MaxR as input bounds and 0..1
                ' as output bounds, evaluated at the current distance.
                alp = Global_Renamed.Rescale(MaxR, CType(0.6 * MaxR, Single), 0.0!, 1.0!, DistanceTemp)
                ' SBS selects which list this pass fills. The label data is stored in
                ' FeatureDraw_Small now, so drawing later needs no recomputation.
                If SBS Then
                    Holder_Small(ChSC) = i
                    FeatureDraw_Small(i).LabelLocation = Pos3d
                    FeatureDraw_Small(i).TextSizeMult = 5
                    FeatureDraw_Small(i).Alpha = alp
                    ChSC = ChSC + 1
                    ' Holds the count at the last array slot (5000), so a very long pass keeps
                    ' overwriting index 5000 instead of running past the array.
                    If ChSC > 5000 Then ChSC = 5000
                    DoSmall1 = False : DoSmall2 = True
                Else
                    Holder_Small_Reserve(ChSR) = i
                    FeatureDraw_Small(i).LabelLocation = Pos3d
                    FeatureDraw_Small(i).TextSizeMult = 5
                    FeatureDraw_Small(i).Alpha = alp
                    ChSR = ChSR + 1
                    If ChSR > 5000 Then ChSR = 5000
                    DoSmall1 = True : DoSmall2 = False
                End If
            Else
                ' Both branches set the Do flags from SBS alone, so after the loop they mean "draw
                ' the list not being filled", whether or not any feature was in range.
                If SBS Then
                    DoSmall1 = False : DoSmall2 = True
                Else
                    DoSmall1 = True : DoSmall2 = False
                End If
            End If
            i = i + 1
        Loop Until i > ChS + 150 Or i > CnumFS - 1
        ' The pass has reached the last feature. The slice restarts at 0 and SBS/SBL swap, but the
        ' Do flags still point at the list finished earlier, so it is drawn one last time this
        ' frame.
        If i > CnumFS - 1 Then
            ChS = 0 : i = 0
            If SBS Then
                SBS = False
                SBL = True
                DoSmall1 = False : DoSmall2 = True
            Else
                SBL = False
                SBS = True
                DoSmall1 = True : DoSmall2 = False
            End If
        Else
            ' Moves to the next 151-feature slice for the following frame.
            ChS = ChS + 151
            i = ChS
        End If

        'SBL:=Holder_Small_Reserve, SBS:= Holder_Small
        If DoSmall2 = True And ChSR > 0 Then
            ' Draws the reserve list, which was completed on the previous pass while Holder_Small
            ' is being filled.
            For I2 = 0 To ChSR - 1
                Int3 = Holder_Small_Reserve(I2)
                AlphaTemp = FeatureDraw_Small(Int3).Alpha
                Feature_Small_Sticks(Int3).SetColor(UpgradeSupport.TVGlobals.RGBA(0.6, 0.6, 1.0, AlphaTemp))
                Feature_Small_Sticks(Int3).SetScale(SCl, SCl, SCl)
                Feature_Small_Sticks(Int3).Render()
                'label
                Screen2DText.Action_BeginText()
                Pos3d = FeatureDraw_Small(Int3).LabelLocation
                PosX = 3.0 / 100.0 * SCl
                PosY = 3.0 / 100.0 * SCl
                Screen2DText.TextureFont_DrawBillboardText(FeatureDraw_Small(Int3).Text, Pos3d.x, Pos3d.y, Pos3d.z, UpgradeSupport.TVGlobals.RGBA(0.6, 0.6, 1.0, AlphaTemp), LargeFont, PosX, PosY)
                Screen2DText.Action_EndText()
            Next I2
            ' ChS is 0 only on the frame a pass wrapped. The reserve count is cleared then because
            ' the swapped flags make the reserve the list filled next.
            If ChS = 0 Then ChSR = 0
        End If

        ' This is the mirror case: Holder_Small is drawn while the reserve fills, and its count is
        ' cleared on the wrap frame.
        If DoSmall1 = True And ChSC > 0 Then
            For I2 = 0 To ChSC - 1
                Int3 = Holder_Small(I2)
                AlphaTemp = FeatureDraw_Small(Int3).Alpha
                Feature_Small_Sticks(Int3).SetColor(UpgradeSupport.TVGlobals.RGBA(0.6, 0.6, 1.0, AlphaTemp))
                Feature_Small_Sticks(Int3).SetScale(SCl, SCl, SCl)
                Feature_Small_Sticks(Int3).Render()
                'label
                Screen2DText.Action_BeginText()
                Pos3d = FeatureDraw_Small(Int3).LabelLocation
                PosX = 3.0 / 100.0 * SCl
                PosY = 3.0 / 100.0 * SCl
                Screen2DText.TextureFont_DrawBillboardText(FeatureDraw_Small(Int3).Text, Pos3d.x, Pos3d.y, Pos3d.z, UpgradeSupport.TVGlobals.RGBA(0.6, 0.6, 1.0, AlphaTemp), LargeFont, PosX, PosY)
                Screen2DText.Action_EndText()
            Next I2
            If ChS = 0 Then ChSC = 0
        End If

        'MEDIUM

        i = ChM
        ' Medium features use the same two-list scheme, with a slice of 51 per frame (ChM to
        ' ChM+50) and no matrix refresh before reading the vertex.
        Do
            Feature_Medium_Sticks(i).GetVertex(9, vPos.x, vPos.y, vPos.z, X, Y, Z, W, Col1, Col3, Col2, Int1)
            Pos3d = Feature_Medium_Sticks(i).GetWorldPosition(vPos)

            DistanceTemp = CamScl * Math.GetDistanceVec3D(PlanetaryCameraLocation, Pos3d) / 500000.0!
            ' With the multiplier at 1, medium features stay visible out to 10 distance units,
            ' against 4 for small and 14 for large.
            MaxR = 10 * field_of_view_multiplier
            If DistanceTemp < MaxR Then
                alp = Global_Renamed.Rescale(MaxR, CType(MaxR * 0.8, Single), 0.0!, 1.0!, DistanceTemp)
                If MBS Then
                    Holder_Medium(ChMC) = i
                    FeatureDraw_Medium(i).LabelLocation = Pos3d
                    FeatureDraw_Medium(i).TextSizeMult = 5
                    FeatureDraw_Medium(i).Alpha = alp
                    ChMC = ChMC + 1
                    DoMedium1 = False : DoMedium2 = True
                Else
                    Holder_Medium_Reserve(ChMR) = i
                    FeatureDraw_Medium(i).LabelLocation = Pos3d
                    FeatureDraw_Medium(i).TextSizeMult = 5
                    FeatureDraw_Medium(i).Alpha = alp
                    ChMR = ChMR + 1
                    DoMedium1 = True : DoMedium2 = False
                End If
            Else
                If MBS Then
                    DoMedium1 = False : DoMedium2 = True
                Else
                    DoMedium1 = True : DoMedium2 = False
                End If
            End If
            i = i + 1
        Loop Until i > ChM + 50 Or i > CnumFM - 1
        If i > CnumFM - 1 Then
            ChM = 0 : i = 0
            If MBS Then
                MBS = False
                MBL = True
                DoMedium1 = False : DoMedium2 = True
            Else
                MBL = False
                MBS = True
                DoMedium1 = True : DoMedium2 = False
            End If
        Else
            ' Advances by 51, the size of the slice just tested.
            ChM = ChM + 51
            i = ChM
        End If

        ' No count guard is needed here, because For 0 To -1 does not run when the reserve list is
        ' empty.
        If DoMedium2 Then
            For I2 = 0 To ChMR - 1
                Int3 = Holder_Medium_Reserve(I2)
                AlphaTemp = FeatureDraw_Medium(Int3).Alpha
                Feature_Medium_Sticks(Int3).SetColor(UpgradeSupport.TVGlobals.RGBA(0.3, 1.0, 0.3, AlphaTemp))
                Feature_Medium_Sticks(Int3).SetScale(SCl, SCl, SCl)
                Feature_Medium_Sticks(Int3).Render()
                'label
                Screen2DText.Action_BeginText()
                Pos3d = FeatureDraw_Medium(Int3).LabelLocation
                PosX = 10.0 / 100.0 * SCl
                PosY = 10.0 / 100.0 * SCl
                Screen2DText.TextureFont_DrawBillboardText(FeatureDraw_Medium(Int3).Text, Pos3d.x, Pos3d.y, Pos3d.z, UpgradeSupport.TVGlobals.RGBA(0.3, 1.0, 0.3, AlphaTemp), LargeFont, PosX, PosY)
                Screen2DText.Action_EndText()
            Next I2
            ' Cleared only on the wrap frame, as with the small lists.
            If ChM = 0 Then ChMR = 0
        End If
        If DoMedium1 Then
            For I2 = 0 To ChMC - 1
                Int3 = Holder_Medium(I2)
                AlphaTemp = FeatureDraw_Medium(Int3).Alpha
                Feature_Medium_Sticks(Int3).SetColor(UpgradeSupport.TVGlobals.RGBA(0.3, 1.0, 0.3, AlphaTemp))
                Feature_Medium_Sticks(Int3).SetScale(SCl, SCl, SCl)
                Feature_Medium_Sticks(Int3).Render()
                'label
                Screen2DText.Action_BeginText()
                Pos3d = FeatureDraw_Medium(Int3).LabelLocation
                PosX = 10.0 / 100.0 * SCl
                PosY = 10.0 / 100.0 * SCl
                Screen2DText.TextureFont_DrawBillboardText(FeatureDraw_Medium(Int3).Text, Pos3d.x, Pos3d.y, Pos3d.z, UpgradeSupport.TVGlobals.RGBA(0.3, 1.0, 0.3, AlphaTemp), LargeFont, PosX, PosY)
                Screen2DText.Action_EndText()
            Next I2
            If ChM = 0 Then ChMC = 0
        End If

        'LARGE

        i = ChL
        Do
            ' The scale is applied before the vertex is read, so the label anchor returned by
            ' GetWorldPosition reflects the current SCl.
            Feature_Large_Sticks(i).SetScale(SCl, SCl, SCl)
            Feature_Large_Sticks(i).GetVertex(9, vPos.x, vPos.y, vPos.z, X, Y, Z, W, Col1, Col3, Col2, Int1)
            Pos3d = Feature_Large_Sticks(i).GetWorldPosition(vPos)


            DistanceTemp = CamScl * Math.GetDistanceVec3D(PlanetaryCameraLocation, Pos3d) / 500000.0!
            MaxR = 14 * field_of_view_multiplier 'multiplier in km for Surface_Altitude

            If DistanceTemp < MaxR Then  'inside fade nearest maximum range
                ' The fade bounds here are MaxR and 0.85*MaxR, a narrower band than the 0.6 used
                ' for small features.
                alp = Global_Renamed.Rescale(MaxR, CType(MaxR * 0.85, Single), 0.0!, 1.0!, DistanceTemp)
                If LBS Then
                    Holder_Large(ChLC) = i
                    FeatureDraw_Large(i).LabelLocation = Pos3d
                    FeatureDraw_Large(i).TextSizeMult = 5
                    FeatureDraw_Large(i).Alpha = alp
                    ChLC = ChLC + 1
                    DoLarge1 = False : DoLarge2 = True
                Else
                    Holder_Large_Reserve(ChLR) = i
                    FeatureDraw_Large(i).LabelLocation = Pos3d
                    FeatureDraw_Large(i).TextSizeMult = 5
                    FeatureDraw_Large(i).Alpha = alp
                    ChLR = ChLR + 1
                    DoLarge1 = True : DoLarge2 = False
                End If
            Else 'outside of maximum range
                If LBS Then
                    DoLarge1 = False : DoLarge2 = True
                Else
                    DoLarge1 = True : DoLarge2 = False
                End If
            End If
            i = i + 1
        Loop Until i > ChL + 50 Or i > CnumFL - 1
        If i > CnumFL - 1 Then
            ChL = 0 : i = 0
            If LBS Then
                LBS = False : LBL = True
                DoLarge1 = False : DoLarge2 = True
            Else
                LBL = False : LBS = True
                DoLarge1 = True : DoLarge2 = False
            End If
        Else
            ' Large features also advance 51 per frame, matching the ChL+50 loop bound.
            ChL = ChL + 51
            i = ChL
        End If

        ' The large lists are drawn in yellow, with labels at 15% of SCl against 3% for small and
        ' 10% for medium.
        If DoLarge2 Then

            For I2 = 0 To ChLR - 1
                Int3 = Holder_Large_Reserve(I2)
                AlphaTemp = FeatureDraw_Large(Int3).Alpha
                Feature_Large_Sticks(Int3).SetColor(UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 0.1, AlphaTemp))
                Feature_Large_Sticks(Int3).SetScale(SCl, SCl, SCl)
                Feature_Large_Sticks(Int3).Render()
                'label
                Screen2DText.Action_BeginText()
                Pos3d = FeatureDraw_Large(Int3).LabelLocation
                PosX = 15.0 / 100.0 * SCl
                PosY = 15.0 / 100.0 * SCl
                Screen2DText.TextureFont_DrawBillboardText(FeatureDraw_Large(Int3).Text, Pos3d.x, Pos3d.y, Pos3d.z, UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 0.1, AlphaTemp), LargeFont, PosX, PosY)
                Screen2DText.Action_EndText()
            Next I2
            If ChL = 0 Then ChLR = 0
        End If
        If DoLarge1 Then

            For I2 = 0 To ChLC - 1
                Int3 = Holder_Large(I2)
                AlphaTemp = FeatureDraw_Large(Int3).Alpha
                Feature_Large_Sticks(Int3).SetColor(UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 0.1, AlphaTemp))
                Feature_Large_Sticks(Int3).SetScale(SCl, SCl, SCl)
                Feature_Large_Sticks(Int3).Render()
                'label
                Screen2DText.Action_BeginText()
                Pos3d = FeatureDraw_Large(Int3).LabelLocation
                PosX = 15.0 / 100.0 * SCl
                PosY = 15.0 / 100.0 * SCl
                Screen2DText.TextureFont_DrawBillboardText(FeatureDraw_Large(Int3).Text, Pos3d.x, Pos3d.y, Pos3d.z, UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 0.1, AlphaTemp), LargeFont, PosX, PosY)
                Screen2DText.Action_EndText()
            Next I2
            ' Cleared only on the wrap frame, so the count restarts for the pass that fills
            ' Holder_Large next.
            If ChL = 0 Then ChLC = 0
        End If

        'LandingSite

        For i = 0 To 5

            ' The six landing sites are tested every frame with no slicing. Each stick is reset to
            ' the origin at the current scale before its anchor vertex is read.
            Feature_LandingSite_Sticks(i).SetScale(SCl, SCl, SCl)
            Feature_LandingSite_Sticks(i).SetPosition(0, 0, 0)
            Feature_LandingSite_Sticks(i).GetVertex(9, vPos.x, vPos.y, vPos.z, X, Y, Z, W, Col1, Col3, Col2, Int1)
            Pos3d = Feature_LandingSite_Sticks(i).GetWorldPosition(vPos)

            ' The divisor here is 5000000, ten times the one used for craters, so a landing site
            ' stays in range at ten times the distance for the same MaxR.
            DistanceTemp = CamScl * Math.GetDistanceVec3D(PlanetaryCameraLocation, Pos3d) / 5000000.0!
            MaxR = 14 * field_of_view_multiplier 'multiplier in km for average elevation
            ' Landing sites are drawn immediately in red; they are not queued into holder lists.
            If DistanceTemp < MaxR Then  'inside maximum range
                alp = Global_Renamed.Rescale(MaxR, CType(MaxR * 0.85, Single), 0.0!, 1.0!, DistanceTemp)
                Feature_LandingSite_Sticks(i).SetColor(UpgradeSupport.TVGlobals.RGBA(1.0, 0, 0, alp))
                Feature_LandingSite_Sticks(i).Render()

                Screen2DText.Action_BeginText()
                PosX = 20.0 / 100.0 * SCl
                PosY = 20.0 / 100.0 * SCl
                Screen2DText.TextureFont_DrawBillboardText(FeatureDraw_LandingSites(i).Text, Pos3d.x, Pos3d.y, Pos3d.z, UpgradeSupport.TVGlobals.RGBA(1.0, 0, 0, alp), LargeFont, PosX, PosY)
                Screen2DText.Action_EndText()
            End If
        Next i

        Return

    End Sub

    ''' <summary>
    ''' Keeps a ten-sample history of roll, pitch and yaw and averages it to smooth the LM model's
    ''' rotation. It then draws the background texture and the model and presents the frame into the
    ''' joystick assignment picture box.
    ''' </summary>
    Sub Draw_Joy_LM()
        Dim I As Integer
        Dim total As Single
        Dim OutputX As Single
        Dim OutputY As Single
        Dim OutputZ As Single

        ' Shifts the history down by one; slot 10 is the newest sample and slot 1 the oldest. Slot
        ' 0 is never touched.
        For I = 1 To 9
            JoystickData.PosX(I) = JoystickData.PosX(I + 1)
            JoystickData.PosY(I) = JoystickData.PosY(I + 1)
            JoystickData.PosZ(I) = JoystickData.PosZ(I + 1)
        Next I

        ' Each axis value is centred on 0.5 and scaled by 90. Pitch is negated, so raising the
        ' pitch input tilts the model the opposite way.
        JoystickData.PosX(10) = 90 * ((JoystickData.JoyRoll.Value - 0.5))
        JoystickData.PosZ(10) = -90 * ((JoystickData.JoyPitch.Value - 0.5))
        JoystickData.PosY(10) = 90 * ((JoystickData.JoyYaw.Value - 0.5))

        total = 0

        For I = 1 To 10
            total = total + JoystickData.PosX(I)
        Next I
        ' The ten samples are averaged and converted from degrees to radians. For example, ten
        ' samples of 45 total 450, which gives 0.785 rad.
        OutputX = ((0.017453292! * total) / (10))

        total = 0

        For I = 1 To 10
            total = total + JoystickData.PosZ(I)
        Next I
        OutputZ = ((0.017453292! * total) / (10))

        total = 0
        For I = 1 To 10
            total = total + JoystickData.PosY(I)
        Next I
        OutputY = ((0.017453292! * total) / (10))

        ' With no joystick attached, the model is reset to the origin with no rotation instead of
        ' following the stale averaged history.
        If JoystickData.NumJoy = 0 Then
            JoyLM.SetRotation(0, 0, 0)
            JoyLM.SetPosition(0, 0, 0)
        Else
            JoyLM.SetRotation(OutputX, OutputY, OutputZ)
            ' Translation inputs are also centred on 0.5. The second coordinate adds 0.8, so a
            ' centred stick still lifts the model by 0.8.
            JoyLM.SetPosition(-4.0! * (JoystickData.JoyTranslateZ.Value - 0.5!), 0.8 + (2.0! * (JoystickData.JoyTranslateX.Value - 0.5!)), (2.0! * (JoystickData.JoyTranslateY.Value - 0.5!)))
        End If

        ' Order matters here: clear first, then the 2D background, then the mesh on top of it, and
        ' finally present everything to the picture box window handle instead of the main view.
        TV8.Clear()
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_Texture(TexJoyBack, 0, 0, JoystickAssign.Picture1.ClientRectangle.Width, JoystickAssign.Picture1.ClientRectangle.Height)
        Screen2DImmediate.Action_End2D()

        Render_Mesh.JoyLM_Render()
        TV8.RenderToOtherHWND(CType(JoystickAssign.Picture1.Handle.ToInt32, IntPtr))

        Return
    End Sub

    ''' <summary>
    ''' Draws consecutive points of an orbit array as 3D line segments relative to ReferenceLocation
    ''' and divided by Scl. Any point whose x equals -999 breaks the line at that point.
    ''' </summary>
    Sub Draw_Orbital_Line(ByRef OrbitalLine() As TV_3DVECTOR, ByRef StartL As Integer, ByRef endL As Integer, ByRef LineColor As Integer, ByRef Scl As Single)

        ' Negative bounds are moved up by 360. Because they are ByRef, the caller's variables keep
        ' the adjusted values.
        If StartL < 0 Then StartL = StartL + 360
        If endL < 0 Then endL = endL + 360

        Dim I As Integer, II, III As Integer
        Screen2DImmediate.Action_Begin2D()

        For I = StartL To endL
            ' Indices above 360 are wrapped down by 360. For example, I=360 gives II=360 and
            ' III=1, and I=365 gives II=5 and III=6.
            II = I
            III = I + 1
            If II > 360 Then II = II - 360
            If III > 360 Then III = III - 360

            'IF IGNORE VALUE ON LINE, AND LAST ONE...

            If OrbitalLine(III).x <> -999 And OrbitalLine(II).x <> -999 Then

                ' Both ends are shifted by ReferenceLocation and divided by Scl, so the caller's
                ' Scl must match the scale of the scene being drawn.
                Screen2DImmediate.Draw_Line3D((OrbitalLine(II).x - ReferenceLocation.x) / Scl, (OrbitalLine(II).y - ReferenceLocation.y) / Scl, (OrbitalLine(II).z - ReferenceLocation.z) / Scl, (OrbitalLine(III).x - ReferenceLocation.x) / Scl, (OrbitalLine(III).y - ReferenceLocation.y) / Scl, (OrbitalLine(III).z - ReferenceLocation.z) / Scl, LineColor)

            End If
        Next I


        Screen2DImmediate.Action_End2D()
        Return
    End Sub

    ''' <summary>
    ''' Draws the stored P63 powered-flight path in segments joining every tenth point, only while
    ''' flying.
    ''' </summary>
    Sub Draw_Powered_Line_P63(ByRef StartL As Integer, ByRef endL As Integer, ByRef LineColor As Integer)
        If StartFlying = False Then Exit Sub

        Dim I As Integer
        Screen2DImmediate.Action_Begin2D()

        ' Each segment reads index I+10, so the stored path must extend at least ten entries past
        ' endL.
        For I = StartL To endL Step 10

            ' The segments starting within 20 points of endL switch to colour -1. For example,
            ' with StartL=0 and endL=100, the segments from I=90 and I=100 use it. LineColor is
            ' ByRef, so the caller's variable is left at -1.
            If I > endL - 20 Then
                LineColor = -1
            End If

            Screen2DImmediate.Draw_Line3D(PoweredLineInitialP63(I).Xs - ReferenceLocation.x, PoweredLineInitialP63(I).Ys - ReferenceLocation.y, PoweredLineInitialP63(I).Zs - ReferenceLocation.z, PoweredLineInitialP63(I + 10).Xs - ReferenceLocation.x, PoweredLineInitialP63(I + 10).Ys - ReferenceLocation.y, PoweredLineInitialP63(I + 10).Zs - ReferenceLocation.z, LineColor)
        Next I
        Screen2DImmediate.Action_End2D()
        Return
    End Sub

    ''' <summary>
    ''' Same as the P63 routine, but it draws the P12 path, with the same ten-point stepping and
    ''' colour switch near endL.
    ''' </summary>
    Sub Draw_Powered_Line_P12(ByRef StartL As Integer, ByRef endL As Integer, ByRef LineColor As Integer)
        If StartFlying = False Then Exit Sub

        Dim I As Integer
        Screen2DImmediate.Action_Begin2D()

        For I = StartL To endL Step 10

            If I > endL - 20 Then
                LineColor = -1
            End If
            Screen2DImmediate.Draw_Line3D(PoweredLineInitialP12(I).Xs - ReferenceLocation.x, PoweredLineInitialP12(I).Ys - ReferenceLocation.y, PoweredLineInitialP12(I).Zs - ReferenceLocation.z, PoweredLineInitialP12(I + 10).Xs - ReferenceLocation.x, PoweredLineInitialP12(I + 10).Ys - ReferenceLocation.y, PoweredLineInitialP12(I + 10).Zs - ReferenceLocation.z, LineColor)
        Next I
        Screen2DImmediate.Action_End2D()
        Return
    End Sub
    ''' <summary>
    ''' Like the other powered-line routines, but points are taken relative to the ascent state
    ''' position instead of ReferenceLocation.
    ''' </summary>
    Sub Draw_Powered_Line_P64(ByRef StartL As Integer, ByRef endL As Integer, ByRef LineColor As Integer)
        If StartFlying = False Then Exit Sub

        Dim I As Integer
        Screen2DImmediate.Action_Begin2D()
        For I = StartL To endL Step 10
            If I > endL - 20 Then
                LineColor = -1
            End If
            Screen2DImmediate.Draw_Line3D(PoweredLineInitialP64(I).Xs - AscentState.Xs, PoweredLineInitialP64(I).Ys - AscentState.Ys, PoweredLineInitialP64(I).Zs - AscentState.Zs, PoweredLineInitialP64(I + 10).Xs - AscentState.Xs, PoweredLineInitialP64(I + 10).Ys - AscentState.Ys, PoweredLineInitialP64(I + 10).Zs - AscentState.Zs, LineColor)
        Next I
        Screen2DImmediate.Action_End2D()
        Return

    End Sub

    ''' <summary>
    ''' Draws only the seam of a 360-point orbit, from point 358 through 359, 0 and 1 to 2. It draws
    ''' nothing unless all five of those points are valid (x not -999).
    ''' </summary>
    Sub Draw_Orbital_Line_Over_Landing_Site(ByRef OrbitalLine() As TV_3DVECTOR, ByRef LineColor As Integer)
        Dim I As Integer
        'IGNORE LINES 360->1
        If OrbitalLine(358).x <> -999 And OrbitalLine(359).x <> -999 And OrbitalLine(0).x <> -999 And OrbitalLine(1).x <> -999 And OrbitalLine(2).x <> -999 Then

            Screen2DImmediate.Action_Begin2D()
            ' These coordinates are offset by ReferenceLocation but not divided by any scale,
            ' unlike Draw_Orbital_Line.
            Screen2DImmediate.Draw_Line3D(OrbitalLine(358).x - ReferenceLocation.x, OrbitalLine(358).y - ReferenceLocation.y, OrbitalLine(358).z - ReferenceLocation.z, OrbitalLine(359).x - ReferenceLocation.x, OrbitalLine(359).y - ReferenceLocation.y, OrbitalLine(359).z - ReferenceLocation.z, LineColor)
            Screen2DImmediate.Draw_Line3D(OrbitalLine(358).x - ReferenceLocation.x, OrbitalLine(358).y - ReferenceLocation.y, OrbitalLine(358).z - ReferenceLocation.z, OrbitalLine(359).x - ReferenceLocation.x, OrbitalLine(359).y - ReferenceLocation.y, OrbitalLine(359).z - ReferenceLocation.z, LineColor)
            Screen2DImmediate.Draw_Line3D(OrbitalLine(359).x - ReferenceLocation.x, OrbitalLine(359).y - ReferenceLocation.y, OrbitalLine(359).z - ReferenceLocation.z, OrbitalLine(0).x - ReferenceLocation.x, OrbitalLine(0).y - ReferenceLocation.y, OrbitalLine(0).z - ReferenceLocation.z, LineColor)
            Screen2DImmediate.Draw_Line3D(OrbitalLine(0).x - ReferenceLocation.x, OrbitalLine(0).y - ReferenceLocation.y, OrbitalLine(0).z - ReferenceLocation.z, OrbitalLine(1).x - ReferenceLocation.x, OrbitalLine(1).y - ReferenceLocation.y, OrbitalLine(1).z - ReferenceLocation.z, LineColor)
            Screen2DImmediate.Draw_Line3D(OrbitalLine(1).x - ReferenceLocation.x, OrbitalLine(1).y - ReferenceLocation.y, OrbitalLine(1).z - ReferenceLocation.z, OrbitalLine(2).x - ReferenceLocation.x, OrbitalLine(2).y - ReferenceLocation.y, OrbitalLine(2).z - ReferenceLocation.z, LineColor)
            Screen2DImmediate.Action_End2D()
        End If
    End Sub

    ''' <summary>
    ''' Returns ship1 minus ship2 per axis. The subtraction is done with Decimal.Subtract and only
    ''' the difference is narrowed to Single, so two large, close positions keep a small difference
    ''' that Single rounding of each position would lose, when the fields carry more precision than
    ''' Single.
    ''' </summary>
    Function DSubtract(ByRef ship1 As ShipState, ByRef ship2 As ShipState) As TV_3DVECTOR
        Dim solx As Decimal, soly As Decimal, solZ As Decimal
        Dim HIContainer As TV_3DVECTOR
        solx = Decimal.Subtract(ship1.x, ship2.x)
        soly = Decimal.Subtract(ship1.y, ship2.y)
        solZ = Decimal.Subtract(ship1.Z, ship2.Z)
        HIContainer.x = CType(solx, Single)
        HIContainer.y = CType(soly, Single)
        HIContainer.z = CType(solZ, Single)

        Return HIContainer
    End Function

    ''' <summary>
    ''' Rotates the FDAI ball pivot one bounded step per call on each axis toward the requested
    ''' attitude. When all three axes are within 0.01 degree of their final requested angles, it
    ''' stores the angles and clears FDAICalibrate, the NOATT light and GimbalLocked.
    ''' </summary>
    Sub FDAI_Calibrate_Main(ByRef FDAI_Rotate_Rate As Single, Optional ByRef UseTimer As Boolean = False)
        'called by
        ' ALMainProcess (Dependant on Fast Counter)
        ' Rendering() (Dependent on TimerDif)


        Const StartRate = 0.01 '(degrees/frame) for small angles, very basic manner of smoothing gimbals.

        ' DegreeDif is the completion tolerance of 0.01 degree in radians, about 0.000175.
        Dim DegreesPerFrame, DegreeDif, FDAI_Rotate_Rate_Loc, DegreeRate_Each_40ms As Single

        ' The caller supplies the rate in degrees and it is converted to radians here.
        FDAI_Rotate_Rate_Loc = FDAI_Rotate_Rate * 0.017453292!
        If UseTimer Then
            ' With UseTimer set, the step scales with elapsed time (TimerDif). Otherwise it is a
            ' fixed 1% of the chosen rate per call.
            DegreeRate_Each_40ms = TimerDif
        Else
            DegreeRate_Each_40ms = 0.01
        End If

        ' Angles are recomputed before the requested angles are derived, so the relative requests
        ' are based on the pivot's current orientation.
        Calculate_Rotation_FDAI_Angles()

        FDAI_Calculate_Angle_Requested()
        DegreeDif = StartRate
        DegreeDif = DegreeDif * 0.017453292!

        'Pitch
        Dim dumb1 As Single
        dumb1 = AngVelPitch.RelativeAngleRequested
        ' The requested angle is in radians and is compared in degrees. Under 1 degree the step
        ' rate is 1 degree; under a fifth of the rate it is rate/5; otherwise it is the full rate.
        ' For example, with rate 10 and a 1.5 degree request, 1.5 is below 2, so the step rate is
        ' 2 degrees.
        If System.Math.Abs(dumb1 * 57.29578!) < 1 Then
            DegreesPerFrame = 0.017453292!
        ElseIf System.Math.Abs(dumb1 * 57.29578!) < FDAI_Rotate_Rate / 5 Then
            DegreesPerFrame = FDAI_Rotate_Rate_Loc / 5
        Else
            DegreesPerFrame = FDAI_Rotate_Rate_Loc
        End If

        'adjust
        Dim MovX As Single
        ' Without a timer, a full rate of 10 degrees gives 0.1745 rad × 0.01 = 0.001745 rad per
        ' call.
        MovX = DegreesPerFrame * DegreeRate_Each_40ms
        'sign
        If AngVelPitch.RelativeAngleRequested < 0.0! Then
            ' For a negative request the step is made negative and then clamped so it cannot go
            ' past the request. For example, a request of -0.0005 with a step of -0.001745 is
            ' clamped to -0.0005.
            MovX = -MovX
            'not beyond zero
            If MovX < AngVelPitch.RelativeAngleRequested Then MovX = AngVelPitch.RelativeAngleRequested
        Else
            'not beyond requested
            If MovX > AngVelPitch.RelativeAngleRequested Then MovX = AngVelPitch.RelativeAngleRequested
        End If
        ''rotate
        FDAIBallCameraPivot.RotateX(-MovX, True)
        ' Recomputed after each axis, so the yaw and roll steps and the final check see the pivot
        ' after the rotations already applied.
        Calculate_Rotation_FDAI_Angles()


        'Yaw
        dumb1 = AngVelYaw.RelativeAngleRequested
        ' Yaw uses the same three-band step selection as pitch.
        If System.Math.Abs(dumb1 * 57.29578!) < 1 Then
            DegreesPerFrame = 0.017453292!
        ElseIf System.Math.Abs(dumb1 * 57.29578!) < FDAI_Rotate_Rate / 5 Then
            DegreesPerFrame = FDAI_Rotate_Rate_Loc / 5
        Else
            DegreesPerFrame = FDAI_Rotate_Rate_Loc
        End If

        'adjust
        MovX = DegreesPerFrame * DegreeRate_Each_40ms
        'sign
        If AngVelYaw.RelativeAngleRequested < 0.0! Then
            ' The yaw step is mirrored and clamped the same way as pitch for negative requests.
            MovX = -MovX
            'not beyond zero
            If MovX < AngVelYaw.RelativeAngleRequested Then MovX = AngVelYaw.RelativeAngleRequested
        Else
            'not beyond requested
            If MovX > AngVelYaw.RelativeAngleRequested Then MovX = AngVelYaw.RelativeAngleRequested
        End If
        ''rotate
        FDAIBallCameraPivot.RotateY(-MovX, True)
        ' Recomputed again before the roll step.
        Calculate_Rotation_FDAI_Angles()


        'Roll
        dumb1 = AngVelRoll.RelativeAngleRequested
        ' Roll uses the same three-band step selection.
        If System.Math.Abs(dumb1 * 57.29578!) < 1 Then
            DegreesPerFrame = 0.017453292!
        ElseIf System.Math.Abs(dumb1 * 57.29578!) < FDAI_Rotate_Rate / 5 Then
            DegreesPerFrame = FDAI_Rotate_Rate_Loc / 5
        Else
            DegreesPerFrame = FDAI_Rotate_Rate_Loc
        End If

        'adjust
        MovX = DegreesPerFrame * DegreeRate_Each_40ms
        'sign
        If AngVelRoll.RelativeAngleRequested < 0.0! Then
            ' The roll step is clamped so it cannot overshoot a negative request.
            MovX = -MovX
            'not beyond zero
            If MovX < AngVelRoll.RelativeAngleRequested Then MovX = AngVelRoll.RelativeAngleRequested
        Else
            'not beyond requested
            If MovX > AngVelRoll.RelativeAngleRequested Then MovX = AngVelRoll.RelativeAngleRequested
        End If
        ''rotate
        FDAIBallCameraPivot.RotateZ(-MovX, True)
        ' The final recompute, which the completion test below reads.
        Calculate_Rotation_FDAI_Angles()

        ' The axes are compared through Difference_of_two_Angles instead of direct subtraction.
        ' All three must pass before calibration is marked complete, so the caller keeps invoking
        ' this while FDAICalibrate is True.
        If System.Math.Abs(Difference_of_two_Angles(AngVelPitch.Angle, AngVelPitch.FinalAngleRequested)) <= DegreeDif Then
            If System.Math.Abs(Difference_of_two_Angles(AngVelYaw.Angle, AngVelYaw.FinalAngleRequested)) <= DegreeDif Then
                If System.Math.Abs(Difference_of_two_Angles(AngVelRoll.Angle, AngVelRoll.FinalAngleRequested)) <= DegreeDif Then
                    ' The settled angles are stored as Decimal internal attitude values before the
                    ' calibration state is cleared.
                    InternalAnglesPitch = CType(AngVelPitch.Angle, Decimal)
                    InternalAnglesRoll = CType(AngVelRoll.Angle, Decimal)
                    InternalAnglesYaw = CType(AngVelYaw.Angle, Decimal)
                    FDAICalibrate = False
                    'light for calibration
                    DSKY.DSKY_Light_NOATT = False
                    GimbalLocked = False
                End If
            End If
        End If
        Return
    End Sub
End Module
