' Creates the scene's fixed resources at startup: render surfaces for the instruments, a star
' field read from a binary star catalogue, an Earth billboard placed per mission, a flat dust grid
' mesh and a one-quad score marker. Most render surface sides are base sizes multiplied by a
' quality factor taken from TextureQuality, and two helper functions turn screen width into a
' power-of-two surface size. Star loading fills StarFileData with raw records and StarData with
' the stars that are kept, then sets NumVisibleStars, which sizes StarsV. Every routine uses
' module-level objects such as Scene, Math, TVGlobals and the materials, so those must exist
' first.
Option Strict Off
Option Explicit On

Imports System.Math
Imports MTV3D65
Imports UpgradeSupport
Partial Module Init_Eagle3D
    ''' <summary>
    ''' Creates the instrument render surfaces. The larger ones are scaled by
    ''' MinimumAlphaSurfaceSize, which is 0.5 for TextureQuality 0.25, 0.5 or 0.75 and 1 otherwise,
    ''' so a 512 base becomes 256 or 512 and never a quarter size. The smaller surfaces use fixed
    ''' sizes.
    ''' </summary>
    Public Sub Init_RenderSurfaces()
        Dim MinimumAlphaSurfaceSize As Single
        Dim MinimumSurfaceSize As Single
        Dim q As Integer
        Dim TQ As Single

        TQ = TextureQuality
        If TQ = 0.25 Then TQ = 0.5
        ' Cases match exact values only, so a TextureQuality such as 0.6 falls to Case Else and
        ' gets full-size surfaces.
        Select Case TextureQuality
            Case 0.25
                MinimumSurfaceSize = 0.25
                MinimumAlphaSurfaceSize = 0.5
            Case 0.5
                MinimumSurfaceSize = 0.5
                MinimumAlphaSurfaceSize = 0.5
            Case 0.75
                MinimumSurfaceSize = 0.75
                MinimumAlphaSurfaceSize = 0.5
            Case Else
                MinimumSurfaceSize = 1
                MinimumAlphaSurfaceSize = 1
        End Select
        q = Determine_RenderSurface_Size_Flash()
        RenderSurfaceLabel = Scene.CreateRenderSurface(256, 64, False)
        RenderSurfaceFDAI = Scene.CreateRenderSurface(512 * MinimumAlphaSurfaceSize, 512 * MinimumAlphaSurfaceSize, True)
        RenderSurfaceFDAI.SetBackgroundColor(-16777216) 'Black
        RenderSurfaceFDAI_2D = Scene.CreateRenderSurface(512 * MinimumAlphaSurfaceSize, 512 * MinimumAlphaSurfaceSize, False)
        RenderSurfaceFDAI_2D.SetBackgroundColor(-16777216) 'Black
        RenderSurfaceFDAI_for3D = Scene.CreateRenderSurface(512 * MinimumAlphaSurfaceSize, 512 * MinimumAlphaSurfaceSize, True)

        RenderSurfaceXPointer = Scene.CreateRenderSurface(512 * MinimumAlphaSurfaceSize, 512 * MinimumAlphaSurfaceSize, False)
        ' Width and height scale together, so at factor 0.5 this 256 by 512 surface becomes 128 by
        ' 256.
        RenderSurfaceAlt = Scene.CreateRenderSurface(256 * MinimumAlphaSurfaceSize, 512 * MinimumAlphaSurfaceSize, True)
        RenderSurfacePHelp = Scene.CreateRenderSurface(1024 * MinimumAlphaSurfaceSize, 1024 * MinimumAlphaSurfaceSize, False)
        RenderSurfaceCHelp = Scene.CreateRenderSurface(1024 * MinimumAlphaSurfaceSize, 1024 * MinimumAlphaSurfaceSize, False)
        RenderSufaceSilverFoil = Scene.CreateRenderSurface(256 * MinimumAlphaSurfaceSize, 256 * MinimumAlphaSurfaceSize, False)
        InstHeightWidthFact = 1
        RenderSurfaceTW = Scene.CreateRenderSurface(64, 256, False)
        'Vert throttle bar, ETR not flash.
        RenderSurfaceThrottle = Scene.CreateRenderSurface(128, 256, False)
        RenderSurfaceRollCalc = Scene.CreateRenderSurface(64, 64, True)
        RenderSurfaceDSKY = Scene.CreateRenderSurface(256, 512, False)
        'Flash.
        RenderSurfaceDSKYLights = Scene.CreateRenderSurface(256, 512, False)
        'Flash
        RenderSurfaceMTH = Scene.CreateRenderSurface(256, 64, False)

        RenderSurfaceMTMS = Scene.CreateRenderSurface(256, 64, False)
        RenderSurfaceETMS = Scene.CreateRenderSurface(256, 64, False)

        'Flash
        RenderSurfaceOxy = Scene.CreateRenderSurface(128, 64, False)
        'Flash
        RenderSurfaceFuelLED = Scene.CreateRenderSurface(128, 64, False)
        'Helium Flash
        RenderSurfaceHelium = Scene.CreateRenderSurface(256, 64, False)
        'Envirom Flash but not simple LM
        RenderSurfaceEnva = Scene.CreateRenderSurface(256, 256, True)
        'The Foil
        If SimpleLM = False Then
            ' When SimpleLM is True this surface is never created and RenderSurfaceFoil1 keeps
            ' whatever value it already had.
            RenderSurfaceFoil1 = Scene.CreateRenderSurface(128, 256, False)
        End If
        If AlternateDustBlend = True Then
            RenderSurfaceDust = Scene.CreateAlphaRenderSurface(1024 * MinimumAlphaSurfaceSize, 1024 * MinimumAlphaSurfaceSize, False)
        Else
            RenderSurfaceDust = Scene.CreateAlphaRenderSurface(1024 * MinimumAlphaSurfaceSize, 1024 * MinimumAlphaSurfaceSize, False)
        End If
        ' At factor 0.5 the shadow surface is 512 by 512; at factor 1 it is 1024 by 1024.
        ShadowRenderSurface = Scene.CreateRenderSurface(1024 * MinimumAlphaSurfaceSize, 1024 * MinimumAlphaSurfaceSize, True)
    End Sub
    ''' <summary>
    ''' Reads bsb.dat one record at a time and maps each star's magnitude to a brightness from 0 to
    ''' 1. Stars above StarMagCut1 are kept and placed on a sphere of radius 5000 around the origin.
    ''' It then creates the Earth billboard and puts a helper node 4500 units out at an angle chosen
    ''' by MissionNum.
    ''' </summary>
    Public Sub Init_Stars_and_Planets()
        ' Any error is logged and execution resumes at the next statement, so loading carries on
        ' past a bad step; an error while reading bsb.dat ends the star list at the last good
        ' record. di is module level, so only the first error across all calls shows a
        ' message box.
        On Error GoTo SP_Err
        StarField = Scene.CreateMeshBuilder
        StarField.SetMeshName("StarField")
        StarField.SetCollisionEnable(False)
        StarField.SetShadowCast(False, False)
        Dim F As Short
        Dim MagCut As Single
        Dim StarCounter As Integer
        Dim FileCounter As Integer
        Dim CutOff As Single
        Dim MagScale As Single
        Dim MagDiff As Single
        Dim MagRatio As Single
        Dim MagRange As Single
        Dim UseMag As Single
        Dim V3DMatrix As TV_3DMATRIX
        Dim StarMag As Single
        Dim MaxStarMultiplier As Single
        Dim MinStarMultiplier As Single
        Dim Dist As Single
        Dim VMove As Single
        Dim HMove As Single
        Dim LoadingStars As Boolean
        MaxStarMultiplier = StarSize * 0.1
        ' Radius of the sphere the stars are placed on.
        Dist = 5000

        StarMesh = Scene.CreateBillboard(TVGlobals.GetTex("Star"), 0, 0, 0, 8, 8)
        StarMesh.SetMaterial(MatStars)
        StarMesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)


        'Star Magnitudes
        MagCut = 2
        ' MagCut and MagScale set a linear window: magnitude 2 or brighter maps to full brightness
        ' and magnitude 7 or fainter to zero.
        MagScale = 7
        F = CShort(FreeFile())

        ' While this flag is set, the error handler jumps to StarsLoaded and does not resume
        ' inside the read loop.
        LoadingStars = True
        FileOpen(F, MainPath & "\bsb.dat", OpenMode.Binary, OpenAccess.Read)

        ' Each FileGet reads one fixed-layout record into the next StarFileData slot, starting at
        ' index 1. Kept stars go into StarData, also from index 1, so slot 0 of both arrays is
        ' never filled here.
        Do While Not EOF(F)

            FileCounter = FileCounter + 1
            FileGet(F, StarFileData(FileCounter))
            StarMag = StarFileData(FileCounter).MAG 'Star's real magnitude
            'Using the user's intensity cutoff, what should the brightness be
            MagDiff = 1.0# * (1 - (StarMag - MagCut) / (MagScale - MagCut))

            ' Clamping keeps the value in 0 to 1. For example, magnitude 1 would give 1.2 and
            ' becomes 1, and magnitude 8 would give -0.2 and becomes 0.
            If MagDiff > 1.0# Then MagDiff = 1.0#
            If MagDiff < 0 Then MagDiff = 0.0#
            ' The test is a strict greater-than, so with StarMagCut1 at 0.5 the magnitude 4.5 star
            ' is dropped. MagDiff is at most 1, so if StarMagCut1 is 1 no star gets in and the
            ' division below by CutOff = 0 is never reached.
            If MagDiff > StarMagCut1 Then
                StarCounter = StarCounter + 1

                CutOff = 1 - StarMagCut1 'MagDiff will be at 1 max, if brighest
                ' Rescales the part above the cutoff to 0 to 1. With a cutoff of 0.5, a MagDiff of
                ' 0.75 gives 0.5.
                MagRatio = (MagDiff - StarMagCut1) / CutOff

                MinStarMultiplier = StarBrightness / 10
                MagRange = 1 - MinStarMultiplier
                ' Interpolates linearly from StarBrightness / 10 up to 1. With StarBrightness 5
                ' and MagRatio 0.5, UseMag = 0.5 + 0.5 * 0.5 = 0.75.
                UseMag = MinStarMultiplier + MagRatio * MagRange

                StarData(StarCounter).UseMag = UseMag
                StarData(StarCounter).Enabled = True

                ' RA is scaled by a full turn and De by a quarter turn, so an RA of 0.25 gives π/2
                ' and a De of 1 gives π/2.
                VMove = StarFileData(FileCounter).RA * CSng(2 * PI)
                HMove = StarFileData(FileCounter).De * CSng(PI / 2)

                ' The RA-derived angle is passed first and the De-derived angle second.
                StarData(StarCounter).Position = Math.MoveAroundPoint(ZeroVector, Dist, VMove, HMove)
                'And of course the name/Constellation info
                StarData(StarCounter).Name = "Bright Star #:" & StarFileData(FileCounter).Number & ",Ext:" & StarFileData(FileCounter).Name & ", Constellation: " & StarFileData(FileCounter).Constellation


            End If

        Loop
