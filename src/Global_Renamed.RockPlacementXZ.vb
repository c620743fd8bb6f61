' Builds the rock field around the historic landing spot and then sets rock, boulder and camera
' heights from whichever of up to three overlapping landscapes is highest at each point.
' Rock_Placement_XZ must run before Rock_Placement_Landheight: it resets and fills AllRocks and
' TotalCellRocks, which the height pass then reads, and it links each user rock back to UserRock1D
' through UserRockPointer. The same module also formats mission clock digits, starts path sounds
' once each, pushes the shared field of view into enabled views, and draws the bottom information
' bar and panel switches. It also sets flight state for ascent and descent burns and computes P66
' attitude targets. Nearly all of this works on shared module globals, not parameters.
Option Strict Off
Option Explicit On

Imports Microsoft.DirectX.DirectInput
Imports Microsoft.VisualBasic.Compatibility
Imports MTV3D65
Imports Microsoft.DirectX
Imports System.Runtime.InteropServices
Partial Module Global_Renamed
    ''' <summary>
    ''' Resets the grid arrays, bins every user rock into a cell, then generates random rocks and
    ''' bins them into the same cell slots. Cell numbers run column + row * NumCellsRocks. Within a
    ''' cell, slots start at 1, and TotalCellRocks holds the count for that cell.
    ''' </summary>
    Public Sub Rock_Placement_XZ()

        'This is the new routine for rock placement. It places the rocks on a plane and can be used when the landardback code does not include a rock height map.
        CenterPointAllRocks.x = HistoricLandingSpot.x
        ' The field is a flat XZ plane, so the centre's y field stores the world Z of the landing
        ' spot, and every ".y" used for grid rows below is world Z.
        CenterPointAllRocks.y = HistoricLandingSpot.z
        ' ReDim without Preserve clears all counts and slots, so each call rebuilds the field from
        ' nothing. Cell indices run 0 to NumCellsRocks², and slot 0 of each cell is never written
        ' because counts start at 1.
        ReDim AllRocks(NumCellsRocks * NumCellsRocks, NumPointsperCellRocks)
        ReDim RndRocks(NumCellsRocks * NumCellsRocks * NumPointsperCellRocks)
        ReDim TotalCellRocks(NumCellsRocks * NumCellsRocks)

        Developer_Read_Rock_Points()

        Dim TouchDownPointX, TouchDownPointY, LeftBound, RightBound, UpperBound, LowerBound As Single
        Dim RockCellnum, NumPointsInRockCell, LastRandomRock As Integer
        Dim RockCellx, RockCelly, FirstRandomRock As Single
        Dim ProgressCount As Single
        Dim RandomRockPercent, tempscale, tempx As Single
        Dim LastPercent, IPercent As Integer
        Dim x, RockNum As Integer
        Dim temp1 As Single
        Dim RockCellx2, RockCelly2 As Integer

        If UserRock1DCount > 0 Then
            'Setup the user/developer created rocks
            'go through each existing user created rock and place in the proper cell
            For x = 1 To UserRock1DCount
                TouchDownPointX = UserRock1D(x).RockStartPosition.x 'X coord of rock 1 in user 1D array
                TouchDownPointY = UserRock1D(x).RockStartPosition.z 'Y coord of rock 1 in user 1D array
                'convert the 1D array x,y coords to proper x,y cell coordinates
                LeftBound = CenterPointAllRocks.x - (AreaWidthRocks / 2) 'Bounderies of rock field
                UpperBound = CenterPointAllRocks.y - (AreaWidthRocks / 2)
                RightBound = CenterPointAllRocks.x + (AreaWidthRocks / 2)
                LowerBound = CenterPointAllRocks.y + (AreaWidthRocks / 2)
                ' Fraction across the field: 0 at the left or upper edge and 1 at the right or
                ' lower edge. Rocks outside the field give values below 0 or above 1.
                RockCellx = (TouchDownPointX - LeftBound) / (RightBound - LeftBound) 'Rock location as a % of rock field width
                RockCelly = (TouchDownPointY - UpperBound) / (LowerBound - UpperBound) 'Rock location as a % of rock field width

                ' Scales the fraction to 0..(N-1)*N. CLng rounds to nearest, with ties to even,
                ' before \ truncates, so this picks a column from 0 to N-1. Example with N=10,
                ' fraction 0.75: 9*0.75*10=67.5, CLng gives 68, and 68\10=6.
                temp1 = ((NumCellsRocks - 1) * RockCellx) * NumCellsRocks 'NumCellsRocks per row x # rows
                RockCellx2 = CLng(temp1) \ NumCellsRocks 'Give us the value without the remainder.

                ' Same mapping for the row. Example with N=10, fraction 0.25: 10*9*0.25=22.5, CLng
                ' rounds to even and gives 22, so the row is 2 and the row offset below becomes
                ' 20.
                temp1 = (NumCellsRocks * (NumCellsRocks - 1) * RockCelly) 'NumCellsRocks per row x # rows
                RockCelly2 = CLng(temp1) \ NumCellsRocks 'Give us the value without the remainder.

                'Convert y rows to cell totals
                RockCelly2 = RockCelly2 * NumCellsRocks


                RockCellnum = RockCellx2 + RockCelly2
                ' The clamps keep the index within 0..N², the declared bound of TotalCellRocks and
                ' the first dimension of AllRocks.
                If RockCellnum < 0 Then RockCellnum = 0
                If RockCellnum > NumCellsRocks * NumCellsRocks Then RockCellnum = NumCellsRocks * NumCellsRocks

                ' Increments the cell count. Once a cell is full, the count is pinned at
                ' NumPointsperCellRocks, so each further rock overwrites the last slot instead of
                ' growing the cell.
                TotalCellRocks(RockCellnum) = TotalCellRocks(RockCellnum) + 1 'Add a rock to this grid total
                NumPointsInRockCell = TotalCellRocks(RockCellnum)
                If NumPointsInRockCell > NumPointsperCellRocks Then
                    TotalCellRocks(RockCellnum) = NumPointsperCellRocks
                End If
                NumPointsInRockCell = TotalCellRocks(RockCellnum)
                AllRocks(RockCellnum, NumPointsInRockCell).RockStartPosition.x = UserRock1D(x).RockStartPosition.x
                AllRocks(RockCellnum, NumPointsInRockCell).RockStartPosition.z = UserRock1D(x).RockStartPosition.z
                AllRocks(RockCellnum, NumPointsInRockCell).RockScale = UserRock1D(x).RockScale
                AllRocks(RockCellnum, NumPointsInRockCell).RockRotation = UserRock1D(x).RockRotation
                AllRocks(RockCellnum, NumPointsInRockCell).Enabled = True
                ' Index back into UserRock1D. Rock_Placement_Landheight uses it to copy the
                ' computed height back to the user rock, and 0 marks a generated rock.
                AllRocks(RockCellnum, NumPointsInRockCell).UserRockPointer = x
            Next

        Else 'No user created rocks
            ' x is the first free rock number for the random pass. After the user loop it equals
            ' UserRock1DCount + 1; with no user rocks it is set to 1.
            x = 1
        End If 'UserRock1DCount > 0

        ' Seeds Rnd from the system timer, so each call yields a different random field.
        Randomize()
        ' In random mode, RndRocks from x up to full capacity (N² * per-cell points) get positions
        ' as 0..1 fractions of the field width, held in .x and .y.
        If DeveloperRockPlacement = False Then
            'Random rock placement
            'In this piece of code, cells are filled with rocks until there are no more free slots. This could leave some cells empty if we leave the
            ' total # of rocks at a low figure. Better to resolve this by placing rocks randomly, as above.
            For RockNum = x To NumCellsRocks * NumCellsRocks * NumPointsperCellRocks
                RndRocks(RockNum).RockStartPosition.x = Rnd()
                RndRocks(RockNum).RockStartPosition.y = Rnd()
                tempscale = Rnd()
                ' Caps the size spread at 0.14. Example: NumRocks=2000 gives 0.1+0.02=0.12, so the
                ' scale is 0.03+0.12*t^3.2, ranging from 0.03 to 0.15 and skewed toward small
                ' rocks. NumRocks=400 would give 0.2, which is capped to 0.14.
                RandomRockPercent = 0.1! + (40 / NumRocks)
                If RandomRockPercent > 0.14 Then RandomRockPercent = 0.14
                RndRocks(RockNum).RockScale = 0.03! + (RandomRockPercent * (tempscale ^ (2 + (10 * RandomRockPercent))))
            Next
            LastRandomRock = NumCellsRocks * NumCellsRocks * NumPointsperCellRocks
        Else
            ' In developer placement mode, LastRandomRock is x-1, so the fill loop below runs zero
            ' times and only user rocks are placed.
            LastRandomRock = x - 1
        End If

        'Fill the cells with random rocks
        ProgressCount = LastRandomRock
        ' Progress is reported as 90% to 100%: 90 + 10*RockNum/LastRandomRock. A line is logged
        ' only when the rounded integer percent rises above the last one logged.
        For RockNum = x To LastRandomRock
            FirstRandomRock = RockNum
            tempx = 90 + (10 * FirstRandomRock / ProgressCount)
            IPercent = tempx
            If IPercent > LastPercent Then
                DebugFile(LanguageStrings.AstrInitiatingRocks & "  " & IPercent & "%", True, 8)
                LastPercent = IPercent
            End If
            ' Converts the fraction to a world position and adds up to ±0.5 of jitter. The cell
            ' below is chosen from the un-jittered fraction, so a rock near a cell border can sit
            ' just outside the cell it is stored in.
            TouchDownPointX = (RndRocks(RockNum).RockStartPosition.x * AreaWidthRocks) + CenterPointAllRocks.x - (AreaWidthRocks / 2) + Rnd() - 0.5
            TouchDownPointY = (RndRocks(RockNum).RockStartPosition.y * AreaWidthRocks) + CenterPointAllRocks.y - (AreaWidthRocks / 2) + Rnd() - 0.5

            ' Same column and row rounding as the user-rock pass, but applied straight to the
            ' stored fraction.
            temp1 = (((NumCellsRocks - 1) * RndRocks(RockNum).RockStartPosition.x) * NumCellsRocks) 'NumCellsRocks per row x # rows
            RockCellx2 = CLng(temp1) \ NumCellsRocks 'Give us the value without the remainder.

            temp1 = (NumCellsRocks * (NumCellsRocks - 1) * RndRocks(RockNum).RockStartPosition.y) 'NumCellsRocks per row x # rows
            RockCelly2 = CLng(temp1) \ NumCellsRocks 'Give us the value without the remainder.

            'Convert y rows to cell totals
            RockCelly2 = RockCelly2 * NumCellsRocks

            RockCellnum = RockCellx2 + RockCelly2
            If RockCellnum < 0 Then RockCellnum = 0
            If RockCellnum > NumCellsRocks * NumCellsRocks Then RockCellnum = NumCellsRocks * NumCellsRocks
            TotalCellRocks(RockCellnum) = TotalCellRocks(RockCellnum) + 1 'Add a rock to this grid total
            NumPointsInRockCell = TotalCellRocks(RockCellnum)
            If NumPointsInRockCell > NumPointsperCellRocks Then
                TotalCellRocks(RockCellnum) = NumPointsperCellRocks
            End If
            NumPointsInRockCell = TotalCellRocks(RockCellnum)
            AllRocks(RockCellnum, NumPointsInRockCell).RockStartPosition.x = TouchDownPointX
            AllRocks(RockCellnum, NumPointsInRockCell).RockStartPosition.z = TouchDownPointY
            AllRocks(RockCellnum, NumPointsInRockCell).RockScale = RndRocks(RockNum).RockScale
            ' Random heading over a full turn, in radians (2π times Rnd).
            AllRocks(RockCellnum, NumPointsInRockCell).RockRotation = 6.2831855! * Rnd()
            AllRocks(RockCellnum, NumPointsInRockCell).Enabled = True
            AllRocks(RockCellnum, NumPointsInRockCell).UserRockPointer = 0
        Next
    End Sub
    ''' <summary>
    ''' True when CellNum is the centre cell of the grid or one of its eight neighbours. The centre
    ''' uses the same rounding as rock placement with fraction 0.5. Example with N=10: 45\10=4 for
    ''' both axes, so the centre is cell 44 and the matches are 33–35, 43–45 and 53–55.
    ''' </summary>
    Public Function InCoreArea(ByRef CellNum As Integer) As Boolean
        Dim StartingCell As Integer
        Dim RockCellx2 As Integer = CLng((NumCellsRocks - 1) * 0.5 * NumCellsRocks) \ NumCellsRocks 'Give us the value without the remainder.

        Dim RockCelly2 As Integer = CLng(NumCellsRocks * (NumCellsRocks - 1) * 0.5) \ NumCellsRocks 'Give us the value without the remainder.

        'Convert y rows to cell totals
        RockCelly2 = RockCelly2 * NumCellsRocks

        StartingCell = RockCellx2 + RockCelly2

        If CellNum = StartingCell Or CellNum = StartingCell + 1 Or CellNum = StartingCell - 1 Or CellNum = StartingCell + NumCellsRocks Or CellNum = StartingCell + 1 + NumCellsRocks Or CellNum = StartingCell - 1 + NumCellsRocks Or CellNum = StartingCell - NumCellsRocks Or CellNum = StartingCell + 1 - NumCellsRocks Or CellNum = StartingCell - 1 - NumCellsRocks Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Sets the height of every placed rock to the highest of the three landscapes under it. Each
    ''' landscape is positioned at its start coordinates and rendered before GetHeight is sampled.
    ''' Each width is LandX * 256 and forms a square footprint from the landscape's start X and Z.
    ''' </summary>
    Public Sub Rock_Placement_Landheight()
        Dim HeightL0, HeightL1, HeightL2, X1, Z1 As Single
        Dim LandCount, RockCount, RockCellnum As Integer
        Dim HypotCountSave As Single
        Dim LandscapeScale As Single = 256

        'landstart is in world coords, and rocks are in landscape coords, so we have to convert.
        'world coords = landscapecoords * scale.COREWIDTH

        LandWidth0 = LandX(0) * LandscapeScale
        LandWidth1 = LandX(1) * LandscapeScale
        LandWidth2 = LandX(2) * LandscapeScale

        For LandCount = 0 To 2
            Land(LandCount).SetPosition(LandStartPositionX(LandCount), LandStartPositionY(LandCount), LandStartPositionZ(LandCount))
            Land(LandCount).Render()
        Next

        ' Runs over 0..N² inclusive to match the ReDim bound, and visits slots 1..count for each
        ' cell.
        For RockCellnum = 0 To NumCellsRocks * NumCellsRocks
            If TotalCellRocks(RockCellnum) > 100 Then HypotCountSave = 1.0
            For RockCount = 1 To TotalCellRocks(RockCellnum)
                X1 = AllRocks(RockCellnum, RockCount).RockStartPosition.x 'coords in terms of landscape scaling!
                Z1 = AllRocks(RockCellnum, RockCount).RockStartPosition.z

                HeightL0 = Land(0).GetHeight(X1, Z1)
                Dim X0, Z0, X2, Z2 As Single
                X0 = LandStartPositionX(0)
                Z0 = LandStartPositionZ(0)
                X2 = LandStartPositionX(0) + LandWidth0
                Z2 = LandStartPositionZ(0) + LandWidth0
                ' A height of exactly 0, or a point outside this landscape's square footprint, is
                ' replaced by -99999 so that this landscape loses every comparison below.
                If HeightL0 = 0 Or X1 < X0 Or X1 > X2 Or Z1 < Z0 Or Z1 > Z2 Then HeightL0 = -99999.0!

                'The heights are guides and only need to be placed proportionally
                'Second landscape
                HeightL1 = Land(1).GetHeight(X1, Z1)

                X0 = LandStartPositionX(1)
                Z0 = LandStartPositionZ(1)
                X2 = LandStartPositionX(1) + LandWidth1
                Z2 = LandStartPositionZ(1) + LandWidth1

                If HeightL1 = 0 Or X1 < X0 Or X1 > X2 Or Z1 < Z0 Or Z1 > Z2 Then HeightL1 = -99999.0!

                'Third landscape
                HeightL2 = Land(2).GetHeight(X1, Z1)
                X0 = LandStartPositionX(2)
                Z0 = LandStartPositionZ(2)
                X2 = LandStartPositionX(2) + LandWidth2
                Z2 = LandStartPositionZ(2) + LandWidth2
                If HeightL2 = 0 Or X1 < X0 Or X1 > X2 Or Z1 < Z0 Or Z1 > Z2 Then HeightL2 = -99999.0!

                ' Takes the strictly highest landscape. When no branch is true — for example when
                ' L0 equals L1 and L2 is not above both — y keeps its previous value, which is 0
                ' for rocks reset by the ReDim.
                If HeightL2 > HeightL1 And HeightL2 > HeightL0 Then
                    AllRocks(RockCellnum, RockCount).RockStartPosition.y = HeightL2
                ElseIf HeightL1 > HeightL0 Then
                    AllRocks(RockCellnum, RockCount).RockStartPosition.y = HeightL1
                ElseIf HeightL0 > HeightL1 Then
                    AllRocks(RockCellnum, RockCount).RockStartPosition.y = HeightL0
                End If

                ' User rocks keep their own copy of the position, so the new height is written
                ' back through the pointer.
                If AllRocks(RockCellnum, RockCount).UserRockPointer > 0 Then
                    UserRock1D(AllRocks(RockCellnum, RockCount).UserRockPointer).RockStartPosition.y = AllRocks(RockCellnum, RockCount).RockStartPosition.y
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Same height pass for boulders, but it positions, renders and compares only landscapes 0 and
    ''' 1. When both heights are equal, including both being -99999, y is left unchanged. All three
    ''' widths are still stored for later use by WhichLandCamera.
    ''' </summary>
    Public Sub Boulder_Placement_Landheight()
        Dim HeightL0, HeightL1, X1, Z1, X2, Z2 As Single
        Dim LandCount, RockCount As Integer
        Dim LandscapeScale As Single = 256

        'landstart is in world coords, and rocks are in landscape coords, so we have to convert.
        'world coords = landscapecoords * scale.COREWIDTH

        LandWidth0 = LandX(0) * LandscapeScale
        LandWidth1 = LandX(1) * LandscapeScale
        LandWidth2 = LandX(2) * LandscapeScale

        For LandCount = 0 To 1
            Land(LandCount).SetPosition(LandStartPositionX(LandCount), LandStartPositionY(LandCount), LandStartPositionZ(LandCount))
            Land(LandCount).Render()
        Next

        For RockCount = 1 To NumBoulders
            X1 = BoulderArray(RockCount).RockStartPosition.x 'coords in terms of landscape scaling!
            Z1 = BoulderArray(RockCount).RockStartPosition.z

            HeightL0 = Land(0).GetHeight(X1, Z1)
            Dim X0, Z0 As Single
            X0 = LandStartPositionX(0)
            Z0 = LandStartPositionZ(0)
            X2 = LandStartPositionX(0) + LandWidth0
            Z2 = LandStartPositionZ(0) + LandWidth0
            If HeightL0 = 0 Or X1 < X0 Or X1 > X2 Or Z1 < Z0 Or Z1 > Z2 Then HeightL0 = -99999.0!

            'The heights are guides and only need to be placed proportionally
            'Second landscape
            HeightL1 = Land(1).GetHeight(X1, Z1)

            X0 = LandStartPositionX(1)
            Z0 = LandStartPositionZ(1)
            X2 = LandStartPositionX(1) + LandWidth1
            Z2 = LandStartPositionZ(1) + LandWidth1

            If HeightL1 = 0 Or X1 < X0 Or X1 > X2 Or Z1 < Z0 Or Z1 > Z2 Then HeightL1 = -99999.0!

            If HeightL1 > HeightL0 Then
                BoulderArray(RockCount).RockStartPosition.y = HeightL1
            End If
            If HeightL0 > HeightL1 Then
                BoulderArray(RockCount).RockStartPosition.y = HeightL0
            End If

        Next
    End Sub

    ''' <summary>
    ''' Finds which landscape lies under the camera by the same highest-valid-height test. It uses
    ''' the current LandPosition values and the LandWidth values last stored, such as those set by
    ''' the placement routines. CLandCamera becomes 0, 1 or 2 only for a strict maximum; a tie or no
    ''' valid height leaves it at -1.
    ''' </summary>
    Public Sub WhichLandCamera()
        Dim HeightL0, HeightL1, HeightL2 As Single

        HeightL0 = Land(0).GetHeight(CameraLocation.x, CameraLocation.z)

        Dim X0, X2, Z0, Z2 As Single
        X0 = LandPositionX(0)
        Z0 = LandPositionZ(0)
        X2 = LandPositionX(0) + LandWidth0
        Z2 = LandPositionZ(0) + LandWidth0
        If HeightL0 = 0 Or CameraLocation.x < X0 Or CameraLocation.x > X2 Or CameraLocation.z < Z0 Or CameraLocation.z > Z2 Then HeightL0 = -99999.0!


        'The heights are guides and only need to be placed proportionally
        'Second landscape
        HeightL1 = Land(1).GetHeight(CameraLocation.x, CameraLocation.z)
        X0 = LandPositionX(1)
        Z0 = LandPositionZ(1)
        X2 = LandPositionX(1) + LandWidth1
        Z2 = LandPositionZ(1) + LandWidth1

        If HeightL1 = 0 Or CameraLocation.x < X0 Or CameraLocation.x > X2 Or CameraLocation.z < Z0 Or CameraLocation.z > Z2 Then HeightL1 = -99999.0!

        'Third landscape
        HeightL2 = Land(2).GetHeight(CameraLocation.x, CameraLocation.z)
        X0 = LandPositionX(2)
        Z0 = LandPositionZ(2)
        X2 = LandPositionX(2) + LandWidth2
        Z2 = LandPositionZ(2) + LandWidth2
        If HeightL2 = 0 Or CameraLocation.x < X0 Or CameraLocation.x > X2 Or CameraLocation.z < Z0 Or CameraLocation.z > Z2 Then HeightL2 = -99999.0!

        CLandCamera = -1
        If HeightL2 > HeightL1 And HeightL2 > HeightL0 Then
            CLandCamera = 2
        End If
        If HeightL1 > HeightL2 And HeightL1 > HeightL0 Then
            CLandCamera = 1
        End If
        If HeightL0 > HeightL2 And HeightL0 > HeightL1 Then
            CLandCamera = 0
        End If

        DrawLand = True
        ' With no landscape under the camera, land drawing is turned off only while the camera is
        ' below landscape 1's Y position.
        If CLandCamera = -1 Then
            NoLandCamera = True
            If CameraLocation.y < LandPositionY(1) Then DrawLand = False
        Else
            NoLandCamera = False
        End If
    End Sub
    ''' <summary>
    ''' Copies the time into P64Time and rebuilds its two second digits only when the whole-second
    ''' value changes and stays under 100. Format "00" pads the value, so 7 becomes "07", giving
    ''' Second1="7" and Second2="0". LastTime is updated on every call.
    ''' </summary>
    Public Sub Update_P64_Time_Structures(ByRef TimeSecs As Decimal)
        Dim TempX As String

        P64Time.SecondsD = TimeSecs
        P64Time.Seconds = P64Time.SecondsD
        If P64Time.LastTime <> P64Time.Seconds And P64Time.Seconds < 100 Then
            TempX = VB6.Format(P64Time.Seconds, "00")
            P64Time.Second1 = Right$(TempX, 1)
            P64Time.Second2 = Left$(TempX, 1)
        End If
        P64Time.LastTime = P64Time.Seconds
    End Sub
    ''' <summary>
    ''' Plays the path sounds by progress value sTime for each mission number. Each Play flag makes
    ''' its sound start only once, and nothing in this routine clears the flags. For mission 11,
    ''' sTime between 1.6 and 2 matches no case, so nothing changes in that range.
    ''' </summary>
    Public Sub Virtual_Movement_Sound()

        'Start the path movement sound if applicable
        If MissionNum <> 98 Then SndLanded.StopAudio()
        If OnPath = True Then
            Select Case MissionNum
                Case 11 'Apollo 11 lander
                    Select Case sTime
                        Case 1 To 1.6
                            If PlayPorch = False Then
                                Start_Play(SndOnthePorch)
                                SndDowntheLadder.StopAudio()
                                SndFootofLadder.StopAudio()
                                PlayPorch = True
                            End If
                        Case 2 To 3
                            If PlayDownLadder = False Then
                                Start_Play(SndDowntheLadder)
                                PlayDownLadder = True
                            End If
                            SndOnthePorch.StopAudio()
                        Case Is > 3
                            If PlayFootof = False Then
                                Start_Play(SndFootofLadder)
                                PlayFootof = True
                            End If
                            SndOnthePorch.StopAudio()
                            SndDowntheLadder.StopAudio()
                    End Select
                Case 12 'Apollo 12 lander
                    Select Case sTime
                        Case 2 To 3
                            If PlayDownLadder = False Then
                                Start_Play(SndDowntheLadder)
                                PlayDownLadder = True
                            End If
                        Case Is > 3
                            If PlayFootof = False Then
                                Start_Play(SndFootofLadder)
                                PlayFootof = True
                            End If
                            SndDowntheLadder.StopAudio()
                    End Select
                Case 15 'Apollo 17 LRV

                    Select Case sTime
                        Case 2 To 3
                            If PlayDownLadder = False Then
                                Start_Play(SndDowntheLadder)
                                PlayDownLadder = True
                            End If
                    End Select

            End Select
        Else 'Check for backtracking to surface. Lander only!
            ' Off the path, once sTime is above 0, the surface sound starts once, except on
            ' mission 98. Mission 11 also stops the foot-of-ladder sound.
            If sTime > 0 Then 'If sTime = 0 Then there is nothing to do yet!
                If MissionNum = 11 Then
                    SndFootofLadder.StopAudio()
                End If
                If PlaySurface = False And MissionNum <> 98 Then
                    Start_Play(SndSurface)
                    PlaySurface = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the shared field-of-view value into each enabled view. Views that are disabled keep
    ''' whatever value they held before.
    ''' </summary>
    Public Sub Update_View_Frustram()
        'This adjust the field of view for various views to visually open or contract space depending on lista values set in
        'the mission screen.

        If VirtualView1.Enabled = True Then VirtualView1.VVFrustram = VVFrustram
        If VirtualView2.Enabled = True Then VirtualView2.VVFrustram = VVFrustram
        If VirtualView3.Enabled = True Then VirtualView3.VVFrustram = VVFrustram

        If VirtualViewHelp1.Enabled = True Then VirtualViewHelp1.VVFrustram = VVFrustram
        If VirtualViewHelp2.Enabled = True Then VirtualViewHelp2.VVFrustram = VVFrustram

        If CockpitView3.Enabled = True Then CockpitView3.VVFrustram = VVFrustram

        If GroundView1.Enabled = True Then GroundView1.VVFrustram = VVFrustram

        If EVAView1.Enabled = True Then EVAView1.VVFrustram = VVFrustram

        If SpotView1.Enabled = True Then SpotView1.VVFrustram = VVFrustram


        If SpotView2.Enabled = True Then SpotView2.VVFrustram = VVFrustram
    End Sub
    ''' <summary>
    ''' Measures one digit in ScoreFont to find the text height, then draws five readouts along a
    ''' baseline at ScreenHeight - ChrHeight. They sit at fixed fractions of screen width starting
    ''' at 34%, all inside a single Begin/End text block.
    ''' </summary>
    Public Sub Draw_Info_Bar_Text_P66()
        'Writes the information bar that displays on each screen
        Dim s As String
        Dim ChrWidth, ChrHeight As Single
        Dim StartX, StartY, X, Y As Single

        Call Screen2DText.TextureFont_GetTextSize("0", ScoreFont, ChrWidth, ChrHeight) 'Assuming a constant font, only need to set size once.
        StartX = 0.0! * ScreenWidth
        StartY = ScreenHeight - 2 - ChrHeight
        X = ScreenWidth
        Y = ScreenHeight

        Screen2DText.Action_BeginText()

        s = LanguageStrings.AstrCmdVV & " " & VB6.Format(DescentSpeed, "###.0")
        Screen2DText.TextureFont_DrawText(s, 0.34! * ScreenWidth, StartY + 2, GREEN, ScoreFont)


        s = LanguageStrings.AstrVertV & " " & VB6.Format(VelocityR, "###.0")
        Screen2DText.TextureFont_DrawText(s, 0.48! * ScreenWidth, StartY + 2, GREEN, ScoreFont)

        s = LanguageStrings.AstrAlt & " " & VB6.Format(Altitude, "#####")
        Screen2DText.TextureFont_DrawText(s, 0.6! * ScreenWidth, StartY + 2, GREEN, ScoreFont)

        s = LanguageStrings.AstrFwdV & " " & VB6.Format(FwdVel, "####.0")
        Screen2DText.TextureFont_DrawText(s, 0.7! * ScreenWidth, StartY + 2, GREEN, ScoreFont)

        s = LanguageStrings.AstrFuel & " " & VB6.Format(PerFuel, "###.0")
        Screen2DText.TextureFont_DrawText(s, 0.82! * ScreenWidth, StartY + 2, GREEN, ScoreFont)

        Screen2DText.Action_EndText()


    End Sub
    ''' <summary>
    ''' Blacks out the bottom strip, then draws four lights side by side, each 8% of the screen
    ''' wide, ending at 32%, just left of the text. The first light is lit while PerFuel is below
    ''' 5.6; the other three follow the DSKY ALT, VEL and PROG flags.
    ''' </summary>
    Public Sub Draw_Info_Bar_Lights()
        Dim ChrWidth, ChrHeight As Single
        Dim StartX, StartY, X, Y, LightWidth As Single

        Call Screen2DText.TextureFont_GetTextSize("0", ScoreFont, ChrWidth, ChrHeight) 'Assuming a constant font, only need to set size once.
        StartX = 0.0! * ScreenWidth
        StartY = ScreenHeight - 2 - ChrHeight
        X = ScreenWidth
        Y = ScreenHeight
        LightWidth = 0.08! * ScreenWidth

        Screen2DImmediate.Action_Begin2D()

        Screen2DImmediate.Draw_FilledBox(StartX, StartY, X, Y, BLACK)

        If PerFuel < 5.6! Then
            Screen2DImmediate.Draw_Texture(TexDesQty, 0, StartY, LightWidth, ScreenHeight)
        Else
            Screen2DImmediate.Draw_Texture(TexDesQtyoff, 0, StartY, LightWidth, ScreenHeight)
        End If

        'Drawtexture left,top,right,bottom colors

        If DSKY.DSKY_Light_ALT = True Then
            Screen2DImmediate.Draw_Texture(TexDSKYALT, LightWidth, StartY, LightWidth * 2, ScreenHeight)
        Else
            Screen2DImmediate.Draw_Texture(TexDSKYALToff, LightWidth, StartY, LightWidth * 2, ScreenHeight)
        End If

        If DSKY.DSKY_Light_VEL = True Then
            Screen2DImmediate.Draw_Texture(TexDSKYVEL, LightWidth * 2, StartY, LightWidth * 3, ScreenHeight)
        Else
            Screen2DImmediate.Draw_Texture(TexDSKYVELoff, LightWidth * 2, StartY, LightWidth * 3, ScreenHeight)
        End If

        If DSKY.DSKY_Light_PROG = True Then
            Screen2DImmediate.Draw_Texture(TexDSKYPROG, LightWidth * 3, StartY, LightWidth * 4, ScreenHeight)
        Else
            Screen2DImmediate.Draw_Texture(TexDSKYPROGoff, LightWidth * 3, StartY, LightWidth * 4, ScreenHeight)
        End If

        Screen2DImmediate.Action_End2D()

    End Sub
    ''' <summary>
    ''' Switches to SpotView1 and sets an orbit distance plus vertical and horizontal angles in
    ''' degrees, with mission 98 placed twice as far away. Multiplying by π/180 converts the angles
    ''' to radians before the camera is moved around CameraLookAtPoint.
    ''' </summary>
    Public Sub Set_Score_View()
        Change_View(SpotView1)
        CurrentView.TextDisplay = 3
        SpotView1.TextDisplay = 3
        If MissionNum = 98 Then
            PovR = 800
            PovV = -20
            PovH = 180
        Else
            PovR = 400
            PovV = -12
            PovH = 180
        End If
        ChaseVector = Math.MoveAroundPoint(CameraLookAtPoint, PovR, PovH * 0.017453292!, PovV * 0.017453292!)
        Camera.SetPosition(ChaseVector.x, ChaseVector.y, ChaseVector.z)
    End Sub
    Public Sub Draw_RCS_Particle()
    End Sub
    ''' <summary>
    ''' Subtracts field by field, with one borrow from seconds into minutes and one from minutes
    ''' into hours. Example: 1:02:05 minus 0:59:30 gives 1, -57, -25, then 1, -58, 35, then 0, 2,
    ''' 35. It then splits the result into display digits, with hours padded to three digits by
    ''' "000".
    ''' </summary>
    Public Function Subtract_Time_Structures(ByRef TimeStructure1 As Global_Renamed.TimeBreak, ByRef TimeStructure2 As Global_Renamed.TimeBreak) As Global_Renamed.TimeBreak

        Dim HourString, MinuteString, SecondsString, SecondsStringH As String
        Dim result As TimeBreak

        result.Hours = TimeStructure1.Hours - TimeStructure2.Hours
        result.Minutes = TimeStructure1.Minutes - TimeStructure2.Minutes
        result.Seconds = TimeStructure1.Seconds - TimeStructure2.Seconds

        If result.Seconds < 0 Then
            result.Seconds = result.Seconds + 60
            result.Minutes = result.Minutes - 1
        End If
        If result.Minutes < 0 Then
            result.Minutes = result.Minutes + 60
            result.Hours = result.Hours - 1
        End If

        SecondsStringH = VB6.Format(result.Seconds, ".00")
        result.SecondH1 = Right(SecondsStringH, 1)
        result.SecondH2 = Left(SecondsStringH, 1)

        SecondsString = VB6.Format(result.Seconds, "00")
        result.Second1 = Right(SecondsString, 1)
        result.Second2 = Left(SecondsString, 1)

        MinuteString = VB6.Format(result.Minutes, "00")
        result.Minute1 = Right(MinuteString, 1)
        result.Minute2 = Left(MinuteString, 1)

        HourString = VB6.Format(result.Hours, "000")
        result.Hour1 = Right(HourString, 1)
        result.Hour2 = Mid(HourString, 2, 1)
        result.Hour3 = Left(HourString, 1)

        result.SecondsD = result.Seconds
        result.LastTime = result.Seconds
        Subtract_Time_Structures = result
    End Function

    ''' <summary>
    ''' Switches to ascent: it clears landing, contact and score state, loads ascent fuel and APS
    ''' thrust at full throttle, enables the particle emitter and, when sound is on, starts the
    ''' separation and engine sounds.
    ''' </summary>
    Public Sub Fire_Ascent()
        'Fires the staged ascent rocket
        AscentMode = True
        Staged = True
        Landed = False
        KillEngine = False
        DescentSpeed = 8000

        AutoThrottle = True
        Particles.SetEmitterEnable(PartEmmitNum, True)
        LandingPoint = 0
        StartScorePoint = 0
        TouchPoint = 0
        TouchPoint2 = 0
        Nextime = 0
        ScoreOn = False
        ContactLight = False
        timeElapsed = 0
        ReplayCount = 1

        TotalTime = 0 'For now take this off to include descent time as well
        TimeOfIgnition = MissionTime
        RequestedHeading = 3.1415927! 'This is a desired angle, not the actual angle.
        InitialHeading = 3.1415927!

        LandHeightFixed = False
        EVAStarted = False

        ScoreView.TextDisplay = 1
        ScoreView.Enabled = False
        LandingSpot = ZeroVector
        Main_Display.TimerAverage.Enabled = True

        Fuel = AscentFuel
        LEMthrust = APSThrust
        PThrust = 1!
        PThrustR = 1!

        If Soundit = True Then
            Start_Play(SndSeparate)
            Start_Play(SndDPSEngine)
        End If
        Particles.ResetEmitter(PartEmmitNum) 'Very important after loading
        Particles.Enable(True)

        ' Transforms the local point one unit up on the pivot into world space and normalizes it.
        ' The result is then added once to the ascent velocity.
        Dim Vector3 As TV_3DVECTOR = CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0.0!, 1, 0.0!))
        Vector3 = Math.VNormalize(Vector3)

        'Create some force to throw the particles away from the lander
        AscentState.vx = AscentState.vx + Vector3.x * 1
        AscentState.vY = AscentState.vY + Vector3.y * 1
        AscentState.vZ = AscentState.vZ + Vector3.z * 1

    End Sub
    ''' <summary>
    ''' Loads descent fuel and DPS thrust at 10% throttle. The separation sound plays only when
    ''' sound is on and the vehicle is already staged.
    ''' </summary>
    Public Sub Fire_Descent()
        'Fires the main descent rocket

        KillEngine = False
        UllageBurnX = False

        AutoThrottle = True
        Main_Display.TimerAverage.Enabled = True
        Fuel = DescentFuel
        LEMthrust = DPSThrust
        PThrust = 0.1!
        PThrustR = 0.1!

        If Soundit = True Then If Staged = True Then Start_Play(SndSeparate)
    End Sub
    ''' <summary>
    ''' Draws the up or down switch texture scaled to the screen by WidthFact and HeightFact, with
    ''' textalpha passed for all four colour arguments. A disabled switch, or a SwitchOn value other
    ''' than 0 or 1, draws nothing.
    ''' </summary>
    Public Sub Draw_a_Switch_2Pos(ByRef Switchpos As InstrumentPositions, ByRef textalpha As Integer)
        If Switchpos.Enabled = False Then Exit Sub
        Select Case Switchpos.SwitchOn
            Case 1 'Up
                Screen2DImmediate.Draw_Texture(TexSwitchUp, Switchpos.left_Renamed * WidthFact, Switchpos.top * HeightFact, Switchpos.Right_Renamed * WidthFact, Switchpos.Bottom * HeightFact, textalpha, textalpha, textalpha, textalpha)
            Case 0 'Down
                Screen2DImmediate.Draw_Texture(TexSwitchDown, Switchpos.left_Renamed * WidthFact, Switchpos.top * HeightFact, Switchpos.Right_Renamed * WidthFact, Switchpos.Bottom * HeightFact, textalpha, textalpha, textalpha, textalpha)
        End Select
    End Sub
    ''' <summary>
    ''' Three-position form: SwitchOn 2, 1 and 0 map to up, middle and down, and any other value
    ''' draws nothing.
    ''' </summary>
    Public Sub Draw_a_Switch_3Pos(ByRef Switchpos As InstrumentPositions, ByRef textalpha As Integer)
        If Switchpos.Enabled = False Then Exit Sub
        Select Case Switchpos.SwitchOn
            Case 2 'Up
                Screen2DImmediate.Draw_Texture(TexSwitchUp, Switchpos.left_Renamed * WidthFact, Switchpos.top * HeightFact, Switchpos.Right_Renamed * WidthFact, Switchpos.Bottom * HeightFact, textalpha, textalpha, textalpha, textalpha)
            Case 1 'Middle
                Screen2DImmediate.Draw_Texture(TexSwitchMiddle, Switchpos.left_Renamed * WidthFact, Switchpos.top * HeightFact, Switchpos.Right_Renamed * WidthFact, Switchpos.Bottom * HeightFact, textalpha, textalpha, textalpha, textalpha)
            Case 0 'Down
                Screen2DImmediate.Draw_Texture(TexSwitchDown, Switchpos.left_Renamed * WidthFact, Switchpos.top * HeightFact, Switchpos.Right_Renamed * WidthFact, Switchpos.Bottom * HeightFact, textalpha, textalpha, textalpha, textalpha)

        End Select
    End Sub

    ''' <summary>
    ''' Sets roll and pitch targets from the sum of velocity and ship angle, converted from degrees
    ''' to radians and clamped to ±0.6981317 rad (40°). Example: LatVel 10 and ShipA.z 5 give -15°,
    ''' which is -0.2618 rad and within the limit. The yaw target is π minus RequestedHeading.
    ''' </summary>
    Public Sub P66_Rate_Nulling_Routine()
        'This is a program to kill the rotation created in P66.
        Dim LimitAttitude As Single

        LimitAttitude = 2.0!

        'Roll
        AngVelRoll.FinalAngleRequested = -(LatVel + AscentState.ShipA.z) * 0.017453292!

        If AngVelRoll.FinalAngleRequested < -0.6981317! Then AngVelRoll.FinalAngleRequested = -0.6981317!
        If AngVelRoll.FinalAngleRequested > 0.6981317! Then AngVelRoll.FinalAngleRequested = 0.6981317!

        'Pitch
        AngVelPitch.FinalAngleRequested = (FwdVel + AscentState.ShipA.x) * 0.017453292!

        If AngVelPitch.FinalAngleRequested < -0.6981317! Then AngVelPitch.FinalAngleRequested = -0.6981317!
        If AngVelPitch.FinalAngleRequested > 0.6981317! Then AngVelPitch.FinalAngleRequested = 0.6981317!

        'Yaw
        RCSMaxProgramAngVel = 0.06981317

        AngVelYaw.FinalAngleRequested = 3.1415927! - RequestedHeading

    End Sub
End Module
