' Builds the lunar scene: a crust mesh, an optional set of detailed surface pieces, two nested
' core spheres, the camera nodes and a Surveyor model. Init_Moon loads each flat surface model,
' scans its vertices into the shared MoonLimitsMin and MoonLimitsMax bounds, then calls
' Moon_Flat_to_Round, which reads those bounds to wrap the flat vertices onto a sphere. The bounds
' must therefore be filled before every conversion. IsAllMoonLoaded stops a second load, and any
' runtime error is logged before execution resumes at the next statement.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MTV3D65

Partial Module Init_Eagle3D

	Public Sub Init_Moon()

        'Verifies that you have not already loaded these objects.
        If IsAllMoonLoaded = True Then Exit Sub
        ' With Resume Next at ErrQuit, a failed file load or call is logged and the statement
        ' after it runs, so the rest of the setup still proceeds.
        On Error GoTo ErrQuit

        MoonCrust = Scene.CreateMeshBuilder()
        With MoonCrust
            .LoadXFile(MainPath & "\Models\AllMoonFlat.X")
            .SetCollisionEnable(False)
            .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
            .SetAlphaTest(False)
            .SetTexture(TexAllMoon)
            .SetShadowCast(False)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)

        End With
        'Compute MoonCrust Limit Prior to Eagle


        Dim MyV As TV_3DVECTOR
        'Computes the limits of the flat moon
        MoonLimitsMax.x = -9999999999999.0#
        ' The max fields start very low and the min fields very high, so the first vertex read
        ' replaces both. With zero vertices the sentinels stay in place.
        MoonLimitsMax.y = -9999999999999.0#
        MoonLimitsMax.z = -9999999999999.0#
        MoonLimitsMin.x = 9999999999999.0#
        MoonLimitsMin.y = 9999999999999.0#
        MoonLimitsMin.z = 9999999999999.0#
        Dim nVertex As Integer
        ' These receive the normal, texture and other vertex outputs, which this scan ignores;
        ' only the position matters for the bounds.
        Dim dum1, dum2, dum3, dum4 As Single
        Dim dum9, dum10, dum11 As Single
        Dim dum12 As Integer
        Dim i As Integer

        nVertex = MoonCrust.GetVertexCount()
        For i = 0 To nVertex - 1
            MoonCrust.GetVertex(i, MyV.x, MyV.y, MyV.z, dum1, dum2, dum3, dum4, dum9, dum10, dum11, dum12)
            If (MyV.x < MoonLimitsMin.x) Then MoonLimitsMin.x = MyV.x
            If (MyV.y < MoonLimitsMin.y) Then MoonLimitsMin.y = MyV.y
            If (MyV.z < MoonLimitsMin.z) Then MoonLimitsMin.z = MyV.z
            If (MyV.x > MoonLimitsMax.x) Then MoonLimitsMax.x = MyV.x
            If (MyV.y > MoonLimitsMax.y) Then MoonLimitsMax.y = MyV.y
            If (MyV.z > MoonLimitsMax.z) Then MoonLimitsMax.z = MyV.z
        Next i


        ' The crust is wrapped against the box just computed from its own vertices, so its full
        ' extent spans the sphere's angle ranges.
        Moon_Flat_to_Round(MoonCrust)


        ' Bounds are computed after wrapping, so they describe the round geometry rather than the
        ' flat one.
        MoonCrust.ComputeBoundings()

        'loads game objects
        If MoonTextureQuality > 0.25 Then
            'LOAD EAGLE RIVER
            For i = 1 To 24
                ' Pieces 1 to 24 come from s1.x through s24.x. Unlike the crust, they keep
                ' collision enabled.
                MoonPiece(i) = Scene.CreateMeshBuilder()
                With MoonPiece(i)
                    .LoadXFile(MainPath & "\Models\s" & i & ".x")
                    .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
                    .SetCollisionEnable(True)
                    .SetAlphaTest(False)
                    .SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatMoon"))
                    .SetShadowCast(False)
                    .SetMeshName("moonpiece" & i)
                    ' These bounds reflect the flat geometry; they are computed again once the
                    ' piece has been wrapped.
                    .ComputeBoundings()
                    .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
                    .SetTextureClamping(True)
                End With
            Next i
            'LOAD A11 Texture
            MoonPiece(25) = Scene.CreateMeshBuilder()
            With MoonPiece(25)
                ' A model is loaded into piece 25 only when MissionNum is 11. Otherwise the
                ' builder holds no loaded model but still receives these settings and is later
                ' wrapped and bounded with the others.
                Select Case MissionNum
                    Case 11
                        .LoadXFile(MainPath & "\Models\A11 PDI.x")
                End Select
                .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
                .SetAlphaTest(False)
                .SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatMoon"))
                .SetShadowCast(False)
                ' The For loop has exited, leaving i one past its last value, 25, so this name
                ' becomes "moonpiece25".
                .SetMeshName("moonpiece" & i)
                .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
                .SetTextureClamping(True)
            End With

            'LOAD LAST GAME Texture
            For i = 26 To 29
                MoonPiece(i) = Scene.CreateMeshBuilder()

                Dim Ms As String
                ' Mapping: 26 is A11, 27 is A15, 28 is A17 and 29 is A12. The loop never leaves 26
                ' to 29, so Case Else is never taken.
                Select Case i
                    Case 26
                        Ms = MainPath & "\Models\A11_Cutout.x"
                    Case 27
                        Ms = MainPath & "\Models\A15_Cutout.x"
                    Case 28
                        Ms = MainPath & "\Models\A17_Cutout.x"
                    Case 29
                        Ms = MainPath & "\Models\A12_Cutout.x"
                    Case Else
                        Ms = MainPath & "\Models\A11_Cutout.x"
                End Select
                With MoonPiece(i)
                    .LoadXFile(Ms)
                    .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
                    .SetAlphaTest(False)
                    .SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatMoon"))
                    .SetShadowCast(False)
                    .SetMeshName("moonpiece" & i)
                    .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
                    .SetTextureClamping(True)
                End With
            Next i

            'Compute MoonCrust Limit Prior to Eagle
            'Computes the limits of the flat moon
            MoonLimitsMax.x = -9999999999999.0#
            ' The box is reset and rebuilt over pieces 1 to 24 together, so all pieces share one
            ' frame. Pieces 25 to 29 are not scanned, but they are wrapped with this same box and
            ' so land relative to the 24 pieces' extent.
            MoonLimitsMax.y = -9999999999999.0#
            MoonLimitsMax.z = -9999999999999.0#
            MoonLimitsMin.x = 9999999999999.0#
            MoonLimitsMin.y = 9999999999999.0#
            MoonLimitsMin.z = 9999999999999.0#
            Dim iMeshfromXfile As Integer
            For iMeshfromXfile = 1 To 24
                nVertex = MoonPiece(iMeshfromXfile).GetVertexCount()
                For i = 0 To nVertex - 1
                    MoonPiece(iMeshfromXfile).GetVertex(i, MyV.x, MyV.y, MyV.z, dum1, dum2, dum3, dum4, dum9, dum10, dum11, dum12)
                    If (MyV.x < MoonLimitsMin.x) Then MoonLimitsMin.x = MyV.x
                    If (MyV.y < MoonLimitsMin.y) Then MoonLimitsMin.y = MyV.y
                    If (MyV.z < MoonLimitsMin.z) Then MoonLimitsMin.z = MyV.z
                    If (MyV.x > MoonLimitsMax.x) Then MoonLimitsMax.x = MyV.x
                    If (MyV.y > MoonLimitsMax.y) Then MoonLimitsMax.y = MyV.y
                    If (MyV.z > MoonLimitsMax.z) Then MoonLimitsMax.z = MyV.z
                Next i
            Next

            ' Every piece is wrapped with the shared box, then its bounds are recomputed from the
            ' round positions.
            For iMeshfromXfile = 1 To 29
                Moon_Flat_to_Round(MoonPiece(iMeshfromXfile))
                MoonPiece(iMeshfromXfile).ComputeBoundings()
            Next

            ' Several textures are reused: piece 13 takes MoonTex5, 14 takes MoonTex6, 19 takes
            ' MoonTex11, 20 takes MoonTex12, 26 and 27 take MoonTex9, and 29 shares MoonTex14 with
            ' 16.
            MoonPiece(1).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex1"))
            MoonPiece(2).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex2"))
            MoonPiece(3).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex3"))
            MoonPiece(4).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex4"))
            MoonPiece(5).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex5"))
            MoonPiece(6).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex6"))
            MoonPiece(7).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex7"))
            MoonPiece(8).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex8"))
            MoonPiece(9).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex9"))
            'MoonPiece(25-- See Select Case Above -- PDI)
            MoonPiece(26).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex9"))
            MoonPiece(27).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex9"))
            ' The trailing argument picks which group of the mesh receives the texture, so piece
            ' 28 carries MoonTex9 on group 1 and MoonTex10 on group 0.
            MoonPiece(28).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex9"), 1)
            MoonPiece(28).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex10"), 0)

            MoonPiece(10).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex10"))
            MoonPiece(11).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex11"))
            MoonPiece(12).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex12"))
            MoonPiece(13).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex5"))
            MoonPiece(14).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex6"))
            MoonPiece(15).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex13"))
            MoonPiece(16).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex14"))
            MoonPiece(29).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex14"))
            MoonPiece(17).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex15"))
            MoonPiece(18).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex16"))
            MoonPiece(19).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex11"))
            MoonPiece(20).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex12"))
            MoonPiece(21).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex17"))
            MoonPiece(22).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex18"))
            MoonPiece(23).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex19"))
            MoonPiece(24).SetTexture(UpgradeSupport.TVGlobals.GetTex("MoonTex20"))
            'MoonPiece(25-- See Select Case Above)
            Select Case MissionNum
                Case 11
                    ' Piece 25 is textured only in mission 11, matching the only case in which its
                    ' model was loaded.
                    MoonPiece(25).SetTexture(UpgradeSupport.TVGlobals.GetTex("PDI_1"), 1)
                    MoonPiece(25).SetTexture(UpgradeSupport.TVGlobals.GetTex("PDI_2"), 0)
            End Select

        End If

        ' The core spheres are created whatever the texture quality. Double-sided culling keeps
        ' their faces visible from both inside and outside.
        MoonCoreOuter = Scene.CreateMeshBuilder()
        With MoonCoreOuter
            .CreateSphere(7.864966, 64, 64)
            .SetCollisionEnable(False)
            .SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
            .SetAlphaTest(False)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatCoreOuter"))
            .SetShadowCast(False)
            .SetTexture(TexRockTexture)
            .ComputeBoundings()
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        End With

        MoonCoreInner = Scene.CreateMeshBuilder()
        With MoonCoreInner
            ' The inner sphere's radius, 4.369426, is below the outer's 7.864966, and both are far
            ' below the surface magnitude of about 39.3 used in Moon_Flat_to_Round.
            .CreateSphere(4.369426, 64, 64)
            .SetCollisionEnable(False)
            .SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
            .SetAlphaTest(False)
            .SetTexture(TexRockTexture)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("MatCoreInner"))
            .SetShadowCast(False)
            .ComputeBoundings()
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        End With


        ' Because errors resume at the next statement, this flag is set even when some earlier
        ' step failed.
        IsAllMoonLoaded = True


        Exit Sub
