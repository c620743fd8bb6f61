' Draws and drives the 2D menu. Each widget is a MenuButtonType record that Draw_Button renders
' every frame; Draw_Button reports hover, and on a mouse click it toggles the record's on state
' and raises its Clicked flag. Evaluate_Menu_Buttons and the Display dialog routines read those
' flags, clear them, and change global state such as the exit mode and the replay file name. Typed
' text reaches the save dialog through Build_Input_String, which edits the module-wide TextBuffer
' at the shared caret index cursorpos, using the Key table filled by InitializeButtons.
' Main_Display.ButtonTimer is a shared gate: while it is enabled, Draw_Button ignores clicks and
' the save dialog stops reading keys. LoadButtonMenuTextures must run before InitializeButtons,
' because InitializeButtons looks up textures by the names that LoadButtonMenuTextures registers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports MTV3D65
Module InputConversion
	
	
	''' <summary>
	''' Indexed by key code; Init_Keys_Assignments fills it, mostly with each index mapped to
	''' itself.
	''' </summary>
	Public PressedKey(255) As Integer
    Private Declare Function GetKeyboardLayout Lib "user32" (ByVal dwLayout As Integer) As Integer
    Private Declare Function MapVirtualKeyEx Lib "user32" Alias "MapVirtualKeyExA" (ByVal uCode As Integer, ByVal uMapType As Integer, ByVal dwhkl As Integer) As Integer
    Declare Function ToAsciiEx Lib "user32" (ByVal uVirtKey As Integer, ByVal uScanCode As Integer, ByRef lpKeyState As Byte, ByRef lpChar As Short, ByVal uFlags As Integer, ByVal dwhkl As Integer) As Integer

	''' <summary>
	''' Coordinates and sizes are in design units; Draw_Button multiplies them by WidthFact and
	''' HeightFact when drawing.
	''' </summary>
	Structure MenuButtonType
		Dim X1 As Single
		Dim Y1 As Single
		Dim Width As Single
		Dim Height As Single
		Dim Draw As Boolean
		Dim Clicked As Boolean
		''' <summary>
		''' On_Renamed is the latched toggle state, flipped by each accepted click; Clicked is
		''' raised with it and stays set until a caller clears it.
		''' </summary>
		Dim On_Renamed As Boolean
		Dim Hover As Boolean
		Dim OnTex As Integer
		Dim OffTex As Integer
		Dim RollOnTex As Integer
		Dim RollOffTex As Integer
		Dim Text As String
		''' <summary>
		''' CursorPosition is the caret's character index into Text. Zero or a positive value places
		''' a caret, and a negative value leaves the caret line zero length.
		''' </summary>
		Dim CursorPosition As Short
		''' <summary>
		''' When true, the text is drawn left-aligned in FileFont12 with a caret; when false, it is
		''' centred in SmallFont.
		''' </summary>
		Dim TextEnter As Boolean
	End Structure

	Public ButtonStart As MenuButtonType
	Public ButtonExit As MenuButtonType
	Public ButtonReplay As MenuButtonType
	Public ButtonSaveReplay As MenuButtonType
	Public ButtonJoy As MenuButtonType
	Public ButtonSound As MenuButtonType
	Public ButtonLoadReplay As MenuButtonType
	''' <summary>
	''' The loops in this module use slots 1 to 15 for listed replay names; slot 0 is only cleared
	''' by ShowFileList.
	''' </summary>
	Public ButtonFiles(15) As MenuButtonType

	Public ButtonOKSave As MenuButtonType
	Public ButtonOKLoad As MenuButtonType
	Public ButtonCancelSave As MenuButtonType
	Public ButtonCancelLoad As MenuButtonType

	Public ButtonQuit As MenuButtonType
	Public ButtonContinue As MenuButtonType
	Public ButtonText As MenuButtonType

	''' <summary>
	''' Maps a key code from the engine's key buffer to a character code for Chr. A zero entry means
	''' the key types nothing, and Build_Input_String handles it as an editing key instead.
	''' </summary>
	Public Key(255) As Integer
	''' <summary>
	''' Caret index into TextBuffer, where 0 is before the first character. Build_Input_String moves
	''' it and DisplaySaveReplay copies it into ButtonText.
	''' </summary>
	Dim cursorpos As Integer
	Public ShiftPressed, ControlPressed, AltPressed, WinFlagPressed As Boolean
	Public KeyPressed As Integer
	''' <summary>
	''' Text being typed. Both input builders edit it, and the save dialog hands it to
	''' ReplayFileName on OK.
	''' </summary>
	Public TextBuffer As String
	
	
	
	''' <summary>
	''' Converts a key code to a character using the current thread's keyboard layout.
	''' MapVirtualKeyEx with map type 1 turns the scan code into a virtual key, then ToAsciiEx
	''' translates it into typedChar. typedChar starts at 0, so the result is 0 when nothing is
	''' written; the count that ToAsciiEx returns is not used.
	''' </summary>
	Public Function getAscii(ByRef lScanCode As Integer) As Short
		
		Dim kbArray(255) As Byte
		Dim keysPressed As Short
		Dim layout As Integer
		Dim typedChar As Short
		Dim Flags As Integer
        Dim vKey As Integer
		
		' An argument of 0 asks for the layout of the calling thread.
		layout = GetKeyboardLayout(0)
		vKey = MapVirtualKeyEx(lScanCode, 1, layout)
		keysPressed = ToAsciiEx(vKey, lScanCode, kbArray(0), typedChar, Flags, layout)
		getAscii = typedChar
		
	End Function
	'
	'
	Sub BuildInputEngineString()
		
		' Called per frame, this adds at most one character to the end of TextBuffer or removes
		' one from the end; it does not use cursorpos. Return ends the call with no change.
		' Backspace drops the last character. Otherwise, the first key code from 0 to 255 that is
		' down and translates to a nonzero character is appended. Every edit enables ButtonTimer.
		Dim AsciiValue As Short
		Dim NewChar As String
		Dim kbArray(255) As Byte
		Dim reply As Integer
		Dim i As Integer
		Dim ShiftDown As Boolean
		Dim TBLength As Short
		
		' Read keyboard array state
		reply = GetKeyboardState(kbArray(0))
		' Exit if error
		If reply = 0 Then
			' Error
			Exit Sub
		End If
		
		' On an empty buffer, backspace fails this length test and falls through to the key scan.
		TBLength = Len(TextBuffer) 'get length of the current text
		
		'check for kill chars
		If InputEngine.IsKeyPressed(MTV3D65.CONST_TV_KEY.TV_KEY_RETURN) Then
			' Return leaves the buffer untouched and skips the key scan.
			GoTo exitchkevent
		End If
		'check for backspace
		If InputEngine.IsKeyPressed(MTV3D65.CONST_TV_KEY.TV_KEY_BACKSPACE) And TBLength > 0 Then
			' Example: "abc" becomes "ab".
			TextBuffer = Left(TextBuffer, TBLength - 1)
            Main_Display.ButtonTimer.Enabled = True
			GoTo exitchkevent
		End If
		
		'determine if shift is pressed
		For i = 0 To 255
			' Shift is re-read on each pass, so it reflects the state at the moment the matching
			' key is found.
			If InputEngine.IsKeyPressed(MTV3D65.CONST_TV_KEY.TV_KEY_LSHIFT) Or InputEngine.IsKeyPressed(MTV3D65.CONST_TV_KEY.TV_KEY_RSHIFT) Then
				ShiftDown = True
			Else
				ShiftDown = False
			End If
			' The engine key code i is passed to getAscii as the scan code.
			If InputEngine.IsKeyPressed(i) Then
				AsciiValue = InputConversion.getAscii(i)
				If AsciiValue <> 0 Then
					' In VB, True is -1, so -ShiftDown is 1 when Shift is held and 0 otherwise;
					' this branch handles the unshifted case.
					If -ShiftDown = 0 Then
						NewChar = Chr(AsciiValue)
					Else
						NewChar = Chr(AsciiValue)
						' UCase changes only letters; digits and punctuation keep their unshifted
						' form.
						NewChar = UCase(NewChar)
					End If
					' Characters reserved in file names become empty. ButtonTimer is still enabled
					' and the loop still exits, so the keypress is consumed with no text added.
					If (NewChar = "\" Or NewChar = "/" Or NewChar = "?" Or NewChar = "<" Or NewChar = ">" Or NewChar = "*" Or NewChar = "|" Or NewChar = ":") Then
						'No Bad Characters for file names
						NewChar = ""
					End If
					TextBuffer = TextBuffer & NewChar
                    Main_Display.ButtonTimer.Enabled = True
                    ' Limits each call to one appended character even if several keys are down.
                    Exit For
                End If
            End If
		Next 

exitchkevent: 
		
	End Sub

    ''' <summary>
    ''' Draws one button for this frame and, through ByRef, updates Hover, On_Renamed and Clicked in
    ''' the caller's variable. Draw_RollOver returns whether the mouse is inside the scaled
    ''' rectangle. An on button passes OnTex for both states, so it looks the same hovered or not. A
    ''' left press while hovering toggles On_Renamed, raises Clicked and enables ButtonTimer; while
    ''' that timer is enabled, later calls draw the button but skip the click test, so a held press
    ''' does not toggle it every frame.
    ''' </summary>
    Public Sub Draw_Button(ByRef Button As MenuButtonType)
        Dim MouseX, MouseY As Integer
        Dim LeftMouse As Boolean
        Dim X, Y As Integer
        Dim HeightFont As Single
        Dim WidthFont As Single
        Dim HotSpotX, HotSpotY As Single

        ' A button with Draw false is neither drawn nor clickable.
        If Not Button.Draw Then Exit Sub

        Screen2DImmediate.Action_Begin2D()
        If Not Button.On_Renamed Then
            Button.Hover = Screen2DImmediate.Draw_RollOver(Button.RollOnTex, Button.OffTex, WidthFact * Button.X1, HeightFact * Button.Y1, WidthFact * (Button.X1 + Button.Width), HeightFact * (Button.Y1 + Button.Height))
        Else
            Button.Hover = Screen2DImmediate.Draw_RollOver(Button.OnTex, Button.OnTex, WidthFact * Button.X1, HeightFact * Button.Y1, WidthFact * (Button.X1 + Button.Width), HeightFact * (Button.Y1 + Button.Height))
        End If
        Screen2DImmediate.Action_End2D()


        ' With empty text, only the background is drawn.
        If Button.Text <> "" Then
            If Button.TextEnter Then
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_GetTextSize(Button.Text, FileFont12, WidthFont, HeightFont)
                ' Text-entry layout: the left edge plus 6 scaled units, centred vertically by
                ' subtracting half the measured font height.
                X = WidthFact * Button.X1 + 6 * WidthFact
                Y = HeightFact * Button.Y1 + HeightFact * Button.Height / 2 - HeightFont / 2
                Screen2DText.TextureFont_DrawText(Button.Text, X, Y, &HFF000000, FileFont12)
                Screen2DText.Action_EndText()
                ' The caret's x offset is the measured width of the text left of CursorPosition;
                ' at 0 it sits at the text start with full font height. Example: Text "abcd" with
                ' CursorPosition 2 measures "ab".
                If Button.CursorPosition = 0 Then
                    HotSpotX = 0
                    HotSpotY = HeightFont
                ElseIf Button.CursorPosition > 0 Then
                    Screen2DText.TextureFont_GetTextSize(Left(Button.Text, Button.CursorPosition), FileFont12, HotSpotX, HotSpotY)
                End If
                ' The alpha value sin(ticks*0.01)*0.5+0.5 stays within 0 to 1, so the caret fades
                ' in and out over time.
                Screen2DImmediate.Draw_Line(X + HotSpotX, Y, X + HotSpotX, Y + HotSpotY, UpgradeSupport.TVGlobals.RGBA(0.0#, 0.0#, 0.0#, Math.Sin(TV8.TickCount() * 0.01) * 0.5 + 0.5))
            Else
                Screen2DText.Action_BeginText()
                Screen2DText.TextureFont_GetTextSize(Button.Text, SmallFont, WidthFont, HeightFont)
                ' Plain buttons centre their text on both axes.
                X = WidthFact * Button.X1 + WidthFact * Button.Width / 2 - WidthFont / 2
                Y = HeightFact * Button.Y1 + HeightFact * Button.Height / 2 - HeightFont / 2
                Screen2DText.TextureFont_DrawText(Button.Text, X, Y, &HFF000000, SmallFont)
                Screen2DText.Action_EndText()
            End If
        End If
        ' Drawing happens before this check, so buttons stay visible while clicks are blocked.
        If Main_Display.ButtonTimer.Enabled Then Exit Sub
        InputEngine.GetAbsMouseState(MouseX, MouseY, LeftMouse)

        If LeftMouse And Button.Hover Then
            If Button.On_Renamed Then
                Button.On_Renamed = False
            Else
                Button.On_Renamed = True
            End If
            Main_Display.ButtonTimer.Enabled = True
            Button.Clicked = True
        End If

    End Sub

	''' <summary>
	''' Refills the file buttons with replay names that Dir finds in folderspec. Each match is cut
	''' down to the part between the prefix-plus-underscore and the four-character extension.
	''' Example: with FlightFileName "Demo" and file "Demo_Run1.rpy", Mid from position 6 gives
	''' "Run1.rpy" and Left drops 4 characters to leave "Run1". Count starts at 0 and is incremented
	''' before use, so the first name goes to slot 1 and names past the 15th are counted but not
	''' shown.
	''' </summary>
	Sub ShowFileList(ByRef folderspec As String)
		Dim FileName As String
		Dim Count As Integer
		Dim k As Integer
		
		' Clears all slots first so names from an earlier listing do not remain.
		For k = 0 To 15
			ButtonFiles(k).Text = ""
		Next 
		
		If RegistrationOK Then
			' Dir with a pattern returns the first match, and later argument-less Dir() calls
			' continue the same search; an empty string means no more matches.
			FileName = Dir(folderspec & "\" & FlightFileName & "_*.rpy") 'retrieve the first entry.
			FileName = Mid(FileName, Len(FlightFileName) + 2)
			If Len(FileName) > 0 Then
				FileName = Left(FileName, Len(FileName) - 4)
				Count = Count + 1
				If Count < 16 Then
					ButtonFiles(Count).Text = FileName
				End If
				' The loop ends when Dir() returns an empty string, since Mid and Left of an empty
				' string stay empty.
				Do
					FileName = Dir()
					FileName = Mid(FileName, Len(Flight) + 2)
					If Len(FileName) > 0 Then
						FileName = Left(FileName, Len(FileName) - 4)
						Count = Count + 1
						If Count < 16 Then
							ButtonFiles(Count).Text = FileName
						End If
					End If
				Loop Until Len(FileName) = 0
			End If
		Else
			' Without RegistrationOK, only one exact file name can match, so the loop below finds
			' no further entries.
			FileName = Dir(folderspec & "\" & FlightFileName & "_Original Flight.rpy") 'retrieve the first entry.
			FileName = Mid(FileName, Len(FlightFileName) + 2)
			If Len(FileName) > 0 Then
				FileName = Left(FileName, Len(FileName) - 4)
				Count = Count + 1
				If Count < 16 Then
					ButtonFiles(Count).Text = FileName
				End If
				Do
					FileName = Dir()
					FileName = Mid(FileName, Len(Flight) + 2)
					If Len(FileName) > 0 Then
						FileName = Left(FileName, Len(FileName) - 4)
						Count = Count + 1
						If Count < 16 Then
							ButtonFiles(Count).Text = FileName
						End If
					End If
				Loop Until Len(FileName) = 0
			End If
		End If
		
	End Sub
	
	
	''' <summary>
	''' Registers four textures for one button under names built from ButtonName. Example: "Start"
	''' loads "Startontex.png" under the name "StartOnTex".
	''' </summary>
	Sub LoadButtonTextures(ByRef ButtonName As String)

		TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\" & ButtonName & "rollontex.png", ButtonName & "RollOnTex")
		TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\" & ButtonName & "ontex.png", ButtonName & "OnTex")
		TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\" & ButtonName & "rollofftex.png", ButtonName & "RollOffTex")
		TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\" & ButtonName & "offtex.png", ButtonName & "OffTex")
		
	End Sub

    ''' <summary>
    ''' Assigns the shared textures registered by LoadButtonMenuTextures, looked up by name; the
    ''' roll-off slot reuses "ButtonOff".
    ''' </summary>
    Sub SetButtonTextures(ByRef ButtonName As String, ByRef Button As MenuButtonType)
        Button.OnTex = UpgradeSupport.TVGlobals.GetTex("ButtonOn")
        Button.RollOnTex = UpgradeSupport.TVGlobals.GetTex("ButtonRollOn")
        Button.OffTex = UpgradeSupport.TVGlobals.GetTex("ButtonOff")
        Button.RollOffTex = UpgradeSupport.TVGlobals.GetTex("ButtonOff")
    End Sub


    ''' <summary>
    ''' Per-frame draw of the save dialog. While the text box is on and ButtonTimer is off, typed
    ''' keys go into TextBuffer and are mirrored, with the caret, into ButtonText. Picking a listed
    ''' file copies its name into the box. OK stores TextBuffer as ReplayFileName, calls Save_Replay
    ''' and closes the dialog by turning ButtonSaveReplay off; Cancel only closes it.
    ''' </summary>
    Sub DisplaySaveReplay()
        Dim i As Integer
        Dim XPos1, YPos1, XPos2, YPos2 As Single

        If ButtonText.On_Renamed And Not Main_Display.ButtonTimer.Enabled Then
            Build_Input_String()
            ButtonText.Text = TextBuffer
            ButtonText.CursorPosition = cursorpos
        End If

        ' The panel spans x 290 to 1003 and y 100 to 900 in design units, scaled to the screen. A
        ' mouse inside it sets CursorOverMenu.
        XPos1 = 290 * WidthFact
        XPos2 = XPos1 + 713 * WidthFact
        YPos1 = 100 * HeightFact
        YPos2 = YPos1 + 800 * HeightFact

        If MouseX > XPos1 And MouseX < XPos2 And MouseY > YPos1 And MouseY < YPos2 Then
            CursorOverMenu = True
        End If
        Screen2DImmediate.Draw_FilledBox(XPos1, YPos1, XPos2, YPos2, UpgradeSupport.TVGlobals.RGBA(0, 0, 0, 0.6))
        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrSaveReplay, 320 * WidthFact, 120 * HeightFact, -1, MessageFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrStoredReplays, 380 * WidthFact, 180 * HeightFact, -1, MessageFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrFileNametoSave, 380 * WidthFact, 705 * HeightFact, -1, MessageFont)
        Screen2DText.Action_EndText()

        ' These positions are reassigned every frame and override the ones set in
        ' InitializeButtons, so they are what this dialog shows.
        ButtonText.X1 = 350
        ButtonText.Y1 = 750
        ButtonOKSave.X1 = 490
        ButtonOKSave.Y1 = 820
        ButtonOKSave.Width = 120
        ButtonOKSave.Height = 41
        ButtonOKSave.Text = LanguageStrings.AstrOK
        ButtonCancelSave.X1 = 690
        ButtonCancelSave.Y1 = 820
        ButtonCancelSave.Width = 120
        ButtonCancelSave.Height = 41
        ButtonCancelSave.Text = LanguageStrings.AstrCancel

        Draw_Button(ButtonText)
        Draw_Button(ButtonOKSave)
        Draw_Button(ButtonCancelSave)


        ' A file button is on only for the frame that handles its click; every other frame forces
        ' it off.
        For i = 1 To 15
            If ButtonFiles(i).Clicked Then
                ButtonFiles(i).On_Renamed = True
                ButtonText.Text = ButtonFiles(i).Text
                TextBuffer = ButtonFiles(i).Text
                ' The caret goes to the end of the name: "Run1" gives cursorpos 4.
                cursorpos = Len(TextBuffer)
                ButtonText.CursorPosition = cursorpos
                ' Turning the text box off stops key reading until the box is clicked again.
                ButtonText.On_Renamed = False
                ButtonFiles(i).Clicked = False
            Else
                ButtonFiles(i).On_Renamed = False
            End If

            Draw_Button(ButtonFiles(i))
        Next i


        ' The OK button's on state acts as the event, and clearing it here makes the save run once
        ' per click.
        If ButtonOKSave.On_Renamed Then
            ButtonSaveReplay.On_Renamed = False
            ButtonOKSave.On_Renamed = False
            ButtonText.On_Renamed = False
            ReplayFileName = TextBuffer
            Call Save_Replay(False)
        End If

        If ButtonCancelSave.On_Renamed Then
            ButtonSaveReplay.On_Renamed = False
            ButtonCancelSave.On_Renamed = False
        End If


    End Sub
    ''' <summary>
    ''' Per-frame draw of the load dialog. Clicking a listed file that turns on sets ReplayFileName;
    ''' any row whose text differs from ReplayFileName, or is empty, is forced off. OK closes the
    ''' dialog and, only if ButtonReplay is on, sets ReplayOn and ExitLoopMode 2, enables
    ''' Timer_Test_Exit and clears DoLoop. Cancel only closes the dialog.
    ''' </summary>
    Sub DisplayLoadReplay()
        Dim XPos1, YPos1, XPos2, YPos2 As Single
        Dim i As Integer

        XPos1 = 300 * WidthFact
        XPos2 = XPos1 + 713 * WidthFact
        YPos1 = 100 * HeightFact
        YPos2 = YPos1 + 680 * HeightFact
        If MouseX > XPos1 And MouseX < XPos2 And MouseY > YPos1 And MouseY < YPos2 Then
            CursorOverMenu = True
        End If
        Screen2DImmediate.Draw_FilledBox(XPos1, YPos1, XPos2, YPos2, UpgradeSupport.TVGlobals.RGBA(0, 0, 0, 0.6))

        Screen2DText.Action_BeginText()
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrLoadReplay, 330 * WidthFact, 120 * HeightFact, -1, MessageFont)
        Screen2DText.TextureFont_DrawText(LanguageStrings.AstrStoredReplays, 380 * WidthFact, 180 * HeightFact, -1, MessageFont)
        Screen2DText.Action_EndText()

        ButtonOKLoad.X1 = 490
        ButtonOKLoad.Y1 = 710
        ButtonOKLoad.Width = 120
        ButtonOKLoad.Height = 41
        ButtonOKLoad.Text = LanguageStrings.AstrOK
        ButtonCancelLoad.X1 = 690
        ButtonCancelLoad.Y1 = 710
        ButtonCancelLoad.Width = 120
        ButtonCancelLoad.Height = 41
        ButtonCancelLoad.Text = LanguageStrings.AstrCancel

        Draw_Button(ButtonOKLoad)
        Draw_Button(ButtonCancelLoad)

        For i = 1 To 15
            If ButtonFiles(i).On_Renamed And ButtonFiles(i).Clicked Then
                ReplayFileName = ButtonFiles(i).Text
                ButtonFiles(i).Clicked = False
            ElseIf ReplayFileName <> ButtonFiles(i).Text Or VB.Len(ButtonFiles(i).Text) = 0 Then
                ButtonFiles(i).On_Renamed = False
            End If
            Draw_Button(ButtonFiles(i))
        Next i

        If ButtonOKLoad.On_Renamed Then
            ButtonLoadReplay.On_Renamed = False
            ButtonOKLoad.On_Renamed = False
            If ButtonReplay.On_Renamed Then
                ReplayOn = True
                ButtonReplay.On_Renamed = False
                ExitLoopMode = 2
                Main_Display.Timer_Test_Exit.Enabled = True
                DoLoop = False
                ' DoEvents lets queued window messages be processed before the early return.
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            End If
        End If
        If ButtonCancelLoad.On_Renamed Then
            ButtonLoadReplay.On_Renamed = False
            ButtonCancelLoad.On_Renamed = False
        End If
    End Sub

    ''' <summary>
    ''' Per-frame draw of the quit box, a panel spanning x 590 to 984 and y 300 to 499 in design
    ''' units. Quit clears StartFlying and DoLoop, sets ExitLoopMode 1, enables Timer_Test_Exit and
    ''' calls Write_Ini. Continue closes the box, clears SimPaused, restarts TimerAverage and calls
    ''' Master_Volume_Control.
    ''' </summary>
    Sub DisplayQuit()
        Dim XPos1, YPos1, XPos2, YPos2 As Single

        XPos1 = 590 * WidthFact
        XPos2 = XPos1 + 394 * WidthFact
        YPos1 = 300 * HeightFact
        YPos2 = YPos1 + 199 * HeightFact

        Screen2DImmediate.Draw_FilledBox(XPos1, YPos1, XPos2, YPos2, UpgradeSupport.TVGlobals.RGBA(0, 0, 0, 0.6))
        Screen2DImmediate.Draw_Texture(TexEXIT, XPos1, YPos1, XPos2, YPos2)
        If MouseX > XPos1 And MouseX < XPos2 And MouseY > YPos1 And MouseY < YPos2 Then
            CursorOverMenu = True
        End If

        Draw_Button(ButtonQuit)
        Draw_Button(ButtonContinue)

        If ButtonQuit.On_Renamed Then
            ButtonQuit.On_Renamed = False
            ButtonExit.On_Renamed = False
            StartFlying = False
            DoLoop = False
            ExitLoopMode = 1
            Main_Display.Timer_Test_Exit.Enabled = True
            Call Write_Ini()
        End If
        If ButtonContinue.On_Renamed Then
            ButtonExit.On_Renamed = False
            ButtonContinue.On_Renamed = False
            Main_Display.TimerAverage.Enabled = True
            StartFlying = True
            SimPaused = False
            DisplayQuitBox = False
            Master_Volume_Control()
        End If

    End Sub

    ''' <summary>
    ''' Registers the shared textures by name for later GetTex lookups. The last three image
    ''' textures also keep their returned indices in TexEXIT, TexREPLAY and TexFLIGHT and are loaded
    ''' with a colour key.
    ''' </summary>
    Sub LoadButtonMenuTextures()
        TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\ButtonOn.png", "ButtonOn")
        TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\ButtonOff.png", "ButtonOff")
        TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\ButtonRollOn.png", "ButtonRollOn")
        TexEXIT = TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\Quit.png", "Quit", -1, -1, CType(-327764, MTV3D65.CONST_TV_COLORKEY))
        TexREPLAY = TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\REPLAY.png", "REPLAY", -1, -1, CType(-327764, MTV3D65.CONST_TV_COLORKEY))
        TexFLIGHT = TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\FLIGHT.png", "FLIGHT", -1, -1, CType(-327764, MTV3D65.CONST_TV_COLORKEY))
        TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\TextOff.png", "TextOff")
        TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\TextOffRoll.png", "TextOffRoll")
        TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\TextOn.png", "TextOn")
        TextureFactory.LoadTexture(MainPath & "\Textures\Buttons\TextOnRoll.png", "TextOnRoll")
    End Sub

    ''' <summary>
    ''' Creates the slider and checkbox objects, gives each menu button its textures, layout in
    ''' design units and label, then fills the Key table. It depends on the texture names registered
    ''' by LoadButtonMenuTextures.
    ''' </summary>
    Sub InitializeButtons()
        InpSliderMasterVolume = New clsInputSlider
        InpSliderRCSVolume = New clsInputSlider
        InpSliderEngineVolume = New clsInputSlider
        InpSliderMusicVolume = New clsInputSlider
        InpSliderLandLOD = New clsInputSlider
        InpSliderGamma = New clsInputSlider
        InpSliderGamma2 = New clsInputSlider

        InpCheckBoxFPS = New clsInputCheckBox

        Call SetButtonTextures("Start", ButtonStart)
        ButtonStart.Draw = True
        ButtonStart.X1 = 40
        ButtonStart.Y1 = 100
        ButtonStart.Width = 200
        ButtonStart.Height = 41
        ButtonStart.Text = LanguageStrings.AstrStart

        Call SetButtonTextures("Exit", ButtonExit)
        ButtonExit.Draw = True
        ButtonExit.X1 = 40
        ButtonExit.Y1 = 150
        ButtonExit.Width = 200
        ButtonExit.Height = 41
        ButtonExit.Text = LanguageStrings.AstrExit

        Call SetButtonTextures("Replay", ButtonReplay)
        ButtonReplay.Draw = True
        ButtonReplay.X1 = 40
        ButtonReplay.Y1 = 300
        ButtonReplay.Width = 200
        ButtonReplay.Height = 41
        ' ButtonReplay uses the same label string as ButtonStart.
        ButtonReplay.Text = LanguageStrings.AstrStart

        Call SetButtonTextures("SaveReplay", ButtonSaveReplay)
        ButtonSaveReplay.Draw = True
        ButtonSaveReplay.X1 = 40
        ButtonSaveReplay.Y1 = 350
        ButtonSaveReplay.Width = 200
        ButtonSaveReplay.Height = 41
        ButtonSaveReplay.Text = LanguageStrings.AstrSave

        Call SetButtonTextures("Load", ButtonLoadReplay)
        ButtonLoadReplay.Draw = True
        ButtonLoadReplay.X1 = 40
        ButtonLoadReplay.Y1 = 400
        ButtonLoadReplay.Width = 200
        ButtonLoadReplay.Height = 41
        ButtonLoadReplay.Text = LanguageStrings.AstrLoad

        Call SetButtonTextures("Sound", ButtonSound)
        ButtonSound.Draw = True
        ButtonSound.X1 = 20
        ButtonSound.Y1 = 800
        ButtonSound.Width = 192
        ButtonSound.Height = 100

        Call SetButtonTextures("Joy", ButtonJoy)
        ButtonJoy.Draw = True
        ButtonJoy.X1 = 20
        ButtonJoy.Y1 = 900
        ButtonJoy.Width = 192
        ButtonJoy.Height = 100

        ' The text box shows "white" when on and "cgray" when off.
        ButtonText.OnTex = UpgradeSupport.TVGlobals.GetTex("white")
        ButtonText.RollOnTex = UpgradeSupport.TVGlobals.GetTex("white")
        ButtonText.OffTex = UpgradeSupport.TVGlobals.GetTex("cgray")
        ButtonText.RollOffTex = UpgradeSupport.TVGlobals.GetTex("cgray")
        ButtonText.Draw = True
        ButtonText.X1 = 350
        ButtonText.Y1 = 790
        ButtonText.Width = 630
        ButtonText.Height = 33
        ButtonText.TextEnter = True

        Call SetButtonTextures("Ok", ButtonOKSave)
        ButtonOKSave.Draw = True
        ButtonOKSave.X1 = 500
        ButtonOKSave.Y1 = 900
        ButtonOKSave.Width = 100
        ButtonOKSave.Height = 41
        ButtonOKSave.Text = LanguageStrings.AstrOK

        Call SetButtonTextures("Cancel", ButtonCancelSave)
        ButtonCancelSave.Draw = True
        ButtonCancelSave.X1 = 700
        ButtonCancelSave.Y1 = 900
        ButtonCancelSave.Width = 100
        ButtonCancelSave.Height = 41
        ButtonCancelSave.Text = LanguageStrings.AstrCancel

        Call SetButtonTextures("Ok", ButtonOKLoad)
        ButtonOKLoad.Draw = True
        ButtonOKLoad.X1 = 490
        ButtonOKLoad.Y1 = 800
        ButtonOKLoad.Width = 100
        ButtonOKLoad.Height = 41
        ButtonOKLoad.Text = LanguageStrings.AstrOK

        Call SetButtonTextures("Cancel", ButtonCancelLoad)
        ButtonCancelLoad.Draw = True
        ButtonCancelLoad.X1 = 690
        ButtonCancelLoad.Y1 = 800
        ButtonCancelLoad.Width = 100
        ButtonCancelLoad.Height = 41
        ButtonCancelLoad.Text = LanguageStrings.AstrCancel

        Call SetButtonTextures("continue", ButtonContinue)
        ButtonContinue.Draw = True
        ButtonContinue.X1 = 800
        ButtonContinue.Y1 = 420
        ButtonContinue.Width = 120
        ButtonContinue.Height = 41
        ButtonContinue.Text = LanguageStrings.AstrContinue

        Call SetButtonTextures("Quit", ButtonQuit)
        ButtonQuit.Draw = True
        ButtonQuit.X1 = 660
        ButtonQuit.Y1 = 420
        ButtonQuit.Width = 120
        ButtonQuit.Height = 41
        ButtonQuit.Text = LanguageStrings.AstrEnd
        Dim k As Integer

        For k = 1 To 15
            ButtonFiles(k).OnTex = UpgradeSupport.TVGlobals.GetTex("TextOn")
            ButtonFiles(k).RollOnTex = UpgradeSupport.TVGlobals.GetTex("TextOnRoll")
            ButtonFiles(k).OffTex = UpgradeSupport.TVGlobals.GetTex("TextOff")
            ButtonFiles(k).RollOffTex = UpgradeSupport.TVGlobals.GetTex("TextOffRoll")
            ButtonFiles(k).Width = 630
            ButtonFiles(k).Height = 33
            ButtonFiles(k).Draw = True
            ButtonFiles(k).X1 = 350
            ' Rows are placed 30 units apart, from 230 for k=1 to 650 for k=15; at 33 units tall,
            ' neighbouring rows overlap by 3 units.
            ButtonFiles(k).Y1 = 200 + k * 30
            ButtonFiles(k).TextEnter = True
            ' Stored names are not edited, so they get no caret.
            ButtonFiles(k).CursorPosition = -1
        Next k



        ' The index is a key code from the engine's key buffer, and the value is the character
        ' code passed to Chr; codes left at zero count as editing keys in Build_Input_String.
        Key(11) = 48
        Key(2) = 49
        Key(3) = 50
        Key(4) = 51
        Key(5) = 52
        Key(6) = 53
        Key(7) = 54
        Key(8) = 55
        Key(9) = 56
        Key(10) = 57

        Key(30) = 97
        Key(48) = 98
        Key(46) = 99
        Key(32) = 100
        Key(18) = 101
        Key(33) = 102
        Key(34) = 103
        Key(35) = 104
        Key(23) = 105
        Key(36) = 106
        Key(37) = 107
        Key(38) = 108
        Key(50) = 109
        Key(49) = 110
        Key(24) = 111
        Key(25) = 112
        Key(16) = 113
        Key(19) = 114
        Key(31) = 115
        Key(20) = 116
        Key(22) = 117
        Key(47) = 118
        Key(17) = 119
        Key(45) = 120
        Key(21) = 121
        Key(44) = 122

        Key(57) = 32

        Key(78) = 43
        Key(74) = 45
        Key(55) = 42
        Key(181) = 47

        Key(53) = 92
        Key(52) = 46
        Key(51) = 44
        Key(82) = 48
        Key(79) = 49
        Key(80) = 50
        Key(81) = 51
        Key(75) = 52
        Key(76) = 53
        Key(77) = 54
        Key(71) = 55
        Key(72) = 56
        Key(73) = 57
        Key(78) = 43
        Key(74) = 45
        Key(55) = 42
        Key(181) = 47

        Key(83) = 46
        Key(141) = 61
        Key(179) = 44

    End Sub

    ''' <summary>
    ''' Acts on main-menu clicks raised by Draw_Button. Joy and Sound copy their toggle state into
    ''' JoyOn and Soundit. Start sets ExitLoopMode 3 and stops the loop. Load and Save list the
    ''' stored replays. Replay either exits with ExitLoopMode 2 when a file is already chosen or
    ''' opens the load list.
    ''' </summary>
    Sub Evaluate_Menu_Buttons()
        Dim ButtonSQL As String

        If ButtonJoy.Clicked Then
            If ButtonJoy.On_Renamed Then
                JoyOn = True
            Else
                JoyOn = False
            End If

        End If
        ' Cleared whether or not a click was handled, so each click is seen once.
        ButtonJoy.Clicked = False


        If ButtonSound.Clicked And ButtonSound.On_Renamed Then Soundit = True
        If ButtonSound.Clicked And Not ButtonSound.On_Renamed Then Soundit = False
        ButtonSound.Clicked = False

        ' Only a click that left the button on acts.
        If ButtonStart.Clicked And ButtonStart.On_Renamed Then
            ButtonStart.Clicked = False
            DrawMenu = False
            ButtonStart.On_Renamed = False
            ExitLoopMode = 3
            Main_Display.Timer_Test_Exit.Enabled = True
            DoLoop = False
            System.Windows.Forms.Application.DoEvents()
        End If


        If ButtonLoadReplay.Clicked And ButtonLoadReplay.On_Renamed Then
            ButtonLoadReplay.Clicked = False
            ' Replays live under AppDataPath\Missions\<Mission>\Replay.
            ButtonSQL = AppDataPath & "\Missions\" & Mission & "\Replay"
            ShowFileList(ButtonSQL)
        End If
        If ButtonSaveReplay.Clicked And ButtonSaveReplay.On_Renamed Then
            ButtonSaveReplay.Clicked = False
            ButtonSQL = AppDataPath & "\Missions\" & Mission & "\Replay"
            ShowFileList(ButtonSQL)
        End If

        If ButtonReplay.Clicked And ButtonReplay.On_Renamed Then
            ButtonReplay.Clicked = False
            If ReplayFileName <> "" Then
                DrawMenu = False
                ButtonReplay.On_Renamed = False
                ExitLoopMode = 2
                SimPaused = False
                Main_Display.Timer_Test_Exit.Enabled = True
                DoLoop = False
                System.Windows.Forms.Application.DoEvents()
                Exit Sub
            Else
                ' With no file chosen yet, this opens the load dialog and its file list instead of
                ' starting.
                ButtonLoadReplay.On_Renamed = True
                ButtonSQL = AppDataPath & "\Missions\" & Mission & "\Replay"
                ShowFileList(ButtonSQL)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Applies every key event buffered by the input engine to a copy of TextBuffer, inserting or
    ''' deleting at cursorpos, then writes the copy back. Printable keys are those with a nonzero
    ''' Key entry, and the text stops growing at 40 characters. Shift is latched in ShiftPressed,
    ''' either from a Shift key event or from a held Shift key, and the next typed character
    ''' consumes it.
    ''' </summary>
    Sub Build_Input_String()
        Dim NewChar As String
        Dim BufferCounter As Integer
        Dim TempBuffer As String
        Dim NumEvents As Integer
        Dim NewKey As Integer

        Dim keybuff(256) As TV_KEYDATA

        ' TextBuffer itself changes only after all events are applied.
        TempBuffer = TextBuffer

        InputEngine.GetKeyBuffer(keybuff, NumEvents)


        ScreenBuf("numevents", NumEvents, "")


        ' The body runs once before NumEvents is tested, and NumEvents is decremented first.
        ' Example: with 3 events, passes read indices 0, 1 and 2, and the loop stops when the
        ' count reaches 0.
        Do
            NumEvents = NumEvents - 1
             ' Only press events are handled; other events just advance the index.
             If keybuff(BufferCounter).Pressed = 1 Then

                NewKey = keybuff(BufferCounter).Key 'Got a key pressed
                If Key(NewKey) > 0 Then
                    'Individual Character
                    Call ScreenBuf("textbffer", TextBuffer, "TEXT", &HFFFF0000, -1, 300, 100)
                    Call ScreenBuf("Key(k)", Key(NewKey), "TEXT", &HFFFF0000, -1, 300, 100)
                    ' At 40 characters, further printable keys are dropped and the caret does not
                    ' move.
                    If Len(TempBuffer) < 40 Then
                        If InputEngine.IsKeyPressed(MTV3D65.CONST_TV_KEY.TV_KEY_LSHIFT) Or InputEngine.IsKeyPressed(MTV3D65.CONST_TV_KEY.TV_KEY_RSHIFT) Then ShiftPressed = True
                        If ShiftPressed Then
                            NewChar = UCase(Chr(Key(NewKey)))
                            ShiftPressed = False
                        Else
                            NewChar = Chr(Key(NewKey))
                        End If

                        ' Example: "abcd" with cursorpos 2, typing "x", gives "ab" & "x" & "cd" =
                        ' "abxcd" with the caret at 3.
                        If cursorpos = 0 Then
                            TempBuffer = NewChar & TempBuffer
                            cursorpos = cursorpos + 1
                        ElseIf cursorpos = Len(TempBuffer) Then
                            TempBuffer = TempBuffer & NewChar
                            cursorpos = cursorpos + 1
                        Else
                            TempBuffer = Left(TempBuffer, cursorpos) & NewChar & Mid(TempBuffer, cursorpos + 1)
                            cursorpos = cursorpos + 1
                        End If

                    End If
                Else
                    ' Codes 203 and 205 move the caret one position back or forward, clamped to
                    ' the range 0 to Len.
                    If NewKey = 203 Then
                        If cursorpos > 0 Then cursorpos = cursorpos - 1
                    End If
                    If NewKey = 205 Then
                        If cursorpos < Len(TempBuffer) Then cursorpos = cursorpos + 1
                    End If
                    'shift
                    If NewKey = 42 Or NewKey = 54 Then
                        ShiftPressed = True
                    End If

                    ' Code 14 deletes the character before the caret. Example: "abcd" with
                    ' cursorpos 2 gives "a" & "cd" = "acd" with the caret at 1; at cursorpos 4 it
                    ' gives "abc".
                    If NewKey = 14 Then
                        If cursorpos > 0 Then
                            If cursorpos < Len(TempBuffer) Then
                                'Delete the middle
                                TempBuffer = Left(TempBuffer, cursorpos - 1) & Mid(TempBuffer, cursorpos + 1)
                            Else
                                'Delete the right side
                                TempBuffer = Left(TempBuffer, cursorpos - 1)
                            End If
                            cursorpos = cursorpos - 1
                        End If
                    End If
                End If

            End If
            BufferCounter = BufferCounter + 1
        Loop While NumEvents > 0

        TextBuffer = TempBuffer


    End Sub

	''' <summary>
	''' Maps each listed key code to itself in PressedKey, except index 1, which is set to 40.
	''' </summary>
	Public Sub Init_Keys_Assignments()
		'Init the Keys, PressedKey Array


		PressedKey(11) = 11
		PressedKey(2) = 2
		PressedKey(3) = 3
		PressedKey(4) = 4
		PressedKey(5) = 5
		PressedKey(6) = 6
		PressedKey(7) = 7
		PressedKey(8) = 8
		PressedKey(9) = 9
		PressedKey(10) = 10
		PressedKey(30) = 30
		PressedKey(48) = 48
		PressedKey(46) = 46
		PressedKey(32) = 32
		PressedKey(18) = 18
		PressedKey(33) = 33
		PressedKey(34) = 34
		PressedKey(35) = 35
		PressedKey(23) = 23
		PressedKey(36) = 36
		PressedKey(37) = 37
		PressedKey(38) = 38
		PressedKey(50) = 50
		PressedKey(49) = 49
		PressedKey(24) = 24
		PressedKey(25) = 25
		PressedKey(16) = 16
		PressedKey(19) = 19
		PressedKey(31) = 31
		PressedKey(20) = 20
		PressedKey(22) = 22
		PressedKey(47) = 47
		PressedKey(17) = 17
		PressedKey(45) = 45
		PressedKey(21) = 21
		PressedKey(44) = 44


		PressedKey(57) = 57

		PressedKey(78) = 78
		PressedKey(74) = 74
		PressedKey(55) = 55
		PressedKey(181) = 181
		PressedKey(53) = 53
		PressedKey(52) = 52
		PressedKey(51) = 51
		PressedKey(82) = 82
		PressedKey(79) = 79
		PressedKey(80) = 80
		PressedKey(81) = 81
		PressedKey(75) = 75
		PressedKey(76) = 76
		PressedKey(77) = 77
		PressedKey(71) = 71
		PressedKey(72) = 72
		PressedKey(73) = 73
		PressedKey(78) = 78
		PressedKey(74) = 74
		PressedKey(55) = 55
		PressedKey(181) = 181
		PressedKey(83) = 83
		PressedKey(141) = 141
		PressedKey(179) = 179
		PressedKey(1) = 40
	End Sub
End Module
