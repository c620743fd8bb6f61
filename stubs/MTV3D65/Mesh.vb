' Stand-in for the TrueVision3D 6.5 engine (MTV3D65): meshes. They keep their transform, vertices and
' texture and draw nothing; a vertex a mesh lacks (its model does not ship) reads as zeros.
' World matrix = T(-center) * S * R * T(position) * parent's world matrix.
Imports System.Collections.Generic

Namespace Global.MTV3D65
    ''' <summary>
    ''' Keeps each mesh's transform, vertex list and one texture index in memory, and registers
    ''' every mesh in a shared list by index. AttachTo looks up parents in that list and Collide
    ''' scans it for segment hits against world bounding boxes. The render, lighting, material and
    ''' blending calls have empty bodies here, whereas in TrueVision3D they affect how the mesh is
    ''' drawn.
    ''' </summary>
    Public Class TVMesh
        Private Structure Vertex
            Public P, N As TV_3DVECTOR
            Public Tu1, Tv1, Tu2, Tv2 As Single, Color As Integer
        End Structure
        Private Shared ReadOnly All As New List(Of TVMesh)   ' by mesh index; Nothing once destroyed
        Private Verts As New List(Of Vertex)
        Private Pos, Center As TV_3DVECTOR, Scl As TV_3DVECTOR = MX.Vec(1, 1, 1), R As TV_3DMATRIX = MX.Identity()
        Private Parent As TVMesh, Index As Integer, Name As String = "", Enabled As Boolean = True, Collidable As Boolean, Texture As Integer

        Public Sub New()
            Register()
        End Sub
        Private Sub Register()
            SyncLock All
                Index = All.Count
                All.Add(Me)
            End SyncLock
        End Sub
        Friend Shared Sub DestroyAll()
            SyncLock All
                For i = 0 To All.Count - 1
                    All(i) = Nothing
                Next
            End SyncLock
        End Sub
        Public Sub Destroy()
            SyncLock All
                All(Index) = Nothing
            End SyncLock
        End Sub
        Public Function GetIndex() As Integer
            Return Index
        End Function
        Public Function Duplicate(Optional name As String = "") As TVMesh
            Dim d = DirectCast(MemberwiseClone(), TVMesh)
            d.Verts = New List(Of Vertex)(Verts)
            d.Name = name
            d.Register()
            Return d
        End Function
        ' No models ship: the mesh is left empty.
        Public Sub LoadXFile(file As String, Optional loadTextures As Boolean = True, Optional loadMaterials As Boolean = True)
            ' TrueVision3D reads the geometry from the .x file. This stub only clears the vertex
            ' list, so a loaded mesh has no vertices, reads as zeros in GetVertex and is skipped
            ' by Collide.
            Verts.Clear()
        End Sub
        Public Sub SetMeshName(name As String)
            Me.Name = name
        End Sub
        Public Sub Enable(enable As Boolean)
            Enabled = enable
        End Sub
        Public Function IsEnabled() As Boolean
            Return Enabled
        End Function
        Public Sub SetCollisionEnable(enable As Boolean, Optional objectType As Integer = 0, Optional testType As CONST_TV_TESTTYPE = CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
            ' objectType and testType are ignored: Collide tests only a mesh's world bounding box,
            ' not its triangles as the engine's accurate testing does.
            Collidable = enable
        End Sub

        Public Sub SetPosition(x As Single, y As Single, z As Single)
            Pos = MX.Vec(x, y, z)
        End Sub
        Public Function GetPosition() As TV_3DVECTOR
            Return Pos
        End Function
        Public Sub SetScale(x As Single, y As Single, z As Single)
            Scl = MX.Vec(x, y, z)
        End Sub
        Public Sub SetMeshCenter(x As Single, y As Single, z As Single)
            Center = MX.Vec(x, y, z)
        End Sub
        ' x = pitch, y = yaw, z = roll.
        Public Sub SetRotation(x As Single, y As Single, z As Single)
            R = MX.YPR(y, x, z)
        End Sub
        ' Relative: turn about the mesh's own axis; otherwise the rotation becomes this one turn.
        Public Sub RotateX(angle As Single, Optional relative As Boolean = True)
            Turn(MX.RotX(angle), relative)
        End Sub
        Public Sub RotateY(angle As Single, Optional relative As Boolean = True)
            Turn(MX.RotY(angle), relative)
        End Sub
        Public Sub RotateZ(angle As Single, Optional relative As Boolean = True)
            Turn(MX.RotZ(angle), relative)
        End Sub
        Private Sub Turn(m As TV_3DMATRIX, relative As Boolean)
            R = If(relative, MX.Mul(m, R), m)
        End Sub
        Public Function GetRotationMatrix() As TV_3DMATRIX
            Return R
        End Function
        Public Sub SetRotationMatrix(m As TV_3DMATRIX)
            R = MX.RotPart(m, Nothing)
        End Sub
        ' Takes position, scale and rotation from a matrix such as another mesh's GetMatrix.
        Public Sub SetMatrix(m As TV_3DMATRIX)
            Pos = MX.Vec(m.m41, m.m42, m.m43)
            R = MX.RotPart(m, Scl)
        End Sub
        Public Function GetMatrix() As TV_3DMATRIX
            Dim m = MX.Mul(MX.Mul(MX.Mul(MX.Translation(MX.Scale3(Center, -1)), MX.Scaling(Scl)), R), MX.Translation(Pos))
            Return If(Parent Is Nothing, m, MX.Mul(m, Parent.GetMatrix()))
        End Function
        ' The matrix is computed when asked for.
        Public Sub ForceMatrixUpdate()
        End Sub
        Public Function GetWorldPosition(localPoint As TV_3DVECTOR) As TV_3DVECTOR
            Return MX.Transform(localPoint, GetMatrix())
        End Function
        Public Sub AttachTo(nodeType As CONST_TV_NODETYPE, meshIndex As Integer, Optional subIndex As Integer = -1, Optional removeScale As Boolean = False)
            ' nodeType, subIndex and removeScale are ignored here. The mesh always follows the
            ' full world matrix of the mesh at meshIndex, including that mesh's scale.
            Parent = All(meshIndex)
        End Sub
        ' Turns the mesh's +Z axis towards a world point.
        Public Sub LookAtPoint(point As TV_3DVECTOR)
            Dim d = MX.Sub3(point, GetWorldPosition(Nothing))
            If MX.Len3(d) > 0 Then R = MX.LookRot(d)
        End Sub

        Public Sub AddVertex(x As Single, y As Single, z As Single, nx As Single, ny As Single, nz As Single, tu As Single, tv As Single, Optional tu2 As Single = 0, Optional tv2 As Single = 0)
            Verts.Add(New Vertex With {.P = MX.Vec(x, y, z), .N = MX.Vec(nx, ny, nz), .Tu1 = tu, .Tv1 = tv, .Tu2 = tu2, .Tv2 = tv2, .Color = -1})
        End Sub
        Public Function GetVertexCount() As Integer
            Return Verts.Count
        End Function
        Public Sub GetVertex(i As Integer, ByRef x As Single, ByRef y As Single, ByRef z As Single, ByRef nx As Single, ByRef ny As Single, ByRef nz As Single, ByRef tu As Single, ByRef tv As Single, ByRef tu2 As Single, ByRef tv2 As Single, ByRef color As Integer)
            Dim v = If(i >= 0 AndAlso i < Verts.Count, Verts(i), New Vertex)
            x = v.P.x : y = v.P.y : z = v.P.z : nx = v.N.x : ny = v.N.y : nz = v.N.z
            tu = v.Tu1 : tv = v.Tv1 : tu2 = v.Tu2 : tv2 = v.Tv2 : color = v.Color
        End Sub
        Public Sub SetVertex(i As Integer, x As Single, y As Single, z As Single, nx As Single, ny As Single, nz As Single, tu As Single, tv As Single, tu2 As Single, tv2 As Single, color As Integer)
            Verts(i) = New Vertex With {.P = MX.Vec(x, y, z), .N = MX.Vec(nx, ny, nz), .Tu1 = tu, .Tv1 = tv, .Tu2 = tu2, .Tv2 = tv2, .Color = color}
        End Sub
        ' A quad of four vertices, texture corners (0,1) (0,0) (1,0) (1,1).
        Private Sub AddQuad(a As TV_3DVECTOR, b As TV_3DVECTOR, c As TV_3DVECTOR, d As TV_3DVECTOR)
            Dim n = MX.Norm(MX.Cross(MX.Sub3(b, a), MX.Sub3(c, a)))
            For Each v In {New Vertex With {.P = a, .Tv1 = 1}, New Vertex With {.P = b}, New Vertex With {.P = c, .Tu1 = 1}, New Vertex With {.P = d, .Tu1 = 1, .Tv1 = 1}}
                v.N = n : v.Color = -1
                Verts.Add(v)
            Next
        End Sub
        Public Sub AddFaceFromPoint(texture As Integer, x1 As Single, y1 As Single, z1 As Single, x2 As Single, y2 As Single, z2 As Single, x3 As Single, y3 As Single, z3 As Single, x4 As Single, y4 As Single, z4 As Single)
            AddQuad(MX.Vec(x1, y1, z1), MX.Vec(x2, y2, z2), MX.Vec(x3, y3, z3), MX.Vec(x4, y4, z4))
        End Sub
        Public Sub AddFloor(texture As Integer, x1 As Single, z1 As Single, x2 As Single, z2 As Single)
            AddQuad(MX.Vec(x1, 0, z1), MX.Vec(x1, 0, z2), MX.Vec(x2, 0, z2), MX.Vec(x2, 0, z1))
        End Sub
        Public Sub AddWall(texture As Integer, x1 As Single, z1 As Single, x2 As Single, z2 As Single, height As Single, altitude As Single)
            AddQuad(MX.Vec(x1, altitude, z1), MX.Vec(x1, altitude + height, z1), MX.Vec(x2, altitude + height, z2), MX.Vec(x2, altitude, z2))
        End Sub
        Public Sub CreateSphere(radius As Single, slices As Integer, stacks As Integer)
            For i = 0 To stacks
                Dim phi = Math.PI * i / stacks
                For j = 0 To slices
                    Dim th = 2 * Math.PI * j / slices
                    Dim n = MX.Vec(CSng(Math.Sin(phi) * Math.Cos(th)), CSng(Math.Cos(phi)), CSng(Math.Sin(phi) * Math.Sin(th)))
                    Verts.Add(New Vertex With {.P = MX.Scale3(n, radius), .N = n, .Tu1 = CSng(j / slices), .Tv1 = CSng(i / stacks), .Color = -1})
                Next
            Next
        End Sub
        ' Box of the vertices (a point at the local origin when there are none); world box unless local.
        Public Sub GetBoundingBox(ByRef boxMin As TV_3DVECTOR, ByRef boxMax As TV_3DVECTOR, local As Boolean)
            Dim pts As New List(Of TV_3DVECTOR)
            For Each v In Verts
                pts.Add(v.P)
            Next
            If pts.Count = 0 Then pts.Add(Nothing)
            If Not local Then
                Dim lo = pts(0), hi = pts(0), m = GetMatrix()
                For Each p In pts
                    lo = MX.Vec(Math.Min(lo.x, p.x), Math.Min(lo.y, p.y), Math.Min(lo.z, p.z)) : hi = MX.Vec(Math.Max(hi.x, p.x), Math.Max(hi.y, p.y), Math.Max(hi.z, p.z))
                Next
                pts.Clear()
                For c = 0 To 7
                    pts.Add(MX.Transform(MX.Vec(If((c And 1) = 0, lo.x, hi.x), If((c And 2) = 0, lo.y, hi.y), If((c And 4) = 0, lo.z, hi.z)), m))
                Next
            End If
            boxMin = pts(0) : boxMax = pts(0)
            For Each p In pts
                boxMin = MX.Vec(Math.Min(boxMin.x, p.x), Math.Min(boxMin.y, p.y), Math.Min(boxMin.z, p.z))
                boxMax = MX.Vec(Math.Max(boxMax.x, p.x), Math.Max(boxMax.y, p.y), Math.Max(boxMax.z, p.z))
            Next
        End Sub
        ' Segment tests against the world boxes of enabled, collidable meshes that have vertices.
        Friend Shared Function Collide(a As TV_3DVECTOR, b As TV_3DVECTOR) As List(Of TVCollisionResult)
            Dim hits As New List(Of TVCollisionResult)
            SyncLock All
                For Each m In All
                    If m IsNot Nothing AndAlso m.Enabled AndAlso m.Collidable AndAlso m.Verts.Count > 0 Then
                        Dim lo, hi As TV_3DVECTOR, t0, t1 As Double
                        m.GetBoundingBox(lo, hi, False)
                        If MX.SegBox(a, b, lo, hi, t0, t1) Then hits.Add(New TVCollisionResult(True, MX.Lerp(a, b, t0)))
                    End If
                Next
            End SyncLock
            Return hits
        End Function

        ''' <summary>
        ''' Empty in this stub. In TrueVision3D this recomputes the mesh's bounding volumes, but
        ''' GetBoundingBox here computes the box from the vertices each time it is called.
        ''' </summary>
        Public Sub ComputeBoundings()
        End Sub
        ''' <summary>
        ''' Empty in this stub, so normals stay as given to AddVertex or computed by AddQuad and
        ''' CreateSphere; TrueVision3D recomputes the vertex normals here.
        ''' </summary>
        Public Sub ComputeNormals()
        End Sub
        ''' <summary>
        ''' Draws nothing, unlike TrueVision3D, where Render draws the mesh.
        ''' </summary>
        Public Sub Render()
        End Sub
        Public Sub EnableFrustumCulling(enable As Boolean)
        End Sub
        Public Sub SetAlphaTest(enable As Boolean)
        End Sub
        Public Sub SetBillboardType(type As CONST_TV_BILLBOARDTYPE)
        End Sub
        Public Sub SetBlendingMode(mode As CONST_TV_BLENDINGMODE)
        End Sub
        Public Sub SetBlendingModeEx(source As CONST_TV_BLENDEX, destination As CONST_TV_BLENDEX)
        End Sub
        Public Sub SetColor(color As Integer)
        End Sub
        Public Sub SetCullMode(mode As CONST_TV_CULLING)
        End Sub
        Public Sub SetLightingMode(mode As CONST_TV_LIGHTINGMODE)
        End Sub
        Public Sub SetMaterial(material As Integer, Optional group As Integer = -1)
        End Sub
        Public Sub SetShadowCast(enable As Boolean, Optional selfShadow As Boolean = False)
        End Sub
        Public Sub SetSphereMapping(enable As Boolean)
        End Sub
        ' One texture for the whole mesh, the last one set.
        Public Sub SetTexture(texture As Integer, Optional group As Integer = -1)
            Me.Texture = texture
        End Sub
        Public Function GetTexture(Optional group As Integer = 0) As Integer
            Return Texture
        End Function
        Public Sub SetTextureClamping(enable As Boolean)
        End Sub
    End Class
End Namespace
