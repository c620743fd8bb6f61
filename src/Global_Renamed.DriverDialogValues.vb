' Fills program state from help text files and from the driver and advanced settings dialogs, and
' also supplies small math helpers for the simulation. Get_Description_Strings reads a
' language-specific help file line by line into a Program_Description.
' Get_Driver_Dialog_Widget_Values copies the dialog controls into shared module-level settings and
' then calls Write_Ini to persist them, so the DriverDialog, Advanced and SoundSettings forms must
' exist before it runs. The remaining routines convert gimbal angles to wrapped roll, pitch and
' yaw, blend two vectors by a clamped fraction, and negate a ship state's velocity in place.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module Global_Renamed
	
    Private u As Single
	
	''' <summary>
	''' Loads the help text for one program into Program_Name, one entry of Description and Color
	''' per file line, numbered from 1, with NumLines set to the count read. A missing file leaves
	''' NumLines at 0 and the arrays untouched.
	''' </summary>
	Sub Get_Description_Strings(ByRef Program_Name As Program_Description)
		Dim File_Point As Short
		Dim FullFileName As String
		Dim Temp_Tin As String
		
		Dim TempArray() As String
		
		Dim Version As String
		Dim Language_Length As Integer
		Dim NumArgs As Integer
		Dim LineNumber As Integer
		' The language number picks a suffix for the help file name. For example, language 3 with
		' FileName "X" looks for MainPath\Help\X LFR.txt, and any unlisted number uses the plain
		' name X.txt.
		Select Case GlobalLanguageNumber
			Case 2
				Version = " LDE"
			Case 3
				Version = " LFR"
			Case 4
				Version = " LES"
			Case 5
				Version = " LIT"
			Case 6
				Version = " LRU"
			Case 7
				Version = " LNL"
			Case 8
				Version = " LAR"
			Case Else
				Version = ""
		End Select
		Language_Length = Len(Version)
		' LangExt is shared module state, so this call also sets the suffix that other code
		' reading LangExt will see.
		LangExt = Version
		ReDim TempArray(80)
		
        ' Dir returns an empty string when no file matches, which is how a missing help file is
        ' detected before anything is opened.
        Temp_Tin = Dir(MainPath & "\Help\" & Program_Name.FileName & LangExt & ".txt")
		If Len(Temp_Tin) > 0 Then
            FullFileName = MainPath & "\Help\" & Program_Name.FileName & LangExt & ".txt"
			File_Point = FreeFile()
			FileOpen(File_Point, FullFileName, OpenMode.Input)
			Try
			LineNumber = 0
			Program_Name.NumLines = 0
			' NumLines is updated inside the loop, so if a read throws partway through, it still
			' matches the lines already stored.
			Do Until EOF(File_Point)
				LineNumber = LineNumber + 1
				Program_Name.NumLines = LineNumber
				Temp_Tin = LineInput(File_Point)
				' Only TempArray(1), and TempArray(2) when NumArgs is 2, are read after this call;
				' any further fields on the line are ignored.
				Comline(Temp_Tin, TempArray, NumArgs, 80)
				Program_Name.Description(LineNumber) = TempArray(1)
				' A line with a colour field other than gray or white leaves that line's Color
				' unchanged. A line without a second field defaults to GRAY7.
				If NumArgs = 2 Then
					If LCase(TempArray(2)) = "gray" Then
						Program_Name.Color(LineNumber) = GRAY7
					End If
					If LCase(TempArray(2)) = "white" Then
						Program_Name.Color(LineNumber) = -1
					End If
				Else
					Program_Name.Color(LineNumber) = GRAY7
				End If	
			Loop
			Finally
			' FileClose with no arguments closes every file opened through FileOpen, not only
			' File_Point.
			FileClose()
			End Try
		Else
			Program_Name.NumLines = 0
		End If	
	End Sub

    ''' <summary>
    ''' Reads the driver, advanced and sound dialogs into global settings and saves them with
    ''' Write_Ini. Combo boxes whose text matches no case keep the setting's previous value, except
    ''' the startup view, which falls back to 4.
    ''' </summary>
    Sub Get_Driver_Dialog_Widget_Values()
        ' Each shadow slider position sets all three shadow flags together, so no mixed state is
        ' left over from an earlier position; a value outside 0 to 3 changes none of them.
        Select Case DriverDialog.HScroll2.Value
            Case 0
                UseShadows = False
                FakeShadowOn = False
                MixShadowOn = False
            Case 1
                UseShadows = False
                FakeShadowOn = True
                MixShadowOn = False
            Case 2
                UseShadows = True
                FakeShadowOn = False
                MixShadowOn = True
            Case 3
                UseShadows = True
                FakeShadowOn = False
                MixShadowOn = False
        End Select

        ' With Option Strict Off, CheckState converts to Boolean, so both Checked and
        ' Indeterminate count as on.
        If Advanced.Check6.CheckState Then GraphicsDebug = True Else GraphicsDebug = False

        If Advanced.Check7.CheckState Then AlternateDustBlend = True Else AlternateDustBlend = False
        If Advanced.CheckBox1.CheckState Then RMultiThreading = True Else RMultiThreading = False
        If Advanced.Check2.CheckState Then SimpleLM = True Else SimpleLM = False
        If Advanced.Check1.CheckState Then SimpleCockpit = True Else SimpleCockpit = False
        If Advanced.Check3.CheckState Then DisplayFPSB = True Else DisplayFPSB = False
        If Advanced.Check4.CheckState Then SetVsyncB = True Else SetVsyncB = False
        If Advanced.Check5.CheckState Then SpecularLighting = True Else SpecularLighting = False

        ' View names are compared against the localized strings, so the combo text must match the
        ' current language exactly.
        Dim WidgetAsString As String = DriverDialog.Combo3.Text
        Select Case WidgetAsString
            Case LanguageStrings.AstrVirtualView1
                StartupView = 1
            Case LanguageStrings.AstrVirtualView2
                StartupView = 2
            Case LanguageStrings.AstrVirtualView3
                StartupView = 3
            Case LanguageStrings.AstrCockpitView1
                StartupView = 4
            Case LanguageStrings.AstrCockpitView2
                StartupView = 5
            Case LanguageStrings.AstrCockpitView3
                StartupView = 6
            Case LanguageStrings.AstrSpotView1
                StartupView = 7
            Case LanguageStrings.AstrSpotView2
                StartupView = 8
            Case "Fixed View"
                StartupView = 9
            Case Else
                StartupView = 4
        End Select

        WidgetAsString = Advanced.Combo6.Text
        Select Case WidgetAsString
            Case "Modulate"
                DetailTextureMode = 4
            Case "Modulate2x"
                DetailTextureMode = 5
            Case "Add"
                DetailTextureMode = 7
            Case "AddSigned"
                DetailTextureMode = 8
            Case "Subtract"
                DetailTextureMode = 10
        End Select

        ' Whatever the windowed check box says, FullScreen is set to its opposite.
        If DriverDialog.chkWindowed.CheckState Then FullScreen = False Else FullScreen = True


        System.Windows.Forms.Application.DoEvents()


        LandLOD = DriverDialog.HScrollLandscape.Value

        ' The joystick is chosen only when it is selected and at least one joystick was found.
        ' Otherwise input falls to the keyboard, or to the mouse when the keyboard option is not
        ' checked, and Command1 is disabled.
        If DriverDialog.Option_Joystick.Checked And JoystickData.NumJoy > 0 Then
            JoyOn = True
            ButtonJoy.On_Renamed = True

            KeyboardOn = False
            MouseOn = False
            DriverDialog.Command1.Enabled = True
        Else
            If DriverDialog.Option_KeyBoard.Checked Then
                KeyboardOn = True
                MouseOn = False
            Else
                KeyboardOn = False
                MouseOn = True
            End If
            JoyOn = False
            ButtonJoy.On_Renamed = False
            DriverDialog.Command1.Enabled = False
        End If

        MasterVolume = DriverDialog.HScroll_MasterVolume.Value
        RCSVolume = SoundSettings.HScroll_RCSVolume.Value
        EngineVolume = SoundSettings.HScroll_EngineVolume.Value
        MusicVolume = SoundSettings.HScroll_MusicVolume.Value
        NumRocks = DriverDialog.HScrollRocks.Value
        RockGraphic = DriverDialog.HScrollRockGraphic.Value

        WidgetAsString = Advanced.Combo1.Text
        Select Case WidgetAsString
            Case "Trilinear"
                TextureFilter3D = CONST_TV_FILTER.TV_FILTER_LINEAR
            Case "Anisotropic"
                TextureFilter3D = CONST_TV_FILTER.TV_FILTER_ANISOTROPIC
            Case "Bilinear"
                TextureFilter3D = CONST_TV_FILTER.TV_FILTER_BILINEAR
            Case "Flatcubic"
                TextureFilter3D = CONST_TV_FILTER.TV_FILTER_FLATCUBIC
            Case "Nearestpoint"
                TextureFilter3D = CONST_TV_FILTER.TV_FILTER_NEAREST
            Case "Gaussiancubic"
                TextureFilter3D = CONST_TV_FILTER.TV_FILTER_GAUSSIANCUBIC
            Case "None"
                TextureFilter3D = CONST_TV_FILTER.TV_FILTER_NONE
        End Select

        WidgetAsString = Advanced.Combo7.Text
        Select Case WidgetAsString
            Case "Trilinear"
                TextureFilter2D = CONST_TV_FILTER.TV_FILTER_LINEAR
            Case "Anisotropic"
                TextureFilter2D = CONST_TV_FILTER.TV_FILTER_ANISOTROPIC
            Case "Bilinear"
                TextureFilter2D = CONST_TV_FILTER.TV_FILTER_BILINEAR
            Case "Flatcubic"
                TextureFilter2D = CONST_TV_FILTER.TV_FILTER_FLATCUBIC
            Case "Nearestpoint"
                TextureFilter2D = CONST_TV_FILTER.TV_FILTER_NEAREST
            Case "Gaussiancubic"
                TextureFilter2D = CONST_TV_FILTER.TV_FILTER_GAUSSIANCUBIC
            Case "None"
                TextureFilter2D = CONST_TV_FILTER.TV_FILTER_NONE
        End Select

        ' Slider positions 0 to 3 map to quality fractions in steps of 0.25, so position 2 gives
        ' 0.75.
        Select Case DriverDialog.HScroll1.Value 'Texture Quality slider
            Case 0
                TextureQuality = 0.25
            Case 1
                TextureQuality = 0.5
            Case 2
                TextureQuality = 0.75
            Case 3
                TextureQuality = 1
        End Select

        Select Case DriverDialog.HScroll3.Value 'Moon Texture Quality Slider
            Case 0
                MoonTextureQuality = 0.25
            Case 1
                MoonTextureQuality = 0.5
            Case 2
                MoonTextureQuality = 0.75
            Case 3
                MoonTextureQuality = 1
        End Select

        If DriverDialog.Check_Sound.CheckState Then
            Soundit = True
            ButtonSound.On_Renamed = True
        Else
            Soundit = False
            ButtonSound.On_Renamed = False
        End If

        WidgetAsString = Advanced.Combo2.Text
        Select Case WidgetAsString
            Case "16 Bit"
                Texture_Mode = 0
            Case "32 Bit"
                Texture_Mode = 1
            Case "Compressed"
                Texture_Mode = 2
            ' Auto uses the same mode value as Compressed.
            Case "Auto"
                Texture_Mode = 2
        End Select

        WidgetAsString = Advanced.Combo3.Text
        Select Case WidgetAsString
            Case "Z-Buffer"
                SetDepthBufferL = 1
            Case "W-Buffer"
                SetDepthBufferL = 2
        End Select
        ' Write_Ini runs after all settings are gathered, so the saved file reflects this whole
        ' pass.
        Write_Ini()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns the scenario picked in Combo2 by its index in ScenarioNames when RegistrationOK is
    ''' set, and otherwise always the fixed landing approach scenario.
    ''' </summary>
    Public Function Get_Flight() As String
        If RegistrationOK Then
            Get_Flight = ScenarioNames(DriverDialog.Combo2.SelectedIndex)
        Else
            Get_Flight = "P66 Landing Approach"
        End If
    End Function

    ''' <summary>
    ''' Converts the Inner, Middle and Outer gimbal angles, in radians, into Roll, Pitch and Yaw,
    ''' each wrapped into the range from -pi to pi. The gimbal inputs are not changed.
    ''' </summary>
    Sub Gimbal_to_FDAI_Angle_Conversion(ByRef Roll As Single, ByRef Pitch As Single, ByRef Yaw As Single, ByRef Inner As Single, ByRef Middle As Single, ByRef Outer As Single)

        Dim tempPitch2 As Single
        Dim tempYaw2 As Single
        Dim tempRoll2 As Single
        Dim ArcSinAngle As Single

        ArcSinAngle = -Cos(Middle) * Sin(Outer)
        tempPitch2 = Cos(ArcSin(ArcSinAngle))
        ArcSinAngle = -Cos(Middle) * Sin(Outer)
        ' Yaw starts as 2 pi minus the arcsine. It exceeds 2 pi only when the arcsine is negative,
        ' and the next step brings it back down.
        tempYaw2 = 6.2831855F - ArcSin(ArcSinAngle)

        If tempYaw2 > 6.2831855F Then
            tempYaw2 = tempYaw2 - 6.2831855F
        End If

        ' Pitch is the inner angle plus a correction that grows with yaw and is zero when yaw is
        ' zero.
        tempPitch2 = Inner + Sin(tempYaw2) * tempYaw2 / 5

        If tempPitch2 > 6.2831855F Then
            tempPitch2 = tempPitch2 - 6.2831855F
        End If

        ArcSinAngle = Sin(Middle) / Cos(tempYaw2)
        tempRoll2 = 6.2831855F + ArcSin(ArcSinAngle)
        If tempRoll2 > 6.2831855F Then tempRoll2 = tempRoll2 - 6.2831855F
        ' These final steps move angles above pi down by 2 pi. For example, a = 0.5 gives yaw =
        ' 6.2832 - 0.5236 = 5.7596, which becomes -0.5236.
        If tempRoll2 > 3.1415927F Then tempRoll2 = tempRoll2 - 6.2831855F
        If tempYaw2 > 3.1415927F Then tempYaw2 = tempYaw2 - 6.2831855F
        If tempPitch2 > 3.1415927F Then tempPitch2 = tempPitch2 - 6.2831855F

        Yaw = tempYaw2
        Pitch = tempPitch2
        Roll = tempRoll2
    End Sub

    ''' <summary>
    ''' Returns the linear blend CalcV1 * (1 - pdd) + CalcV2 * pdd. For example, pdd = 0.25 between
    ''' (0,0,0) and (4,8,0) gives (1,2,0).
    ''' </summary>
    Function Interpolate_Between_2_Vectors(ByRef CalcV1 As MTV3D65.TV_3DVECTOR, ByRef CalcV2 As MTV3D65.TV_3DVECTOR, ByRef pdd As Single) As MTV3D65.TV_3DVECTOR
        Dim Vt1 As MTV3D65.TV_3DVECTOR
        Dim Vt2 As MTV3D65.TV_3DVECTOR
        Dim Interpolated As MTV3D65.TV_3DVECTOR

        ' pdd is ByRef, so clamping it to the 0 to 1 range also changes the caller's variable.
        If pdd < 0 Then
            pdd = 0
        End If
        If pdd > 1 Then
            pdd = 1
        End If
        Math.TVVec3Scale(Vt1, CalcV1, 1 - pdd)
        Math.TVVec3Scale(Vt2, CalcV2, pdd)
        Interpolated = Math.VAdd(Vt1, Vt2)

        Interpolate_Between_2_Vectors = Interpolated
    End Function

    ''' <summary>
    ''' Moves a fraction of the way from CalcV1 toward CalcV2, with the fraction set by distance
    ''' times TimPerUnit divided by the shared TimerDif and clamped to 0 to 1. For example, distance
    ''' 10, TimPerUnit 0.5 and TimerDif 20 give 0.25, a quarter of the way.
    ''' </summary>
    Function Chase_Between_2_Vectors(ByRef CalcV1 As MTV3D65.TV_3DVECTOR, ByRef CalcV2 As MTV3D65.TV_3DVECTOR, ByRef TotT As Single, ByRef TimPerUnit As Single) As MTV3D65.TV_3DVECTOR
        Dim Vt1 As MTV3D65.TV_3DVECTOR
        Dim Vt2 As MTV3D65.TV_3DVECTOR
        Dim Interpolated As MTV3D65.TV_3DVECTOR
        Dim Dist As Single
        Dim pdd As Single
        Dim TimeStep As Single
        Dim DurationOfPathInSecs As Single

        Dist = Math.GetDistance3D(CalcV2.x, CalcV2.y, CalcV2.z, CalcV1.x, CalcV1.y, CalcV1.z)

        DurationOfPathInSecs = Dist * TimPerUnit / TimerDif
        TimeStep = DurationOfPathInSecs

        pdd = TimeStep
        If pdd < 0 Then pdd = 0
        If pdd > 1 Then pdd = 1
        Math.TVVec3Scale(Vt1, CalcV1, 1 - pdd)
        Math.TVVec3Scale(Vt2, CalcV2, pdd)
        Interpolated = Math.VAdd(Vt1, Vt2)

        Chase_Between_2_Vectors = Interpolated
    End Function

    ''' <summary>
    ''' Negates the three velocity components of the passed ShipState in place, so the caller's
    ''' structure is changed.
    ''' </summary>
    Public Sub Invert_Shipstate(ByRef shipstatetoInvert As ShipState)
        Dim tempVector As MTV3D65.TV_3DVECTOR
        tempVector.x = shipstatetoInvert.vx
        tempVector.y = shipstatetoInvert.vY
        tempVector.z = shipstatetoInvert.vZ

        shipstatetoInvert.vx = -shipstatetoInvert.vx
        shipstatetoInvert.vY = -shipstatetoInvert.vY
        shipstatetoInvert.vZ = -shipstatetoInvert.vZ

    End Sub

    Sub Main_Loop_Joy_Old()
    End Sub

End Module
