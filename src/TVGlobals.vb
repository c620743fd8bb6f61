Option Strict Off
Option Explicit On
Namespace Global.UpgradeSupport
    ''' <summary>
    ''' Engine helpers the converted code reaches as TVGlobals.X: material and texture lookup by
    ''' name, colour packing, vector construction and the angle constants.
    ''' </summary>
    Module TVGlobals
        Public Const TV_PI As Single = System.Math.PI
        Public Const TV_2PI As Single = 2 * System.Math.PI
        Public Const TV_180_DIVPI As Single = 180 / System.Math.PI

        ' Index of the material created under this name; the case of the name is ignored.
        Public Function GetMat(ByVal Name As String) As Integer
            Return Global.EagleLander3D.Global_Renamed.MatFactory.GetMaterialByName(Name)
        End Function

        ' Index of the texture loaded under this name; the case of the name is ignored.
        Public Function GetTex(ByVal Name As String) As Integer
            Return Global.EagleLander3D.Global_Renamed.TextureFactory.GetTextureByName(Name)
        End Function

        ' Packs channels of 0 to 1 into the engine colour &HAARRGGBB; values outside are clamped.
        Public Function RGBA(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single) As Integer
            Return Color.FromArgb(Channel(a), Channel(r), Channel(g), Channel(b)).ToArgb()
        End Function

        Private Function Channel(ByVal v As Single) As Integer
            Return CInt(System.Math.Min(System.Math.Max(v, 0.0!), 1.0!) * 255)
        End Function

        Public Function Vector(ByVal x As Single, ByVal y As Single, ByVal z As Single) As MTV3D65.TV_3DVECTOR
            Dim v As MTV3D65.TV_3DVECTOR
            v.x = x : v.y = y : v.z = z
            Return v
        End Function

        Public Function Vector3(ByVal x As Single, ByVal y As Single, ByVal z As Single) As MTV3D65.TV_3DVECTOR
            Return Vector(x, y, z)
        End Function
    End Module
End Namespace
