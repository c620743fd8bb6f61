' Loads the mission's land textures and two fixed detail images at a size scaled by the texture
' quality setting, builds the 2D text fonts sized to the screen height, and configures the sun,
' lens flares and skybox of the atmosphere. Each texture loader sets the shared texture factory's
' mode from Texture_Mode just before its load, then picks a scale factor and loads at 4096 pixels
' times that factor. Fonts are created by name and then fetched back by the same name into
' module-level handles. The sun and flare setup looks up textures by name through GetTex, so those
' names must resolve when it runs.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.DirectX.DirectInput
Imports System.Math

#Region "Init_Eagle3D"
Partial Module Init_Eagle3D
#Region "Textures"
    ''' <summary>
    ''' Loads the first land texture for the current mission from LandInfo(0) into TexLand(0),
    ''' registered under the name "Tex0".
    ''' </summary>
    Public Sub LoadLandTex0()
        Dim Scale As Single
        Dim fScale As Single
        ' The mode is set on the shared factory right before the load so that this texture uses
        ' the configured mode.
        TextureFactory.SetTextureMode(CType(Texture_Mode, MTV3D65.CONST_TV_TEXTUREMODE))
        Scale = TextureQuality
        ' Only the exact values 0.25, 0.5 and 0.75 pass through. Any other quality, such as 0.6 or
        ' 2, falls to full size. With 0.5 the texture loads at 2048 by 2048.
        Select Case Scale
            Case 0.25
                fScale = 0.25
            Case 0.5
                fScale = 0.5
            Case 0.75
                fScale = 0.75
            Case Else
                ' The default of 1 caps the requested size at 4096 by 4096.
                fScale = 1
        End Select
        'Land Textures
        'Texture 0
        TexLand(0) = TextureFactory.LoadTexture(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(0).Texture, "Tex0", 4096 * fScale, 4096 * fScale)
    End Sub
    ''' <summary>
    ''' Same steps as LoadLandTex0, but it reads LandInfo(1) and fills TexLand(1) under the name
    ''' "Tex1".
    ''' </summary>
    Public Sub LoadLandTex1()
        Dim Scale As Single
        Dim fScale As Single
        TextureFactory.SetTextureMode(CType(Texture_Mode, MTV3D65.CONST_TV_TEXTUREMODE))
        Scale = TextureQuality
        Select Case Scale
            Case 0.25
                fScale = 0.25
            Case 0.5
                fScale = 0.5
            Case 0.75
                fScale = 0.75
            Case Else
                fScale = 1
        End Select
        'Land Textures
        'Texture 1
        TexLand(1) = TextureFactory.LoadTexture(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(1).Texture, "Tex1", 4096 * fScale, 4096 * fScale)
    End Sub
    ''' <summary>
    ''' Same steps again for LandInfo(2), TexLand(2) and the name "Tex2".
    ''' </summary>
    Public Sub LoadLandTex2()
        Dim Scale As Single
        Dim fScale As Single
        TextureFactory.SetTextureMode(CType(Texture_Mode, MTV3D65.CONST_TV_TEXTUREMODE))
        Scale = TextureQuality
        Select Case Scale
            Case 0.25
                fScale = 0.25
            Case 0.5
                fScale = 0.5
            Case 0.75
                fScale = 0.75
            Case Else
                fScale = 1
        End Select
        'Land Textures
        'Texture 2
        TexLand(2) = TextureFactory.LoadTexture(MainPath & "\Missions\" & Mission & "\Textures\" & LandInfo(2).Texture, "Tex2", 4096 * fScale, 4096 * fScale)
    End Sub
    ''' <summary>
    ''' Loads the left detail image from the program's own Textures folder, not the mission folder,
    ''' at a 4:1 width-to-height ratio. The returned texture is not stored, so it can be reached
    ''' only by its name "PDI_1".
    ''' </summary>
    Public Sub LoadPDITex1()
        Dim Scale As Single
        Dim fScale As Single
        TextureFactory.SetTextureMode(CType(Texture_Mode, MTV3D65.CONST_TV_TEXTUREMODE))
        Scale = TextureQuality
        Select Case Scale
            Case 0.25
                fScale = 0.25
            Case 0.5
                fScale = 0.5
            Case 0.75
                fScale = 0.75
            Case Else
                fScale = 1
        End Select
        ' A quality of 0.25 requests 1024 by 256. Any unlisted quality requests 4096 by 1024.
        TextureFactory.LoadTexture(MainPath & "\Textures\Moon Apollo 11 Detail left.png", "PDI_1", 4096 * fScale, 1024 * fScale)
    End Sub

    ''' <summary>
    ''' The right-hand counterpart of LoadPDITex1, registered as "PDI_2" with the same sizing.
    ''' </summary>
    Public Sub LoadPDITex2()
        Dim Scale As Single
        Dim fScale As Single
        TextureFactory.SetTextureMode(CType(Texture_Mode, MTV3D65.CONST_TV_TEXTUREMODE))
        Scale = TextureQuality
        Select Case Scale
            Case 0.25
                fScale = 0.25
            Case 0.5
                fScale = 0.5
            Case 0.75
                fScale = 0.75
            Case Else
                fScale = 1
        End Select
        TextureFactory.LoadTexture(MainPath & "\Textures\Moon Apollo 11 Detail right.png", "PDI_2", 4096 * fScale, 1024 * fScale)
    End Sub
#End Region
#Region "2D Fonts"
    'Init fonts
    'This is the actual font for 2d text

    Public Sub Init_Fonts()
        Dim scale As Single
        Dim Unicode As Boolean
        ' Any language number above 1 makes every texture font below be created with the Unicode
        ' flag.
        If GlobalLanguageNumber > 1 Then
            Unicode = True
        Else
            Unicode = False
        End If
        ' Font sizes follow the screen height relative to 1024 pixels. At 768 pixels high the
        ' scale is 0.75, so SmallFont is created at 8.25.
        scale = (ScreenHeight / 1024)
        Screen2DText.TextureFont_Create("SmallFont", "Arial", 11 * scale, True, False, False, Unicode)
        SmallFont = Screen2DText.TextureFont_GetFontByName("SmallFont")
        Screen2DText.TextureFont_Create("ScoreFont", "Arial", 13 * scale, False, False, False, Unicode)
        ScoreFont = Screen2DText.TextureFont_GetFontByName("ScoreFont")
        Screen2DText.TextureFont_Create("MessageFont", "Arial", 14 * scale, False, False, False, Unicode)
        MessageFont = Screen2DText.TextureFont_GetFontByName("MessageFont")
        Screen2DText.TextureFont_Create("ArialFont16", "Arial", 16 * scale, False, False, False, Unicode)
        ArialFont16 = Screen2DText.TextureFont_GetFontByName("ArialFont16")
        Screen2DText.TextureFont_Create("LargeFont", "Arial", 30 * scale, True, False, False, Unicode)
        LargeFont = Screen2DText.TextureFont_GetFontByName("LargeFont")
        ' The name says 14, but the size passed is 18 times the scale.
        Screen2DText.TextureFont_Create("TimesFont14", "Times German", 18 * scale, True, False, False, Unicode)
        TimesFont14 = Screen2DText.TextureFont_GetFontByName("TimesFont14")
        Screen2DText.TextureFont_Create("FileFont12", "Courier New", 12 * scale, True, False, False, Unicode)
        FileFont12 = Screen2DText.TextureFont_GetFontByName("FileFont12")
        Screen2DText.TextureFont_Create("FileFont14", "Courier New", 14 * scale, True, False, False, Unicode)
        FileFont14 = Screen2DText.TextureFont_GetFontByName("FileFont14")
        ' Doubling the scale makes each normal font twice the size of its texture-font namesake.
        ' At 1024 pixels high, SmallFontN gets 22. Normal fonts are created without a Unicode
        ' flag.
        scale = scale * 2
        SmallFontN = Screen2DText.NormalFont_Create("SmallFontN", "Arial", 11 * scale, True, False, False)
        ScoreFontN = Screen2DText.NormalFont_Create("ScoreFontN", "Arial", 13 * scale, False, False, False)
        MessageFontN = Screen2DText.NormalFont_Create("MessageFontN", "Arial", 14 * scale, False, False, False)
        LargeFontN = Screen2DText.NormalFont_Create("LargeFontN", "Arial", 30 * scale, True, False, False)
        FileFont12N = Screen2DText.NormalFont_Create("FileFont12N", "Courier New", 12 * scale, True, False, False)
        FileFont14N = Screen2DText.NormalFont_Create("FileFont14N", "Courier New", 14 * scale, True, False, False)

    End Sub
#End Region
#Region "Sun and Lens"
    ''' <summary>
    ''' Turns on the sun and lens flares, sets each flare's texture, sizes and colour, and assigns
    ''' the skybox face textures while leaving both the sky sphere and the skybox disabled.
    ''' </summary>
    Public Sub Init_Sun_and_LensFlares()
        Atmosphere.Sun_Enable(True)
        Atmosphere.Sun_SetTexture(UpgradeSupport.TVGlobals.GetTex("Sun"))
        Atmosphere.Sun_SetPosition(2500, 647.0476 * 1.0, 0)

        Atmosphere.LensFlare_Enable(True)
        ' Eight lenses are declared, and indices 1 through 8 each receive parameters below. Index
        ' 8 uses the sun texture with the largest sizes, and the sizes shrink toward index 1.
        Atmosphere.LensFlare_SetLensNumber(8)
        Atmosphere.LensFlare_SetLensParams(8, UpgradeSupport.TVGlobals.GetTex("sun"), 640 * 1.0, 1280 * 1.0, UpgradeSupport.TVGlobals.RGBA(0.9, 0.9, 1.0, 1.0))
        Atmosphere.LensFlare_SetLensParams(7, UpgradeSupport.TVGlobals.GetTex("Flare0"), 320 * 1.0, 640 * 1.0, UpgradeSupport.TVGlobals.RGBA(0.6, 0.6, 0.6, 1.0))
        Atmosphere.LensFlare_SetLensParams(6, UpgradeSupport.TVGlobals.GetTex("Flare4"), 40 * 1.0, 320 * 1.0, UpgradeSupport.TVGlobals.RGBA(1.0, 0.9, 0.9, 1.0))
        Atmosphere.LensFlare_SetLensParams(5, UpgradeSupport.TVGlobals.GetTex("Flare0"), 60 * 1.0, 200 * 1.0, UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 1.0, 1.0))
        Atmosphere.LensFlare_SetLensParams(4, UpgradeSupport.TVGlobals.GetTex("Flare4"), 7 * 1.0, 180 * 1.0, UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 1.0, 1.0))
        Atmosphere.LensFlare_SetLensParams(3, UpgradeSupport.TVGlobals.GetTex("Flare0"), 20 * 1.0, 140 * 1.0, UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 1.0, 1.0))
        Atmosphere.LensFlare_SetLensParams(2, UpgradeSupport.TVGlobals.GetTex("Flare4"), 2 * 1.0, 120 * 1.0, UpgradeSupport.TVGlobals.RGBA(1.0, 0.9, 0.9, 1.0))
        Atmosphere.LensFlare_SetLensParams(1, UpgradeSupport.TVGlobals.GetTex("Flare4"), 1 * 1.0, 110 * 1.0, UpgradeSupport.TVGlobals.RGBA(1.0, 1.0, 1.0, 1.0))
        ' Face textures are assigned even though the skybox is disabled just after, so they are
        ' already in place if it is enabled elsewhere.
        Atmosphere.SkyBox_SetTexture(UpgradeSupport.TVGlobals.GetTex("halfside"), UpgradeSupport.TVGlobals.GetTex("sunside"), UpgradeSupport.TVGlobals.GetTex("halfside"), UpgradeSupport.TVGlobals.GetTex("halfside"), UpgradeSupport.TVGlobals.GetTex("blackside"), UpgradeSupport.TVGlobals.GetTex("moonside"))
        Atmosphere.SkySphere_Enable(False)
        Atmosphere.SkyBox_Enable(False)
    End Sub
#End Region
End Module
#End Region
