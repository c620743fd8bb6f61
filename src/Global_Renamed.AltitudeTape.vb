Option Strict Off
Option Explicit On
Imports MTV3D65

Partial Module Global_Renamed
    '****TRUE VISION****
    '****END TRUE VISION****
    'Range and Closing Velocity variables for NAV Monitor.
    '     Altitude and Altitude Rate
    '     Render Surface variables

    '     Landing Flag
    '     Throttle Arrow Variables
    '     Draw_Throttle_Arrow Variables
    '     Draw_Altitude_and_Rate_Tape Variables
    '***********************************************************************************
    '***********************************************************************************
    '************************ CHAPTER 10: SURFACES *************************************
    '***********************************************************************************
    '***********************************************************************************

    ''' <summary>
    ''' Draws the scrolling altitude (or range) tape and its rate tape onto RenderSurfaceAlt so the
    ''' current value sits under the arrow overlay. Several tapes at different scales are placed
    ''' each call, and a tape whose rectangle misses the surface is skipped.
    ''' </summary>
    Public Sub Draw_Altitude_and_Rate_Tape()
        '***************************************************************************************************************
        '***************************************************************************************************************
        '*************************  This subroutine draws the altitude tape and altitude rate
        '***************************************************************************************************************
        Dim DrawAlt_minus10_to_500 As Boolean
        Dim DrawAlt_500_to_1000 As Boolean
        Dim DrawAlt_1000_to_5000 As Boolean
        Dim DrawAlt_5000_to_10000 As Boolean
        Dim DrawAlt_10000_to_50000 As Boolean
        Dim DrawAlt_50000_to_101000 As Boolean
        Dim DtoCSM_AR_Blk_0_500 As Boolean  'Draw Altitude Rate Black between 0 and 500
        Dim DtoCSM_AR_Blk_500_1005 As Boolean  'Draw Altitude Rate Black between 500 and 1005
        Dim DtoCSM_AR_Wht_0_500 As Boolean  'Draw Altitude Rate White between 0 and -500
        Dim DtoCSM_AR_Wht_500_1005 As Boolean  'Draw Altitude Rate White between -500 and -1005
        Dim RenderSurfaceHeight As Single
        Dim RenderSurfaceWidth As Single
        Dim ZeroPt As Single
        Dim BM_Alt_minus10_to_500 As BitMapLocation
        Dim BM_Alt_500_to_1000 As BitMapLocation
        Dim BM_Alt_1000_to_5000 As BitMapLocation
        Dim BM_Alt_5000_to_10000 As BitMapLocation
        Dim BM_Alt_10000_to_50000 As BitMapLocation
        Dim BM_Alt_50000_to_101000 As BitMapLocation
        Dim BM_Rate_Blk_0_500 As BitMapLocation
        Dim BM_Rate_Blk_500_1005 As BitMapLocation
        Dim BM_Rate_Wht_0_500 As BitMapLocation
        Dim BM_Rate_Wht_500_1005 As BitMapLocation
        Dim RSFactor As Single
        Dim RateTape_SelectionHeader As Integer
        Dim AltTapetoBeDrawn As Single
        Dim RateTapetoBeDrawn As Single

        'NOTE:  Several bit map locations are required for the altitude tape,
        '       and four for the altitude rate tape. The altitude tape must
        '       encompass the low altitude case where the top of the tape
        '       represents -10 feet, through the 50,000 foot altitude case where
        '       the top of the tape represents 50,000 feet, and through the high altitude or
        '       101,000 foot case where the top of the tape represents 101,000 ft.
        '       To accomplish this without compromising resolution,
        '       multiple altitude tapes are required.
        'NOTE:  The Altitude Rate Tape only encompasses a +/- 1000 FPS so only one tape
        '       (or in this case two tapes) are required.  One tape is draw in black, from
        '       0 to 500 and from -500 to -1005 FPS and the other in white for the other two
        '       intervals.  For best resolution, the dual overlay bitmaps are separated into
        '       four bitmaps each in 500 unit increments (0 to 500, 500 to 1005,
        '       0 to -500 and -500 to -1005).  If the AR is in the 0 to 500 or -500 to -1005
        '       intervals, portions of only one bitmap will appear (black for 0 to 500 and
        '       white for -500 to -1005). If the AR is in the 500 to 1005 or 0 to -500 interval
        '       portions of two bitmaps will be shown (black + white overlay).  Since AR is
        '       dicated by velocity and velocity is plus or minus, two cases must be considered.
        '       That is, velocities from 0 to positive 995 and 0 to negative 995.  Although
        '       this will never be a condition while this routine is used in a CSM Landing,
        '       it has broader applications.
        RenderSurfaceHeight = RenderSurfaceAlt.GetHeight()
        RenderSurfaceWidth = RenderSurfaceAlt.GetWidth()
        '      PUT IP at half way up the screen and compute RSFactor to draw branch line across.
        ZeroPt = RenderSurfaceHeight * 0.5175
        RSFactor = RenderSurfaceHeight / 512
        '***************************************************************************************************************
        '                          Initialize Draw Flags
        '   All remain false except when called for based on analysis; thus no data is drawn before needed
        DrawAlt_minus10_to_500 = False
        DrawAlt_500_to_1000 = False
        DrawAlt_1000_to_5000 = False
        DrawAlt_5000_to_10000 = False
        DrawAlt_10000_to_50000 = False
        DrawAlt_50000_to_101000 = False
        DtoCSM_AR_Blk_0_500 = False
        DtoCSM_AR_Blk_500_1005 = False
        DtoCSM_AR_Wht_0_500 = False
        DtoCSM_AR_Wht_500_1005 = False
        '    set initial rectangle values for each tape
        BM_Alt_minus10_to_500.X1 = 0
        ' Altitude tapes fill the left 40% of the width; only their Y edges differ and those are
        ' set by Altitude_Tape_Draw_Locations.
        BM_Alt_minus10_to_500.X2 = RenderSurfaceWidth * 0.4
        BM_Alt_500_to_1000 = BM_Alt_minus10_to_500
        BM_Alt_1000_to_5000 = BM_Alt_minus10_to_500
        BM_Alt_5000_to_10000 = BM_Alt_minus10_to_500
        BM_Alt_10000_to_50000 = BM_Alt_minus10_to_500
        BM_Alt_50000_to_101000 = BM_Alt_minus10_to_500
        '      Set AR Bitmaps intitial values
        'MEMONIC TEXTURE VALUES CAN BE CHANGED
        'AS ANOTHER Switch_EngAlt_Monitor VARIABLE
        If Switch_EngAlt_Monitor.SwitchOn = 1 Then
            'RANGE
            AltTapetoBeDrawn = RangetoCSM
            ' Negated here and again at the rate calls, so the rate tapes receive ClosingVelocity
            ' in range mode but -VelocityR in altitude mode.
            RateTapetoBeDrawn = -ClosingVelocity
            RateTape_SelectionHeader = TexTape_Header_Range_ON
        Else
            'ALTITUDE
            AltTapetoBeDrawn = AltitudeF
            RateTapetoBeDrawn = VelocityR
            RateTape_SelectionHeader = TexTape_Header_Alt_ON
        End If
        '***************************************************************************************************************
        '                       Altitude Tape Drawing
        '***************************************************************************************************************
        '       Analyze Rectangle Locations & Set Draw Flag for Each Altitude Rectangle
        '       Locations contains the definitions (vertices) for the bitmaps. Base formula on top bitmap
        '       for "DrawAlt_xxxxx Routine".  Set BM_Alt_minus10_to_500 Bitmap table
        Altitude_Tape_Draw_Locations(BM_Alt_minus10_to_500, DrawAlt_minus10_to_500,
                                     AltTapetoBeDrawn, RenderSurfaceHeight, ZeroPt, 100, 500, -10)

        '   Setup & Analyze Location of Tape Starting at 500 Feet Altitude
        Altitude_Tape_Draw_Locations(BM_Alt_500_to_1000, DrawAlt_500_to_1000, AltTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 100, 1000, 500)
        '   Setup & Analyze Location of Tape Starting at 1000 Feet Altitude
        Altitude_Tape_Draw_Locations(BM_Alt_1000_to_5000, DrawAlt_1000_to_5000, AltTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 1000, 5000, 1000)
        '   Setup & Analyze Location of Tape Starting at 5000 Feet Altitude
        Altitude_Tape_Draw_Locations(BM_Alt_5000_to_10000, DrawAlt_5000_to_10000, AltTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 1000, 10000, 5000)
        '   Setup & Analyze Location of Tape Starting at 10,000 Feet Altitude
        Altitude_Tape_Draw_Locations(BM_Alt_10000_to_50000, DrawAlt_10000_to_50000, AltTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 10000, 50000, 10000)
        '   Setup & Analyze Location of Tape Starting at 50,000 Feet Altitude
        Altitude_Tape_Draw_Locations(BM_Alt_50000_to_101000, DrawAlt_50000_to_101000, AltTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 10000, 101000, 50000)
        '       Drawing overlay vertices so the upper tape connects to the lower tape.
        Altitude_Tape_Attach_Upper_Tape(BM_Alt_1000_to_5000, BM_Alt_500_to_1000, DrawAlt_500_to_1000)
        ' These run after all six placements because they read the computed Y values. Pairs
        ' sharing a span meet exactly at 500, 5000 and 50000 and need no attach.
        Altitude_Tape_Attach_Upper_Tape(BM_Alt_10000_to_50000, BM_Alt_5000_to_10000, DrawAlt_5000_to_10000)
        '***************************************************************************************************************
        '***************************************************************************************************************
        '                       Altitude Rate Tape Drawing
        '***************************************************************************************************************
        '
        '       DtoCSM_* represent the Drawing Altitude Rate Black and White to 0 and 500 intervals.  It was easier to
        '       see this way as opposed to DrawRate*.  Code is implemented for both VR > 0 (down) and VR < 0 (up) by
        '       using "-VelocityR."  This is simply done to bring the decimal point in line.  Otherwise numbers such
        '      as 995.25 and -995.25 will not stack the same way; causing the tape to be off slightly depending on
        '       whether moving up or down.  By using -VelocityR, the decimal point is lined up and fixed.
        '
        '***************************************************************************************************************
        '    DtoCSM_AR_* represent the Drawing Altitude Rate Black and White from 500 to 1000
        '
        '       Altitude Rate Increase:  Down (-VelocityR) Altitude Decrease:  Up (-VelocityR)
        '       Another reason for scaling the way we have, is that we can combine this CSM Landing
        '       Simulator with Space Shuttle, Lunar Lander and Eagle style flight regimes using same
        '       software package.
        '***************************************************************************************************************
        ZeroPt = RenderSurfaceHeight * 0.5175
        BM_Rate_Blk_0_500.X1 = 0.5 * RenderSurfaceWidth
        BM_Rate_Blk_0_500.X2 = 0.9F * RenderSurfaceWidth
        BM_Rate_Blk_500_1005 = BM_Rate_Blk_0_500
        BM_Rate_Wht_0_500 = BM_Rate_Blk_0_500
        ' Rate tapes take 50% to 90% of the width. All four share span 50 and their ranges abut at
        ' 500, 0 and -500, so they join without Altitude_Tape_Attach_Upper_Tape. Positive values
        ' fall on the black tapes, negative on the white.
        BM_Rate_Wht_500_1005 = BM_Rate_Blk_0_500
        '   Altitude Rate Black Drawn From 0 Thru 500    '       Positive Altitude Rate
        Altitude_Tape_Draw_Locations(BM_Rate_Blk_0_500, DtoCSM_AR_Blk_0_500, -RateTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 50, 500, 0)
        '   Altitude Rate Black Drawn From 500 Thru 1005 (Positive Altitude Rate)
        Altitude_Tape_Draw_Locations(BM_Rate_Blk_500_1005, DtoCSM_AR_Blk_500_1005, -RateTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 50, 1005, 500)
        '   Altitude Rate White Drawn From 0 Thru -500 (Negative Altitude Rate) Attach to
        '   DrawRate*_0_500 Bitmaps
        Altitude_Tape_Draw_Locations(BM_Rate_Wht_0_500, DtoCSM_AR_Wht_0_500, -RateTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 50, 0, -500)
        '       Altitude Rate White Drawn From -500 Thru -1005 (Negative Altitude Rate)
        Altitude_Tape_Draw_Locations(BM_Rate_Wht_500_1005, DtoCSM_AR_Wht_500_1005, -RateTapetoBeDrawn,
                                     RenderSurfaceHeight, ZeroPt, 50, -500, -1005)

        '       This section draws the background rendersurface
        RenderSurfaceAlt.StartRender()
        Screen2DImmediate.Action_Begin2D() '   All other drawing subroutines have Action_Begin2D inside their module
        ' Draw order matters: background first, then tapes, then header and arrow overlay last so
        ' they cover the scrolled numbers.
        Screen2DImmediate.Draw_Texture(TexTape_Background, 0, 0, RenderSurfaceWidth, RenderSurfaceHeight)
        If DrawAlt_minus10_to_500 Then Screen2DImmediate.Draw_Texture(TexAlt_minus10_to_500,
                                                                      BM_Alt_minus10_to_500.X1,
                                                                      BM_Alt_minus10_to_500.Y1,
                                                                      BM_Alt_minus10_to_500.X2,
                                                                      BM_Alt_minus10_to_500.Y2)
        If DrawAlt_500_to_1000 Then Screen2DImmediate.Draw_Texture(TexAlt_500_to_1000,
                                                                   BM_Alt_500_to_1000.X1,
                                                                   BM_Alt_500_to_1000.Y1,
                                                                   BM_Alt_500_to_1000.X2,
                                                                   BM_Alt_500_to_1000.Y2)
        If DrawAlt_1000_to_5000 Then Screen2DImmediate.Draw_Texture(TexAlt_1000_to_5000,
                                                                    BM_Alt_1000_to_5000.X1,
                                                                    BM_Alt_1000_to_5000.Y1,
                                                                    BM_Alt_1000_to_5000.X2,
                                                                    BM_Alt_1000_to_5000.Y2)
        If DrawAlt_5000_to_10000 Then Screen2DImmediate.Draw_Texture(TexAlt_5000_to_10000,
                                                                     BM_Alt_5000_to_10000.X1,
                                                                     BM_Alt_5000_to_10000.Y1,
                                                                     BM_Alt_5000_to_10000.X2,
                                                                     BM_Alt_5000_to_10000.Y2)
        If DrawAlt_10000_to_50000 Then Screen2DImmediate.Draw_Texture(TexAlt_10000_to_50000,
                                                                      BM_Alt_10000_to_50000.X1,
                                                                      BM_Alt_10000_to_50000.Y1,
                                                                      BM_Alt_10000_to_50000.X2,
                                                                      BM_Alt_10000_to_50000.Y2)
        If DrawAlt_50000_to_101000 Then Screen2DImmediate.Draw_Texture(TexAlt_50000_to_101000,
                                                                       BM_Alt_50000_to_101000.X1,
                                                                       BM_Alt_50000_to_101000.Y1,
                                                                       BM_Alt_50000_to_101000.X2,
                                                                       BM_Alt_50000_to_101000.Y2)
        If DtoCSM_AR_Blk_0_500 Then Screen2DImmediate.Draw_Texture(TexRate_black_0_to_500, BM_Rate_Blk_0_500.X1,
                                                                   BM_Rate_Blk_0_500.Y1,
                                                                   BM_Rate_Blk_0_500.X2,
                                                                   BM_Rate_Blk_0_500.Y2)
        If DtoCSM_AR_Blk_500_1005 Then Screen2DImmediate.Draw_Texture(TexRate_black_500_to_1005,
                                                                      BM_Rate_Blk_500_1005.X1,
                                                                      BM_Rate_Blk_500_1005.Y1,
                                                                      BM_Rate_Blk_500_1005.X2,
                                                                      BM_Rate_Blk_500_1005.Y2)
        If DtoCSM_AR_Wht_0_500 Then Screen2DImmediate.Draw_Texture(TexRate_white_0_to_500, BM_Rate_Wht_0_500.X1,
                                                                   BM_Rate_Wht_0_500.Y1,
                                                                   BM_Rate_Wht_0_500.X2,
                                                                   BM_Rate_Wht_0_500.Y2)
        If DtoCSM_AR_Wht_500_1005 Then Screen2DImmediate.Draw_Texture(TexRate_white_500_to_1005,
                                                                      BM_Rate_Wht_500_1005.X1,
                                                                      BM_Rate_Wht_500_1005.Y1,
                                                                      BM_Rate_Wht_500_1005.X2,
                                                                      BM_Rate_Wht_500_1005.Y2)
        '       Draw Header
        Screen2DImmediate.Draw_Texture(RateTape_SelectionHeader, 0, 0, RenderSurfaceWidth, 64 * RSFactor)
        '       Draw Tape Overlay With Arrows
        Screen2DImmediate.Draw_Texture(TexTape_Arrows_Overlay, 0, ZeroPt - 22 * RSFactor, RenderSurfaceWidth,
                                       ZeroPt + 22 * RSFactor)
        Screen2DImmediate.Action_End2D()
        RenderSurfaceAlt.EndRender()
    End Sub
    ''' <summary>
    ''' Places one tape bitmap vertically. TopAltBitmap is the value at the top edge and must be
    ''' greater than BotAltBitmap so that Y1 is above Y2; equal values divide by zero. RSAltSpan is
    ''' how many units the full surface height shows. Only bl and OnRS are written.
    ''' </summary>
    Public Sub Altitude_Tape_Draw_Locations(ByRef bl As BitMapLocation, ByRef OnRS As Boolean,
                                            ByRef AlttoBe As Single, ByRef RSHeight As Single,
                                            ByRef ZeroPoint As Single, ByRef RSAltSpan As Single,
                                            ByRef TopAltBitmap As Single, ByRef BotAltBitmap As Single)
        Dim PiP As Single
        Dim PiPScale As Single
        Dim Y_Top As Single
        Dim Y_Bot As Single
        PiPScale = RSHeight / RSAltSpan
        ' Y1 works out to ZeroPoint + PiPScale * (AlttoBe - TopAltBitmap) and Y2 to ZeroPoint +
        ' PiPScale * (AlttoBe - BotAltBitmap), so the tape value equal to AlttoBe always lands on
        ' ZeroPoint. Example on a 512 px surface, span 100, reading 200, -10 to 500 tape: scale
        ' 5.12, Y1 = ZeroPoint - 1536, Y2 = ZeroPoint + 1075.2.
        PiP = (AlttoBe - TopAltBitmap) / (BotAltBitmap - TopAltBitmap)
        Y_Top = PiP * PiPScale * (BotAltBitmap - TopAltBitmap)
        Y_Bot = Y_Top - PiPScale * (BotAltBitmap - TopAltBitmap)
        bl.Y1 = ZeroPoint + Y_Top
        bl.Y2 = ZeroPoint + Y_Bot

        ' False only when the rectangle lies wholly above or wholly below the surface; any overlap
        ' draws it.
        If bl.Y2 < 0 Or bl.Y1 > RSHeight Then
            OnRS = False
        Else
            OnRS = True
        End If
    End Sub
    ''' <summary>
    ''' Needed only at seams between tapes with different spans (100 vs 1000 at 1000 ft, 1000 vs
    ''' 10000 at 10,000 ft), since each tape is scaled by its own span and their edges meet only
    ''' when the reading equals the seam value. The tape holding the reading stays put and the other
    ''' slides, keeping its height. Example at 512 px and reading 800: the lower tape's top is
    ''' ZeroPt - 1024 and the upper tape's bottom is ZeroPt - 102.4, so the upper tape moves up to
    ''' end at ZeroPt - 1024. Above 1000 a gap opens instead and the lower tape moves.
    ''' </summary>
    Public Sub Altitude_Tape_Attach_Upper_Tape(ByRef BMAbove As BitMapLocation, ByRef BMBelow As BitMapLocation,
                                               ByRef OnRS As Boolean)
        'BMAbove top of the two (above from image/screen perspective), BMBelow bottom.  This subroutine
        'compensates for error caused by dimensionless equations.  That is, BMAbove's Y1 will not agree
        'agree exactly with BMBelow's Y2 coordinate because of roundoff error; this, especial with large
        'bitmaps being draw over a telescoping range (or being a small percent of the total bitmap but
        'rendersurface being shared.  This subroutine can be expanded for an infinate number of bitmaps.
        Dim AdjustUp As Single
        Dim AdjustDown As Single
        If BMAbove.Y2 > BMBelow.Y1 Then
            'This condition is caused by 1)roundoff error 2) BMAbove total bitmap height is less
            'than BMBelow's bitmap height. Case 1 can be corrected below, Case 2 indicates a design
            'error in the bitmap design for this altitude tape which results in the tape not matching
            'up as you'ld like.
            AdjustUp = BMBelow.Y1 - (BMAbove.Y2 - BMAbove.Y1)
            BMAbove.Y1 = AdjustUp
            BMAbove.Y2 = BMBelow.Y1
            OnRS = True
        End If

        ' After the first branch the edges are exactly equal, so at most one branch moves a tape.
        ' Either branch sets the passed flag True without checking the surface bounds.
        If BMAbove.Y2 < BMBelow.Y1 Then
            AdjustDown = BMAbove.Y2 + (BMBelow.Y2 - BMBelow.Y1)
            BMBelow.Y2 = AdjustDown
            BMBelow.Y1 = BMAbove.Y2
            OnRS = True
        End If
    End Sub
    ''' <summary>
    ''' Draws the throttle background and a pair of arrows whose height follows PThrust.
    ''' </summary>
    Public Sub Draw_Throttle_Arrow()
        Dim RenderSurfaceHeight As Single
        Dim RenderSurfaceWidth As Single
        Dim X1 As Single
        Dim X2 As Single
        Dim ButtonRangePixels As Single
        Dim PiP As Single
        Dim Y1 As Single
        Dim Y2 As Single
        Dim Y2Min As Single
        Dim Y2Max As Single
        RenderSurfaceHeight = RenderSurfaceThrottle.GetHeight()
        RenderSurfaceWidth = RenderSurfaceThrottle.GetWidth()
        X1 = 0
        X2 = 32
        Y2Min = 26 'Top of Button
        Y2Max = 236 'Thrust Equals Zero, Button Bottom + 1
        ButtonRangePixels = Y2Max - Y2Min
        ' PiP = 1 - PThrust, clamped to 0..1. Thrust 1 puts the arrow top at 26, thrust 0 at 236,
        ' thrust 0.4 at 26 + 0.6 * 210 = 152. Values outside 0..1 pin the arrow at an end.
        PiP = (PThrust - 1) / (-1) 'Percent in Pixels
        If PiP > 1 Then PiP = 1
        If PiP < 0 Then PiP = 0
        Y2 = Y2Min + (PiP * ButtonRangePixels)
        ' The arrow is 15 px tall below Y2, which is passed as the top edge. These pixel positions
        ' are not scaled by the surface size, unlike the tape, so they assume the throttle art's
        ' own layout.
        Y1 = Y2 + 15

        RenderSurfaceThrottle.StartRender()
        Screen2DImmediate.Action_Begin2D()
        Screen2DImmediate.Draw_Texture(TexThrottleBackground, 0, 0, RenderSurfaceWidth, RenderSurfaceHeight)
        Screen2DImmediate.Draw_Texture(TexRightArrow, 6, Y2, 28, Y1)
        Screen2DImmediate.Draw_Texture(TexLeftArrow, 100, Y2, 122, Y1)
        Screen2DImmediate.Action_End2D()
        RenderSurfaceThrottle.EndRender()
    End Sub

    ''' <summary>
    ''' Lowers a cone-shaped crater centred on the origin of Land(CLand). Depths are subtracted from
    ''' the current heights, so each call deepens the centre by another 30.
    ''' </summary>
    Public Sub Carve_a_Hole()
        Dim BigDif As Single
        Dim SmallDif As Single
        Dim Bsize As Single
        Dim x As Single
        Dim Z As Single
        Dim Hnew As Single
        Dim Hold As Single
        Dim TotalSize As Single
        TotalSize = CSng(50)
        Bsize = 30!
        ' Steps of 1 over -50..50 inclusive, 101 x 101 samples.
        For x = CSng(-50) To CSng(50)
            For Z = CSng(-50) To CSng(50)
                BigDif = Math.GetDistance2D(0, 0, x, Z)
                ' Depth falls linearly from 30 at the centre to 0 at distance 50, e.g. 15 at
                ' distance 25. Square corners reach about 70.7 and give negative depths, clamped
                ' to 0 so the ground is never raised.
                SmallDif = Bsize * (1 - (BigDif / TotalSize))
                If (SmallDif < 0) Then SmallDif = 0
                Hold = Land(CLand).GetHeight(x, Z)
                Hnew = Hold - SmallDif
                Land(CLand).SetHeight(x, Z, Hnew, False, True)
            Next Z
        Next x
        ' Called once, after all 10,201 SetHeight calls.
        Land(CLand).FlushHeightChanges()
    End Sub
End Module
