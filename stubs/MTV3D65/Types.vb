Namespace Global.MTV3D65
    Public Class TVEngine
    End Class
    Public Class TVCamera
    End Class
    Public Class TVParticleSystem
    End Class
    Public Class TVInputEngine
    End Class
    Public Class TVDeviceInfo
    End Class
    Public Class TVPath
    End Class
    Public Class TVGraphicEffect
    End Class
    Public Class TVMathLibrary
    End Class
    Public Class TVScreen2DImmediate
    End Class
    Public Class TVScreen2DText
    End Class
    Public Class TVLightEngine
    End Class
    Public Class TVMaterialFactory
    End Class
    Public Class TVTextureFactory
    End Class
    Public Class TVAtmosphere
    End Class
    Public Class TVInternalObjects
    End Class
    Public Class TVMesh
    End Class
    Public Class TVRenderSurface
    End Class
    Public Class TVLandscape
    End Class
    Public Class TVScene
    End Class
    Public Structure TV_3DVECTOR
        Public x As Single
    End Structure
    Public Structure TV_2DVECTOR
        Public x As Single
    End Structure
    Public Structure TV_3DMATRIX
        Public x As Single
    End Structure
    Public Structure TV_COLOR
        Public x As Single
    End Structure
    Public Structure TV_COLLISIONRESULT
        Public x As Single
    End Structure
    Public Structure TV_KEYDATA
        Public x As Single
    End Structure
    Public Enum CONST_TV_ANGLE
        TV_ANGLE_DEGREE
        _Unused
    End Enum
    Public Enum CONST_TV_BILLBOARDTYPE
        TV_BILLBOARD_FREEROTATION
        _Unused
    End Enum
    Public Enum CONST_TV_BLENDEX
        TV_BLENDEX_ONE
        TV_BLENDEX_SOURCEALPHA
        TV_BLEND_DESTALPHA
        TV_BLEND_INVSRCCOLOR
        TV_BLEND_ONE
        TV_BLEND_SRCALPHA
        TV_BLEND_ZERO
        _Unused
    End Enum
    Public Enum CONST_TV_BLENDINGMODE
        TV_BLEND_ALPHA
        TV_BLEND_NO
        _Unused
    End Enum
    Public Enum CONST_TV_COLORKEY
        _Unused
    End Enum
    Public Enum CONST_TV_CULLING
        CULL_CCW
        TV_BACK_CULL
        TV_DOUBLESIDED
        _Unused
    End Enum
    Public Enum CONST_TV_FILTER
        TV_FILTER_ANISOTROPIC
        TV_FILTER_BILINEAR
        TV_FILTER_FLATCUBIC
        TV_FILTER_GAUSSIANCUBIC
        TV_FILTER_LINEAR
        TV_FILTER_NEAREST
        TV_FILTER_NONE
        _Unused
    End Enum
    Public Enum CONST_TV_IMAGEFORMAT
        TV_IMAGE_JPG
        _Unused
    End Enum
    Public Enum CONST_TV_KEY
        TV_KEY_BACKSPACE
        TV_KEY_C
        TV_KEY_DOWN
        TV_KEY_EQUALS
        TV_KEY_ESCAPE
        TV_KEY_I
        TV_KEY_J
        TV_KEY_K
        TV_KEY_L
        TV_KEY_LALT
        TV_KEY_LCONTROL
        TV_KEY_LEFT
        TV_KEY_LEFTCONTROL
        TV_KEY_LEFTSHIFT
        TV_KEY_LSHIFT
        TV_KEY_LWIN
        TV_KEY_MINUS
        TV_KEY_O
        TV_KEY_RALT
        TV_KEY_RCONTROL
        TV_KEY_RETURN
        TV_KEY_RIGHT
        TV_KEY_RSHIFT
        TV_KEY_RWIN
        TV_KEY_T
        TV_KEY_U
        TV_KEY_UP
        TV_KEY_V
        TV_KEY_Y
        _Unused
    End Enum
    Public Enum CONST_TV_LANDSAVE
        TV_LANDSAVE_ALL
        _Unused
    End Enum
    Public Enum CONST_TV_LANDSCAPE_AFFINE
        TV_AFFINE_LOW
        _Unused
    End Enum
    Public Enum CONST_TV_LANDSCAPE_HEIGHTMAP
        TV_HEIGHTMAP_DEFAULT
        _Unused
    End Enum
    Public Enum CONST_TV_LANDSCAPE_PRECISION
        _Unused
    End Enum
    Public Enum CONST_TV_LIGHTINGMODE
        TV_LIGHTING_MANAGED
        _Unused
    End Enum
    Public Enum CONST_TV_NODETYPE
        TV_NODETYPE_MESH
        _Unused
    End Enum
    Public Enum CONST_TV_PARTICLECHANGE
        TV_CHANGE_ALPHA
        _Unused
    End Enum
    Public Enum CONST_TV_PATHTYPE
        _Unused
    End Enum
    Public Enum CONST_TV_SHADEMODE
        _Unused
    End Enum
    Public Enum CONST_TV_SHADERMODEL
        _Unused
    End Enum
    Public Enum CONST_TV_TESTTYPE
        TV_TESTTYPE_ACCURATETESTING
        _Unused
    End Enum
    Public Enum CONST_TV_TEXTUREFILTER
        _Unused
    End Enum
    Public Enum CONST_TV_TEXTUREMODE
        TV_TEXTUREMODE_16BITS
        _Unused
    End Enum
End Namespace