' The error handler resumes here after a failed read, so the file is closed and the stars kept so
' far are used.
StarsLoaded:
        LoadingStars = False

        ' FileClose with no arguments closes every file opened with FileOpen, not only F.
        FileClose()
        NumVisibleStars = StarCounter

        ' ReDim without Preserve clears StarsV and gives it indices 0 to NumVisibleStars, so it
        ' covers the 1-based StarData entries.
        ReDim StarsV(NumVisibleStars)

        ' Lets the window process pending messages after the file read, before the rest of the
        ' setup runs.
        System.Windows.Forms.Application.DoEvents()
        DebugFile("Loading Stars...", True, 0)

        If NumVisibleStars > 0 Then
            TV8.AddToLog("Setting up starfield sky...")

            StarField.SetRotation(0, 0, 0)
            StarField.Render()
        End If
        TV8.AddToLog("Loading Earth...")
        Earth = Scene.CreateBillboard(TVGlobals.GetTex("earth"), 0, 0, 0, 300, 300)
        Earth.SetMaterial(MatIlluminate)
        Earth.SetBillboardType(CONST_TV_BILLBOARDTYPE.TV_BILLBOARD_FREEROTATION)
        ' The orientation uses yaw -π/2 and the same pitch as the default EarthAngle below, and it
        ' does not change with MissionNum.
        Math.TVMatrixRotationYawPitchRoll(V3DMatrix, -PI / 2, -0.80285144, 0)
        Earth.SetRotationMatrix(V3DMatrix)


        Earth.SetShadowCast(False, False)
        EarthV = Scene.CreateMeshBuilder
        ' EarthV is attached to the StarField node by its index, so it follows the star field.
        EarthV.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, 1, StarField.GetIndex, False)
        ' Missions 11, 12, 15 and 17 have their own angles. Mission 99 and every other value use
        ' the same default pair.
        Select Case MissionNum
            Case 99
                EarthAngle.Vangle = -0.80285144
                EarthAngle.Hangle = -PI / 2
            Case 11  'From NASA photo
                EarthAngle.Vangle = -1.012291
                EarthAngle.Hangle = -1.5097098
            Case 12  'From NASA photo
                EarthAngle.Vangle = -1.1693707
                EarthAngle.Hangle = 1.5358897
            Case 15
                EarthAngle.Vangle = -1.3439035
                EarthAngle.Hangle = -2.172935
            Case 17
                EarthAngle.Vangle = -0.93375117
                EarthAngle.Hangle = -1.7104226
            Case Else
                EarthAngle.Vangle = -0.80285144 'NS adjustment (top)
                EarthAngle.Hangle = -PI / 2 'EW adjustment (left or right)
        End Select
        EarthAngle.Radius = 4500
        Earth.SetScale(1, 1, 1)
        ' The radius of 4500 places this point closer to the origin than the stars at 5000. Note
        ' that Hangle is passed before Vangle.
        EarthPosition = Math.MoveAroundPoint(ZeroVector, EarthAngle.Radius, EarthAngle.Hangle, EarthAngle.Vangle)
        EarthV.SetPosition(EarthPosition.x, EarthPosition.y, EarthPosition.z)

        Earth.SetCollisionEnable(True)
        Earth.SetMeshName("EarthMesh")
        ' Exit Sub keeps the normal path from falling into the handler.
        Exit Sub