ErrQuit:
        ' The description is appended directly after the fixed text with no separator, followed by
        ' two spaces and the error number.
        TV8.AddToLog("Init_Moon Program Error" & Err.Description & "  " & Err.Number)

        Resume Next

    End Sub

    ''' <summary>
    ''' Requires MoonLimitsMin and MoonLimitsMax to hold the bounds of the flat geometry. Each
    ''' vertex's x, y and z become 0-to-1 fractions of that box. The x fraction maps to an angle
    ''' running from twopi down to 0, and the z fraction maps to 0 through pi. The y fraction is
    ''' subtracted from the radius factor. Position and normal are rewritten in place, and all other
    ''' vertex data is written back unchanged.
    ''' </summary>
    Public Sub Moon_Flat_to_Round(ByVal MoonMesh As TVMesh)

        'this function simply computes the Round Moon positions and normals
        'from the Flat Moon positions and normals.

        Dim V_Vector As TV_3DVECTOR
        Dim V_normal As TV_3DVECTOR

        Dim Longitude, Latitude As Single
        Dim Longitude_max, Latitude_max As Single

        Dim Longitude_Range, Latitude_Range As Single
        Dim Latitude_Step, Altitude_Step, Longitude_Step As Single
        Dim U_Texcoord, V_Texcoord As Single
        Dim OurVect As TV_3DVECTOR

        'Definition of the dimensions of the flat moon
        Dim Xmax As Single = MoonLimitsMax.x - MoonLimitsMin.x
        Dim Ymax As Single = MoonLimitsMax.y - MoonLimitsMin.y
        Dim Zmax As Single = MoonLimitsMax.z - MoonLimitsMin.z


        ' Because the radius is negative, every position is reflected through the origin. With
        ' altitude subtracted, the factor runs from -39.32483 at the bottom of the box to
        ' -40.32483 at the top, so higher flat points end up up to one unit farther out.
        Dim MoonRadius As Single = -39.32483

        Dim OldPos() As XYZDouble
        Dim XVect() As TV_3DVECTOR

        'define the limits for the Round moon
        Dim Longitude_min As Single = 0.0#
        Longitude_max = pi
        Longitude_Range = Longitude_max - Longitude_min
        ' Latitude_Range works out to -twopi, so increasing x sweeps the angle downward from twopi
        ' to 0.
        Dim Latitude_min As Single = twopi
        Latitude_max = 0.0#
        Latitude_Range = Latitude_max - Latitude_min

        Dim iMeshSize As Integer
        Dim nVertex As Integer
        Dim i As Integer

        'compute the number of Vertex
        iMeshSize = MoonMesh.GetVertexCount()

        'dimension arrays
        ReDim OldPos(iMeshSize)
        ' ReDim takes the upper bound, so each array holds iMeshSize + 1 elements, one more than
        ' the vertex count.
        ReDim XVect(iMeshSize)

        'gets Flat Moon Vertex informations
        For nVertex = 0 To iMeshSize - 1

            ' The last three outputs are stored in Latitude, Longitude and i only so they can be
            ' passed back unchanged when the vertex is written.
            MoonMesh.GetVertex(nVertex, OurVect.x, OurVect.y, OurVect.z, V_normal.x, V_normal.y, V_normal.z, U_Texcoord, V_Texcoord, Latitude, Longitude, i)

            'from the flat moon, computes the Longitude,Latitude


            'this is the texture geometry located from 0 to 1
            Latitude_Step = (OurVect.x - MoonLimitsMin.x) / Xmax  ' range 0 - 1
            ' A mesh with no height span would divide by zero here. Forcing Ymax to 1 makes
            ' Altitude_Step 0 for every vertex.
            If Ymax = 0 Then Ymax = 1
            Altitude_Step = (OurVect.y - MoonLimitsMin.y) / Ymax  ' range 0 - 1
            Longitude_Step = (OurVect.z - MoonLimitsMin.z) / Zmax  ' range 0 - 1

            'this is the geometry scalled to a 3d circunference
            OldPos(nVertex).x = Latitude_min + Latitude_Step * Latitude_Range
            OldPos(nVertex).Y = -Altitude_Step / 1
            OldPos(nVertex).Z = Longitude_min + Longitude_Step * Longitude_Range

            'defines the new X,Y,Z for the VB vector

            XVect(nVertex).z = (MoonRadius + OldPos(nVertex).Y) * System.Math.Cos(OldPos(nVertex).x) * System.Math.Sin(OldPos(nVertex).Z)
            ' Worked example: a vertex at min x, mid z and max y gives angles twopi and pi/2 and Y
            ' = -1. That yields z = -40.32483, and x and y are both about 0.
            XVect(nVertex).x = (MoonRadius + OldPos(nVertex).Y) * System.Math.Sin(OldPos(nVertex).x) * System.Math.Sin(OldPos(nVertex).Z)
            XVect(nVertex).y = (MoonRadius + OldPos(nVertex).Y) * System.Math.Cos(OldPos(nVertex).Z)


            Dim XYNormal As Single = -Global_Renamed.Math.Direction2Ang(V_normal.x, V_normal.y) / 1
            Dim ZYNormal As Single = Global_Renamed.Math.Direction2Ang(V_normal.z, V_normal.y) / 1


            'neeeds to be done because there is no function that deals with localvector3
            Dim OldCoord As TV_3DVECTOR

            ' The normal is taken from the same two angles at zero altitude, i.e., the vertex's
            ' radial direction. The mesh's original normal does not contribute.
            OldCoord.x = Latitude_min + Latitude_Step * Latitude_Range
            OldCoord.Y = 0.0#
            OldCoord.z = Longitude_min + Longitude_Step * Longitude_Range

            Dim NewCoord As TV_3DVECTOR
            NewCoord.z = (MoonRadius + OldCoord.Y) * System.Math.Cos(OldCoord.x) * System.Math.Sin(OldCoord.z)
            NewCoord.x = (MoonRadius + OldCoord.Y) * System.Math.Sin(OldCoord.x) * System.Math.Sin(OldCoord.z)
            NewCoord.y = (MoonRadius + OldCoord.Y) * System.Math.Cos(OldCoord.z)


            'retrieve this point radius vector
            Dim TempV As TV_3DVECTOR
            TempV = NewCoord


            'Normalize the vector to give it post the norm.
            Call Global_Renamed.Math.TVVec3Normalize(TempV, TempV)
            V_Vector = TempV


            Dim myVect As TV_3DVECTOR = V_Vector


            'Updates the Moon Mesh
            MoonMesh.SetVertex(nVertex, XVect(nVertex).x, XVect(nVertex).y, XVect(nVertex).z, myVect.x, myVect.y, myVect.z, U_Texcoord, V_Texcoord, Latitude, Longitude, i)

        Next nVertex


    End Sub


    ''' <summary>
    ''' CameraPivot sits at the origin and CameraMesh hangs off it as a child. Moving or rotating
    ''' the pivot therefore carries the camera mesh, with its offset of 6.25 along y and its tilt.
    ''' </summary>
    Public Sub Init_CameraPivot()


        'Creates a Camera Nodal point and ties together the different peaces
        CameraPivot = Scene.CreateMeshBuilder()
        With CameraPivot
            .SetMeshCenter(0.0#, 0.0#, 0.0#)
            .SetCollisionEnable(False)
            .SetMeshName("CameraPivot")
            .SetShadowCast(False, False)
        End With

        CameraMesh = Scene.CreateMeshBuilder()
        With CameraMesh
            .SetMeshCenter(0.0#, 0.0#, 0.0#)
            .SetMeshName("CameraMesh")
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            ' Attaching by the pivot's index requires that the pivot already exists, which is why
            ' it is created first.
            .AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, CameraPivot.GetIndex())
            .SetPosition(0.0#, 6.25, 0.0#)
            .SetRotation(0.0#, -0.34906584#, 0.0#)
        End With

        'Create a NON Tied camera.  This will be used in the animation.
        FlyingCamera = Scene.CreateMeshBuilder()
        With FlyingCamera
            .SetMeshCenter(0.0#, 0.0#, 0.0#)
            .SetCollisionEnable(False)
            .SetMeshName("FlyingCamera")
            .SetShadowCast(False, False)
        End With

    End Sub

    ''' <summary>
    ''' Creates the Surveyor model, which casts shadows, unlike the moon meshes.
    ''' </summary>
    Public Sub Init_Xfile_Surveyor()
        Surveyor = Scene.CreateMeshBuilder()
        With Surveyor


            'Model modified.  Added seperately built batteries
            .LoadXFile(MainPath & "\Models\surveyor.x")
            ' Normals are rebuilt after loading rather than taken from the file.
            .ComputeNormals()
            .SetCollisionEnable(False)
            .SetShadowCast(True)
            .SetMaterial(UpgradeSupport.TVGlobals.GetMat("Surveyor"))
            ' Negating both x and z is the same as a 180 degree turn about y combined with a
            ' uniform 0.067 scale, so the model is not mirrored.
            .SetScale(-0.067, 0.067, -0.067)
            .SetPosition(0.0#, 0.0#, 0.0#)
            .SetMeshName("Surveyor")
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        End With
    End Sub

End Module
