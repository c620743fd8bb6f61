' Blends the border bands of three landscapes into one another, saves the reshaped heights, and
' reports which landscape is highest at a point. Land_Height_Fix puts every landscape back at its
' start placement, then runs two passes over land 1's height grid against land 2, and then two
' passes over land 0's grid against land 1, so land 1's edits from the first stage feed the
' second. Each first pass bends the inner land's border band toward the outer land's edge height.
' Each second pass pulls the outer land down beneath the inner one. Which_Land_Shadow compares the
' three heights at one point and returns the winning index through a ByRef argument.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.DirectX.DirectInput
Partial Module Global_Renamed

    ''' <summary>
    ''' Needs Land, LandInfo and the start-position arrays filled for indices 0 to 2, and a nonzero
    ''' UnitsWidth, because grid coordinates divide by it. It runs in one call, logs progress
    ''' through DebugFile, and writes three height files at the end.
    ''' </summary>
    Public Sub Land_Height_Fix()

        ' LandOutOfRangeR marks the low-z border band; LandOutOfRangeR2, LandOutOfRangeC and
        ' LandOutOfRangeCN, declared below, mark the high-z, low-x and high-x bands. All four are
        ' cleared at each grid point and paired to detect corners.
        Dim LandOutOfRangeR As Boolean
        Dim x, y, z, FractUseLandNum As Integer
        ' h1 and h2 are the inner and outer land heights at the current grid point. h1a is the
        ' inner land sampled on the band's inner line, and h2a_result is the outer land sampled on
        ' the land's outer edge; the blend runs between these two.
        Dim h1, h2, h, h1a, h2a, y2, HC1, HC2, HC, LandMinSmudge As Single
        Dim LandOutOfRangeC, LandOutOfRangeCN, LandOutOfRangeR2, HeightSmooth As Boolean
        Dim xl, yl, zl, Result, f, f1, FractToTake, TerrainMax2, TerrainMin2 As Single
        Dim F1Fract, F2Fract, landheightresult, Temp1, Temp1a, Temp1b, Temp1c, Temp2 As Single
        Dim HC1Fract, HC2Fract, h2_Result, h2a_result As Single
        Dim FileName As String
        Dim SaveLandHeightOffset As Boolean
        Dim SkipWater As Boolean
        Dim WaterBottomY As Single

        Dim xFirst1, yFirst1, xSec1, ySec1, xThird1, yThird1, xFourth1, yFourth1 As Single

        Dim Temp211 As Decimal

        ' LandWidth is the border band width in world units, set again at the start of each pass.
        Dim xPos1, yPos1, yfirst, ysec, LandWidth, WaterWidth As Single

        Dim FirstTime As Boolean


        ' Restores each landscape to its start position and per-chunk scale, so every edge
        ' computed below is measured from the start placement.
        For x = 0 To 2

            LandPositionX(x) = LandStartPositionX(x)
            LandPositionY(x) = LandStartPositionY(x)
            LandPositionZ(x) = LandStartPositionZ(x)
            ' Each horizontal extent is divided by the chunk count, so the scale applies per
            ' chunk, while LandY is passed through as the vertical scale.
            Land(x).SetScale(LandX(x) / LandInfo(x).Chunks, LandY(x), LandZ(x) / LandInfo(x).Chunks)
            Land(x).SetPosition(LandPositionX(x), LandPositionY(x), LandPositionZ(x))

        Next x

        Land(0).SetScale((LandX(0) / LandInfo(0).Chunks), LandY(0), (LandZ(0) / LandInfo(0).Chunks))
        Land(1).SetScale((LandX(1) / LandInfo(1).Chunks), LandY(1), (LandZ(1) / LandInfo(1).Chunks))
        Land(2).SetScale((LandX(2) / LandInfo(2).Chunks), LandY(2), (LandZ(2) / LandInfo(2).Chunks))

        DebugFile("First time setup only - fixing land - could take a couple of minutes...", True, 9)
        ' The first stage edits land 1's borders and land 2 around them; the second stage reuses
        ' the edited land 1.
        DebugFile("First time setup only - fixing land - could take a couple of minutes...Fixing Land 1 Relative to Land 2...", True, 9)

        Temp211 = LandInfo(1).Width / LandInfo(1).UnitsWidth
        LandWidth = LandInfo(1).Width / 20
        ' z counts passes, not a coordinate: pass 1 reshapes land 1 and pass 2 reshapes land 2.
        ' The band narrows from Width/40 to Width/45; for a width of 4000 that is 100 units and
        ' then about 88.9 units.
        For z = 1 To 2
            If z = 1 Then
                LandWidth = LandInfo(1).Width / 40
            Else
                LandWidth = LandInfo(1).Width / 45
            End If

            ' Both loops include UnitsWidth, so they visit (UnitsWidth+1) squared points and the
            ' last row and column fall exactly on the far edges.
            For y = 0 To LandInfo(1).UnitsWidth

                For x = 0 To LandInfo(1).UnitsWidth
                    LandOutOfRangeR = False
                    LandOutOfRangeC = False
                    LandOutOfRangeCN = False
                    LandOutOfRangeR2 = False
                    xPos1 = x
                    yPos1 = y
                    ' Maps grid index to world x. With Width 4000, UnitsWidth 64 and x = 1, xl is
                    ' LandPositionX(1) + 62.5, inside a 100-unit band.
                    xl = LandPositionX(1) + LandInfo(1).Width * xPos1 / LandInfo(1).UnitsWidth
                    ' z uses the same Width as x, so the land is treated as square; the y loop
                    ' index becomes world z.
                    zl = LandPositionZ(1) + LandInfo(1).Width * yPos1 / LandInfo(1).UnitsWidth

                    ' Both heights are read once per point, before this point is written in the
                    ' current pass.
                    h1 = Land(1).GetHeight(xl, zl)
                    h2 = Land(2).GetHeight(xl, zl)
                    If x > 200 Then
                        h1 = h1
                    End If
                    If z = 1 Then

                        ' A point is edited only if it lies within LandWidth of at least one edge
                        ' of land 1; interior points are left alone in pass 1.
                        If (zl < LandPositionZ(1) + LandWidth) Or (zl > LandPositionZ(1) + LandInfo(1).Width - LandWidth) Or (xl < LandPositionX(1) + LandWidth) Or (xl > LandPositionX(1) + LandInfo(1).Width - LandWidth) Then
                            ' Near the low-z edge the fraction comes from zl, the band's inner
                            ' line and the edge. Land 2 is sampled on the edge and land 1 on the
                            ' inner line, both at the same x.
                            If zl < (LandPositionZ(1) + LandWidth) Then
                                ysec = LandPositionZ(1) + LandWidth
                                FractToTake = Fraction_Calc(zl, ysec, LandPositionZ(1))
                                LandOutOfRangeR = True
                                h2a_result = Land(2).GetHeight(xl, LandPositionZ(1))
                                h1a = Land(1).GetHeight(xl, LandPositionZ(1) + LandWidth)
                            End If
                            If zl > (LandPositionZ(1) + LandInfo(1).Width - LandWidth) Then
                                ysec = LandPositionZ(1) + LandInfo(1).Width - LandWidth
                                yfirst = LandPositionZ(1) + LandInfo(1).Width
                                FractToTake = Fraction_Calc(zl, ysec, yfirst)
                                LandOutOfRangeR2 = True
                                h2a_result = Land(2).GetHeight(xl, (LandPositionZ(1) + LandInfo(1).Width))
                                h1a = Land(1).GetHeight(xl, (LandPositionZ(1) + LandInfo(1).Width) - LandWidth)
                            End If

                            ' The x-edge checks come after the z-edge checks. At a point in both
                            ' bands, h1a and h2a_result come from the x-edge samples, and the
                            ' corner blocks below replace h2a_result again.
                            If xl < (LandPositionX(1) + LandWidth) Then
                                ysec = LandPositionX(1) + LandWidth
                                HC1Fract = Fraction_Calc(xl, ysec, LandPositionX(1))
                                LandOutOfRangeC = True
                                h2a_result = Land(2).GetHeight(LandPositionX(1), zl)
                                h1a = Land(1).GetHeight(LandPositionX(1) + LandWidth, zl)
                            End If
                            If xl > (LandPositionX(1) + LandInfo(1).Width - LandWidth) Then
                                ysec = LandPositionX(1) + LandInfo(1).Width - LandWidth
                                yfirst = LandPositionX(1) + LandInfo(1).Width
                                HC1Fract = Fraction_Calc(xl, ysec, yfirst)
                                LandOutOfRangeCN = True
                                h2a_result = Land(2).GetHeight(LandPositionX(1) + LandInfo(1).Width, zl)
                                h1a = Land(1).GetHeight(LandPositionX(1) + LandInfo(1).Width - LandWidth, zl)
                            End If

                            ' Where only one band applies, F1Fract takes that band's fraction.
                            ' Where a z band and an x band both apply, the z fraction is assigned
                            ' last, and the corner blocks then choose between them. Every band
                            ' point sets at least one flag, so F1Fract is always assigned here.
                            If LandOutOfRangeC = True Or LandOutOfRangeCN = True Then
                                F1Fract = HC1Fract
                            End If
                            If LandOutOfRangeR = True Or LandOutOfRangeR2 = True Then
                                F1Fract = FractToTake
                            End If

                            ' At a corner the larger of the two fractions is used, and land 2 is
                            ' sampled at the shared corner point. SkipWater makes pass 1 leave
                            ' corner squares of land 1 unchanged.
                            If LandOutOfRangeR = True And LandOutOfRangeC = True Then
                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1), LandPositionZ(1))
                                SkipWater = True
                            End If

                            If LandOutOfRangeR2 = True And LandOutOfRangeC = True Then
                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1), (LandPositionZ(1) + LandInfo(1).Width))
                                SkipWater = True
                            End If

                            If LandOutOfRangeR = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1) + LandInfo(1).Width, LandPositionZ(1))
                                SkipWater = True
                            End If

                            If LandOutOfRangeR2 = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1) + LandInfo(1).Width, LandPositionZ(1) + LandInfo(1).Width)
                                SkipWater = True
                            End If
                            ' Clamping to 0..1 before squaring keeps the square in 0..1. Squaring
                            ' makes the blend start gently: a raw fraction of 0.5 becomes 0.25.
                            If F1Fract < 0 Then
                                F1Fract = 0
                            End If
                            If F1Fract > 1 Then
                                F1Fract = 1
                            End If
                            F1Fract = F1Fract ^ 2
                            ' The target edge height sits 30 units below land 2's edge height.
                            h2a_result = h2a_result - 30

                            F2Fract = 1 - F1Fract


                            If F1Fract < 0.1 Then
                                F1Fract = F1Fract
                            End If

                            ' Linear interpolation from the inner-line height toward the lowered
                            ' edge height. With h1a = 100, h2a_result = 60 - 30 = 30 and F1Fract =
                            ' 0.25, the result is 100 + 0.25 * (30 - 100) = 82.5.
                            landheightresult = h1a + F1Fract * (h2a_result - h1a)

                            ' Only non-corner band points of land 1 are written in this pass.
                            If SkipWater = False Then

                                Land(1).SetHeight(xl, zl, landheightresult, False, True)

                            End If
                            ' SkipWater is not cleared at the top of the loop, so it is reset here
                            ' after each band point.
                            SkipWater = False
                            WaterBottomY = 0

                        End If
                        '*************************************************
                        ' second pass for land 2 vs land 1
                    Else
                        ' Pass 2 uses the same band test with the narrower band, and it writes
                        ' land 2 at points over land 1's grid.
                        If (zl < LandPositionZ(1) + LandWidth) Or (zl > LandPositionZ(1) + LandInfo(1).Width - LandWidth) Or (xl < LandPositionX(1) + LandWidth) Or (xl > LandPositionX(1) + LandInfo(1).Width - LandWidth) Then
                            ' The argument values passed to Fraction_Calc match pass 1; only the
                            ' temporaries holding the inner and outer lines swap roles.
                            If zl < (LandPositionZ(1) + LandWidth) Then
                                yfirst = LandPositionZ(1) + LandWidth
                                FractToTake = Fraction_Calc(zl, yfirst, LandPositionZ(1))
                                LandOutOfRangeR = True
                                h2a_result = Land(2).GetHeight(xl, LandPositionZ(1))
                                h1a = Land(1).GetHeight(xl, LandPositionZ(1) + LandWidth)
                            End If
                            If zl > (LandPositionZ(1) + LandInfo(1).Width - LandWidth) Then
                                yfirst = LandPositionZ(1) + LandInfo(1).Width - LandWidth
                                ysec = LandPositionZ(1) + LandInfo(1).Width
                                FractToTake = Fraction_Calc(zl, yfirst, ysec)
                                LandOutOfRangeR2 = True
                                h2a_result = Land(2).GetHeight(xl, LandPositionZ(1) + LandInfo(1).Width)
                                h1a = Land(1).GetHeight(xl, LandPositionZ(1) + LandInfo(1).Width - LandWidth)
                            End If

                            If xl < (LandPositionX(1) + LandWidth) Then
                                yfirst = LandPositionX(1) + LandWidth
                                HC1Fract = Fraction_Calc(xl, yfirst, LandPositionX(1))
                                LandOutOfRangeC = True
                                h2a_result = Land(2).GetHeight(LandPositionX(1), zl)
                                h1a = Land(1).GetHeight(LandPositionX(1) + LandWidth, zl)
                            End If
                            If xl > (LandPositionX(1) + LandInfo(1).Width - LandWidth) Then
                                yfirst = LandPositionX(1) + LandInfo(1).Width - LandWidth
                                ysec = LandPositionX(1) + LandInfo(1).Width
                                HC1Fract = Fraction_Calc(xl, yfirst, ysec)
                                LandOutOfRangeCN = True
                                h2a_result = Land(2).GetHeight(LandPositionX(1) + LandInfo(1).Width, zl)
                                h1a = Land(1).GetHeight(LandPositionX(1) + LandInfo(1).Width - LandWidth, zl)
                            End If

                            ' Now compute find the overlap vertically
                            If LandOutOfRangeC = True Or LandOutOfRangeCN = True Then
                                F1Fract = HC1Fract
                            End If
                            If LandOutOfRangeR = True Or LandOutOfRangeR2 = True Then
                                F1Fract = FractToTake
                            End If
                            ' Now find the overlap horizontal, assuming vertical hasn't been done
                            If LandOutOfRangeR = True And LandOutOfRangeC = True Then
                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1), LandPositionZ(1))
                            End If

                            If LandOutOfRangeR2 = True And LandOutOfRangeC = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1), LandPositionZ(1) + LandInfo(1).Width)
                            End If
                            If LandOutOfRangeR = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1) + LandInfo(1).Width, LandPositionZ(1))
                            End If
                            If LandOutOfRangeR2 = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(2).GetHeight(LandPositionX(1) + LandInfo(1).Width, LandPositionZ(1) + LandInfo(1).Width)
                            End If
                            If F1Fract < 0 Then
                                F1Fract = 0
                            End If
                            If F1Fract > 1 Then
                                F1Fract = 1
                            End If
                            F1Fract = F1Fract ^ 2
                            ' Here the inner-line sample of land 1 is lowered by 30, while land
                            ' 2's edge height is left as sampled.
                            h1a = h1a - 30

                            F2Fract = 1 - F1Fract

                            If F1Fract < 0.1 Then
                                F1Fract = F1Fract
                            End If

                            landheightresult = h1a + F1Fract * (h2a_result - h1a)

                            ' Land 2 is lowered only where it stands more than 3 above its own
                            ' edge sample. With h2a_result = 50, a point at 54 is rewritten and a
                            ' point at 52 is not.
                            If h2 > (h2a_result + 3) Then 'land2 height vs land-1
                                Land(2).SetHeight(xl, zl, landheightresult, False, True)
                            End If
                            WaterBottomY = 0
                        Else
                            ' Inside land 1's footprint, land 2 is set 300 below land 1 at every
                            ' grid point, with no condition.
                            landheightresult = h1 - 300
                            Land(2).SetHeight(xl, zl, landheightresult, False, True)
                        End If
                    End If


                Next
            Next
            ' Each pass flushes only the land it edited, before the next pass or stage samples it.
            If z = 1 Then
                Land(1).FlushHeightChanges()
            Else
                Land(2).FlushHeightChanges()
            End If

        Next

        ' Second stage: land 0 is the inner land and land 1, already edited above, is the outer
        ' land.
        DebugFile("First time setup only - fixing land - could take a couple of minutes...Fixing Land 0 Relative to Land 1...", True, 9)
        For z = 1 To 2
            If z = 1 Then
                ' The bands are Width/30 and Width/35 of land 0, wider relative to the land than
                ' the first stage's bands.
                LandWidth = LandInfo(0).Width / 30
            Else
                LandWidth = LandInfo(0).Width / 35
            End If

            For y = 0 To LandInfo(0).UnitsWidth
                For x = 0 To LandInfo(0).UnitsWidth
                    LandOutOfRangeR = False
                    LandOutOfRangeC = False
                    LandOutOfRangeCN = False
                    LandOutOfRangeR2 = False
                    xPos1 = x
                    yPos1 = y
                    xl = LandPositionX(0) + LandInfo(0).Width * xPos1 / LandInfo(0).UnitsWidth
                    zl = LandPositionZ(0) + LandInfo(0).Width * yPos1 / LandInfo(0).UnitsWidth

                    h1 = Land(0).GetHeight(xl, zl)
                    h2 = Land(1).GetHeight(xl, zl)
                    If x > 200 Then
                        h1 = h1
                    End If
                    If z = 1 Then

                        ' Same border logic as the first stage with land 0 inner and land 1 outer.
                        ' This pass writes every band point, including corners.
                        If (zl < LandPositionZ(0) + LandWidth) Or (zl > LandPositionZ(0) + LandInfo(0).Width - LandWidth) Or (xl < LandPositionX(0) + LandWidth) Or (xl > LandPositionX(0) + LandInfo(0).Width - LandWidth) Then
                            If zl < (LandPositionZ(0) + LandWidth) Then
                                yfirst = LandPositionZ(0) + LandWidth
                                FractToTake = Fraction_Calc(zl, yfirst, LandPositionZ(0))
                                LandOutOfRangeR = True
                                h2a_result = Land(1).GetHeight(xl, LandPositionZ(0))
                                h1a = Land(0).GetHeight(xl, LandPositionZ(0) + LandWidth)
                            End If
                            If zl > (LandPositionZ(0) + LandInfo(0).Width - LandWidth) Then
                                yfirst = LandPositionZ(0) + LandInfo(0).Width - LandWidth
                                ysec = LandPositionZ(0) + LandInfo(0).Width
                                FractToTake = Fraction_Calc(zl, yfirst, ysec)
                                LandOutOfRangeR2 = True
                                h2a_result = Land(1).GetHeight(xl, LandPositionZ(0) + LandInfo(0).Width)
                                h1a = Land(0).GetHeight(xl, LandPositionZ(0) + LandInfo(0).Width - LandWidth)
                            End If

                            If xl < (LandPositionX(0) + LandWidth) Then
                                yfirst = LandPositionX(0) + LandWidth
                                HC1Fract = Fraction_Calc(xl, yfirst, LandPositionX(0))
                                LandOutOfRangeC = True
                                h2a_result = Land(1).GetHeight(LandPositionX(0), zl)
                                h1a = Land(0).GetHeight(LandPositionX(0) + LandWidth, zl)
                            End If
                            If xl > (LandPositionX(0) + LandInfo(0).Width - LandWidth) Then
                                yfirst = LandPositionX(0) + LandInfo(0).Width - LandWidth
                                ysec = LandPositionX(0) + LandInfo(0).Width
                                HC1Fract = Fraction_Calc(xl, yfirst, ysec)
                                LandOutOfRangeCN = True
                                h2a_result = Land(1).GetHeight(LandPositionX(0) + LandInfo(0).Width, zl)
                                h1a = Land(0).GetHeight(LandPositionX(0) + LandInfo(0).Width - LandWidth, zl)
                            End If

                            ' Now compute find the overlap vertically
                            If LandOutOfRangeC = True Or LandOutOfRangeCN = True Then
                                F1Fract = HC1Fract
                            End If
                            If LandOutOfRangeR = True Or LandOutOfRangeR2 = True Then
                                F1Fract = FractToTake
                            End If
                            ' Now find the overlap horizontal, assuming vertical hasn't been done
                            If LandOutOfRangeR = True And LandOutOfRangeC = True Then
                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0), LandPositionZ(0))
                            End If

                            If LandOutOfRangeR2 = True And LandOutOfRangeC = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0), LandPositionZ(0) + LandInfo(0).Width)
                            End If
                            If LandOutOfRangeR = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0) + LandInfo(0).Width, LandPositionZ(0))
                            End If
                            If LandOutOfRangeR2 = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0) + LandInfo(0).Width, LandPositionZ(0) + LandInfo(0).Width)
                            End If
                            If F1Fract < 0 Then
                                F1Fract = 0
                            End If
                            If F1Fract > 1 Then
                                F1Fract = 1
                            End If
                            F1Fract = F1Fract ^ 2
                            ' The target edge height sits only 3 units below land 1's edge height,
                            ' against 30 in the first stage.
                            h2a_result = h2a_result - 3

                            F2Fract = 1 - F1Fract


                            If F1Fract < 0.1 Then
                                F1Fract = F1Fract
                            End If

                            landheightresult = h1a + F1Fract * (h2a_result - h1a)
                            ' No SkipWater check here, so corner squares of land 0 are blended
                            ' too.
                            Land(0).SetHeight(xl, zl, landheightresult, False, True)

                            WaterBottomY = 0
                        End If
                        '*************************************************
                        ' second pass for land 1 vs land 0
                    Else
                        ' Pass 2 of this stage writes land 1 at points over land 0's grid, using
                        ' the narrower Width/35 band.
                        If (zl < LandPositionZ(0) + LandWidth) Or (zl > LandPositionZ(0) + LandInfo(0).Width - LandWidth) Or (xl < LandPositionX(0) + LandWidth) Or (xl > LandPositionX(0) + LandInfo(0).Width - LandWidth) Then
                            If zl < (LandPositionZ(0) + LandWidth) Then
                                yfirst = LandPositionZ(0) + LandWidth
                                FractToTake = Fraction_Calc(zl, yfirst, LandPositionZ(0))
                                LandOutOfRangeR = True
                                h2a_result = Land(1).GetHeight(xl, LandPositionZ(0))
                                h1a = Land(0).GetHeight(xl, LandPositionZ(0) + LandWidth)
                            End If
                            If zl > (LandPositionZ(0) + LandInfo(0).Width - LandWidth) Then
                                yfirst = LandPositionZ(0) + LandInfo(0).Width - LandWidth
                                ysec = LandPositionZ(0) + LandInfo(0).Width
                                FractToTake = Fraction_Calc(zl, yfirst, ysec)
                                LandOutOfRangeR2 = True
                                h2a_result = Land(1).GetHeight(xl, LandPositionZ(0) + LandInfo(0).Width)
                                h1a = Land(0).GetHeight(xl, LandPositionZ(0) + LandInfo(0).Width - LandWidth)
                            End If

                            If xl < (LandPositionX(0) + LandWidth) Then
                                yfirst = LandPositionX(0) + LandWidth
                                HC1Fract = Fraction_Calc(xl, yfirst, LandPositionX(0))
                                LandOutOfRangeC = True
                                h2a_result = Land(1).GetHeight(LandPositionX(0), zl)
                                h1a = Land(0).GetHeight(LandPositionX(0) + LandWidth, zl)
                            End If
                            If xl > (LandPositionX(0) + LandInfo(0).Width - LandWidth) Then
                                yfirst = LandPositionX(0) + LandInfo(0).Width - LandWidth
                                ysec = LandPositionX(0) + LandInfo(0).Width
                                HC1Fract = Fraction_Calc(xl, yfirst, ysec)
                                LandOutOfRangeCN = True
                                h2a_result = Land(1).GetHeight(LandPositionX(0) + LandInfo(0).Width, zl)
                                h1a = Land(0).GetHeight(LandPositionX(0) + LandInfo(0).Width - LandWidth, zl)
                            End If

                            ' Now compute find the overlap vertically
                            If LandOutOfRangeC = True Or LandOutOfRangeCN = True Then
                                F1Fract = HC1Fract
                            End If
                            If LandOutOfRangeR = True Or LandOutOfRangeR2 = True Then
                                F1Fract = FractToTake
                            End If
                            ' Now find the overlap horizontal, assuming vertical hasn't been done
                            If LandOutOfRangeR = True And LandOutOfRangeC = True Then
                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0), LandPositionZ(0))
                            End If

                            If LandOutOfRangeR2 = True And LandOutOfRangeC = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0), LandPositionZ(0) + LandInfo(0).Width)
                            End If
                            If LandOutOfRangeR = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0) + LandInfo(0).Width, LandPositionZ(0))
                            End If
                            If LandOutOfRangeR2 = True And LandOutOfRangeCN = True Then

                                If HC1Fract > FractToTake Then
                                    F1Fract = HC1Fract
                                Else
                                    F1Fract = FractToTake
                                End If
                                h2a_result = Land(1).GetHeight(LandPositionX(0) + LandInfo(0).Width, LandPositionZ(0) + LandInfo(0).Width)
                            End If
                            If F1Fract < 0 Then
                                F1Fract = 0
                            End If
                            If F1Fract > 1 Then
                                F1Fract = 1
                            End If
                            F1Fract = F1Fract ^ 2
                            ' The inner-line sample of land 0 is lowered by 3 before blending.
                            h1a = h1a - 3

                            F2Fract = 1 - F1Fract


                            If F1Fract < 0.1 Then
                                F1Fract = F1Fract
                            End If

                            landheightresult = h1a + F1Fract * (h2a_result - h1a)

                            ' Land 1 is rewritten only where it stands more than 2 above its own
                            ' edge sample.
                            If h2 > (h2a_result + 2) Then 'Land 1 height vs. Land 0
                                Land(1).SetHeight(xl, zl, landheightresult, False, True)
                            End If

                            WaterBottomY = 0
                        Else
                            ' Inside land 0's footprint, land 1 is dropped to 10 below land 0 only
                            ' if it is within 2 below land 0 or higher. With h1 = 50, a height of
                            ' 49 becomes 40, while 47 is left alone.
                            If h2 > (h1 - 2) Then
                                landheightresult = h1 - 10
                                Land(1).SetHeight(xl, zl, landheightresult, False, True)
                            End If
                        End If

                    End If


                Next

            Next
            ' As in the first stage, only the land edited in this pass is flushed.
            If z = 1 Then
                Land(0).FlushHeightChanges()
            Else
                Land(1).FlushHeightChanges()
            End If

        Next

        DebugFile("Saving Terrain Data..", True, 9)

        FileName = ""
        ' The files are named LandHigh0.ht, LandHigh1.ht and LandHigh2.ht under
        ' MainPath\Missions\<Mission>.
        FileName = "High"
        ' The save mode is passed as the integer 2 cast to the library's land-save enumeration.
        Land(0).SaveTerrainData((MainPath + "\Missions\" + Mission + "\Land" + FileName + "0.ht"), CType(2, MTV3D65.CONST_TV_LANDSAVE))
        Land(1).SaveTerrainData((MainPath + "\Missions\" + Mission + "\Land" + FileName + "1.ht"), CType(2, MTV3D65.CONST_TV_LANDSAVE))
        Land(2).SaveTerrainData((MainPath + "\Missions\" + Mission + "\Land" + FileName + "2.ht"), CType(2, MTV3D65.CONST_TV_LANDSAVE))

    End Sub
    ''' <summary>
    ''' Writes the index of the highest landscape at world (xl, yl) into LandHit, using yl as the z
    ''' coordinate; xl and yl are not modified. If no rule below holds, for example when all three
    ''' heights are equal, LandHit keeps the value the caller passed in.
    ''' </summary>
    Public Sub Which_Land_Shadow(ByRef xl As Single, ByRef yl As Single, ByRef LandHit As Integer)
        Dim TopMainH As Single
        Dim SideH As Single
        Dim Side2H As Single

        TopMainH = Land(0).GetHeight(xl, yl)

        ' A height of exactly 0 is ranked as -99999, so it loses to any real height; a genuine
        ' ground level of 0 is demoted in the same way.
        If TopMainH = 0 Then
            TopMainH = -99999
        End If

        SideH = Land(1).GetHeight(xl, yl)

        If SideH = 0 Then
            SideH = -99999
        End If

        Side2H = Land(2).GetHeight(xl, yl)
        If Side2H = 0 Then
            Side2H = -99999
        End If

        ' The checks run in order and later ones override earlier ones. Tile 2 over tile 0 is set
        ' first, tile 1 over tile 0 replaces it, and tile 0 over tile 1 replaces both. Tile 1 and
        ' tile 0 replace an earlier result only when they are not below tile 2.
        If Side2H > TopMainH Then
            LandHit = 2
        End If

        ' Ties go to land 1 over land 2. With TopMainH = 5 and SideH = Side2H = 8, the result is
        ' 1. If SideH equals TopMainH, neither this rule nor the next one fires, and the land 2
        ' result or the caller's value stands.
        If SideH > TopMainH And SideH >= Side2H Then
            LandHit = 1
        End If
        If TopMainH > SideH And TopMainH >= Side2H Then
            LandHit = 0
        End If

    End Sub
End Module
