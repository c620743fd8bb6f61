' Buffers on-screen text lines and draws them, finds which of three land tiles lies under a point,
' splits text on commas or blanks, starts mission-specific talk timers and sounds, and saves and
' loads replay files. ScreenBuf and ScreenBufSimple fill shared fixed buffers, and ScreenPrint and
' ScreenPrintSimple draw those buffers and then empty them, so lines must be queued again before
' each print call. The three land lookups share one height-and-bounds test and read shared tile
' positions, and two of them first move the tiles back to their start positions. Save_Replay and
' Load_Replay must write and read the same fields in the same order, because the binary file
' carries no field markers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module Global_Renamed
	
	
	
    ''' <summary>
    ''' Draws every line queued by ScreenBuf as three columns: label, value and units. A first pass
    ''' finds the widest label so that all values start in one column. The second pass places each
    ''' line, draws an optional background box and then the three texts, and finally empties the
    ''' buffer.
    ''' </summary>
    Sub ScreenPrint()
        'Writes lines of text on the screen
        Dim XL As Integer
        Dim YL, mxlen As Single
        Dim w, h As Single
        Dim lastY, tleft, x, y As Single
        Dim maxWidth As Single

        tleft = 0.1
        x = 0.35
        XL = MessageFont
        mxlen = 0.1
        y = 0.007

        Dim lpIndex As Integer

        For lpIndex = 1 To ScrnIndex
            ' Only label widths matter in this pass; maxWidth sets the left edge of the value
            ' column for every line.
            Screen2DText.TextureFont_GetTextSize(ScrnPrntBuf(lpIndex).Stext1, XL, w, h)
            If w > maxWidth Then
                maxWidth = w
            End If
        Next

        For lpIndex = 1 To ScrnIndex
            Dim lpIndex2 = lpIndex
            ' w and h now hold the size of this line's value text. w spaces the units column, and
            ' h both steps unplaced lines downward and sets the gap between columns.
            Screen2DText.TextureFont_GetTextSize(ScrnPrntBuf(lpIndex).Stext2, XL, w, h)
            ' A line queued with Y above zero is drawn at its own X and Y. Any other line stacks
            ' below the previous unplaced one, so the first unplaced line lands one text height
            ' down rather than at zero.
            If ScrnPrntBuf(lpIndex2).Y > 0 Then
                YL = ScrnPrntBuf(lpIndex2).Y
            Else
                lastY = lastY + h
                YL = lastY
            End If

            ' A placed line starts at its own X; the others one text height from the left.
            tleft = h
            If ScrnPrntBuf(lpIndex2).Y > 0 Then
                tleft = ScrnPrntBuf(lpIndex2).X
            End If
            Screen2DImmediate.Action_Begin2D()
            ' ScreenBuf's default BackColor of -16777216 fails this test, so only lines given a
            ' background colour of -1 or above get a box.
            If ScrnPrntBuf(lpIndex2).BackColor > -2 Then
                Screen2DImmediate.Draw_FilledBox(tleft, YL, x * ScreenWidth + w, YL + h, ScrnPrntBuf(lpIndex2).BackColor)
            End If
            Screen2DImmediate.Action_End2D()

            Screen2DText.Action_BeginText()
            Screen2DText.TextureFont_DrawText(ScrnPrntBuf(lpIndex).Stext1, tleft, YL, ScrnPrntBuf(lpIndex2).Color, XL)
            ' Worked example: with maxWidth 120, h 16 and an unplaced line (tleft 16), the value
            ' starts at 152; if the value is 40 wide, the units start at 152 + 40 + 8 = 200.
            Screen2DText.TextureFont_DrawText(ScrnPrntBuf(lpIndex).Stext2, maxWidth + tleft + h, YL, ScrnPrntBuf(lpIndex).Color, XL)
            Screen2DText.TextureFont_DrawText(ScrnPrntBuf(lpIndex).Stext3, maxWidth + tleft + h + w + h / 2, YL, ScrnPrntBuf(lpIndex).Color, XL)
            Screen2DText.Action_EndText()
        Next

        ' Emptying the buffer means callers must queue their lines again before every call.
        ScrnIndex = 0

    End Sub
	
	''' <summary>
	''' Draws the lines queued by ScreenBufSimple in one column at a tenth of the screen width, each
	''' one text height below the last, then empties that buffer.
	''' </summary>
	Sub ScreenPrintSimple()
		'Writes lines of text on the screen
		
		Dim XL As Integer
		Dim YL, mxlen As Single
		Dim w, h As Single
		Dim lastY, tleft, x, y As Single
		
		tleft = 0.1
		
		XL = MessageFont
		mxlen = 0.1
		y = 0.007
		
        Dim lpIndex As Integer
        For lpIndex = 1 To ScrnIndexSimple

            Screen2DText.Action_BeginText()

            ' The two size outputs are passed as h then w, the reverse of ScreenPrint, so here w
            ' receives the text height and drives the vertical step.
            Screen2DText.TextureFont_GetTextSize(ScrnPrntBufSimple(lpIndex).Stext1, XL, h, w)
            lastY = lastY + w
            Screen2DText.TextureFont_DrawText(ScrnPrntBufSimple(lpIndex).Stext1, tleft * ScreenWidth, lastY, ScrnPrntBufSimple(lpIndex).Color, XL)

            Screen2DText.Action_EndText()
        Next

        ScrnIndexSimple = 0
	End Sub
	
	''' <summary>
	''' Queues one labelled value for ScreenPrint. Leaving Y at 0 makes the line stack
	''' automatically, while any Y above 0 places it at X, Y.
	''' </summary>
	Sub ScreenBuf(ByRef LabelTxt As String, ByRef VariableValue As Object, Optional ByRef VariableUnits As String = "", Optional ByRef Color As Integer = -1, Optional ByRef BackColor As Integer = -16777216, Optional ByRef X As Single = 0, Optional ByRef Y As Single = 0)
		
		' Holding the index at 49 before the increment keeps the buffer to slots 1 to 50; once it
		' is full, each further call overwrites slot 50.
		If ScrnIndex > 49 Then
			ScrnIndex = 49
		End If
		
		ScrnIndex = ScrnIndex + 1
		ScrnPrntBuf(ScrnIndex).Stext1 = LabelTxt
		
        ' The value is turned into text and then formatted with up to three decimals, so 3.14159
        ' shows as 3.142.
        ScrnPrntBuf(ScrnIndex).Stext2 = VB6.Format(CStr(VariableValue), "######.###")
		ScrnPrntBuf(ScrnIndex).Stext3 = VariableUnits
		ScrnPrntBuf(ScrnIndex).Color = Color
		ScrnPrntBuf(ScrnIndex).BackColor = BackColor
		ScrnPrntBuf(ScrnIndex).X = X
		ScrnPrntBuf(ScrnIndex).Y = Y
		
	End Sub
	
    ''' <summary>
    ''' Queues one plain line for ScreenPrintSimple, with the same 50-slot cap as ScreenBuf.
    ''' </summary>
    Sub ScreenBufSimple(ByRef txt1 As String, Optional ByRef Color As Integer = -1)

        If ScrnIndexSimple > 49 Then
            ScrnIndexSimple = 49
        End If

        ScrnIndexSimple = ScrnIndexSimple + 1
        ScrnPrntBufSimple(ScrnIndexSimple).Stext1 = txt1
        ScrnPrntBufSimple(ScrnIndexSimple).Color = Color

    End Sub
	''' <summary>
	''' Sets CLand to the land tile under the ascent ship and sets NoLand when there is none. The
	''' ship position is taken relative to ReferenceLocation and tested against the tiles at their
	''' current positions, whereas the other two lookups first move the tiles to their start
	''' positions. When Crashed is set, it returns at once and leaves CLand and NoLand as they were.
	''' </summary>
	Sub WhichLand()
		
		If Crashed Then Exit Sub
		
		Dim A, b, d As Single
		Dim fromBase As MTV3D65.TV_3DVECTOR
        Dim MinDist, MaxDist, MinDist2, MaxDist2 As Single

        fromBase.X = AscentState.Xs - ReferenceLocation.x
		fromBase.Y = AscentState.Ys - ReferenceLocation.y
		fromBase.Z = AscentState.Zs - ReferenceLocation.z

        A = Land(0).GetHeight(fromBase.X, fromBase.Z)

        MinDist = LandPositionX(0)
        MaxDist = LandPositionX(0) + LandWidth0
        MinDist2 = LandPositionZ(0)
        MaxDist2 = LandPositionZ(0) + LandWidth0
        ' A tile counts only when its height is non-zero and the point lies inside its square,
        ' which runs from the tile's X,Z position to that position plus its width. Otherwise
        ' -99999 ranks the tile below any real height.
        If A = 0 Or fromBase.X < MinDist Or fromBase.X > MaxDist Or fromBase.Z < MinDist2 Or fromBase.Z > MaxDist2 Then A = -99999.0!
		
		b = Land(1).GetHeight(fromBase.X, fromBase.Z)

        MinDist = LandPositionX(1)
        MaxDist = LandPositionX(1) + LandWidth1
        MinDist2 = LandPositionZ(1)
        MaxDist2 = LandPositionZ(1) + LandWidth1
        If b = 0 Or fromBase.X < MinDist Or fromBase.X > MaxDist Or fromBase.Z < MinDist2 Or fromBase.Z > MaxDist2 Then b = -99999.0!
		
		d = Land(2).GetHeight(fromBase.X, fromBase.Z)

        MinDist = LandPositionX(2)
        MaxDist = LandPositionX(2) + LandWidth2
        MinDist2 = LandPositionZ(2)
        MaxDist2 = LandPositionZ(2) + LandWidth2
        If d = 0 Or fromBase.X < MinDist Or fromBase.X > MaxDist Or fromBase.Z < MinDist2 Or fromBase.Z > MaxDist2 Then d = -99999.0!
		
		' Only a strictly highest tile wins. Example: heights 120, -99999 and 80 give CLand 0, but
		' if two tiles tie at 50 and the third is off, no tile wins.
		CLand = -1
		If d > b And d > A Then CLand = 2
		If b > d And b > A Then CLand = 1
		If A > d And A > b Then CLand = 0
		
		' With no winner, CLand is still set to tile 2, and NoLand flags that no tile was found.
		If CLand = -1 Then
			CLand = 2
			NoLand = True
		Else
			NoLand = False
		End If

    End Sub
	''' <summary>
	''' Returns the index of the highest land tile under InPos, or -1. It first moves all three
	''' tiles back to their start positions, which changes the shared positions that WhichLand
	''' reads, and it uses InPos as given, with no ReferenceLocation offset.
	''' </summary>
	Function WhichLand_from_Position(ByRef InPos As MTV3D65.TV_3DVECTOR) As Integer
		
		Dim A, b, d As Single
        Dim fromBase As MTV3D65.TV_3DVECTOR
        Dim MinDist, MaxDist, MinDist2, MaxDist2 As Single
		
		Dim Index As Integer

        For Index = 0 To 2
            LandPositionX(Index) = LandStartPositionX(Index)
            LandPositionY(Index) = LandStartPositionY(Index)
            LandPositionZ(Index) = LandStartPositionZ(Index)
            Land(Index).SetPosition(LandPositionX(Index), LandPositionY(Index), LandPositionZ(Index))
        Next Index

        fromBase.X = InPos.X
		fromBase.Y = InPos.Y
		fromBase.Z = InPos.Z
		
        A = Land(0).GetHeight(fromBase.X, fromBase.Z)

        MinDist = LandPositionX(0)
        MaxDist = LandPositionX(0) + LandWidth0
        MinDist2 = LandPositionZ(0)
        MaxDist2 = LandPositionZ(0) + LandWidth0
        If A = 0 Or fromBase.X < MinDist Or fromBase.X > MaxDist Or fromBase.Z < MinDist2 Or fromBase.Z > MaxDist2 Then A = -99999.0!
		
		b = Land(1).GetHeight(fromBase.X, fromBase.Z)

        MinDist = LandPositionX(1)
        MaxDist = LandPositionX(1) + LandWidth1
        MinDist2 = LandPositionZ(1)
        MaxDist2 = LandPositionZ(1) + LandWidth1
        If b = 0 Or fromBase.X < MinDist Or fromBase.X > MaxDist Or fromBase.Z < MinDist2 Or fromBase.Z > MaxDist2 Then b = -99999.0!
		
		d = Land(2).GetHeight(fromBase.X, fromBase.Z)

        MinDist = LandPositionX(2)
        MaxDist = LandPositionX(2) + LandWidth2
        MinDist2 = LandPositionZ(2)
        MaxDist2 = LandPositionZ(2) + LandWidth2
        If d = 0 Or fromBase.X < MinDist Or fromBase.X > MaxDist Or fromBase.Z < MinDist2 Or fromBase.Z > MaxDist2 Then d = -99999.0!

        WhichLand_from_Position = -1
		If d > b And d > A Then WhichLand_from_Position = 2
		' The highest tile wins. A tie, or no tile under the point, leaves -1.
		If b > d And b > A Then WhichLand_from_Position = 1
		If A > d And A > b Then WhichLand_from_Position = 0
		
	End Function
	
	''' <summary>
	''' Runs the same lookup for a ShipState and returns the result through OverLand and
	''' NotOverLand. As in WhichLand, finding no tile yields OverLand 2 with NotOverLand True, and
	''' when Crashed is set both outputs are left unchanged.
	''' </summary>
	Sub WhichLand_Shipstate(ByRef Ship As ShipState, ByRef OverLand As Integer, ByRef NotOverLand As Boolean)
		
		If Crashed Then Exit Sub
		
		Dim A, b, d As Single
		Dim Index As Integer
		
		For Index = 0 To 2
			LandPositionX(Index) = LandStartPositionX(Index)
			LandPositionY(Index) = LandStartPositionY(Index)
			LandPositionZ(Index) = LandStartPositionZ(Index)
			Land(Index).SetPosition(LandPositionX(Index), LandPositionY(Index), LandPositionZ(Index))
		Next Index

        Dim PosID As MTV3D65.TV_3DVECTOR
        PosID.X = Ship.Xs
        PosID.Y = Ship.Ys
        PosID.Z = Ship.Zs

        A = Land(0).GetHeight(PosID.X, PosID.Z)
        Dim MinDist, MaxDist, MinDist2, MaxDist2 As Single

        MinDist = LandPositionX(0)
        MaxDist = LandPositionX(0) + LandWidth0
        MinDist2 = LandPositionZ(0)
        MaxDist2 = LandPositionZ(0) + LandWidth0
        If A = 0 Or PosID.X < MinDist Or PosID.X > MaxDist Or PosID.Z < MinDist2 Or PosID.Z > MaxDist2 Then A = -99999.0!
		
		b = Land(1).GetHeight(PosID.X, PosID.Z)

        MinDist = LandPositionX(1)
        MaxDist = LandPositionX(1) + LandWidth1
        MinDist2 = LandPositionZ(1)
        MaxDist2 = LandPositionZ(1) + LandWidth1
        If b = 0 Or PosID.X < MinDist Or PosID.X > MaxDist Or PosID.Z < MinDist2 Or PosID.Z > MaxDist2 Then b = -99999.0!
		
		d = Land(2).GetHeight(PosID.X, PosID.Z)

        MinDist = LandPositionX(2)
        MaxDist = LandPositionX(2) + LandWidth2
        MinDist2 = LandPositionZ(2)
        MaxDist2 = LandPositionZ(2) + LandWidth2
        If d = 0 Or PosID.X < MinDist Or PosID.X > MaxDist Or PosID.Z < MinDist2 Or PosID.Z > MaxDist2 Then d = -99999.0!
		
		
		OverLand = -1
		If d > b And d > A Then OverLand = 2
		If b > d And b > A Then OverLand = 1
		If A > d And A > b Then OverLand = 0
		
		If OverLand = -1 Then
			OverLand = 2
			NotOverLand = True
		Else
			NotOverLand = False
		End If
		
	End Sub
	
    ''' <summary>
    ''' Splits a into comma-separated fields stored from args(1) onward and counts them in Numargs;
    ''' args must reach at least index MaxArgs. Each slot starts as a single blank and characters
    ''' are appended to it, and a field is trimmed only when a comma ends it.
    ''' </summary>
    Sub Comline(ByRef a As String, ByRef args() As String, ByRef Numargs As Integer, ByVal MaxArgs As Integer)
        'break a Line of text into words and spaces seperated by commas
        ' each word is placed in an array args()

        Dim Index As Integer

        For Index = 0 To MaxArgs
            args(Index) = " "
        Next Index

        ' search for command line arguments
        Numargs = 0
        ' EOW serves as a flag: True stored in a Short is -1, so Not EOW is 0 while inside a field
        ' and -1 after a comma.
        Dim EOW As Short
        EOW = 0
        Dim strLength As Integer = Len(a)
        Dim i As Integer
        For i = 1 To strLength

            Dim InChar As String
            InChar = Mid(a, i, 1)

            ' Example: "a, b" gives args(1) "a", trimmed at the comma, and args(2) "  b", because
            ' the blank after the comma starts a new field and the last field is never trimmed.
            ' Back-to-back commas open no empty field.
            If InChar <> "," Then
                ' Once MaxArgs fields exist, the start of another field ends the scan and the rest
                ' of the line is dropped.
                If Not EOW Then
                    'check for too many arguments
                    If Numargs = MaxArgs Then Exit For
                    'Starting a new argument
                    Numargs = Numargs + 1
                    EOW = True
                End If
                'add Character to current argument
                args(Numargs) = args(Numargs) & InChar
            Else
                EOW = False
                args(Numargs) = Trim(args(Numargs))
            End If
        Next i

    End Sub
	
	''' <summary>
	''' Works like Comline but with blanks as separators, so runs of blanks collapse into one break.
	''' Trimming still happens only at a blank, so a field that ends the line keeps the leading
	''' blank of its starting value.
	''' </summary>
	Sub ComlineSPACE(ByRef a As String, ByRef args() As String, ByRef Numargs As Integer, ByVal MaxArgs As Integer)
		'break a Line of text into words and spaces seperated by
		' blanks
		' each word is placed in an array args()
		
		Dim i As Integer
		Dim EOW As Short ' False if end of word has not yet been found
		Dim InChar As String ' Current character
		
        For i = 0 To MaxArgs
            args(i) = " "
        Next i

        ' search for command line arguments
        Numargs = 0
        EOW = 0
        Dim strLength As Integer = Len(a)
        Dim j As Integer
        For j = 1 To strLength

            InChar = Mid(a, j, 1)

            If InChar <> " " Then
                If Not EOW Then
                    'check for too many arguments
                    If Numargs = MaxArgs Then Exit For
                    'Starting a new argument
                    Numargs = Numargs + 1
                    EOW = True
                End If
                'add Character to current argument
                args(Numargs) = args(Numargs) & InChar
            Else
                EOW = False
                args(Numargs) = Trim(args(Numargs))
            End If
        Next j
	End Sub
	
	''' <summary>
	''' Acts only for missions 11 and 17. It checks the current Altitude against exact values and
	''' tests the velocities, and on a match it starts talk timer 9 with a 4000 ms interval and
	''' plays the drifting or forward sound. Any other mission or altitude does nothing.
	''' </summary>
	Sub Altitude_Call_Mission_Specific()
		
		If MissionNum = 11 Then
			If Altitude = 19 Or Altitude = 20 Then
				
				' At altitude 19 or 20, mission 11 needs both a negative forward velocity and a
				' positive lateral velocity; at 14 or 15, a negative forward velocity alone is
				' enough.
				If FwdVel < 0 And LatVel > 0 Then
					Main_Display.TimerTalk(9).Interval = 4000
					Main_Display.TimerTalk(9).Enabled = True
					Start_Play(SndDrifting)
				End If
			ElseIf Altitude = 14 Or Altitude = 15 Then 
				
				If FwdVel < 0 Then
					Main_Display.TimerTalk(9).Interval = 4000
					Main_Display.TimerTalk(9).Enabled = True
					Start_Play(SndForward)
				End If
			End If
		ElseIf MissionNum = 17 Then 
			' Mission 17 uses forward-velocity thresholds instead: below 4 at altitude 45 and
			' below 2 at altitude 32.
			If Altitude = 45 Then
				If FwdVel < 4 Then
					Main_Display.TimerTalk(9).Interval = 4000
					Main_Display.TimerTalk(9).Enabled = True
					Start_Play(SndDrifting)
				End If
			ElseIf Altitude = 32 Then 
				If FwdVel < 2 Then
					Main_Display.TimerTalk(9).Interval = 4000
					Main_Display.TimerTalk(9).Enabled = True
					Start_Play(SndForward)
				End If
			End If
		End If
		
	End Sub

    ''' <summary>
    ''' Writes the mission start conditions, the flight results and Nextime recorded samples from
    ''' vData to a binary replay file in the mission's Replay folder. When CurrentFlight is set, the
    ''' fixed "_Last Flight" name is used; otherwise ReplayFileName is used, and if it is empty it
    ''' is set to AstrQuickSave, which stays set afterwards. Mission 99 writes nothing.
    ''' </summary>
    Sub Save_Replay(ByRef CurrentFlight As Boolean)

        If MissionNum = 99 Then Exit Sub
        If ReplayFileName = "" Then ReplayFileName = AstrQuickSave
        Dim NF As Short
        Dim i As Integer
        Dim ReplayFileNameLong As String
        Dim ShipLocationD As LocationDouble


        If CurrentFlight Then
            ReplayFileNameLong = AppDataPath & "\Missions\" & Mission & "\Replay\" & FlightFileName & "_Last Flight.rpy"
        Else
            ReplayFileNameLong = AppDataPath & "\Missions\" & Mission & "\Replay\" & FlightFileName & "_" & ReplayFileName & ".rpy"
        End If

        ' Creating the folder has no effect if it already exists, and it lets FileOpen succeed on
        ' the first save.
        System.IO.Directory.CreateDirectory(AppDataPath & "\Missions\" & Mission & "\Replay")
        NF = FreeFile()
        FileOpen(NF, ReplayFileNameLong, OpenMode.Binary, OpenAccess.Write)
        FilePut(NF, MissionDescentSpeed)
        FilePut(NF, MissionVelocityX)
        FilePut(NF, MissionVelocityY)
        FilePut(NF, MissionVelocityZ)
        FilePut(NF, MissionRotateRoll)
        FilePut(NF, MissionRotateYaw)
        FilePut(NF, MissionRotatePitch)
        FilePut(NF, MissionStartX)
        FilePut(NF, MissionStartY)
        FilePut(NF, MissionStartZ)
        FilePut(NF, MissionFuel)
        FilePut(NF, MissionRCSFuel)
        FilePut(NF, MissionTime)
        FilePut(NF, EventTime)
        ' The write order and types here must match Load_Replay field by field; a field added here
        ' must be read at the same point there.
        FilePut(NF, InitialProgramMode)
        ' Nextime is stored as the sample count, which Load_Replay reads into ReplayTotal before
        ' reading the samples.
        FilePut(NF, Nextime)
        FilePut(NF, ReplayLandingHeight)
        FilePut(NF, LandingPoint)
        FilePut(NF, TouchPoint2)
        FilePut(NF, StartScorePoint)
        FilePut(NF, LandingAccuracy)
        ' Angle is stored as an Integer, so the value Load_Replay reads into ReplayAngle must be
        ' Integer-sized.
        FilePut(NF, CInt(Angle))
        ShipLocationD.X = AscentState.X
        ShipLocationD.Y = AscentState.Y
        ShipLocationD.Z = AscentState.Z
        FilePut(NF, ShipLocationD)
        FilePut(NF, ScoreData2)
        For i = 1 To Nextime
            FilePut(NF, vData(i))
        Next i

        FileClose(NF)
        System.Windows.Forms.Application.DoEvents()

    End Sub
	
	''' <summary>
	''' Reads a replay written by Save_Replay into the mission start globals and the separate Replay
	''' variables, then reads the recorded samples into vData. It always builds the path in the "_"
	''' &amp; ReplayFileName form, so a "_Last Flight" file loads only when ReplayFileName is "Last
	''' Flight".
	''' </summary>
	Sub Load_Replay()
		Dim NF As Short
		
		Dim i As Integer
		
		Dim ReplayFileNameLong As String
        Dim ShipLocationD As LocationDouble
		
		
		If ReplayFileName = "" Or MissionNum = 99 Then Exit Sub
		
		ReplayFileNameLong = AppDataPath & "\Missions\" & Mission & "\Replay\" & FlightFileName & "_" & ReplayFileName & ".rpy"
		
		NF = FreeFile()
		FileOpen(NF, ReplayFileNameLong, OpenMode.Binary, OpenAccess.Read)
		FileGet(NF, MissionDescentSpeed)
		FileGet(NF, MissionVelocityX)
		FileGet(NF, MissionVelocityY)
		FileGet(NF, MissionVelocityZ)
		FileGet(NF, MissionRotateRoll)
		FileGet(NF, MissionRotateYaw)
		FileGet(NF, MissionRotatePitch)
		FileGet(NF, MissionStartX)
		FileGet(NF, MissionStartY)
		FileGet(NF, MissionStartZ)
		FileGet(NF, MissionFuel)
		FileGet(NF, MissionRCSFuel)
        FileGet(NF, MissionTime)
        FileGet(NF, EventTime)
        ' InitialProgramMode is read as an Integer through i and then assigned.
        FileGet(NF, i)
        InitialProgramMode = i
		FileGet(NF, ReplayTotal)
		FileGet(NF, ReplayLandingHeight)
		FileGet(NF, ReplayLandingPoint)
		FileGet(NF, ReplayTouchPoint2)
		FileGet(NF, ReplayStartScorePoint)
		FileGet(NF, ReplayLandingAccuracy)
		FileGet(NF, ReplayAngle)
		FileGet(NF, ReplayShipLocationD)
		FileGet(NF, ReplayScoreData)
		' Capping the count at vData's upper bound keeps the loop inside the array; a count of
		' zero or less reads no samples.
		If ReplayTotal > 0 AndAlso ReplayTotal > UBound(vData) Then ReplayTotal = UBound(vData)
		For i = 1 To ReplayTotal
			FileGet(NF, vData(i))
		Next i
		
		' FileClose with no argument closes every file opened this way, not only NF.
		FileClose()
		System.Windows.Forms.Application.DoEvents()
		' The stored pitch sign is flipped on every load; because the value is read from the file
		' each time, loading the same file twice gives the same pitch.
		MissionRotatePitch = -MissionRotatePitch
		
	End Sub
	
End Module
