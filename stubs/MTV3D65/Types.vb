' Stand-in for the TrueVision3D 6.5 engine (MTV3D65): value types, enums and collision results.
Namespace Global.MTV3D65
    Public Structure TV_3DVECTOR
        Public x, y, z As Single
    End Structure
    Public Structure TV_2DVECTOR
        Public x, y As Single
    End Structure
    ' Row-vector convention (v * M), translation in row 4.
    Public Structure TV_3DMATRIX
        Public m11, m12, m13, m14, m21, m22, m23, m24, m31, m32, m33, m34, m41, m42, m43, m44 As Single
    End Structure
    Public Structure TV_COLOR
        Public r, g, b, a As Single
    End Structure
    Public Structure TV_COLLISIONRESULT
        Public bHasCollided As Boolean
        Public vCollisionImpact As TV_3DVECTOR
    End Structure
    Public Structure TV_KEYDATA
        Public Key As Integer
        Public Pressed As Integer
    End Structure

    Public Class TVCollisionResult
        Private ReadOnly Hit As Boolean, Impact As TV_3DVECTOR
        Friend Sub New(hit As Boolean, impact As TV_3DVECTOR)
            Me.Hit = hit : Me.Impact = impact
        End Sub
        Public Function IsCollision() As Boolean
            Return Hit
        End Function
        Public Function GetCollisionImpact() As TV_3DVECTOR
            Return Impact
        End Function
    End Class

    ''' <summary>
    ''' Only degrees is declared here, while the engine's enum also offers radians, so code built
    ''' against this stub can't choose radians.
    ''' </summary>
    Public Enum CONST_TV_ANGLE
        TV_ANGLE_DEGREE
    End Enum
    Public Enum CONST_TV_BILLBOARDTYPE
        TV_BILLBOARD_FREEROTATION
    End Enum
    Public Enum CONST_TV_BLENDEX
        TV_BLEND_ZERO = 1
        TV_BLEND_ONE = 2
        TV_BLENDEX_ONE = 2
        TV_BLEND_INVSRCCOLOR = 4
        TV_BLEND_SRCALPHA = 5
        TV_BLENDEX_SOURCEALPHA = 5
        TV_BLEND_DESTALPHA = 7
    End Enum
    Public Enum CONST_TV_BLENDINGMODE
        TV_BLEND_NO
        TV_BLEND_ALPHA
    End Enum
    Public Enum CONST_TV_COLORKEY
        TV_COLORKEY_NO
    End Enum
    Public Enum CONST_TV_CULLING
        TV_DOUBLESIDED = 1
        TV_BACK_CULL = 3
        CULL_CCW = 3
    End Enum
    ' The numbers the program stores in Eagle.ini for its texture filter settings.
    Public Enum CONST_TV_FILTER
        TV_FILTER_NEAREST = 0
        TV_FILTER_BILINEAR = 1
        TV_FILTER_LINEAR = 2
        TV_FILTER_ANISOTROPIC = 3
        TV_FILTER_FLATCUBIC = 4
        TV_FILTER_GAUSSIANCUBIC = 5
        TV_FILTER_NONE = 6
    End Enum
    ''' <summary>
    ''' Has a single member, while the engine's texture filter enum has several;
    ''' TVScene.SetTextureFilter ignores whatever value it is given anyway.
    ''' </summary>
    Public Enum CONST_TV_TEXTUREFILTER
        TV_FILTER_NEAREST = 0
    End Enum
    Public Enum CONST_TV_IMAGEFORMAT
        TV_IMAGE_JPG = 1
    End Enum
    Public Enum CONST_TV_LANDSAVE
        TV_LANDSAVE_ALL
    End Enum
    Public Enum CONST_TV_LANDSCAPE_AFFINE
        TV_AFFINE_LOW
    End Enum
    Public Enum CONST_TV_LANDSCAPE_HEIGHTMAP
        TV_HEIGHTMAP_DEFAULT
    End Enum
    Public Enum CONST_TV_LANDSCAPE_PRECISION
        TV_PRECISION_LOW
    End Enum
    Public Enum CONST_TV_LIGHTINGMODE
        TV_LIGHTING_MANAGED
    End Enum
    Public Enum CONST_TV_NODETYPE
        TV_NODETYPE_MESH
    End Enum
    Public Enum CONST_TV_PARTICLECHANGE
        TV_CHANGE_ALPHA
    End Enum
    ' Any other value (the program uses 3) interpolates with a Catmull-Rom spline.
    Public Enum CONST_TV_PATHTYPE
        TV_PATH_LINEAR = 0
    End Enum
    Public Enum CONST_TV_SHADEMODE
        TV_SHADEMODE_GOURAUD
    End Enum
    Public Enum CONST_TV_SHADERMODEL
        TV_SHADERMODEL_BEST
    End Enum
    Public Enum CONST_TV_TESTTYPE
        TV_TESTTYPE_ACCURATETESTING
    End Enum
    Public Enum CONST_TV_TEXTUREMODE
        TV_TEXTUREMODE_16BITS
    End Enum

    ' DirectInput keyboard scan codes (DIK_*).
    Public Enum CONST_TV_KEY
        TV_KEY_ESCAPE = 1
        TV_KEY_1 = 2
        TV_KEY_2 = 3
        TV_KEY_3 = 4
        TV_KEY_4 = 5
        TV_KEY_5 = 6
        TV_KEY_6 = 7
        TV_KEY_7 = 8
        TV_KEY_8 = 9
        TV_KEY_9 = 10
        TV_KEY_0 = 11
        TV_KEY_MINUS = 12
        TV_KEY_EQUALS = 13
        TV_KEY_BACKSPACE = 14
        TV_KEY_TAB = 15
        TV_KEY_Q = 16
        TV_KEY_W = 17
        TV_KEY_E = 18
        TV_KEY_R = 19
        TV_KEY_T = 20
        TV_KEY_Y = 21
        TV_KEY_U = 22
        TV_KEY_I = 23
        TV_KEY_O = 24
        TV_KEY_P = 25
        TV_KEY_LEFTBRACKET = 26
        TV_KEY_RIGHTBRACKET = 27
        TV_KEY_RETURN = 28
        TV_KEY_LCONTROL = 29
        TV_KEY_LEFTCONTROL = 29
        TV_KEY_A = 30
        TV_KEY_S = 31
        TV_KEY_D = 32
        TV_KEY_F = 33
        TV_KEY_G = 34
        TV_KEY_H = 35
        TV_KEY_J = 36
        TV_KEY_K = 37
        TV_KEY_L = 38
        TV_KEY_SEMICOLON = 39
        TV_KEY_APOSTROPHE = 40
        TV_KEY_GRAVE = 41
        TV_KEY_LSHIFT = 42
        TV_KEY_LEFTSHIFT = 42
        TV_KEY_BACKSLASH = 43
        TV_KEY_Z = 44
        TV_KEY_X = 45
        TV_KEY_C = 46
        TV_KEY_V = 47
        TV_KEY_B = 48
        TV_KEY_N = 49
        TV_KEY_M = 50
        TV_KEY_COMMA = 51
        TV_KEY_PERIOD = 52
        TV_KEY_SLASH = 53
        TV_KEY_RSHIFT = 54
        TV_KEY_MULTIPLY = 55
        TV_KEY_LALT = 56
        TV_KEY_SPACE = 57
        TV_KEY_CAPSLOCK = 58
        TV_KEY_F1 = 59
        TV_KEY_F2 = 60
        TV_KEY_F3 = 61
        TV_KEY_F4 = 62
        TV_KEY_F5 = 63
        TV_KEY_F6 = 64
        TV_KEY_F7 = 65
        TV_KEY_F8 = 66
        TV_KEY_F9 = 67
        TV_KEY_F10 = 68
        TV_KEY_NUMLOCK = 69
        TV_KEY_SCROLLLOCK = 70
        TV_KEY_NUMPAD7 = 71
        TV_KEY_NUMPAD8 = 72
        TV_KEY_NUMPAD9 = 73
        TV_KEY_SUBTRACT = 74
        TV_KEY_NUMPAD4 = 75
        TV_KEY_NUMPAD5 = 76
        TV_KEY_NUMPAD6 = 77
        TV_KEY_ADD = 78
        TV_KEY_NUMPAD1 = 79
        TV_KEY_NUMPAD2 = 80
        TV_KEY_NUMPAD3 = 81
        TV_KEY_NUMPAD0 = 82
        TV_KEY_DECIMAL = 83
        TV_KEY_F11 = 87
        TV_KEY_F12 = 88
        TV_KEY_NUMPADENTER = 156
        TV_KEY_RCONTROL = 157
        TV_KEY_DIVIDE = 181
        TV_KEY_SYSRQ = 183
        TV_KEY_RALT = 184
        TV_KEY_PAUSE = 197
        TV_KEY_HOME = 199
        TV_KEY_UP = 200
        TV_KEY_PAGEUP = 201
        TV_KEY_LEFT = 203
        TV_KEY_RIGHT = 205
        TV_KEY_END = 207
        TV_KEY_DOWN = 208
        TV_KEY_PAGEDOWN = 209
        TV_KEY_INSERT = 210
        TV_KEY_DELETE = 211
        TV_KEY_LWIN = 219
        TV_KEY_RWIN = 220
        TV_KEY_APPS = 221
    End Enum
    Public Enum TVKEYBOARD
        KEY_LALT = 56
        KEY_RALT = 184
    End Enum
End Namespace
