' Per-frame developer controls read the keyboard and mouse to adjust scene layout, and writer and
' reader routines persist it in the mission folder. The layout covers the scale and position of
' three terrain pieces and a site mesh, the surveyor pose, hand-placed rocks and boulders, and the
' rotation and scale of the 26 moon pieces. State such as the selected land, the active function,
' the increments, the rock size and the mode flags lives in module-level fields, so it carries
' over from one frame to the next. Toggle and write keys are debounced through
' Main_Display.TimerKeyPress: they act only while that timer is disabled, and then they enable it.
' The O and U keys call the writers, which save to Mission_Scenery.ini, the .sit flight file or
' the binary .el3 files. The rock and boulder writers save a count followed by only the enabled
' records, and that is the layout the two readers expect.
Imports MTV3D65

''' <summary>
''' All members are shared module-wide, so the values set by one frame's handler are still there
''' when the next frame's handler runs.
''' </summary>
Module DeveloperModule

    ''' <summary>
    ''' True in boulder mode (U key), false in rock mode (Y or T keys). It chooses between
    ''' BoulderArray and the AllRocks/UserRock1D pair for placing, deleting and writing.
    ''' </summary>
    Dim Boulderset As Boolean

    Dim DeveloperInvert As Boolean

    ''' <summary>
    ''' Base scale for new rocks and boulders. It is set to 1, 0.3 or 0.05 by the U, Y and T keys,
    ''' and the minus and equals keys change it in proportion to itself.
    ''' </summary>
    Dim DeveloperSize As Single

    Public LandChangeNum As Integer

    ''' <summary>
    ''' Per-frame step for the surveyor editor, in world units for moves and in degrees for
    ''' rotations. Each press of minus or equals changes it by 0.001, and nothing keeps it above
    ''' zero, so a negative value swaps the directions of Up and Down.
    ''' </summary>
    Dim DeveloperInc As Single

    ''' <summary>
    ''' Horizontal size of each land selection (index 0-3). SetScale divides it by
    ''' LandInfo().Chunks, so it is the total extent and not the per-chunk scale.
    ''' </summary>
    Public LandX(3) As Single

    Public LandZ(3) As Single

    ''' <summary>
    ''' Vertical scale of each land selection. It is passed to SetScale unchanged.
    ''' </summary>
    Public LandY(3) As Single

    Public LandPositionX(3) As Single

    Public LandPositionY(3) As Single

    Public LandPositionZ(3) As Single

    ''' <summary>
    ''' Editable origin of each land selection. Index 3 is copied from MoonPiece25Location on every
    ''' frame, so it always matches the site mesh.
    ''' </summary>
    Public LandStartPositionX(3) As Single

    Public LandStartPositionY(3) As Single

    Public LandStartPositionZ(3) As Single

    Public LandTrans(3) As Single

    ''' <summary>
    ''' Move step per land selection. Moves use it directly on X/Z, and divided by 100 for land
    ''' pieces on Y.
    ''' </summary>
    Public LandMoveIncrement(3) As Single

    ''' <summary>
    ''' Divisor for scale steps per land selection, clamped at 1 or above by the equals key. A
    ''' larger value gives finer scaling.
    ''' </summary>
    Public ScaleIncrement(3) As Single

    ''' <summary>
    ''' Active land function: 1 = scale X-Z, 2 = scale Y, 3 = move X/Z, 4 = move Y. The J key cycles
    ''' it from 1 to 4.
    ''' </summary>
    Public LandFunction As Integer

    ''' <summary>
    ''' Active surveyor function: 0-2 rotate about X/Y/Z, 3-5 move along X/Y/Z. The J key cycles it.
    ''' </summary>
    Public SurveyorFunction As Integer

    ''' <summary>
    ''' Randomised scale of the most recent placement. It is kept at the module level but is
    ''' recalculated on every placement.
    ''' </summary>
    Dim DeveloperRNValue As Single

    ''' <summary>
    ''' Runs once per frame while land editing is active. It shows the current selection and
    ''' function, handles the increment keys, then applies arrow-key changes to the selected piece
    ''' and reapplies the terrain scales.
    ''' </summary>
    Public Sub Developer_Land_Movement()


        Dim DeveloperFunctionName As String = ""

        Dim HeightCodeFixSize As String
        Dim DeveloperMovementAmount As Single

        ' The overlay shows the selection number, so the developer can tell which piece the arrow
        ' keys will change.
        ScreenBufSimple("Current Land " & LandChangeNum.ToString, &HFFFF0000)

        Select Case LandFunction
            Case 1
                DeveloperFunctionName = "Scale X-Z"
            Case 2
                DeveloperFunctionName = "Scale Y"
            Case 3
                DeveloperFunctionName = "Move X/Z"
            Case 4
                DeveloperFunctionName = "Move Y"
        End Select

        ScreenBufSimple("Function " & DeveloperFunctionName, &HFF0000FF)

        ' The step is 1 by default, 0.01 with left shift and 0.1 with left control. Control is
        ' checked after shift, so it wins when both are held.
        DeveloperMovementAmount = 1

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT) Then
            DeveloperMovementAmount = 0.01
        End If


        HeightCodeFixSize = ""

        ' Control+L reloads the three terrain height files (when TestTerrainFix is set) and then
        ' runs Land_Height_Fix. It is checked on every frame with no debounce, so the reload
        ' repeats for as long as the keys are held.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTCONTROL) Then
            DeveloperMovementAmount = 0.1

            If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_L) Then

                If TestTerrainFix Then
                    HeightCodeFixSize = "High"
                    ' The file names are built as Land + "High" + index + ".hto" under the mission
                    ' folder, one file for each of Land(0) to Land(2).
                    Land(0).LoadTerrainData(MainPath & "\Missions\" & Mission & "\Land" & HeightCodeFixSize & "0.hto")
                    Land(1).LoadTerrainData(MainPath & "\Missions\" & Mission & "\Land" & HeightCodeFixSize & "1.hto")
                    Land(2).LoadTerrainData(MainPath & "\Missions\" & Mission & "\Land" & HeightCodeFixSize & "2.hto")

                End If

                Land_Height_Fix()

            End If

        End If

        ' Minus and equals change the step size of the selected piece and then leave the sub.
        ' During that frame no selection change, movement or SetScale takes place.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_MINUS) Then

            Select Case LandFunction

                ' For scaling, minus raises the divisor, which makes each scale step smaller.
                ' Example: with ScaleIncrement 10, one Up press removes LandX/10, and with 11 it
                ' removes LandX/11.
                Case 1, 2
                    ScaleIncrement(LandChangeNum) += 1
                    ScreenBufSimple("Scale Increment " & ScaleIncrement(LandChangeNum).ToString, &HFF00FF00)


                ' For moving, minus lowers the move step. Nothing clamps it, so it can reach zero
                ' or go negative, which reverses the arrow directions.
                Case 3, 4
                    LandMoveIncrement(LandChangeNum) -= 1
                    ScreenBufSimple("Move Increment " & LandMoveIncrement(LandChangeNum).ToString, &HFF00FF00)

            End Select

            Exit Sub

        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_EQUALS) Then

            Select Case LandFunction

                Case 1, 2
                    ' The divisor is held at 1 or above, so one scale step never removes more than
                    ' the whole current size (with a step of 1).
                    If ScaleIncrement(LandChangeNum) > 1 Then ScaleIncrement(LandChangeNum) -= 1
                    ScreenBufSimple("Scale Increment " & ScaleIncrement(LandChangeNum).ToString, &HFF00FF00)


                Case 3, 4
                    LandMoveIncrement(LandChangeNum) += 1
                    ScreenBufSimple("Move Increment " & LandMoveIncrement(LandChangeNum).ToString, &HFF00FF00)

            End Select

            Exit Sub

        End If


        ' The selection advances only when the debounce timer is off, and it wraps from 5 back to
        ' 0. The indices run 0-3 for land and 4-5 for the moon.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_I) And Not Main_Display.TimerKeyPress.Enabled Then
            LandChangeNum += 1
            If LandChangeNum = 6 Then
                LandChangeNum = 0
            End If
            Main_Display.TimerKeyPress.Enabled = True
        End If

        ' Selections 4 and 5 only set DeveloperRotateMoon and skip all land handling.
        ' Developer_Rotate_Moon tests for the same values, 4 and 5. Any other selection clears
        ' DeveloperRotateMoon to 0.
        Select Case LandChangeNum


            Case 4
                DeveloperRotateMoon = 4
            Case 5
                DeveloperRotateMoon = 5

            Case Else

                DeveloperRotateMoon = 0

                ' J cycles LandFunction from 1 to 4, and O writes the selected piece's position
                ' and scale to the scenery INI. Both are debounced by the timer.
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_J) And Not Main_Display.TimerKeyPress.Enabled Then
                    LandFunction += 1
                    If LandFunction > 4 Then
                        LandFunction = 1
                    End If
                    Main_Display.TimerKeyPress.Enabled = True
                End If

                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_O) And Not Main_Display.TimerKeyPress.Enabled Then
                    Developer_Write_Land_Position()
                    Main_Display.TimerKeyPress.Enabled = True
                End If


                ' Up shrinks scale or moves toward negative X. The exceptions are the site mesh in
                ' move-Y mode, which Up raises, and the site mesh in scale-Y mode, where Up adds a
                ' fixed 0.00001 to M25Scale.
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_UP) Then
                    Select Case LandFunction


                        Case 1
                            ' The scale step is proportional to the current size. Example: LandX
                            ' 1000, step 1, ScaleIncrement 10 gives 1000 - 1*1000/10 = 900. With
                            ' shift (0.01) the result is 990. Results below zero are clamped to 0.
                            LandX(LandChangeNum) -= (DeveloperMovementAmount * LandX(LandChangeNum)) / ScaleIncrement(LandChangeNum)
                            If LandX(LandChangeNum) < 0 Then LandX(LandChangeNum) = 0
                            LandZ(LandChangeNum) -= (DeveloperMovementAmount * LandZ(LandChangeNum)) / ScaleIncrement(LandChangeNum)
                            If LandZ(LandChangeNum) < 0 Then LandZ(LandChangeNum) = 0
                        Case 2
                            If LandChangeNum = 3 Then
                                M25Scale = M25Scale + 0.00001
                            Else
                                ' Abs keeps the Y step downward even if LandY were negative. The
                                ' result is then clamped at 0.
                                LandY(LandChangeNum) -= (DeveloperMovementAmount * System.Math.Abs((LandY(LandChangeNum) / ScaleIncrement(LandChangeNum))))
                                If LandY(LandChangeNum) < 0 Then LandY(LandChangeNum) = 0
                            End If
                        Case 3
                            If LandChangeNum = 3 Then
                                ' The site mesh moves by updating MoonPiece25Location rather than
                                ' calling SetPosition, and index 3 of the start arrays mirrors the
                                ' new value.
                                MoonPiece25Location.x -= (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                LandStartPositionX(3) = MoonPiece25Location.x
                            Else
                                LandStartPositionX(LandChangeNum) -= (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                Land(LandChangeNum).SetPosition(LandStartPositionX(LandChangeNum), LandStartPositionY(LandChangeNum), LandStartPositionZ(LandChangeNum))
                            End If
                        Case 4
                            If LandChangeNum = 3 Then
                                MoonPiece25Location.y += (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                LandStartPositionY(3) = MoonPiece25Location.y
                            Else
                                ' For land pieces, vertical moves use a hundredth of the move
                                ' step. Example: increment 5, step 1 gives 5/100 = 0.05 per frame.
                                ' Abs fixes Up as downward even if the increment is negative.
                                LandStartPositionY(LandChangeNum) -= DeveloperMovementAmount * System.Math.Abs(LandMoveIncrement(LandChangeNum)) / 100
                                Land(LandChangeNum).SetPosition(LandStartPositionX(LandChangeNum), LandStartPositionY(LandChangeNum), LandStartPositionZ(LandChangeNum))
                            End If
                    End Select
                End If

                ' Down mirrors Up: it grows scale, moves toward positive X, lowers the site mesh
                ' or raises a land piece. For the site mesh in scale-Y mode it subtracts 0.00001
                ' from M25Scale.
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_DOWN) Then
                    Select Case LandFunction


                        Case 1
                            LandX(LandChangeNum) += (DeveloperMovementAmount * LandX(LandChangeNum)) / ScaleIncrement(LandChangeNum)
                            If LandX(LandChangeNum) < 0 Then LandX(LandChangeNum) = 0
                            LandZ(LandChangeNum) += (DeveloperMovementAmount * LandZ(LandChangeNum)) / ScaleIncrement(LandChangeNum)
                            If LandZ(LandChangeNum) < 0 Then LandZ(LandChangeNum) = 0
                        Case 2
                            If LandChangeNum = 3 Then
                                M25Scale = M25Scale - 0.00001
                            Else
                                ' Unlike the Up branch, this Y step uses the signed value rather
                                ' than Abs. The result is clamped at 0 in the same way.
                                LandY(LandChangeNum) += (DeveloperMovementAmount * LandY(LandChangeNum)) / ScaleIncrement(LandChangeNum)
                                If LandY(LandChangeNum) < 0 Then LandY(LandChangeNum) = 0
                            End If
                        Case 3
                            If LandChangeNum = 3 Then
                                MoonPiece25Location.x += (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                LandStartPositionX(3) = MoonPiece25Location.x
                            Else
                                LandStartPositionX(LandChangeNum) += (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                Land(LandChangeNum).SetPosition(LandStartPositionX(LandChangeNum), LandStartPositionY(LandChangeNum), LandStartPositionZ(LandChangeNum))
                            End If
                        Case 4
                            If LandChangeNum = 3 Then
                                MoonPiece25Location.y -= (DeveloperMovementAmount * System.Math.Abs(LandMoveIncrement(LandChangeNum)))
                                LandStartPositionY(3) = MoonPiece25Location.y
                            Else
                                LandStartPositionY(LandChangeNum) += DeveloperMovementAmount * System.Math.Abs(LandMoveIncrement(LandChangeNum)) / 100
                                Land(LandChangeNum).SetPosition(LandStartPositionX(LandChangeNum), LandStartPositionY(LandChangeNum), LandStartPositionZ(LandChangeNum))
                            End If
                    End Select
                End If

                ' Left and right act only in move X/Z mode and shift the selection along Z.
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFT) Then
                    Select Case LandFunction
                        Case 3
                            If LandChangeNum = 3 Then
                                MoonPiece25Location.z -= (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                LandStartPositionZ(3) = MoonPiece25Location.z
                            Else
                                LandStartPositionZ(LandChangeNum) -= (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                Land(LandChangeNum).SetPosition(LandStartPositionX(LandChangeNum), LandStartPositionY(LandChangeNum), LandStartPositionZ(LandChangeNum))
                            End If
                    End Select
                End If

                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RIGHT) Then
                    Select Case LandFunction
                        Case 3
                            If LandChangeNum = 3 Then
                                MoonPiece25Location.z += (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                LandStartPositionZ(3) = MoonPiece25Location.z
                            Else
                                LandStartPositionZ(LandChangeNum) += (DeveloperMovementAmount * LandMoveIncrement(LandChangeNum))
                                Land(LandChangeNum).SetPosition(LandStartPositionX(LandChangeNum), LandStartPositionY(LandChangeNum), LandStartPositionZ(LandChangeNum))
                            End If
                    End Select
                End If

                ' Copying the site mesh location back into index 3 on every frame lets
                ' Developer_Write_Land_Position save its current place like any other selection.
                LandStartPositionX(3) = MoonPiece25Location.x
                LandStartPositionY(3) = MoonPiece25Location.y
                LandStartPositionZ(3) = MoonPiece25Location.z

                ' Scale is reapplied to all three land pieces on every frame, not only the
                ' selected one. X and Z are divided by each piece's chunk count. Example: LandX
                ' 1200 with 4 chunks gives SetScale x = 300.
                Land(0).SetScale(LandX(0) / Convert.ToSingle(LandInfo(0).Chunks), LandY(0), LandZ(0) / Convert.ToSingle(LandInfo(0).Chunks))
                Land(1).SetScale(LandX(1) / Convert.ToSingle(LandInfo(1).Chunks), LandY(1), LandZ(1) / Convert.ToSingle(LandInfo(1).Chunks))
                Land(2).SetScale(LandX(2) / Convert.ToSingle(LandInfo(2).Chunks), LandY(2), LandZ(2) / Convert.ToSingle(LandInfo(2).Chunks))
        End Select

    End Sub

    ''' <summary>
    ''' Saves the selected land's start position and X/Y/Z scale into Mission_Scenery.ini, and also
    ''' saves the site mesh scale.
    ''' </summary>
    Public Sub Developer_Write_Land_Position()

        Dim DeveloperProfileItem As String = ""
        Dim DeveloperProfileFilePath As String = ""
        Dim DeveloperProfileSection As String = ""
        Dim DeveloperProfileSectionText As String = ""
        Dim DeveloperWriteLand As Integer
        Dim DeveloperChangeLand As Integer
        ' Only slots 1-3 are filled. DeveloperWriteLand is fixed at 1, so the values always go to
        ' the "Landscape Position High" section.
        Dim SectionName(3) As String

        SectionName(1) = "Landscape Position High"
        SectionName(2) = "Landscape Position Medium"
        SectionName(3) = "Landscape Position Low"

        DeveloperProfileFilePath = MainPath & "\Missions\" & Mission & "\Mission_Scenery.ini"

        DeveloperChangeLand = LandChangeNum

        DeveloperWriteLand = 1
        DeveloperProfileSection = SectionName(DeveloperWriteLand)


        ' The item keys carry the land index as a suffix, for example "LandPositionX 2", so each
        ' piece has its own keys in the shared section.
        DeveloperProfileItem = "LandPositionX " + DeveloperChangeLand.ToString
        DeveloperProfileSectionText = LandStartPositionX(DeveloperChangeLand).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "LandPositionY " + DeveloperChangeLand.ToString
        DeveloperProfileSectionText = LandStartPositionY(DeveloperChangeLand).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "LandPositionZ " + DeveloperChangeLand.ToString
        DeveloperProfileSectionText = LandStartPositionZ(DeveloperChangeLand).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "LandX " + DeveloperChangeLand.ToString
        DeveloperProfileSectionText = LandX(DeveloperChangeLand).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "LandY " + DeveloperChangeLand.ToString
        DeveloperProfileSectionText = LandY(DeveloperChangeLand).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "LandZ " + DeveloperChangeLand.ToString
        DeveloperProfileSectionText = LandZ(DeveloperChangeLand).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        ' M25Scale is written to the "Landscape" section on every save, whichever land is
        ' selected.
        DeveloperProfileSection = "Landscape"

        DeveloperProfileItem = "Site Mesh Scale"
        DeveloperProfileSectionText = M25Scale.ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        Program_Message("Land Positions Written", 2000, &HFF000000, &HFFFF0000)

    End Sub

    ''' <summary>
    ''' Runs once per frame while surveyor editing is active. Minus and equals change the step, J
    ''' cycles among six functions, O saves, and Up and Down apply the step to the chosen rotation
    ''' or coordinate.
    ''' </summary>
    Public Sub Developer_Position_Surveyor()

        Dim FunctionName As String = ""

        ' The step changes by 0.001 on every frame the key is held, with no debounce, so holding
        ' the key keeps changing it.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_MINUS) Then
            DeveloperInc -= 0.001
            ScreenBuf("Increment = ", DeveloperInc, -1, -1, &HFF000000, 0, 0)
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_EQUALS) Then
            DeveloperInc += 0.001
            ScreenBuf("Increment = ", DeveloperInc, -1, -1, &HFF000000, 0, 0)
        End If

        ' SurveyorFunction wraps from 5 back to 0. The timer interval is set to 500 ms here, so
        ' function changes have a longer debounce.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_J) And Not Main_Display.TimerKeyPress.Enabled Then
            SurveyorFunction += 1
            If SurveyorFunction = 6 Then
                SurveyorFunction = 0
            End If
            Main_Display.TimerKeyPress.Interval = 500
            Main_Display.TimerKeyPress.Enabled = True
        End If

        Select Case SurveyorFunction

            Case 0
                FunctionName = "RotateX"
            Case 1
                FunctionName = "RotateY"
            Case 2
                FunctionName = "RotateZ"
            Case 3
                FunctionName = "Move X"
            Case 4
                FunctionName = "Move Y"
            Case 5
                FunctionName = "Move Z"

        End Select

        ScreenBuf("Function", FunctionName, "", -1, &HFF000000, 0, 0)

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_O) And Not Main_Display.TimerKeyPress.Enabled Then
            Developer_Write_Surveyor_Position()
            Main_Display.TimerKeyPress.Enabled = True
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_UP) Then

            Select Case SurveyorFunction
                Case 0
                    ' Rotations take the step in degrees and convert it to radians. Example: step
                    ' 0.5 gives 0.5*PI/180 ≈ 0.00873 rad per frame.
                    SurveyorPosition.RotateX += DeveloperInc * (PI / 180)
                Case 1
                    SurveyorPosition.RotateY += DeveloperInc * (PI / 180)
                Case 2
                    SurveyorPosition.RotateZ += DeveloperInc * (PI / 180)
                Case 3
                    SurveyorPosition.x += DeveloperInc
                Case 4
                    SurveyorPosition.y += DeveloperInc
                Case 5
                    SurveyorPosition.Z += DeveloperInc
            End Select

        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_DOWN) Then
            Select Case SurveyorFunction

                Case 0
                    SurveyorPosition.RotateX -= DeveloperInc * (PI / 180)
                Case 1
                    SurveyorPosition.RotateY -= DeveloperInc * (PI / 180)
                Case 2
                    SurveyorPosition.RotateZ -= DeveloperInc * (PI / 180)
                Case 3
                    SurveyorPosition.x -= DeveloperInc
                Case 4
                    SurveyorPosition.y -= DeveloperInc
                Case 5
                    SurveyorPosition.Z -= DeveloperInc
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Saves the surveyor position and rotation to the "Surveyor High" section of the mission's
    ''' .sit file, which is named after FlightFileName.
    ''' </summary>
    Public Sub Developer_Write_Surveyor_Position()

        Dim DeveloperProfileItem As String = ""
        Dim DeveloperProfileFilePath As String = ""
        Dim DeveloperProfileSection As String = ""
        Dim DeveloperProfileSectionText As String = ""


        DeveloperProfileFilePath = MainPath & "\Missions\" & Mission & "\" & FlightFileName & ".sit"
        DeveloperProfileSection = "Surveyor High"
        DeveloperProfileItem = "Surveyor X"
        DeveloperProfileSectionText = SurveyorPosition.x.ToString
        'write surveyor information
        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "Surveyor Y"
        DeveloperProfileSectionText = SurveyorPosition.y.ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "Surveyor Z"
        DeveloperProfileSectionText = SurveyorPosition.Z.ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "Surveyor RotateX"
        ' Rotations are stored as radians multiplied by 1000. Example: RotateX 0.0175 rad is
        ' written as "17.5". Code that loads them must divide by 1000.
        DeveloperProfileSectionText = (1000 * SurveyorPosition.RotateX).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "Surveyor RotateY"
        DeveloperProfileSectionText = (1000 * SurveyorPosition.RotateY).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)

        DeveloperProfileItem = "Surveyor RotateZ"
        DeveloperProfileSectionText = (1000 * SurveyorPosition.RotateZ).ToString

        ProfileSaveItem(DeveloperProfileSection, DeveloperProfileItem, DeveloperProfileSectionText, DeveloperProfileFilePath)


        Program_Message("Surveyor Positions Written", 2000, &HFF000000, &HFFFF0000)

    End Sub

    ''' <summary>
    ''' Runs once per frame while rock editing is active. It handles mode keys, the delete toggle
    ''' and size keys. A debounced left click then picks the terrain, maps the hit to a rock cell
    ''' and either adds a rock or boulder there or disables the ones near it.
    ''' </summary>
    Public Sub Developer_Rock_Placement()

        Dim RockArrayIndex As Integer

        Dim LowPoint As Single

        Dim HighPoint As Single

        Dim LastRock As Integer

        Dim MaxCellindex As Integer

        ' FPS is floored at 5, so a size key changes DeveloperSize by at most 2/5 of its value per
        ' frame.
        Dim FramesPerSecond As Single = publicFPS

        If FramesPerSecond < 5 Then FramesPerSecond = 5

        Dim minmax As TV_2DVECTOR

        Dim LastRock2D As Integer

        Dim maxcellstepx, maxcellstepy As Single

        Dim xmaxcellstep, zmaxcellstep As Single

        Dim PickX, PickY As Single

        Dim LandLeft0, LandRight0, LandFront0, LandBack0 As Single

        Dim AddHighOffset As Integer

        Dim AddLowOffset As Integer

        Dim Zdiv, Xdiv As Single

        ScreenBufSimple("I=Delete Toggle, U=Boulders, Y=Big Rocks, T=Tiny Rocks, O=Write", -1)

        ' O saves whichever list the current mode edits: rocks to Rocks.el3, boulders to
        ' Boulders.el3.
        If (InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_O)) And Not Main_Display.TimerKeyPress.Enabled Then
            Main_Display.TimerKeyPress.Enabled = True
            If Not Boulderset Then
                Developer_Write_Rock_Points()
            Else
                Developer_Write_Boulder_Points()
            End If
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_I) And Not Main_Display.TimerKeyPress.Enabled Then
            Main_Display.TimerKeyPress.Enabled = True
            If DeveloperInvert Then
                DeveloperInvert = False
            Else
                DeveloperInvert = True
            End If
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_UP) Then
        End If

        ' Mode keys are not debounced. They set both the base size and the mode on every frame
        ' they are held.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_U) Then
            DeveloperSize = 1
            Boulderset = True
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_Y) Then
            DeveloperSize = 0.3
            Boulderset = False
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_T) Then
            DeveloperSize = 0.05
            Boulderset = False
        End If

        If DeveloperInvert Then
            ScreenBufSimple("Delete = True", &HFFFF0000)
        Else
            ScreenBufSimple("Delete = False", &HFF00FF00)
        End If

        If Boulderset Then
            ScreenBufSimple("Boulder Mode", &HFF0000FF)
        Else
            ScreenBufSimple("Rock Mode", &HFFFFFF00)
        End If


        ScreenBufSimple("Base Rock Size =" & DeveloperSize.ToString, -1)


        ' The change is proportional to the current size and to the frame time. Example: at 60 fps
        ' each held frame changes the size by 2/60, about 1/30 of its value.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_MINUS) Then
            DeveloperSize -= (DeveloperSize * 2) / FramesPerSecond
        End If
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_EQUALS) Then
            DeveloperSize += (DeveloperSize * 2) / FramesPerSecond
        End If

        ' A click acts only when the timer is off. The interval is then set to 100 ms, so holding
        ' the button places about one item per interval rather than one per frame.
        If (MouseButton) And Not Main_Display.TimerKeyPress.Enabled Then

            ' MousePick returns the first hit under the cursor. The impact is in scene
            ' coordinates, which is why ReferenceLocation is added next.
            Dim res As TVCollisionResult = Scene.MousePick(MouseX, MouseY, 2, 3)

            If res.IsCollision And Not Main_Display.TimerKeyPress.Enabled Then
                Main_Display.TimerKeyPress.Enabled = True
                Main_Display.TimerKeyPress.Interval = 100
                PickX = res.GetCollisionImpact.x + ReferenceLocation.x ' Need full world space since Moon is positioned at set world coordinates plus reference, the object are place relative to moon 0,0,0 and sits at scene reference


                PickY = res.GetCollisionImpact.z + ReferenceLocation.z
                ' need full world space

                'need to account for center of all cells offset since rock are generated by the same algorithm as moon cells
                minmax.x = CenterPointAllRocks.x - (AreaWidthRocks / 2)
                minmax.y = CenterPointAllRocks.y - (AreaWidthRocks / 2)
                maxcellstepx = CenterPointAllRocks.x + (AreaWidthRocks / 2)
                maxcellstepy = CenterPointAllRocks.y + (AreaWidthRocks / 2)

                ' These are the fractions across the rock area, 0 at the minimum edge and 1 at the
                ' maximum edge.
                xmaxcellstep = (PickX - minmax.x) / (maxcellstepx - minmax.x)
                zmaxcellstep = (PickY - minmax.y) / (maxcellstepy - minmax.y)

                ' Example: NumCellsRocks 10, area -500..500, PickX 0 gives fraction 0.5, Xdiv
                ' 9*0.5*10 = 45 and column 45\10 = 4. The same Z pick gives Zdiv 90*0.5 = 45, row
                ' 4 and offset 40, so RockArrayIndex = 44.
                Xdiv = (NumCellsRocks - 1) * xmaxcellstep * NumCellsRocks 'find out with land cell, individual land pieces, what cell the Pickx is on
                AddLowOffset = Xdiv \ NumCellsRocks
                Zdiv = (NumCellsRocks * (NumCellsRocks - 1)) * zmaxcellstep
                AddHighOffset = Zdiv \ NumCellsRocks
                AddHighOffset = AddHighOffset * NumCellsRocks

                ' The index is row-major: column plus row times NumCellsRocks, the same layout as
                ' the AllRocks first dimension.
                RockArrayIndex = AddLowOffset + AddHighOffset

                If RockArrayIndex < 0 Then RockArrayIndex = 0 '   the min ChunkSize is array value is 0  , this protects the xarea - move code from getting a ChunkSize less than 1.
                ' The upper clamp stops picks outside the area from going past the last cell index
                ' used here.
                If RockArrayIndex > (NumCellsRocks * NumCellsRocks) Then RockArrayIndex = (NumCellsRocks * NumCellsRocks)

                If Not DeveloperInvert Then

                    ' The scale is the base size plus up to 30% extra at random. Example: base
                    ' 0.05 gives 0.05 to 0.065. It is then floored at 0.03.
                    DeveloperRNValue = DeveloperSize + (0.3 * DeveloperSize) * Rnd()

                    If DeveloperRNValue < 0.03 Then DeveloperRNValue = 0.03

                    If Not Boulderset Then

                        ' Each cell counts its own rocks, and slots start at 1. Once the count
                        ' reaches NumPointsperCellRocks it stays there, so further rocks in a full
                        ' cell overwrite the last slot.
                        TotalCellRocks(RockArrayIndex) = TotalCellRocks(RockArrayIndex) + 1

                        MaxCellindex = TotalCellRocks(RockArrayIndex)

                        If MaxCellindex > NumPointsperCellRocks Then TotalCellRocks(RockArrayIndex) = NumPointsperCellRocks

                        If TotalCellRocks(RockArrayIndex) > TotalCellRocks(RockArrayIndex) Then TotalCellRocks(RockArrayIndex) = TotalCellRocks(RockArrayIndex) 'just so FastChunk values and slow ChunkSize values are the same

                        MaxCellindex = TotalCellRocks(RockArrayIndex)

                        AllRocks(RockArrayIndex, MaxCellindex).RockStartPosition.x = PickX
                        AllRocks(RockArrayIndex, MaxCellindex).RockStartPosition.z = PickY
                        AllRocks(RockArrayIndex, MaxCellindex).RockScale = DeveloperRNValue
                        AllRocks(RockArrayIndex, MaxCellindex).RockRotation = 2 * PI * Rnd()


                        ' The rock is also appended to the flat UserRock1D list, which is what
                        ' Developer_Write_Rock_Points saves. The cell array holds what is placed
                        ' in the scene.
                        UserRock1DCount += 1

                        UserRock1D(UserRock1DCount).RockStartPosition.x = PickX
                        UserRock1D(UserRock1DCount).RockStartPosition.z = PickY
                        UserRock1D(UserRock1DCount).RockScale = DeveloperRNValue
                        UserRock1D(UserRock1DCount).RockRotation = 2 * PI * Rnd()
                        UserRock1D(UserRock1DCount).Enabled = True
                    Else
                        ' Boulders go only into BoulderArray, starting at index 1 and growing by
                        ' one for each placement.
                        NumBoulders += 1
                        BoulderArray(NumBoulders).RockStartPosition.x = PickX
                        BoulderArray(NumBoulders).RockStartPosition.z = PickY
                        BoulderArray(NumBoulders).RockScale = DeveloperRNValue
                        BoulderArray(NumBoulders).RockRotation = 2 * PI * Rnd()
                        BoulderArray(NumBoulders).Enabled = True

                    End If

                    ' The pick is converted back to scene space, because GetHeight and the land
                    ' bounds below are compared in scene coordinates.
                    PickX = PickX - ReferenceLocation.x

                    PickY = PickY - ReferenceLocation.z


                    ' A height of 0 or a pick outside Land(0)'s square footprint marks this layer
                    ' as missing with -99999, so that it loses the comparison below.
                    LowPoint = Land(0).GetHeight(PickX, PickY) + ReferenceLocation.y

                    LandLeft0 = LandStartPositionX(0) - ReferenceLocation.x

                    LandRight0 = LandStartPositionX(0) + LandWidth0 - ReferenceLocation.x

                    LandFront0 = LandStartPositionZ(0) - ReferenceLocation.z

                    LandBack0 = LandStartPositionZ(0) + LandWidth0 - ReferenceLocation.z


                    If LowPoint = 0 Or PickX < LandLeft0 Or PickX > LandRight0 Or PickY < LandFront0 Or PickY > LandBack0 Then

                        LowPoint = -99999

                    End If

                    ' Land(1) is tested in the same way with its own width. The higher of the two
                    ' valid heights becomes the item's Y.
                    HighPoint = Land(1).GetHeight(PickX, PickY) + ReferenceLocation.y

                    LandLeft0 = LandStartPositionX(1) - ReferenceLocation.x

                    LandRight0 = LandStartPositionX(1) + LandWidth1 - ReferenceLocation.x

                    LandFront0 = LandStartPositionZ(1) - ReferenceLocation.z

                    LandBack0 = LandStartPositionZ(1) + LandWidth1 - ReferenceLocation.z


                    If HighPoint = 0 Or PickX < LandLeft0 Or PickX > LandRight0 Or PickY < LandFront0 Or PickY > LandBack0 Then

                        HighPoint = -99999

                    End If

                    If Not Boulderset Then
                        ' If both heights are equal, for example both -99999, neither assignment
                        ' runs and Y keeps its previous value.
                        If HighPoint > LowPoint Then AllRocks(RockArrayIndex, MaxCellindex).RockStartPosition.y = HighPoint

                        If LowPoint > HighPoint Then AllRocks(RockArrayIndex, MaxCellindex).RockStartPosition.y = LowPoint

                        AllRocks(RockArrayIndex, MaxCellindex).Enabled = True
                    Else
                        If HighPoint > LowPoint Then BoulderArray(NumBoulders).RockStartPosition.y = HighPoint

                        If LowPoint > HighPoint Then BoulderArray(NumBoulders).RockStartPosition.y = LowPoint

                        BoulderArray(NumBoulders).Enabled = True
                    End If

                Else

                    If Not Boulderset Then
                        'allrock
                        For LastRock = 1 To TotalCellRocks(RockArrayIndex)
                            ' In delete mode the pick is still in world space, which matches the
                            ' stored RockStartPosition values. Rocks in the picked cell within 5
                            ' units are disabled.
                            If Math.GetDistance2D(PickX, PickY, AllRocks(RockArrayIndex, LastRock).RockStartPosition.x, AllRocks(RockArrayIndex, LastRock).RockStartPosition.z) < 5.0 Then
                                AllRocks(RockArrayIndex, LastRock).Enabled = False

                                ' The matching UserRock1D entry is found by exact X and Z
                                ' equality. This works because placement stored the same PickX and
                                ' PickY in both arrays. Only the first match is disabled.
                                For LastRock2D = 1 To UserRock1DCount
                                    If UserRock1D(LastRock2D).RockStartPosition.x = AllRocks(RockArrayIndex, LastRock).RockStartPosition.x Then
                                        If UserRock1D(LastRock2D).RockStartPosition.z = AllRocks(RockArrayIndex, LastRock).RockStartPosition.z Then
                                            UserRock1D(LastRock2D).Enabled = False
                                            Exit For
                                        End If
                                    End If
                                Next LastRock2D

                            End If

                        Next LastRock

                    Else
                        'boulderarray
                        For LastRock = 1 To NumBoulders
                            ' Boulders are searched across the whole array rather than by cell,
                            ' with a 15-unit radius.
                            If Math.GetDistance2D(PickX, PickY, BoulderArray(LastRock).RockStartPosition.x, BoulderArray(LastRock).RockStartPosition.z) < 15.0 Then 'DeveloperBoulderRadius 15 for a boulder
                                BoulderArray(LastRock).Enabled = False
                            End If
                        Next LastRock


                    End If


                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes Rocks.el3 as an Integer count followed by the binary records of each enabled
    ''' UserRock1D entry. Disabled rocks are left out, so deletions become permanent.
    ''' </summary>
    Public Sub Developer_Write_Rock_Points()

        Dim Counter As Integer

        Dim NumberRocks As Integer

        Dim RockFile As Short

        ' The count pass comes first because the header has to equal the number of records that
        ' follow, which is what Developer_Read_Rock_Points reads back.
        For Counter = 1 To UserRock1DCount

            If UserRock1D(Counter).Enabled Then NumberRocks += 1

        Next Counter

        ' FreeFile supplies an unused file number for the legacy FileOpen, FilePut and FileClose
        ' calls.
        RockFile = FreeFile()

        FileOpen(RockFile, MainPath & "\Missions\" & Mission & "\Rocks.el3", OpenMode.Binary, OpenAccess.Write)

        FilePut(RockFile, NumberRocks)

        For Counter = 1 To UserRock1DCount

            If UserRock1D(Counter).Enabled Then FilePut(RockFile, UserRock1D(Counter))

        Next Counter


        FileClose(RockFile)

        Program_Message("          " & NumberRocks & " Rock Points Written", 2000, &HFF000000, &HFFFF0000)

    End Sub

    ''' <summary>
    ''' Writes Boulders.el3 in the same count-then-records layout, using only enabled boulders.
    ''' </summary>
    Public Sub Developer_Write_Boulder_Points()

        Dim Counter As Integer

        Dim NumberRocks As Integer

        Dim BoulderFile As Short

        For Counter = 1 To NumBoulders

            If BoulderArray(Counter).Enabled Then NumberRocks += 1

        Next Counter

        BoulderFile = FreeFile()

        FileOpen(BoulderFile, MainPath & "\Missions\" & Mission & "\Boulders.el3", OpenMode.Binary, OpenAccess.Write)

        FilePut(BoulderFile, NumberRocks)

        For Counter = 1 To NumBoulders

            If BoulderArray(Counter).Enabled Then

                ' Boulder scale is capped at 10 in memory as well as in the file, before each
                ' record is written.
                If BoulderArray(Counter).RockScale > 10 Then BoulderArray(Counter).RockScale = 10
                FilePut(BoulderFile, BoulderArray(Counter))

            End If

        Next Counter


        FileClose(BoulderFile)

        Program_Message("          " & NumberRocks & " Boulder Points Written", 2000, &HFF000000, &HFFFF0000)

    End Sub

    ''' <summary>
    ''' Loads Rocks.el3 into UserRock1D: it reads the count into UserRock1DCount, then that many
    ''' records starting at index 1. Nothing changes if the file is absent.
    ''' </summary>
    Public Sub Developer_Read_Rock_Points()
        Dim Counter As Integer
        Dim RockFile As Short
        Dim RockFileName As String

        Dim FileCheck As String

        Dim chkChar As Integer
        ''''''''For Tiny Rocks''''''''
        RockFileName = MainPath & "\Missions\" & Mission & "\Rocks.el3"

        ' Dir returns a zero-length name when the path does not match a file, so the length check
        ' works as an existence test.
        FileCheck = Dir(MainPath & "\Missions\" & Mission & "\Rocks.el3")
        chkChar = Len(FileCheck)

        If chkChar > 0 Then

            RockFile = FreeFile()

            FileOpen(RockFile, MainPath & "\Missions\" & Mission & "\Rocks.el3", OpenMode.Binary, OpenAccess.Read)
            FileGet(RockFile, UserRock1DCount)

            For Counter = 1 To UserRock1DCount

                FileGet(RockFile, UserRock1D(Counter))

            Next Counter

            FileClose(RockFile)

        End If

    End Sub

    ''' <summary>
    ''' Loads Boulders.el3 into BoulderArray and NumBoulders in the same count-then-records way.
    ''' Nothing changes if the file is absent.
    ''' </summary>
    Public Sub Developer_Read_Boulder_Points()
        Dim Counter As Integer
        Dim RockFile As Short
        Dim RockFileName As String

        Dim FileCheck As String

        Dim chkChar As Integer

        RockFileName = MainPath & "\Missions\" & Mission & "\Boulders.el3"

        FileCheck = Dir(MainPath & "\Missions\" & Mission & "\Boulders.el3")
        chkChar = Len(FileCheck)

        If chkChar > 0 Then

            RockFile = FreeFile()

            FileOpen(RockFile, MainPath & "\Missions\" & Mission & "\Boulders.el3", OpenMode.Binary, OpenAccess.Read)

            FileGet(RockFile, NumBoulders)

            For Counter = 1 To NumBoulders

                FileGet(RockFile, BoulderArray(Counter))

            Next Counter

            FileClose(RockFile)

        End If

    End Sub

    ''' <summary>
    ''' Runs once per frame for moon editing. WhichMoon 4 works on the 26 moon pieces and their
    ''' shared scale, and 5 on the crust scale. Arrow keys and K/L rotate, C/V scale and U saves.
    ''' </summary>
    Public Sub Developer_Rotate_Moon(ByRef WhichMoon As Integer)

        ' The rotation step per frame is 0.0001 rad by default and 0.01 with left shift.
        Dim SleepAmount As Single = 0.0001


        Dim WillAxis As Integer

        Dim MoveAmount As Single

        Dim FilePath As String
        Dim ProfileSaveText As String
        Dim ProfileSaveItem As String
        Dim ProfileSaveSection As String

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT) Then
            SleepAmount = 0.01
        End If

        ' Each held key sets a direction and an axis: Up and Down use Y, Left and Right use X, K
        ' and L use Z. Keys checked later override earlier ones. With no key held, WillAxis stays
        ' 0 and RotatetheMoon does nothing.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_DOWN) Then
            MoveAmount = 1.0
            WillAxis = 2
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_UP) Then
            MoveAmount = -1.0
            WillAxis = 2
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFT) Then
            MoveAmount = -1.0
            WillAxis = 1
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RIGHT) Then
            MoveAmount = 1.0
            WillAxis = 1
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_K) Then
            MoveAmount = 1.0
            WillAxis = 3
        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_L) Then
            MoveAmount = -1.0
            WillAxis = 3
        End If

        RotatetheMoon(SleepAmount * MoveAmount, WillAxis)

        ' C and V scale by a fixed factor per held frame. The moon pieces use 0.99999 and 1.00001,
        ' and the crust uses the larger steps 0.9999 and 1.0001. Each new value is shown on
        ' screen.
        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_C) Then
            If WhichMoon = 4 Then
                AllMoonScale = AllMoonScale * 0.99999
                ScreenBufSimple(AllMoonScale.ToString, -1)
            Else
                If WhichMoon = 5 Then
                    MoonCrustScale = MoonCrustScale * 0.9999
                    ScreenBufSimple(MoonCrustScale.ToString, -1)
                End If
            End If

        End If

        If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_V) Then
            If WhichMoon = 4 Then
                AllMoonScale = AllMoonScale * 1.00001
                ScreenBufSimple(AllMoonScale.ToString, -1)
            Else
                If WhichMoon = 5 Then
                    MoonCrustScale = MoonCrustScale * 1.0001
                    ScreenBufSimple(MoonCrustScale.ToString, -1)
                End If
            End If

        End If

        ' U saves the current state once per timer cycle, with a different format for each target.
        If (InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_U)) And Not Main_Display.TimerKeyPress.Enabled Then
            Main_Display.TimerKeyPress.Enabled = True

            Select Case WhichMoon
                Case 4

                    FilePath = MainPath & "\Missions\" & Mission & "\MoonMatrix.el3"

                    ' All pieces turn by the same amount, so piece 1's rotation matrix stands for
                    ' all of them. The file holds the scale followed by the matrix.
                    MoonMatrix = MoonPiece(1).GetRotationMatrix

                    ' The file number is fixed at 12 rather than taken from FreeFile.
                    FileOpen(12, FilePath, OpenMode.Binary, OpenAccess.Write)

                    FilePut(12, AllMoonScale)

                    FilePut(12, MoonMatrix)

                    FileClose(12)

                Case 5
                    ProfileSaveItem = ""
                    ProfileSaveSection = ""
                    ProfileSaveText = ""
                    FilePath = MainPath & "\Missions\" & Mission & "\Mission_Scenery.ini"
                    ProfileSaveSection = "Moon Scale"
                    ProfileSaveItem = "Underlying Moon Scale"
                    ProfileSaveText = MoonCrustScale.ToString


                    ' The call is qualified with INI because the local string ProfileSaveItem
                    ' hides the unqualified procedure name inside this sub.
                    INI.ProfileSaveItem(ProfileSaveSection, ProfileSaveItem, ProfileSaveText, FilePath)


            End Select


            Program_Message("Moon Rotation Written", 3000, &HFF000000, &HFFFFFF00)

        End If

        ' Above that texture quality, all 26 pieces are repositioned against ReferenceLocation, at
        ' a fixed vertical offset, and rescaled to AllMoonScale on every frame.
        If MoonTextureQuality > 0.25 Then

            Dim i As Integer

            For i = 1 To 26
                MoonPiece(i).SetPosition(-ReferenceLocation.x, -3932483 - ReferenceLocation.y, -ReferenceLocation.z)
                MoonPiece(i).SetScale(AllMoonScale, AllMoonScale, AllMoonScale)
            Next i

        End If

    End Sub

    ''' <summary>
    ''' Turns MoonCrust about one axis by Ramount radians. It uses the same unit-vector method as
    ''' RotatetheMoon.
    ''' </summary>
    Public Sub RotatetheAllMoon(ByRef Ramount As Single, ByRef Axis As Integer)

        Dim Vect As TV_3DVECTOR

        ' Only the chosen axis component is 1 and the others stay 0. The three Rotate calls
        ' therefore turn about that axis and add 0 to the other two.
        If (Axis = 1) Then Vect.x = 1.0
        If (Axis = 2) Then Vect.y = 1.0
        If (Axis = 3) Then Vect.z = 1.0

        ' A nonzero Integer counts as True, so axis 0 skips rotation. An axis outside 1-3 passes
        ' this test but leaves Vect at zero, so nothing turns.
        If (Axis) Then
            MoonCrust.RotateX(Ramount * Vect.x)
            MoonCrust.RotateY(Ramount * Vect.y)
            MoonCrust.RotateZ(Ramount * Vect.z)
        End If

    End Sub

    ''' <summary>
    ''' Turns every moon piece, 1 through 26, about one axis by Ramount radians, so the pieces stay
    ''' aligned with each other.
    ''' </summary>
    Public Sub RotatetheMoon(ByRef Ramount As Single, ByRef Axis As Integer)

        Dim I As Integer

        Dim Vect As TV_3DVECTOR

        If (Axis = 1) Then Vect.x = 1.0
        If (Axis = 2) Then Vect.y = 1.0
        If (Axis = 3) Then Vect.z = 1.0

        If (Axis) Then
            For I = 1 To 26
                MoonPiece(I).RotateX(Ramount * Vect.x)
                MoonPiece(I).RotateY(Ramount * Vect.y)
                MoonPiece(I).RotateZ(Ramount * Vect.z)
            Next I
        End If

    End Sub

End Module
