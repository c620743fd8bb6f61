' Loads three marker meshes from X files under MainPath and clones them into markers attached to
' the MoonCrust mesh: one for each of six landing sites and one for each crater record at Craters
' indices 16 to 8504. Each clone is tinted, turned by its record's longitude and latitude, and
' scaled by MoonCrustScale. The record's name and its measured text size go into the matching
' FeatureDraw entry for label drawing. Craters are split by diameter into large, medium and small
' groups, each with its own mesh, colour, stick array and counter (CnumFL, CnumFM, CnumFS), and
' each counter ends up holding how many entries of its group were filled.
Partial Module Init_Eagle3D
    Public Sub Init_Feature_Meshes()
        Large_Features_Mesh = Scene.CreateMeshBuilder
        Large_Features_Mesh.LoadXFile(MainPath + "\models\Feature_1.x", False, False)

        Medium_Features_Mesh = Scene.CreateMeshBuilder
        Medium_Features_Mesh.LoadXFile(MainPath + "\models\Feature_2.x", False, False)

        Small_Features_Mesh = Scene.CreateMeshBuilder
        Small_Features_Mesh.LoadXFile(MainPath + "\models\Feature_3.x", False, False)

        Dim num_verts As Integer
        Dim loop_var, stext As Integer
        Dim maxvector, minvector As MTV3D65.TV_3DVECTOR

        maxvector.x = -10000000000000.0!
        maxvector.y = -10000000000000.0!
        maxvector.z = -10000000000000.0!
        minvector.x = 10000000000000.0!
        minvector.y = 10000000000000.0!
        minvector.z = 10000000000000.0!

        Dim vectorv As New MTV3D65.TV_3DVECTOR
        Dim px, py, pz, tx, ty, r1, g1 As Single
        num_verts = Large_Features_Mesh.GetVertexCount
        For loop_var = 0 To num_verts - 1
            Large_Features_Mesh.GetVertex(loop_var, vectorv.x, vectorv.y, vectorv.z, px, py, pz, tx, ty, g1, _
                r1, stext)
            If vectorv.x < minvector.x Then minvector.x = vectorv.x
            If vectorv.y < minvector.y Then minvector.y = vectorv.y
            If vectorv.z < minvector.z Then minvector.z = vectorv.z

            If vectorv.x > maxvector.x Then maxvector.x = vectorv.x
            If vectorv.y > maxvector.y Then maxvector.y = vectorv.y
            If vectorv.z > maxvector.z Then maxvector.z = vectorv.z

        Next loop_var

        ' Dividing by 1.0 leaves MoonCrustScale unchanged; every marker below gets this same
        ' factor in SetScale.
        MCscale = MoonCrustScale / 1.0!

        ' The counters restart at zero, so each call fills the stick and FeatureDraw arrays from
        ' index 0.
        CnumFL = 0
        CnumFM = 0
        CnumFS = 0
        ' Only the landing-site labels are measured between Action_BeginText and Action_EndText.
        Screen2DText.Action_BeginText()


        ' Indices 0 to 5 of LandingSites each get a red copy of the large mesh, so LandingSites,
        ' Feature_LandingSite_Sticks and FeatureDraw_LandingSites need at least six entries.
        For loop_var = 0 To 5
            Feature_LandingSite_Sticks(loop_var) = Large_Features_Mesh.Duplicate
            With Feature_LandingSite_Sticks(loop_var)
                .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

                .SetMaterial(MatIlluminate)
                .SetCollisionEnable(False)
                .SetCullMode(MTV3D65.CONST_TV_CULLING.TV_BACK_CULL)
                .SetAlphaTest(False)
                .SetShadowCast(False, False)
                .SetColor(UpgradeSupport.TVGlobals.RGBA(1.0!, 0.0!, 0.0!, 1.0!))
                .SetBlendingMode(MTV3D65.CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)

                ' Once attached to the MoonCrust node, the marker follows the crust, and the
                ' rotations and scale below act relative to it.
                .AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, MoonCrust.GetIndex(), 0)
                ' The base rotation of 1.5707964 (π/2) about X is set first. ForceMatrixUpdate
                ' after each transform step rebuilds the matrix, so the next relative rotation
                ' composes with the result so far.
                .SetRotation(1.5707964!, 0.0!, 0.0!)
                .ForceMatrixUpdate()

                ' Longitude turns the marker about Z, then the negated latitude tilts it about X.
                ' Rotations do not commute, so swapping these two steps would place the marker at
                ' a different spot.
                .RotateZ(LandingSites(loop_var).Long_Renamed)
                .ForceMatrixUpdate()
                .RotateX(-LandingSites(loop_var).Lat)
                .ForceMatrixUpdate()

                ' The call measures the name in SmallFont and fills the TextWidth and Textheight
                ' fields of the FeatureDraw entry with the same index.
                Screen2DText.NormalFont_GetTextSize(LandingSites(loop_var).Name, SmallFont, FeatureDraw_LandingSites(loop_var).TextWidth, FeatureDraw_LandingSites(loop_var).Textheight)
                FeatureDraw_LandingSites(loop_var).Text = LandingSites(loop_var).Name

                ' Scale is applied last, after the rotations.
                .SetScale(MCscale, MCscale, MCscale)
                .ForceMatrixUpdate()

            End With
        Next loop_var
        Screen2DText.Action_EndText()

        Dim crater_diameter As Single

        ' Each crater record goes into exactly one group by strict comparisons on Diameter: above
        ' 70 is large, above 30 up to 70 is medium, and 30 or below is small. For example, a
        ' diameter of 70.0 fails the first test and lands in medium, while 30.0 lands in small.
        For loop_var = 16 To 8504
            crater_diameter = Craters(loop_var).Diameter

            If crater_diameter > 70.0! Then
                ' CnumFL indexes both Feature_Large_Sticks and FeatureDraw_Large, so entry n of
                ' each describes the same crater. Both arrays must hold every crater above 70.
                Feature_Large_Sticks(CnumFL) = Large_Features_Mesh.Duplicate
                With Feature_Large_Sticks(CnumFL)
                    .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

                    .SetMaterial(MatIlluminate)

                    .SetCollisionEnable(False)
                    .SetCullMode(MTV3D65.CONST_TV_CULLING.TV_BACK_CULL)
                    .SetAlphaTest(False)
                    .SetShadowCast(False, False)
                    ' Yellow marks large craters. Medium craters are green with a little blue, and
                    ' small ones are mid grey.
                    .SetColor(UpgradeSupport.TVGlobals.RGBA(1.0!, 1.0!, 0.0!, 1.0!))
                    .SetBlendingMode(MTV3D65.CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)

                    .AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, MoonCrust.GetIndex(), 0)
                    .SetRotation(1.5707964!, 0.0!, 0.0!)
                    .ForceMatrixUpdate()

                    .RotateZ(Craters(loop_var).Long_Renamed)
                    .ForceMatrixUpdate()
                    .RotateX(-Craters(loop_var).Lat)
                    .ForceMatrixUpdate()

                    Screen2DText.NormalFont_GetTextSize(Craters(loop_var).Name, SmallFont, FeatureDraw_Large(CnumFL).TextWidth, FeatureDraw_Large(CnumFL).Textheight)
                    FeatureDraw_Large(CnumFL).Text = Craters(loop_var).Name

                    .SetScale(MCscale, MCscale, MCscale)
                    .ForceMatrixUpdate()
                End With

                ' The counter rises only after the marker and its label are filled, so it equals
                ' the number of large entries written.
                CnumFL += 1

            Else
                If crater_diameter > 30.0! Then
                    ' Medium craters use the second mesh and the CnumFM index shared by
                    ' Feature_Medium_Sticks and FeatureDraw_Medium.
                    Feature_Medium_Sticks(CnumFM) = Medium_Features_Mesh.Duplicate
                    With Feature_Medium_Sticks(CnumFM)
                        .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

                        .SetMaterial(MatIlluminate)

                        .SetCollisionEnable(False)
                        .SetCullMode(MTV3D65.CONST_TV_CULLING.TV_BACK_CULL)
                        .SetAlphaTest(False)
                        .SetShadowCast(False, False)
                        .SetColor(UpgradeSupport.TVGlobals.RGBA(0.0!, 1.0!, 0.3!, 1.0!))
                        .SetBlendingMode(MTV3D65.CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)

                        .AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, MoonCrust.GetIndex(), 0)
                        .SetRotation(1.5707964!, 0.0!, 0.0!)
                        .ForceMatrixUpdate()

                        .RotateZ(Craters(loop_var).Long_Renamed)
                        .ForceMatrixUpdate()
                        .RotateX(-Craters(loop_var).Lat)
                        .ForceMatrixUpdate()

                        Screen2DText.NormalFont_GetTextSize(Craters(loop_var).Name, SmallFont, FeatureDraw_Medium(CnumFM).TextWidth, FeatureDraw_Medium(CnumFM).Textheight)
                        FeatureDraw_Medium(CnumFM).Text = Craters(loop_var).Name

                        .SetScale(MCscale, MCscale, MCscale)
                        .ForceMatrixUpdate()

                    End With

                    CnumFM += 1
                Else

                    ' Every diameter not above 30, including zero or negative values, takes the
                    ' third mesh and the CnumFS index.
                    Feature_Small_Sticks(CnumFS) = Small_Features_Mesh.Duplicate
                    With Feature_Small_Sticks(CnumFS)
                        .SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

                        .SetMaterial(MatIlluminate)

                        .SetCollisionEnable(False)
                        .SetCullMode(MTV3D65.CONST_TV_CULLING.TV_BACK_CULL)
                        .SetAlphaTest(False)
                        .SetShadowCast(False, False)
                        .SetColor(UpgradeSupport.TVGlobals.RGBA(0.5!, 0.5!, 0.5!, 1.0!))
                        .SetBlendingMode(MTV3D65.CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)

                        .AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, MoonCrust.GetIndex(), 0)
                        .SetRotation(1.5707964!, 0.0!, 0.0!)
                        .ForceMatrixUpdate()

                        .RotateZ(Craters(loop_var).Long_Renamed)
                        .ForceMatrixUpdate()
                        .RotateX(-Craters(loop_var).Lat)
                        .ForceMatrixUpdate()

                        Screen2DText.NormalFont_GetTextSize(Craters(loop_var).Name, SmallFont, FeatureDraw_Small(CnumFS).TextWidth, FeatureDraw_Small(CnumFS).Textheight)
                        FeatureDraw_Small(CnumFS).Text = Craters(loop_var).Name

                        .SetScale(MCscale, MCscale, MCscale)
                        .ForceMatrixUpdate()
                    End With

                    CnumFS += 1
                End If
            End If

        Next

    End Sub

End Module
