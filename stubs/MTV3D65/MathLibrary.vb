' Stand-in for the TrueVision3D 6.5 engine (MTV3D65): math library and the shared vector/matrix helpers.
' DirectX conventions: left-handed, row vectors (v * M), YawPitchRoll = Rz(roll) * Rx(pitch) * Ry(yaw).
' Angles are radians, as every caller passes and reads them.
Imports System.Linq

Namespace Global.MTV3D65
    ''' <summary>
    ''' Turns the engine's math calls into plain CPU arithmetic through the MX module. The mesh stub
    ''' also uses MX for its world matrices and bounding-box collision tests, and Project2DPointTo3D
    ''' uses it for camera unprojection.
    ''' </summary>
    Public Class TVMathLibrary
        Public Function Abs(v As Single) As Single
            Return Math.Abs(v)
        End Function
        Public Function Sin(a As Single) As Single
            Return CSng(Math.Sin(a))
        End Function
        Public Function Log(v As Single) As Single
            Return CSng(Math.Log(v))
        End Function
        Public Function ASin(v As Single) As Single
            Return CSng(Math.Asin(v))
        End Function
        Public Function ACos(v As Single) As Single
            Return CSng(Math.Acos(v))
        End Function
        Public Function ATan2(y As Single, x As Single) As Single
            Return CSng(Math.Atan2(y, x))
        End Function
        ' Heading of the direction (x, y), measured from +y towards +x, in -pi..pi.
        Public Function Direction2Ang(x As Single, y As Single) As Single
            Return CSng(Math.Atan2(x, y))
        End Function
        Public Function GetDistance2D(x1 As Single, y1 As Single, x2 As Single, y2 As Single) As Single
            Return CSng(Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2))
        End Function
        Public Function GetDistance3D(x1 As Single, y1 As Single, z1 As Single, x2 As Single, y2 As Single, z2 As Single) As Single
            Return MX.Len3(MX.Vec(x2 - x1, y2 - y1, z2 - z1))
        End Function
        Public Function GetDistanceVec3D(a As TV_3DVECTOR, b As TV_3DVECTOR) As Single
            Return MX.Len3(MX.Sub3(b, a))
        End Function
        ' Point on the sphere around center: hAngle turns about +Y from +Z towards +X, negative vAngle is above the centre.
        Public Function MoveAroundPoint(center As TV_3DVECTOR, radius As Single, hAngle As Single, vAngle As Single) As TV_3DVECTOR
            Dim c = Math.Cos(vAngle)
            Return MX.Vec(CSng(center.x + radius * c * Math.Sin(hAngle)), CSng(center.y - radius * Math.Sin(vAngle)), CSng(center.z + radius * c * Math.Cos(hAngle)))
        End Function
        ' Screen point at depth 0 (near plane) .. 1 (far plane) through the current camera.
        Public Function Project2DPointTo3D(x As Single, y As Single, depth As Single, ByRef result As TV_3DVECTOR) As Boolean
            result = MX.Unproject(x, y, depth, TVCore.ViewCam(), TVCore.ViewSize())
            Return True
        End Function
        Public Function VAdd(a As TV_3DVECTOR, b As TV_3DVECTOR) As TV_3DVECTOR
            Return MX.Vec(a.x + b.x, a.y + b.y, a.z + b.z)
        End Function
        Public Function VSubtract(a As TV_3DVECTOR, b As TV_3DVECTOR) As TV_3DVECTOR
            Return MX.Sub3(a, b)
        End Function
        Public Function VScale(v As TV_3DVECTOR, s As Single) As TV_3DVECTOR
            Return MX.Scale3(v, s)
        End Function
        Public Function VNormalize(v As TV_3DVECTOR) As TV_3DVECTOR
            Return MX.Norm(v)
        End Function
        Public Function VCrossProduct(a As TV_3DVECTOR, b As TV_3DVECTOR) As TV_3DVECTOR
            Return MX.Cross(a, b)
        End Function
        Public Function VDotProduct(a As TV_3DVECTOR, b As TV_3DVECTOR) As Single
            Return MX.Dot(a, b)
        End Function
        Public Function TVVec3Dot(a As TV_3DVECTOR, b As TV_3DVECTOR) As Single
            Return MX.Dot(a, b)
        End Function
        Public Function TVVec3Length(v As TV_3DVECTOR) As Single
            Return MX.Len3(v)
        End Function
        Public Sub TVVec3Normalize(ByRef result As TV_3DVECTOR, v As TV_3DVECTOR)
            result = MX.Norm(v)
        End Sub
        Public Sub TVVec3Scale(ByRef result As TV_3DVECTOR, v As TV_3DVECTOR, s As Single)
            result = MX.Scale3(v, s)
        End Sub
        Public Sub TVVec3TransformCoord(ByRef result As TV_3DVECTOR, v As TV_3DVECTOR, m As TV_3DMATRIX)
            result = MX.Transform(v, m)
        End Sub
        Public Sub TVMatrixRotationYawPitchRoll(ByRef result As TV_3DMATRIX, yaw As Single, pitch As Single, roll As Single)
            result = MX.YPR(yaw, pitch, roll)
        End Sub
        Public Sub TVMatrixInverse(ByRef result As TV_3DMATRIX, ByRef determinant As Single, m As TV_3DMATRIX)
            result = MX.Inverse(m, determinant)
        End Sub
    End Class

    Friend Module MX
        Friend Function Vec(x As Single, y As Single, z As Single) As TV_3DVECTOR
            Vec.x = x : Vec.y = y : Vec.z = z
        End Function
        Friend Function Sub3(a As TV_3DVECTOR, b As TV_3DVECTOR) As TV_3DVECTOR
            Return Vec(a.x - b.x, a.y - b.y, a.z - b.z)
        End Function
        Friend Function Scale3(a As TV_3DVECTOR, s As Single) As TV_3DVECTOR
            Return Vec(a.x * s, a.y * s, a.z * s)
        End Function
        Friend Function Dot(a As TV_3DVECTOR, b As TV_3DVECTOR) As Single
            Return a.x * b.x + a.y * b.y + a.z * b.z
        End Function
        Friend Function Cross(a As TV_3DVECTOR, b As TV_3DVECTOR) As TV_3DVECTOR
            Return Vec(a.y * b.z - a.z * b.y, a.z * b.x - a.x * b.z, a.x * b.y - a.y * b.x)
        End Function
        Friend Function Len3(a As TV_3DVECTOR) As Single
            Return CSng(Math.Sqrt(Dot(a, a)))
        End Function
        Friend Function Norm(a As TV_3DVECTOR) As TV_3DVECTOR
            Dim l = Len3(a)
            Return If(l = 0, a, Scale3(a, 1 / l))
        End Function
        Friend Function Col(r As Single, g As Single, b As Single, a As Single) As TV_COLOR
            Col.r = r : Col.g = g : Col.b = b : Col.a = a
        End Function

        ' 16 values, row by row.
        Friend Function Mat(ParamArray e() As Double) As TV_3DMATRIX
            Dim m As TV_3DMATRIX
            m.m11 = CSng(e(0)) : m.m12 = CSng(e(1)) : m.m13 = CSng(e(2)) : m.m14 = CSng(e(3))
            m.m21 = CSng(e(4)) : m.m22 = CSng(e(5)) : m.m23 = CSng(e(6)) : m.m24 = CSng(e(7))
            m.m31 = CSng(e(8)) : m.m32 = CSng(e(9)) : m.m33 = CSng(e(10)) : m.m34 = CSng(e(11))
            m.m41 = CSng(e(12)) : m.m42 = CSng(e(13)) : m.m43 = CSng(e(14)) : m.m44 = CSng(e(15))
            Return m
        End Function
        Private Function ToA(m As TV_3DMATRIX) As Double(,)
            Return {{m.m11, m.m12, m.m13, m.m14}, {m.m21, m.m22, m.m23, m.m24}, {m.m31, m.m32, m.m33, m.m34}, {m.m41, m.m42, m.m43, m.m44}}
        End Function
        Friend Function Identity() As TV_3DMATRIX
            Return Mat(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1)
        End Function
        Friend Function Translation(p As TV_3DVECTOR) As TV_3DMATRIX
            Return Mat(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, p.x, p.y, p.z, 1)
        End Function
        Friend Function Scaling(s As TV_3DVECTOR) As TV_3DMATRIX
            Return Mat(s.x, 0, 0, 0, 0, s.y, 0, 0, 0, 0, s.z, 0, 0, 0, 0, 1)
        End Function
        Friend Function RotX(a As Single) As TV_3DMATRIX
            Dim c = Math.Cos(a), s = Math.Sin(a)
            Return Mat(1, 0, 0, 0, 0, c, s, 0, 0, -s, c, 0, 0, 0, 0, 1)
        End Function
        Friend Function RotY(a As Single) As TV_3DMATRIX
            Dim c = Math.Cos(a), s = Math.Sin(a)
            Return Mat(c, 0, -s, 0, 0, 1, 0, 0, s, 0, c, 0, 0, 0, 0, 1)
        End Function
        Friend Function RotZ(a As Single) As TV_3DMATRIX
            Dim c = Math.Cos(a), s = Math.Sin(a)
            Return Mat(c, s, 0, 0, -s, c, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1)
        End Function
        Friend Function YPR(yaw As Single, pitch As Single, roll As Single) As TV_3DMATRIX
            Return Mul(Mul(RotZ(roll), RotX(pitch)), RotY(yaw))
        End Function
        ' Rotation whose +Z axis points along dir (up is +Y, or +Z when dir is vertical).
        Friend Function LookRot(dir As TV_3DVECTOR) As TV_3DMATRIX
            Dim z = Norm(dir), x = Cross(Vec(0, 1, 0), z)
            If Len3(x) < 0.000001 Then x = Cross(Vec(0, 0, 1), z)
            x = Norm(x)
            Dim y = Cross(z, x)
            Return Mat(x.x, x.y, x.z, 0, y.x, y.y, y.z, 0, z.x, z.y, z.z, 0, 0, 0, 0, 1)
        End Function
        ' The rotation part of a matrix with its row scales removed.
        Friend Function RotPart(m As TV_3DMATRIX, ByRef scale As TV_3DVECTOR) As TV_3DMATRIX
            Dim r1 = Vec(m.m11, m.m12, m.m13), r2 = Vec(m.m21, m.m22, m.m23), r3 = Vec(m.m31, m.m32, m.m33)
            scale = Vec(Len3(r1), Len3(r2), Len3(r3))
            r1 = Norm(r1) : r2 = Norm(r2) : r3 = Norm(r3)
            Return Mat(r1.x, r1.y, r1.z, 0, r2.x, r2.y, r2.z, 0, r3.x, r3.y, r3.z, 0, 0, 0, 0, 1)
        End Function
        Friend Function Mul(a As TV_3DMATRIX, b As TV_3DMATRIX) As TV_3DMATRIX
            Dim x = ToA(a), y = ToA(b), r(3, 3) As Double
            For i = 0 To 3
                For j = 0 To 3
                    r(i, j) = x(i, 0) * y(0, j) + x(i, 1) * y(1, j) + x(i, 2) * y(2, j) + x(i, 3) * y(3, j)
                Next
            Next
            Return Mat(r.Cast(Of Double)().ToArray())
        End Function
        ' Gauss-Jordan elimination with partial pivoting; a singular matrix gives determinant 0 and identity.
        Friend Function Inverse(m As TV_3DMATRIX, ByRef det As Single) As TV_3DMATRIX
            Dim a = ToA(m), r = ToA(Identity()), d As Double = 1
            For c = 0 To 3
                Dim p = c
                For i = c + 1 To 3
                    If Math.Abs(a(i, c)) > Math.Abs(a(p, c)) Then p = i
                Next
                If a(p, c) = 0 Then det = 0 : Return Identity()
                If p <> c Then
                    d = -d
                    For j = 0 To 3
                        Dim t = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                        t = r(c, j) : r(c, j) = r(p, j) : r(p, j) = t
                    Next
                End If
                Dim pv = a(c, c)
                d *= pv
                For j = 0 To 3
                    a(c, j) /= pv : r(c, j) /= pv
                Next
                For i = 0 To 3
                    If i <> c Then
                        Dim f = a(i, c)
                        For j = 0 To 3
                            a(i, j) -= f * a(c, j) : r(i, j) -= f * r(c, j)
                        Next
                    End If
                Next
            Next
            det = CSng(d)
            Return Mat(r.Cast(Of Double)().ToArray())
        End Function
        ' (x, y, z, 1) * m, divided by w.
        Friend Function Transform(v As TV_3DVECTOR, m As TV_3DMATRIX) As TV_3DVECTOR
            Dim w = v.x * m.m14 + v.y * m.m24 + v.z * m.m34 + m.m44
            Return Vec((v.x * m.m11 + v.y * m.m21 + v.z * m.m31 + m.m41) / w, (v.x * m.m12 + v.y * m.m22 + v.z * m.m32 + m.m42) / w, (v.x * m.m13 + v.y * m.m23 + v.z * m.m33 + m.m43) / w)
        End Function

        ' View * projection of a camera for a viewport (perspective: vertical field of view in degrees;
        ' isometric: an orthographic view 2 / zoom units high).
        Friend Function ViewProj(c As TVCamera, size As Drawing.Size) As TV_3DMATRIX
            Dim view = Inverse(Mul(c.R, Translation(c.Pos)), Nothing)
            Dim aspect = size.Height / size.Width, n = c.NearP, f = c.FarP
            If c.Zoom > 0 Then Return Mul(view, Mat(c.Zoom * aspect, 0, 0, 0, 0, c.Zoom, 0, 0, 0, 0, 1 / (f - n), 0, 0, 0, n / (n - f), 1))
            Dim ys = 1 / Math.Tan(c.Fov * Math.PI / 360)
            Return Mul(view, Mat(ys * aspect, 0, 0, 0, 0, ys, 0, 0, 0, 0, f / (f - n), 1, 0, 0, -n * f / (f - n), 0))
        End Function
        Friend Sub Project(p As TV_3DVECTOR, c As TVCamera, size As Drawing.Size, ByRef sx As Single, ByRef sy As Single)
            Dim q = Transform(p, ViewProj(c, size))
            sx = (q.x + 1) * size.Width / 2 : sy = (1 - q.y) * size.Height / 2
        End Sub
        Friend Function Unproject(sx As Single, sy As Single, depth As Single, c As TVCamera, size As Drawing.Size) As TV_3DVECTOR
            Return Transform(Vec(2 * sx / size.Width - 1, 1 - 2 * sy / size.Height, depth), Inverse(ViewProj(c, size), Nothing))
        End Function

        ' Parameters t0..t1 (within 0..1) where segment a->b lies inside the box.
        Friend Function SegBox(a As TV_3DVECTOR, b As TV_3DVECTOR, boxMin As TV_3DVECTOR, boxMax As TV_3DVECTOR, ByRef t0 As Double, ByRef t1 As Double) As Boolean
            Dim pa = {a.x, a.y, a.z}, pb = {b.x, b.y, b.z}, lo = {boxMin.x, boxMin.y, boxMin.z}, hi = {boxMax.x, boxMax.y, boxMax.z}
            t0 = 0 : t1 = 1
            For i = 0 To 2
                Dim d As Double = pb(i) - pa(i)
                If d = 0 Then
                    If pa(i) < lo(i) OrElse pa(i) > hi(i) Then Return False
                Else
                    Dim u = (lo(i) - pa(i)) / d, w = (hi(i) - pa(i)) / d
                    t0 = Math.Max(t0, Math.Min(u, w)) : t1 = Math.Min(t1, Math.Max(u, w))
                    If t0 > t1 Then Return False
                End If
            Next
            Return True
        End Function
        Friend Function Lerp(a As TV_3DVECTOR, b As TV_3DVECTOR, t As Double) As TV_3DVECTOR
            Return Vec(CSng(a.x + (b.x - a.x) * t), CSng(a.y + (b.y - a.y) * t), CSng(a.z + (b.z - a.z) * t))
        End Function
    End Module
End Namespace
