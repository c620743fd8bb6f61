' Stand-in for the TrueVision3D 6.5 engine (MTV3D65): engine, device information, effects, lights, materials, textures and 2D.
' It draws nothing; one engine per process, so registries and window state are shared.
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Drawing
Imports System.Windows.Forms

Namespace Global.MTV3D65
    Friend Module TVCore
        Friend Window As Control
        Friend ReadOnly Clock As Stopwatch = Stopwatch.StartNew()
        Friend MainCam As TVCamera
        Friend Surface As TVRenderSurface   ' render surface between StartRender and EndRender

        Friend Function Ms() As Double
            Return Clock.Elapsed.TotalMilliseconds
        End Function
        Friend Function WindowSize() As Size
            Return If(Window Is Nothing, New Size(800, 600), Window.ClientSize)
        End Function
        Friend Function MainCamera() As TVCamera
            If MainCam Is Nothing Then MainCam = New TVCamera
            Return MainCam
        End Function
        ' Camera and viewport of the current render target.
        Friend Function ViewCam() As TVCamera
            Return If(Surface Is Nothing, MainCamera(), Surface.Cam)
        End Function
        Friend Function ViewSize() As Size
            Return If(Surface Is Nothing, WindowSize(), New Size(Surface.W, Surface.H))
        End Function
    End Module

    Public Class TVEngine
        Private Shared LogFile As String = "", LogOn As Boolean
        Private Shared Frames As Integer, FpsStart As Double, Fps As Single
        Private Shared Fullscreen As Boolean, SavedBorder As FormBorderStyle, CursorShown As Boolean = True

        ' hwnd is the window the program renders to and takes its input from.
        Public Sub Init3DNoRender(hwnd As Integer)
            Window = Control.FromHandle(New IntPtr(hwnd))
        End Sub
        ' Angles are radians whatever is set here: the program sets degrees but passes and reads radians.
        Public Sub SetAngleSystem(angle As CONST_TV_ANGLE)
        End Sub
        Public Sub SetDebugFile(file As String)
            LogFile = file
        End Sub
        Public Sub SetDebugMode(debug As Boolean)
            LogOn = debug
        End Sub
        Public Sub AddToLog(text As String)
            If LogOn AndAlso LogFile <> "" Then IO.File.AppendAllText(LogFile, text & vbCrLf)
        End Sub
        Public Sub SetWindowTitle(title As String)
            Window.Text = title
        End Sub
        Public Sub ShowWinCursor(show As Boolean)
            If show = CursorShown Then Return
            If show Then Cursor.Show() Else Cursor.Hide()
            CursorShown = show
        End Sub
        ' Full screen is the window without border covering width x height at the screen's corner.
        Public Function SwitchFullscreen(width As Integer, height As Integer, depth As Integer, Optional depthBuffer As Integer = 1) As Boolean
            Dim f = Window.FindForm()
            If Not Fullscreen Then SavedBorder = f.FormBorderStyle
            f.FormBorderStyle = FormBorderStyle.None
            f.Bounds = New Rectangle(0, 0, width, height)
            Fullscreen = True
            Return True
        End Function
        ' Back to the window's own border after full screen; the viewport follows the window size.
        Public Sub ResizeDevice()
            If Fullscreen Then Window.FindForm().FormBorderStyle = SavedBorder
            Fullscreen = False
        End Sub
        Public Sub RenderToScreen()
            Frames += 1
            Dim t = Ms()
            If t - FpsStart >= 1000 Then
                Fps = CSng(Frames * 1000 / (t - FpsStart))
                Frames = 0 : FpsStart = t
            End If
        End Sub
        ''' <summary>
        ''' The target window is ignored and only the frame counter advances, as in RenderToScreen,
        ''' whereas the real engine presents the frame into that window.
        ''' </summary>
        Public Sub RenderToOtherHWND(hwnd As IntPtr)
            RenderToScreen()
        End Sub
        Public Function GetFPS() As Single
            Return Fps
        End Function
        Public Function TickCount() As Single
            Return CSng(Ms())
        End Function
        ' The picture is the cleared (black) back buffer, as nothing is drawn.
        Public Sub Screenshot(file As String, format As CONST_TV_IMAGEFORMAT)
            Dim s = WindowSize()
            ' Written through System.IO, which maps the program's backslash paths (MONO_IOMAP).
            Using bmp As New Bitmap(s.Width, s.Height), f = IO.File.Create(file)
                bmp.Save(f, If(format = CONST_TV_IMAGEFORMAT.TV_IMAGE_JPG, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Bmp))
            End Using
        End Sub
        Public Sub Clear(Optional zBufferOnly As Boolean = False)
        End Sub
        Public Sub SetLicenseFile(file As String)
        End Sub
        Public Sub AllowMultithreading(allow As Boolean)
        End Sub
        Public Sub SetVSync(vsync As Boolean)
        End Sub
        Public Sub SetInternalShaderVersion(model As CONST_TV_SHADERMODEL)
        End Sub
        Public Sub DisplayFPS(show As Boolean)
        End Sub
        Public Sub SetSearchDirectory(path As String)
        End Sub
    End Class

    ' The X display the program runs on ($DISPLAY): each X screen is an adapter, named by the X
    ' server's vendor, with one display mode, the screen's own size and colour depth (no mode is
    ' switched, so no other is offered).
    Public Class TVDeviceInfo
        Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
        Private Declare Function XServerVendor Lib "libX11.so.6" (display As IntPtr) As IntPtr
        Private Declare Function XScreenCount Lib "libX11.so.6" (display As IntPtr) As Integer
        Private Declare Function XDisplayWidth Lib "libX11.so.6" (display As IntPtr, screen As Integer) As Integer
        Private Declare Function XDisplayHeight Lib "libX11.so.6" (display As IntPtr, screen As Integer) As Integer
        Private Declare Function XDefaultDepth Lib "libX11.so.6" (display As IntPtr, screen As Integer) As Integer
        Private Shared ReadOnly Display As IntPtr = XOpenDisplay(IntPtr.Zero)

        Public Function GetAdapterCount() As Integer
            Return XScreenCount(Display)
        End Function
        Public Function GetAdapterName(adapter As Integer) As String
            Return Runtime.InteropServices.Marshal.PtrToStringAnsi(XServerVendor(Display))
        End Function
        Public Function GetDisplayModeCount(adapter As Integer) As Integer
            Return 1
        End Function
        ' Width and height in pixels, depth in bits of colour.
        Public Sub GetDisplayMode(adapter As Integer, mode As Integer, ByRef width As Integer, ByRef height As Integer, ByRef depth As Integer)
            width = XDisplayWidth(Display, adapter)
            height = XDisplayHeight(Display, adapter)
            depth = XDefaultDepth(Display, adapter)
        End Sub
    End Class
    Public Class TVInternalObjects
    End Class

    Public Class TVGraphicEffect
        Private FadeStart As Double, FadeLength As Double
        ''' <summary>
        ''' Only the start time and length are kept so that IsFadeFinished can time the fade; no
        ''' picture changes, unlike the real effect, which fades the rendered screen.
        ''' </summary>
        Public Sub FadeIn(Optional milliseconds As Single = 1000)
            FadeStart = Ms() : FadeLength = milliseconds
        End Sub
        Public Sub FadeOut(milliseconds As Single)
            FadeStart = Ms() : FadeLength = milliseconds
        End Sub
        Public Function IsFadeFinished() As Boolean
            Return Ms() - FadeStart >= FadeLength
        End Function
        Public Sub ChangeGamma(gamma As Single)
        End Sub
    End Class

    Public Class TVAtmosphere
        Public Sub Atmosphere_Render()
        End Sub
        Public Sub Fog_Enable(enable As Boolean)
        End Sub
        Public Sub Fog_SetColor(r As Single, g As Single, b As Single)
        End Sub
        Public Sub Fog_SetParameters(fogStart As Single, fogEnd As Single, density As Single)
        End Sub
        Public Sub LensFlare_Enable(enable As Boolean)
        End Sub
        Public Sub LensFlare_SetLensNumber(count As Integer)
        End Sub
        Public Sub LensFlare_SetLensParams(lens As Integer, texture As Integer, size As Single, position As Single, color As Integer)
        End Sub
        Public Sub SkyBox_Enable(enable As Boolean)
        End Sub
        Public Sub SkyBox_Render()
        End Sub
        Public Sub SkyBox_SetTexture(front As Integer, back As Integer, left As Integer, right As Integer, top As Integer, bottom As Integer)
        End Sub
        Public Sub SkySphere_Enable(enable As Boolean)
        End Sub
        Public Sub Sun_Enable(enable As Boolean)
        End Sub
        Public Sub Sun_SetPosition(x As Single, y As Single, z As Single)
        End Sub
        Public Sub Sun_SetTexture(texture As Integer)
        End Sub
    End Class

    Public Class TVLightEngine
        Private Shared Count As Integer
        ''' <summary>
        ''' Every argument is ignored here, and a light is only the next number from a count shared
        ''' by all instances, whereas TrueVision3D creates a light with the given direction, colour
        ''' and name.
        ''' </summary>
        Public Function CreateDirectionalLight(direction As TV_3DVECTOR, r As Single, g As Single, b As Single, name As String, specular As Single) As Integer
            Count += 1
            Return Count - 1
        End Function
        Public Function CreatePointLight(position As TV_3DVECTOR, r As Single, g As Single, b As Single, radius As Single, name As String, specular As Single) As Integer
            Count += 1
            Return Count - 1
        End Function
        Public Sub DeleteAllLights()
            Count = 0
        End Sub
        ''' <summary>
        ''' Like the other light setters below, this stores nothing, so a later call can never read
        ''' the value back, whereas the real engine applies each setting to the light.
        ''' </summary>
        Public Sub EnableLight(light As Integer, enable As Boolean)
        End Sub
        Public Sub SetLightAmbientColor(light As Integer, r As Single, g As Single, b As Single)
        End Sub
        Public Sub SetLightDiffuseColor(light As Integer, r As Single, g As Single, b As Single)
        End Sub
        Public Sub SetLightSpecularColor(light As Integer, r As Single, g As Single, b As Single)
        End Sub
        Public Sub SetLightAttenuation(light As Integer, a0 As Single, a1 As Single, a2 As Single)
        End Sub
        Public Sub SetLightDirection(light As Integer, x As Single, y As Single, z As Single)
        End Sub
        Public Sub SetLightPosition(light As Integer, x As Single, y As Single, z As Single)
        End Sub
        Public Sub SetLightProperties(light As Integer, managed As Boolean, castShadows As Boolean)
        End Sub
        Public Sub SetLightRange(light As Integer, range As Single)
        End Sub
        Public Sub SetSpecularLighting(enable As Boolean)
        End Sub
    End Class

    ' Index 0 is the default material, returned for unknown names.
    Public Class TVMaterialFactory
        Private Class Material
            Public Name As String, Ambient, Diffuse, Specular, Emissive As TV_COLOR
        End Class
        Private Shared ReadOnly Mats As New List(Of Material) From {New Material With {.Name = ""}}

        Public Function CreateMaterialQuick(r As Single, g As Single, b As Single, a As Single, name As String) As Integer
            Dim c = MX.Col(r, g, b, a)
            SyncLock Mats
                Mats.Add(New Material With {.Name = name, .Ambient = c, .Diffuse = c})
                Return Mats.Count - 1
            End SyncLock
        End Function
        Public Function GetMaterialByName(name As String) As Integer
            SyncLock Mats
                Return Math.Max(0, Mats.FindLastIndex(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase)))
            End SyncLock
        End Function
        Public Sub DeleteAllMaterials()
            SyncLock Mats
                Mats.RemoveRange(1, Mats.Count - 1)
            End SyncLock
        End Sub
        Public Sub SetAmbient(material As Integer, r As Single, g As Single, b As Single, a As Single)
            Mats(material).Ambient = MX.Col(r, g, b, a)
        End Sub
        Public Sub SetDiffuse(material As Integer, r As Single, g As Single, b As Single, a As Single)
            Mats(material).Diffuse = MX.Col(r, g, b, a)
        End Sub
        Public Sub SetSpecular(material As Integer, r As Single, g As Single, b As Single, a As Single)
            Mats(material).Specular = MX.Col(r, g, b, a)
        End Sub
        Public Sub SetEmissive(material As Integer, r As Single, g As Single, b As Single, a As Single)
            Mats(material).Emissive = MX.Col(r, g, b, a)
        End Sub
        Public Sub SetOpacity(material As Integer, opacity As Single)
            Mats(material).Diffuse.a = opacity
        End Sub
        Public Function GetAmbient(material As Integer) As TV_COLOR
            Return Mats(material).Ambient
        End Function
        Public Function GetDiffuse(material As Integer) As TV_COLOR
            Return Mats(material).Diffuse
        End Function
        Public Function GetSpecular(material As Integer) As TV_COLOR
            Return Mats(material).Specular
        End Function
    End Class

    ' No image is read; a texture is an index and a name. Index 0 means no texture.
    Public Class TVTextureFactory
        Private Shared ReadOnly Names As New List(Of String) From {""}

        Friend Shared Function Add(name As String) As Integer
            SyncLock Names
                Names.Add(name)
                Return Names.Count - 1
            End SyncLock
        End Function
        Public Function LoadTexture(file As String, Optional name As String = "", Optional width As Integer = -1, Optional height As Integer = -1, Optional colorKey As CONST_TV_COLORKEY = CONST_TV_COLORKEY.TV_COLORKEY_NO) As Integer
            Return Add(name)
        End Function
        Public Function GetTextureByName(name As String) As Integer
            SyncLock Names
                Return Math.Max(0, Names.FindLastIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase)))
            End SyncLock
        End Function
        Public Sub DeleteTexture(texture As Integer)
            Names(texture) = Nothing
        End Sub
        Public Sub SetTextureMode(mode As CONST_TV_TEXTUREMODE)
        End Sub
    End Class

    Public Class TVScreen2DImmediate
        ' Screen position of a 3D point through the current camera and viewport.
        Public Sub Math_3DPointTo2D(point As TV_3DVECTOR, ByRef x As Single, ByRef y As Single, clip As Boolean)
            MX.Project(point, ViewCam(), ViewSize(), x, y)
        End Sub
        Public Sub Action_Begin2D()
        End Sub
        Public Sub Action_End2D()
        End Sub
        Public Sub Settings_SetTextureFilter(filter As CONST_TV_TEXTUREFILTER)
        End Sub
        Public Sub Draw_Box(x1 As Single, y1 As Single, x2 As Single, y2 As Single, color As Integer)
        End Sub
        Public Sub Draw_FilledBox(x1 As Single, y1 As Single, x2 As Single, y2 As Single, color As Integer)
        End Sub
        Public Sub Draw_Circle(x As Single, y As Single, radius As Single, segments As Integer, color As Integer)
        End Sub
        Public Sub Draw_FilledCircle(x As Single, y As Single, radius As Single, segments As Integer, color As Integer)
        End Sub
        Public Sub Draw_Line(x1 As Single, y1 As Single, x2 As Single, y2 As Single, color As Integer)
        End Sub
        Public Sub Draw_Line3D(x1 As Single, y1 As Single, z1 As Single, x2 As Single, y2 As Single, z2 As Single, color As Integer)
        End Sub
        Public Sub Draw_Texture(texture As Integer, x1 As Single, y1 As Single, x2 As Single, y2 As Single, Optional color1 As Integer = -1, Optional color2 As Integer = -1, Optional color3 As Integer = -1, Optional color4 As Integer = -1)
        End Sub
        Public Sub Draw_TextureRotated(texture As Integer, x As Single, y As Single, width As Single, height As Single, angle As Single, color As Integer)
        End Sub
        ' True while the mouse is over the rectangle (the texture drawn would be textureOn).
        Public Function Draw_RollOver(textureOn As Integer, textureOff As Integer, x1 As Single, y1 As Single, x2 As Single, y2 As Single) As Boolean
            If Window Is Nothing Then Return False
            Dim p = Window.PointToClient(Cursor.Position)
            Return p.X >= x1 AndAlso p.X <= x2 AndAlso p.Y >= y1 AndAlso p.Y <= y2
        End Function
    End Class

    ' Fonts are System.Drawing fonts (size in points) used to measure text; an unknown font measures 0 x 0.
    Public Class TVScreen2DText
        Private Shared ReadOnly Fonts As New Dictionary(Of Integer, Font), Names As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private Shared LastFont As Integer
        Private Shared ReadOnly Measure As Graphics = Graphics.FromImage(New Bitmap(1, 1))

        Private Function Create(name As String, family As String, size As Single, bold As Boolean, underline As Boolean, italic As Boolean) As Integer
            Dim style = If(bold, FontStyle.Bold, FontStyle.Regular) Or If(underline, FontStyle.Underline, FontStyle.Regular) Or If(italic, FontStyle.Italic, FontStyle.Regular)
            SyncLock Fonts
                LastFont += 1
                Fonts(LastFont) = New Font(family, size, style)
                Names(name) = LastFont
                Return LastFont
            End SyncLock
        End Function
        Private Sub GetSize(text As String, font As Integer, ByRef width As Single, ByRef height As Single)
            Dim f As Font = Nothing
            SyncLock Fonts
                If Not Fonts.TryGetValue(font, f) Then width = 0 : height = 0 : Return
                Dim s = Measure.MeasureString(text, f, PointF.Empty, StringFormat.GenericTypographic)
                width = s.Width : height = s.Height
            End SyncLock
        End Sub
        Public Function TextureFont_Create(name As String, family As String, size As Single, bold As Boolean, underline As Boolean, italic As Boolean, unicode As Boolean) As Integer
            Return Create(name, family, size, bold, underline, italic)
        End Function
        Public Function NormalFont_Create(name As String, family As String, size As Single, bold As Boolean, underline As Boolean, italic As Boolean) As Integer
            Return Create(name, family, size, bold, underline, italic)
        End Function
        Public Function TextureFont_GetFontByName(name As String) As Integer
            Dim i As Integer
            SyncLock Fonts
                Names.TryGetValue(name, i)
            End SyncLock
            Return i
        End Function
        Public Sub TextureFont_GetTextSize(text As String, font As Integer, ByRef width As Single, ByRef height As Single)
            GetSize(text, font, width, height)
        End Sub
        Public Sub NormalFont_GetTextSize(text As String, font As Integer, ByRef width As Single, ByRef height As Single)
            GetSize(text, font, width, height)
        End Sub
        Public Sub Font_DeleteAll()
            SyncLock Fonts
                Fonts.Clear() : Names.Clear()
            End SyncLock
        End Sub
        Public Sub Action_BeginText()
        End Sub
        Public Sub Action_EndText()
        End Sub
        Public Sub TextureFont_DrawText(text As String, x As Single, y As Single, color As Integer, font As Integer)
        End Sub
        Public Sub NormalFont_DrawText(text As String, x As Single, y As Single, color As Integer, font As Integer)
        End Sub
        Public Sub TextureFont_DrawBillboardText(text As String, x As Single, y As Single, z As Single, color As Integer, font As Integer, height As Single, width As Single)
        End Sub
    End Class
End Namespace