SP_Err:

        If di = 0 Then
            MsgBox(Err.Description & "  Number=" & Err.Number & "  Attempting to continue...")
        End If

        di = di + 1
        TV8.AddToLog("Init_Stars_and_Planets Program Error" & Err.Description & "  " & Err.Number & "  Errors=" & di)
        ' The flag is cleared before jumping back. StarsLoaded clears it too, so any later error
        ' takes Resume Next and does not loop back to StarsLoaded.
        If LoadingStars Then
            LoadingStars = False
            Resume StarsLoaded
        End If
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds a flat 400 by 400 grid at height 60 with 20 by 20 cells. Each cell is two triangles
    ''' of three separate vertices, so the mesh has 400 cells times 6 = 2400 vertices.
    ''' </summary>
    Sub Init_Vertex_Dust_Surface()
        'Here we should have two dust material
        'one each light source
        'Much slower
        DustMesh = Scene.CreateMeshBuilder
        Dim DustX1 As Single
        Dim DustLen As Single
        Dim DustY1 As Single
        Dim DustY2 As Single
        Dim DustW As Single
        Dim DustZ1 As Single
        Dim DustZ2 As Single
        Dim DustIncY As Single
        Dim DustIncZ As Single
        Dim TU1 As Single
        Dim TU2 As Single
        Dim TV1 As Single
        Dim TV2 As Single
        Dim V2 As Single
        Dim VLow As Single
        Dim VHigh As Single
        Dim cnt1 As Integer
        Dim cnt2 As Integer
        DustX1 = 0
        DustLen = 400

        DustY1 = 0
        DustY2 = 400
        DustW = 20 'Latitude
        Dim DustH As Single
        DustH = 20 ' longitude

        ' Each cell is 400 / 20 = 20 units along each axis.
        DustIncY = (DustLen - DustX1) / DustW
        DustIncZ = (DustY2 - DustY1) / DustH
        ' One cell's share of the texture, 1 / 20 = 0.05, on each axis.
        TV1 = 1 / DustW
        TV2 = 1 / DustH


        ' cnt1 starts at 21 and is decremented before use. The first row gets TU2 = 1, x = 0 and
        ' TU1 = 0.05, and the last row gets TU2 = 0.05, x = 0.95 and TU1 = 1, so the second
        ' texture coordinate runs from 0 to 1 along X.
        cnt1 = (DustW + 1)
        Dim x As Single
        For DustZ2 = DustX1 + DustIncY To DustLen Step DustIncY
            cnt1 = cnt1 - 1
            TU2 = cnt1 / DustW
            TU1 = 1 - (TU2 - TV1)
            x = 1 - TU2
            For DustZ1 = DustY1 + DustIncZ To DustY2 Step DustIncZ
                ' cnt2 counts the columns from 1 to 20, so VLow to VHigh spans one 0.05 step.
                ' Resetting it after each row restarts the count at 0.
                cnt2 = cnt2 + 1
                V2 = cnt2 / DustH
                VLow = V2 - TV2
                VHigh = V2
                ' The three zeros are the normal and the last two arguments are texture
                ' coordinates, with the column value first and the row value second.
                DustMesh.AddVertex(DustZ2 - DustIncY, 60, DustZ1 - DustIncZ, 0, 0, 0, VLow, x)
                DustMesh.AddVertex(DustZ2 - DustIncY, 60, DustZ1, 0, 0, 0, VHigh, x)
                DustMesh.AddVertex(DustZ2, 60, DustZ1, 0, 0, 0, VHigh, TU1)

                ' The second triangle reuses the low and high corners of the first, so the two
                ' triangles share that diagonal and fill the square cell.
                DustMesh.AddVertex(DustZ2 - DustIncY, 60, DustZ1 - DustIncZ, 0, 0, 0, VLow, x)
                DustMesh.AddVertex(DustZ2, 60, DustZ1, 0, 0, 0, VHigh, TU1)
                DustMesh.AddVertex(DustZ2, 60, DustZ1 - DustIncZ, 0, 0, 0, VLow, TU1)

            Next
            cnt2 = 0
        Next
        DustMesh.SetMaterial(MatDust)
        DustMesh.SetMeshName("DustMesh")
        DustMesh.SetCollisionEnable(False)
        DustMesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        DustMesh.SetShadowCast(False, False)
        ' With frustum culling off, the mesh is never skipped because of its bounds.
        DustMesh.EnableFrustumCulling(False)
        ' Blending ONE with INVSRCCOLOR gives src + dest * (1 - src). This brightens what is
        ' behind the mesh but stays at or below full white.
        DustMesh.SetBlendingModeEx(CONST_TV_BLENDEX.TV_BLEND_ONE, CONST_TV_BLENDEX.TV_BLEND_INVSRCCOLOR)

    End Sub
    ''' <summary>
    ''' Builds one unit quad lying flat at height 10, from (0, 0) to (1, 1) on the X and Z axes. It
    ''' uses the white texture tinted opaque red, with alpha blending and frustum culling turned
    ''' off.
    ''' </summary>
    Sub Init_Score_Mesh()
        ScoreMesh = Scene.CreateMeshBuilder
        ScoreMesh.AddFaceFromPoint(TVGlobals.GetTex("white"), 0, 10, 0, 0, 10, 1, 1, 10, 1, 1, 10, 0)
        ScoreMesh.SetMeshName("ScoreMesh")
        With ScoreMesh
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(TVGlobals.GetMat("AllOn"))
            .SetCollisionEnable(False)
            .SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
            .SetAlphaTest(False)
            .SetShadowCast(False, False)
            .SetColor(TVGlobals.RGBA(1.0!, 0.0!, 0.0!, 1.0!))
            .SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
            .EnableFrustumCulling(False)
        End With
        ScoreMesh.SetShadowCast(False, False)

    End Sub
    ''' <summary>
    ''' Multiplies WidthR by the larger of ScreenWidth / 1600 and FullScreenWidth / 1600, then
    ''' rounds the result to 128, 256 or 512. For example, WidthR 256 with a larger width of 1024
    ''' gives 0.64 * 256 = 163.84, which returns 256. WidthR is passed ByRef but is only read.
    ''' </summary>
    Function Determine_RenderSurface_Size(ByRef WidthR As Single) As Integer
        'This function returns the size that render surface should be based upon the format (256, 1024, etc), and the size that the
        'screen is currently
        Dim TempZ As Single
        Dim ScreenRatioX As Single
        Dim FullScreenRatioX As Single
        ScreenRatioX = ScreenWidth / 1600
        FullScreenRatioX = FullScreenWidth / 1600
        'Normally we set WidthR relative to the larges size that a texture could ever be set at.
        'This could be as large as 2048 x 2048 for at least two resolutions.
        If ScreenRatioX > FullScreenRatioX Then
            TempZ = ScreenRatioX * WidthR
        Else
            TempZ = FullScreenRatioX * WidthR
        End If
        Select Case TempZ
            Case Is < 127 ' 128 is the standard cockpit size
                Determine_RenderSurface_Size = 128
            Case Is < 250 ' 256 is the standard for Channel 1.0, but for channel 1 we need something a little larger.
                Determine_RenderSurface_Size = 256
            Case Else '512.
                Determine_RenderSurface_Size = 512
        End Select
    End Function
    ''' <summary>
    ''' Picks a surface size from the active width, using FullScreenWidth when FullScreen is set and
    ''' ScreenWidth otherwise. The size is halved when TextureQuality is below 0.5. For example, a
    ''' windowed width of 1280 at quality 0.25 gives 1024 * 0.5 = 512.
    ''' </summary>
    Function Determine_RenderSurface_Size_Flash() As Integer
        'Because the texture quality is not currently involved in the render surfaces.  We need to multiply this by TextureQuality
        'We adjust the quality if ever Texture is in the 100% zone.
        Dim TextureReduction As Single
        Dim ResolutionX As Integer 'This should be longest edge of the resolution
        If FullScreen Then
            ResolutionX = FullScreenWidth
        Else
            ResolutionX = ScreenWidth
        End If
        If TextureQuality < 0.5 Then
            TextureReduction = 0.5
        Else
            TextureReduction = 1
        End If
        ' Widths above 2048 get the same result as widths from 1281 to 2048, so the largest value
        ' returned is 2048.
        Select Case ResolutionX
            Case Is <= 640
                Determine_RenderSurface_Size_Flash = 512 * TextureReduction
            Case Is <= 1280
                Determine_RenderSurface_Size_Flash = 1024 * TextureReduction
            Case Is <= 2048
                Determine_RenderSurface_Size_Flash = 2048 * TextureReduction
            Case Else 'Above 2048
                'This is higher than the graphic can probably handle.
                Determine_RenderSurface_Size_Flash = 2048 * TextureReduction
        End Select
    End Function

End Module
