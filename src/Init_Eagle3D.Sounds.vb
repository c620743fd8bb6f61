' Loads the audio clips a mission uses into module-level clip variables and builds the mesh for
' the on-screen cursor pointer. Init_Sounds resolves each file against the mission's Sound folder,
' the General Sounds folder or the install root, passes it to Load_a_AudioClass, and sets volumes
' through Set_Volume from MasterVolume and per-category percentages. The flying theme is loaded
' first so it can start, when SoundIt is set, before the other clips load. Init_Cursor_Pointer
' uses Scene, MatBrightAmbient and TexCursorYellow, so these must be set up before it runs.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports System.IO
Imports System.Data.OleDb
Imports ESELLERATECONTROL365Lib
Imports Microsoft.DirectX.DirectInput
Imports Microsoft.DirectX.AudioVideoPlayback
Imports MTV3D65
Partial Module Init_Eagle3D

    Public Sub Init_Sounds()

        'Initialize the sounds
        Dim Path As String = MainPath + "\Missions\" + Mission + "\Sound\"
        Dim FileIn As String
        ' GeneralPath ends with a backslash, so only bare file names should be appended to it.
        Dim GeneralPath As String = MainPath + "\General Sounds\"

        Dim L, i As Integer

        'Read-in the sound files, these are all AudioClass objects

        'First do the flying theme
        L = InStr(1, SndFlyingThemeName, "\")
        ' InStr returns the 1-based position of the first backslash, or 0 if there is none, so any
        ' backslash means the name already carries a path and is used as given; otherwise the file
        ' is taken from General Sounds.
        If L > 0 Then
            Load_a_AudioClass(FlyingThemeWav, SndFlyingThemeName)
            ' Music volume is a percentage of the master: MasterVolume 80 with MusicVolume 50
            ' passes 40 to Set_Volume.
            FlyingThemeWav.Volume = Set_Volume(MasterVolume * MusicVolume / 100)
        Else
            Load_a_AudioClass(FlyingThemeWav, GeneralPath + SndFlyingThemeName)
            FlyingThemeWav.Volume = Set_Volume(MasterVolume * MusicVolume / 100)
        End If
        ' Started here, before the remaining clips are loaded, so the theme can already be playing
        ' while they load.
        If SoundIt Then
            Start_Flying_Theme()
        End If

        ' A name whose first seven characters read GENERAL in any letter case, such as General
        ' Sounds\x.wav, is resolved from MainPath, so a mission can point at the shared folder;
        ' any other name comes from the mission's Sound folder.
        If UCase(Microsoft.VisualBasic.Left(SndStartName, 7)) = "GENERAL" Then
            Load_a_AudioClass(SndStart, MainPath + "\" + SndStartName)
        Else
            Load_a_AudioClass(SndStart, Path + SndStartName)
        End If
        SndStart.Volume = Set_Volume(MasterVolume)
        Load_a_AudioClass(SndDockHit, MainPath + "\General Sounds\bounceoff.wav")
        Load_a_AudioClass(SndDockScrape, MainPath + "\General Sounds\scapeintunnel.wav")
        Load_a_AudioClass(SndDockHarddock, MainPath + "\General Sounds\harddock.wav")

        ' Empty undock and dock names fall back to silence.wav, so each of these four clips is
        ' still loaded from a named file rather than from the bare folder path.
        If SndUndock1Name = "" Then SndUndock1Name = "silence.wav"
        Load_a_AudioClass(SndUndock1, GeneralPath + SndUndock1Name)
        If SndUndock2Name = "" Then SndUndock2Name = "silence.wav"
        Load_a_AudioClass(SndUndock2, GeneralPath + SndUndock2Name)

        If SndDock1Name = "" Then SndDock1Name = "silence.wav"
        Load_a_AudioClass(SndDock1, GeneralPath + SndDock1Name)
        If SndDock2Name = "" Then SndDock2Name = "silence.wav"
        Load_a_AudioClass(SndDock2, GeneralPath + SndDock2Name)

        If UCase(Microsoft.VisualBasic.Left(SndStartedName, 7)) = "GENERAL" Then
            Load_a_AudioClass(SndStarted, MainPath + "\" + SndStartedName)
        Else
            Load_a_AudioClass(SndStarted, Path + SndStartedName)
        End If
        SndStarted.Volume = Set_Volume(MasterVolume)

        ' Lets the window process pending messages partway through loading.
        System.Windows.Forms.Application.DoEvents()

        ' Each array is sized to its call count and filled from index 1, leaving element 0
        ' unloaded; with NumAltitudeCalls 3, SndAlt gets elements 0 to 3 and clips load into 1, 2
        ' and 3.
        ReDim SndAlt(NumAltitudeCalls)
        ' The ascent clip is optional and loads only when a name is given.
        If Len(SndAscentName) > 0 Then
            Load_a_AudioClass(SndAscent, Path + SndAscentName)
        End If
        For i = 1 To NumAltitudeCalls
            FileIn = Path & AltitudeCall(i).Name
            Load_a_AudioClass(SndAlt(i), FileIn)
        Next i
        ReDim SndDes(NumDescentCalls)
        For i = 1 To NumDescentCalls
            Load_a_AudioClass(SndDes(i), Path & DescentCall(i).Name)
        Next i
        ReDim SndLPD(NumLPDCalls)
        For i = 1 To NumLPDCalls
            Load_a_AudioClass(SndLPD(i), Path & LPDCall(i).Name)
        Next i
        ReDim SndFuel(NumFuelCalls)
        For i = 1 To NumFuelCalls
            Load_a_AudioClass(SndFuel(i), Path & FuelCall(i).Name)
        Next i
        ReDim SndTime(NumTimeCalls)
        For i = 1 To NumTimeCalls
            Load_a_AudioClass(SndTime(i), Path & TimeCall(i).Name)
        Next i
        ' Mission 98 loads neither the surface nor the landed clip.
        If MissionNum <> 98 Then
            Load_a_AudioClass(SndSurface, Path + SndSurfaceName)
            Load_a_AudioClass(SndLanded, Path + SndLandedName)
        End If
        Load_a_AudioClass(SndDPSEngine, GeneralPath + "DescentEngineNoise.wav")
        Load_a_AudioClass(SndRCS, GeneralPath + "rcscont.wav")
        Load_a_AudioClass(SndSeparate, GeneralPath + "separate.wav")
        Load_a_AudioClass(SndRCSBong, GeneralPath + "RCSBoom2.wav")
        Load_a_AudioClass(SndClick, GeneralPath + "click.wav")
        Load_a_AudioClass(SndBoom, GeneralPath + "boom.wav")
        ' Ladder and surface clips load only for missions 11, 12, 15 and 17, each with its own
        ' subset; a clip a mission does not load is not assigned here.
        If MissionNum = 11 Then
            Load_a_AudioClass(SndOnthePorch, Path + SndOnthePorchName)
            Load_a_AudioClass(SndDowntheLadder, Path + SndDowntheLadderName)
            Load_a_AudioClass(SndFootofLadder, Path + SndFootofLadderName)
            Load_a_AudioClass(SndDrifting, Path + SndDriftingName)
            Load_a_AudioClass(SndForward, Path + SndForwardName)
        End If
        If MissionNum = 11 Then
            Load_a_AudioClass(SndFootofLadder, Path + SndFootofLadderName)
            Load_a_AudioClass(SndDrifting, Path + SndDriftingName)
            Load_a_AudioClass(SndForward, Path + SndForwardName)
        End If
        If MissionNum = 15 Then
            Load_a_AudioClass(SndDowntheLadder, Path + SndDowntheLadderName)
        End If

        If MissionNum = 12 Then
            Load_a_AudioClass(SndDowntheLadder, Path + SndDowntheLadderName)
            Load_a_AudioClass(SndFootofLadder, Path + SndFootofLadderName)
        End If
        If MissionNum = 17 Then
            Load_a_AudioClass(SndFootofLadder, Path + SndFootofLadderName)
            Load_a_AudioClass(SndDrifting, Path + SndDriftingName)
            Load_a_AudioClass(SndForward, Path + SndForwardName)
        End If
        ' Set after SndRCS is loaded and scaled like the music: MasterVolume times RCSVolume
        ' percent.
        SndRCS.Volume = Set_Volume(MasterVolume * RCSVolume / 100)
    End Sub

    ''' <summary>
    ''' Creates a new mesh from Cursor_Pointer.x in the Models folder and assigns it to
    ''' Cursor_Pointer, replacing whatever that variable referenced before.
    ''' </summary>
    Sub Init_Cursor_Pointer()

        'Initialize the cursor pointer mesh
        Cursor_Pointer = [Scene].CreateMeshBuilder
        Dim FileIn As String = MainPath + "\Models\Cursor_Pointer.x"
        With Cursor_Pointer
            .LoadXFile(FileIn, False, False)
            ' Shrinks the model to 0.008 of its size; negating both X and Z amounts to a half turn
            ' about the Y axis.
            .SetScale(-0.008, 0.008, -0.008)
            .SetAlphaTest(False)
            .SetMeshName("Cursor_Pointer")
            ' Collision and shadow casting are turned off, so the pointer neither registers
            ' collisions nor casts shadows.
            .SetCollisionEnable(False)
            .SetShadowCast(False, False)
            .SetMaterial(MatBrightAmbient)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetTexture(TexCursorYellow)
        End With

    End Sub

End Module
