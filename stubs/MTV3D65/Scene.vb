' Stand-in for the TrueVision3D 6.5 engine (MTV3D65): scene, cameras, landscapes, render surfaces, particles, paths.
Imports System.Collections.Generic

Namespace Global.MTV3D65
    Public Class TVScene
        Friend Shared ReadOnly Lands As New List(Of TVLandscape)

        Public Function CreateMeshBuilder() As TVMesh
            Return New TVMesh
        End Function
        ' A w x h quad facing -Z, centred on (x, y, z).
        Public Function CreateBillboard(texture As Integer, x As Single, y As Single, z As Single, width As Single, height As Single) As TVMesh
            Dim m As New TVMesh
            m.AddFaceFromPoint(texture, -width / 2, -height / 2, 0, -width / 2, height / 2, 0, width / 2, height / 2, 0, width / 2, -height / 2, 0)
            m.SetPosition(x, y, z)
            Return m
        End Function
        Public Function CreateLandscape(name As String) As TVLandscape
            Dim l As New TVLandscape
            SyncLock Lands
                Lands.Add(l)
            End SyncLock
            Return l
        End Function
        Public Function CreateParticleSystem() As TVParticleSystem
            Return New TVParticleSystem
        End Function
        Public Function CreateRenderSurface(width As Integer, height As Integer, useDepthBuffer As Boolean) As TVRenderSurface
            ' The useDepthBuffer flag is ignored, and drawing between StartRender and EndRender
            ' fills no image into the surface's texture, whereas in the engine that texture
            ' receives what was rendered.
            Return New TVRenderSurface(width, height)
        End Function
        Public Function CreateAlphaRenderSurface(width As Integer, height As Integer, useDepthBuffer As Boolean) As TVRenderSurface
            ' Builds exactly the same surface as CreateRenderSurface; this stub keeps no separate
            ' alpha channel for it.
            Return New TVRenderSurface(width, height)
        End Function
        Public Function GetCamera() As TVCamera
            Return MainCamera()
        End Function
        Public Sub SetCamera(x As Single, y As Single, z As Single, lookX As Single, lookY As Single, lookZ As Single)
            MainCamera().SetCamera(x, y, z, lookX, lookY, lookZ)
        End Sub
        Public Sub DestroyAllMeshes()
            TVMesh.DestroyAll()
        End Sub

        ' objectType: 1 meshes (bounding boxes), 2 landscapes, -1 both. Only objects with collision enabled.
        Public Function AdvancedCollision(startPoint As TV_3DVECTOR, endPoint As TV_3DVECTOR, ByRef result As TV_COLLISIONRESULT, objectType As Integer, testType As CONST_TV_TESTTYPE) As Boolean
            ' testType is not read here; the result is simply the hit nearest startPoint among the
            ' enabled landscapes and meshes.
            Dim r = Collide(startPoint, endPoint, objectType)
            result.bHasCollided = r.IsCollision()
            result.vCollisionImpact = r.GetCollisionImpact()
            Return result.bHasCollided
        End Function
        ' Ray from the main camera through window pixel (x, y), from the near to the far plane.
        Public Function MousePick(x As Integer, y As Integer, objectType As Integer, testType As Integer) As TVCollisionResult
            Dim c = MainCamera(), s = WindowSize()
            Return Collide(MX.Unproject(x, y, 0, c, s), MX.Unproject(x, y, 1, c, s), objectType)
        End Function
        ' The hit nearest to a.
        Private Function Collide(a As TV_3DVECTOR, b As TV_3DVECTOR, objectType As Integer) As TVCollisionResult
            Dim best As New TVCollisionResult(False, Nothing), bestD = Single.MaxValue
            Dim hits As New List(Of TVCollisionResult)
            If (objectType And 2) <> 0 Then
                SyncLock Lands
                    For Each l In Lands
                        If l.Collide Then hits.Add(l.AdvancedCollide(a, b))
                    Next
                End SyncLock
            End If
            If (objectType And 1) <> 0 Then hits.AddRange(TVMesh.Collide(a, b))
            For Each h In hits
                Dim d = MX.Len3(MX.Sub3(h.GetCollisionImpact(), a))
                If h.IsCollision() AndAlso d < bestD Then best = h : bestD = d
            Next
            Return best
        End Function

        ''' <summary>
        ''' Draws nothing in this stub, unlike the engine, where this renders the listed meshes.
        ''' </summary>
        Public Sub RenderMeshList(count As Integer, meshes() As Integer)
        End Sub
        ''' <summary>
        ''' FinalizeShadows and the render-state setters below have empty bodies, so shadows,
        ''' dithering, filtering, shading, anisotropy and the cursor stay as they were; the engine
        ''' applies each of these settings.
        ''' </summary>
        Public Sub FinalizeShadows()
        End Sub
        Public Sub SetAutoTransColor(color As Integer)
        End Sub
        Public Sub SetCursor(show As Boolean, texture As Integer)
        End Sub
        Public Sub SetDithering(enable As Boolean)
        End Sub
        Public Sub SetMaxAnisotropy(level As Integer)
        End Sub
        Public Sub SetShadeMode(mode As CONST_TV_SHADEMODE)
        End Sub
        Public Sub SetShadowParameters(color As Integer, enable As Boolean)
        End Sub
        Public Sub SetTextureFilter(filter As CONST_TV_TEXTUREFILTER)
        End Sub
    End Class

    ' Position and rotation (looking along the rotation's +Z row), field of view in degrees.
    Public Class TVCamera
        Friend Pos As TV_3DVECTOR, R As TV_3DMATRIX = MX.Identity()
        Friend Fov As Single = 60, NearP As Single = 1, FarP As Single = 1000, Zoom As Single
        Private LastChase As Double = -1

        ' The first camera created is the scene's main camera.
        Public Sub New()
            If MainCam Is Nothing Then MainCam = Me
        End Sub
        Friend Sub New(main As Boolean)
        End Sub
        Public Sub SetPosition(x As Single, y As Single, z As Single)
            Pos = MX.Vec(x, y, z)
        End Sub
        Public Function GetPosition() As TV_3DVECTOR
            Return Pos
        End Function
        Public Sub SetCamera(x As Single, y As Single, z As Single, lookX As Single, lookY As Single, lookZ As Single)
            Pos = MX.Vec(x, y, z)
            LookAt(MX.Vec(lookX, lookY, lookZ))
        End Sub
        Private Sub LookAt(p As TV_3DVECTOR)
            Dim d = MX.Sub3(p, Pos)
            If MX.Len3(d) > 0 Then R = MX.LookRot(d)
        End Sub
        ' x = pitch, y = yaw, z = roll.
        Public Sub SetRotation(x As Single, y As Single, z As Single)
            R = MX.YPR(y, x, z)
        End Sub
        Public Sub SetMatrix(m As TV_3DMATRIX)
            Pos = MX.Vec(m.m41, m.m42, m.m43)
            R = MX.RotPart(m, Nothing)
        End Sub
        Public Function GetRotationMatrix() As TV_3DMATRIX
            Return R
        End Function
        ' The unit view direction.
        Public Function GetLookAt() As TV_3DVECTOR
            Return MX.Vec(R.m31, R.m32, R.m33)
        End Function
        Public Sub SetViewFrustum(fovDegrees As Single, farPlane As Single, nearPlane As Single)
            Fov = fovDegrees : FarP = farPlane : NearP = nearPlane : Zoom = 0
        End Sub
        Public Sub SetViewIsometric(zoom As Single, farPlane As Single, nearPlane As Single)
            Me.Zoom = zoom : FarP = farPlane : NearP = nearPlane
        End Sub
        ' Moves towards the chase position (absolute, or relative to the mesh) at speed x (fraction of
        ' the gap per second), then looks at lookAt.
        Public Sub ChaseCamera(mesh As TVMesh, position As TV_3DVECTOR, lookAt As TV_3DVECTOR, speed As Single, smooth As Boolean, maxDistance As Single, roll As Single, absolute As Boolean)
            ' maxDistance and roll are not used by this stub, so the camera's distance to the
            ' target is never capped and the camera never rolls.
            Dim t = Ms(), f = If(smooth AndAlso LastChase >= 0, Math.Min(1, speed * (t - LastChase) / 1000), 1)
            LastChase = t
            Pos = MX.Lerp(Pos, If(absolute, position, mesh.GetWorldPosition(position)), f)
            Me.LookAt(If(absolute, lookAt, mesh.GetWorldPosition(lookAt)))
        End Sub
    End Class

    ' Height grid of (chunks * 256 + 1)^2 points one local unit apart; world = local * scale + position.
    ' Flat (height 0) until SetHeight or LoadTerrainData gives it heights.
    Public Class TVLandscape
        Private Pos As TV_3DVECTOR, Scl As TV_3DVECTOR = MX.Vec(1, 1, 1)
        Private NX As Integer = 257, NZ As Integer = 257, H() As Single
        Friend Collide As Boolean

        Public Sub CreateEmptyTerrain(precision As CONST_TV_LANDSCAPE_PRECISION, chunksX As Integer, chunksZ As Integer, x As Single, y As Single, z As Single)
            NX = chunksX * 256 + 1 : NZ = chunksZ * 256 + 1 : H = Nothing
            Pos = MX.Vec(x, y, z)
        End Sub
        ' No heightmap images ship, so the terrain is flat.
        Public Sub GenerateTerrain(file As String, precision As CONST_TV_LANDSCAPE_PRECISION, chunksX As Integer, chunksZ As Integer, x As Single, y As Single, z As Single, smooth As Boolean)
            CreateEmptyTerrain(precision, chunksX, chunksZ, x, y, z)
        End Sub
        Public Sub SetPosition(x As Single, y As Single, z As Single)
            Pos = MX.Vec(x, y, z)
        End Sub
        Public Sub SetScale(x As Single, y As Single, z As Single)
            Scl = MX.Vec(x, y, z)
        End Sub
        Public Sub SetCollisionEnable(enable As Boolean)
            Collide = enable
        End Sub
        Public Sub Destroy()
            SyncLock TVScene.Lands
                TVScene.Lands.Remove(Me)
            End SyncLock
        End Sub
        ' Bilinear height at a local grid point (clamped to the grid).
        Private Function LocalHeight(lx As Double, lz As Double) As Double
            If H Is Nothing Then Return 0
            lx = Math.Max(0, Math.Min(NX - 1, lx)) : lz = Math.Max(0, Math.Min(NZ - 1, lz))
            Dim i = Math.Min(CInt(Math.Floor(lx)), NX - 2), k = Math.Min(CInt(Math.Floor(lz)), NZ - 2), fx = lx - i, fz = lz - k
            Dim h0 = H(k * NX + i) * (1 - fx) + H(k * NX + i + 1) * fx, h1 = H((k + 1) * NX + i) * (1 - fx) + H((k + 1) * NX + i + 1) * fx
            Return h0 * (1 - fz) + h1 * fz
        End Function
        ' World height at (x, z); 0 outside the landscape.
        Public Function GetHeight(x As Single, z As Single) As Single
            Dim lx = (x - Pos.x) / Scl.x, lz = (z - Pos.z) / Scl.z
            If lx < 0 OrElse lz < 0 OrElse lx > NX - 1 OrElse lz > NZ - 1 Then Return 0
            Return CSng(Pos.y + Scl.y * LocalHeight(lx, lz))
        End Function
        ' Sets the nearest grid point to world height h (the inverse of GetHeight).
        Public Sub SetHeight(x As Single, z As Single, height As Single, update As Boolean, smooth As Boolean)
            Dim i = CInt((x - Pos.x) / Scl.x), k = CInt((z - Pos.z) / Scl.z)
            If i < 0 OrElse k < 0 OrElse i >= NX OrElse k >= NZ Then Return
            If H Is Nothing Then ReDim H(NX * NZ - 1)
            H(k * NX + i) = (height - Pos.y) / Scl.y
        End Sub
        ' First point of the segment on or below the surface.
        Public Function AdvancedCollide(startPoint As TV_3DVECTOR, endPoint As TV_3DVECTOR) As TVCollisionResult
            Dim x2 = Pos.x + (NX - 1) * Scl.x, z2 = Pos.z + (NZ - 1) * Scl.z, t0, t1 As Double
            Dim low = MX.Vec(Math.Min(Pos.x, x2), -Single.MaxValue, Math.Min(Pos.z, z2)), high = MX.Vec(Math.Max(Pos.x, x2), Single.MaxValue, Math.Max(Pos.z, z2))
            If Not MX.SegBox(startPoint, endPoint, low, high, t0, t1) Then Return New TVCollisionResult(False, Nothing)
            Dim d = MX.Sub3(endPoint, startPoint)
            Dim above = Function(t As Double) startPoint.y + d.y * t - (Pos.y + Scl.y * LocalHeight((startPoint.x + d.x * t - Pos.x) / Scl.x, (startPoint.z + d.z * t - Pos.z) / Scl.z))
            Dim steps = CInt(Math.Min(100000, Math.Ceiling(Math.Sqrt(d.x ^ 2 + d.z ^ 2) * (t1 - t0) * 2 / Math.Min(Math.Abs(Scl.x), Math.Abs(Scl.z))))) + 1
            Dim lo = t0
            If above(t0) > 0 Then
                For n = 1 To steps
                    Dim t = t0 + (t1 - t0) * n / steps
                    If above(t) <= 0 Then
                        Dim hi = t
                        For j = 1 To 40
                            Dim m = (lo + hi) / 2
                            If above(m) > 0 Then lo = m Else hi = m
                        Next
                        Return New TVCollisionResult(True, MX.Lerp(startPoint, endPoint, hi))
                    End If
                    lo = t
                Next
                Return New TVCollisionResult(False, Nothing)
            End If
            Return New TVCollisionResult(True, MX.Lerp(startPoint, endPoint, t0))
        End Function
        ' File: Int32 points along x, Int32 points along z, then the local heights (Single) row by row.
        Public Sub SaveTerrainData(file As String, mode As CONST_TV_LANDSAVE)
            Dim b(NX * NZ * 4 - 1) As Byte
            If H IsNot Nothing Then Buffer.BlockCopy(H, 0, b, 0, b.Length)
            Using w As New IO.BinaryWriter(IO.File.Create(file))
                w.Write(NX) : w.Write(NZ) : w.Write(b)
            End Using
        End Sub
        Public Function LoadTerrainData(file As String) As Boolean
            If Not IO.File.Exists(file) Then Return False
            Using r As New IO.BinaryReader(IO.File.OpenRead(file))
                NX = r.ReadInt32() : NZ = r.ReadInt32()
                ReDim H(NX * NZ - 1)
                Buffer.BlockCopy(r.ReadBytes(NX * NZ * 4), 0, H, 0, NX * NZ * 4)
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Empty here because SetHeight writes straight into H and GetHeight and AdvancedCollide
        ''' read it at once; in the engine, height changes reach the terrain only when they are
        ''' flushed.
        ''' </summary>
        Public Sub FlushHeightChanges()
        End Sub
        ''' <summary>
        ''' Draws nothing in this stub; in the engine this renders the terrain.
        ''' </summary>
        Public Sub Render()
        End Sub
        Public Sub EnableLOD(enable As Boolean, switchDistance As Single, precision As CONST_TV_LANDSCAPE_PRECISION)
        End Sub
        Public Sub ExpandTexture(texture As Integer, chunkX As Integer, chunkZ As Integer, chunksX As Integer, chunksZ As Integer)
        End Sub
        Public Sub SetAffineLevel(level As CONST_TV_LANDSCAPE_AFFINE)
        End Sub
        Public Sub SetDetailMode(mode As Integer)
        End Sub
        Public Sub SetDetailTexture(texture As Integer)
        End Sub
        Public Sub SetDetailTextureScale(u As Single, v As Single)
        End Sub
        Public Sub SetHeightmapMode(mode As CONST_TV_LANDSCAPE_HEIGHTMAP)
        End Sub
        Public Sub SetLightingMode(mode As CONST_TV_LIGHTINGMODE)
        End Sub
        Public Sub SetMaterial(material As Integer)
        End Sub
        Public Sub SetProgressiveLOD(enable As Boolean)
        End Sub
    End Class

    ' Between StartRender and EndRender the surface's camera and size are the current view.
    Public Class TVRenderSurface
        Friend ReadOnly W, H As Integer, Cam As New TVCamera(False)
        Private ReadOnly Texture As Integer

        Friend Sub New(width As Integer, height As Integer)
            W = width : H = height : Texture = TVTextureFactory.Add("")
        End Sub
        Public Sub StartRender()
            Surface = Me
        End Sub
        Public Sub EndRender()
            Surface = Nothing
        End Sub
        Public Function GetCamera() As TVCamera
            Return Cam
        End Function
        Public Sub SetCamera(x As Single, y As Single, z As Single, lookX As Single, lookY As Single, lookZ As Single)
            Cam.SetCamera(x, y, z, lookX, lookY, lookZ)
        End Sub
        Public Function GetTexture() As Integer
            Return Texture
        End Function
        Public Function GetWidth() As Integer
            Return W
        End Function
        Public Function GetHeight() As Integer
            Return H
        End Function
        Public Sub SetBackgroundColor(color As Integer)
        End Sub
        ''' <summary>
        ''' Does nothing here, so the texture number taken in the constructor stays in use; the
        ''' engine frees the surface.
        ''' </summary>
        Public Sub Destroy()
        End Sub
    End Class

    ' Particle files are not read (none ship); the systems emit nothing.
    Public Class TVParticleSystem
        Public Function Load(file As String) As Boolean
            Return False
        End Function
        Public Sub AttachTo(emitter As Integer, nodeType As CONST_TV_NODETYPE, index As Integer)
        End Sub
        Public Sub Enable(enable As Boolean)
        End Sub
        Public Sub Render()
        End Sub
        Public Sub Update()
        End Sub
        Public Sub ResetAll()
        End Sub
        Public Sub ResetEmitter(emitter As Integer)
        End Sub
        Public Sub SetBillboard(emitter As Integer, texture As Integer)
        End Sub
        Public Sub SetEmitterAlphaBlending(emitter As Integer, change As CONST_TV_PARTICLECHANGE, mode As CONST_TV_BLENDINGMODE)
        End Sub
        Public Sub SetEmitterEnable(emitter As Integer, enable As Boolean)
        End Sub
        Public Sub SetEmitterGravity(emitter As Integer, enable As Boolean, gravity As TV_3DVECTOR)
        End Sub
        Public Sub SetEmitterPosition(emitter As Integer, position As TV_3DVECTOR)
        End Sub
        Public Sub SetEmitterPower(emitter As Integer, power As Single, lifetime As Single)
        End Sub
        Public Sub SetEmitterSpeed(emitter As Integer, speed As Single)
        End Sub
        Public Sub SetGlobalPosition(x As Single, y As Single, z As Single)
        End Sub
    End Class

    ' GetSplinePoint(t): t counts nodes (node k at t = k), clamped to the path.
    Public Class TVPath
        Private ReadOnly Nodes As New List(Of TV_3DVECTOR)
        Private PathType As CONST_TV_PATHTYPE

        Public Sub AddPathNode(node As TV_3DVECTOR)
            Nodes.Add(node)
        End Sub
        Public Sub ResetPath()
            Nodes.Clear()
        End Sub
        Public Sub SetPathType(type As CONST_TV_PATHTYPE)
            PathType = type
        End Sub
        Public Function GetSplinePoint(t As Single) As TV_3DVECTOR
            Dim n = Nodes.Count
            If n < 2 Then Return If(n = 0, Nothing, Nodes(0))
            Dim tc = Math.Max(0, Math.Min(n - 1, t)), i = Math.Min(CInt(Math.Floor(tc)), n - 2), f = tc - i
            Dim p1 = Nodes(i), p2 = Nodes(i + 1)
            If PathType = CONST_TV_PATHTYPE.TV_PATH_LINEAR Then Return MX.Lerp(p1, p2, f)
            Dim p0 = Nodes(Math.Max(i - 1, 0)), p3 = Nodes(Math.Min(i + 2, n - 1))
            Dim cr = Function(a As Single, b As Single, c As Single, d As Single) CSng(0.5 * (2 * b + (c - a) * f + (2 * a - 5 * b + 4 * c - d) * f * f + (3 * b - a - 3 * c + d) * f * f * f))
            Return MX.Vec(cr(p0.x, p1.x, p2.x, p3.x), cr(p0.y, p1.y, p2.y, p3.y), cr(p0.z, p1.z, p2.z, p3.z))
        End Function
    End Class
End Namespace
