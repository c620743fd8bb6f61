''' <summary>
''' Draws a horizontal value slider and updates its value from the mouse, in 2D immediate mode. Each
''' frame the caller runs Show. Show stores the layout and colours, scales the coordinates by
''' WidthFact and HeightFact, and derives pixels per unit of value. It then polls the mouse through
''' IsClicked before drawing the track and a 10-pixel-wide thumb. The current value lives in
''' mvarValue across calls and is set either by clicks or through the Value property, while the
''' other settings are replaced on every Show.
''' </summary>
Friend Class clsInputSlider
    Private TimeLas As Single

    Dim TV2DImm As MTV3D65.TVScreen2DImmediate
    Dim TVInp As MTV3D65.TVInputEngine
    Dim TVMath As MTV3D65.TVMathLibrary
    Dim mvarHighValue As Single 'local copy
    Dim mvarLowValue As Single 'local copy
    Dim mvarValue As Single 'local copy
    Dim mvarEndColor As Integer 'local copy
    Dim mvarMiddleColor As Integer 'local copy
    Dim mvarSliderColor As Integer 'local copy
    Dim mvarIntegerOnly As Boolean 'local copy
    Dim mvarSliderX1 As Integer 'local copy
    Dim mvarSliderX2 As Integer 'local copy
    Dim mvarSliderY1 As Integer 'local copy
    Dim mvarSliderY2 As Integer 'local copy
    ''' <summary>
    ''' Recomputed by each Show before IsClicked reads it, so clicks and drawing in one frame use
    ''' the same scale.
    ''' </summary>
    Dim mvarScale As Single
    Public Sub Show(ByRef X1 As Single, ByRef Y1 As Single, ByRef X2 As Single, ByRef Y2 As Single, ByRef IntegerOnly As Boolean, ByRef LowValue As Single, ByRef HighValue As Single, ByRef SliderColor As Integer, ByRef EndColor As Integer, ByRef MiddleColor As Integer)
        mvarSliderColor = SliderColor
        mvarEndColor = EndColor
        mvarMiddleColor = MiddleColor
        mvarHighValue = HighValue
        mvarLowValue = LowValue
        mvarIntegerOnly = IntegerOnly
        ' Arguments are in a reference layout that WidthFact and HeightFact convert to screen
        ' pixels, and storing the result in Integer fields rounds it to a whole pixel.
        mvarSliderX1 = X1 * WidthFact
        mvarSliderY1 = Y1 * HeightFact
        mvarSliderX2 = X2 * WidthFact
        mvarSliderY2 = Y2 * HeightFact
        ' Pixels per unit of value across the track's width; a 500 pixel span over 0 to 100 gives 5
        ' pixels per unit. HighValue must differ from LowValue.
        mvarScale = (mvarSliderX2 - mvarSliderX1) / (mvarHighValue - mvarLowValue)
        ' Input is read after the geometry and scale are refreshed, so a click is tested against
        ' this frame's layout and the thumb drawn below already shows it.
        IsClicked()
        TV2DImm.Draw_FilledBox(mvarSliderX1, mvarSliderY1, mvarSliderX2, mvarSliderY2, mvarMiddleColor)
        ' The thumb is centred at X1 plus scale times the offset from LowValue. With X1 100, scale
        ' 5, LowValue 0 and Value 20, it spans 195 to 205 across the track's full height.
        TV2DImm.Draw_FilledBox(mvarSliderX1 + (mvarScale * (mvarValue - mvarLowValue)) - 5, mvarSliderY1, mvarSliderX1 + (mvarScale * (mvarValue - mvarLowValue)) + 5, mvarSliderY2, mvarSliderColor)

    End Sub
    ''' <summary>
    ''' Turns a pressed button over the track into a value, inverting the thumb placement used in
    ''' Show.
    ''' </summary>
    Private Sub IsClicked()
        Dim MsgRs As Boolean
        Dim TmpX As Integer
        Dim TmpY As Integer
        TVInp.GetAbsMouseState(TmpX, TmpY, MsgRs)
        If MsgRs = True And TimeLas + 0.25 < Microsoft.VisualBasic.Timer Then
            ' The hit area includes both horizontal ends and extends 10 pixels above and below the
            ' track, so a hit always yields a value from LowValue to HighValue.
            If TmpX >= mvarSliderX1 And TmpX <= mvarSliderX2 And TmpY > mvarSliderY1 - 10 And TmpY < mvarSliderY2 + 10 Then
                ' With X1 100, scale 5, LowValue 0 and the mouse at 300, this gives (300 - 100) /
                ' 5 + 0 = 40.
                mvarValue = (TmpX - mvarSliderX1) / mvarScale + mvarLowValue
                ' Math.Round with zero digits uses banker's rounding, so 2.5 becomes 2 and 3.5
                ' becomes 4.
                If mvarIntegerOnly = True Then mvarValue = System.Math.Round(mvarValue, 0)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Position and colour setters last only until the next Show, which reassigns these fields from
    ''' its arguments.
    ''' </summary>
    Public Property SliderY2() As Integer
        Get
            SliderY2 = mvarSliderY2
        End Get
        Set(ByVal Value As Integer)
            mvarSliderY2 = Value
        End Set
    End Property

    Public Property SliderY1() As Integer
        Get
            SliderY1 = mvarSliderY1
        End Get
        Set(ByVal Value As Integer)
            mvarSliderY1 = Value
        End Set
    End Property

    Public Property SliderX2() As Integer
        Get
            SliderX2 = mvarSliderX2
        End Get
        Set(ByVal Value As Integer)
            mvarSliderX2 = Value
        End Set
    End Property

    Public Property SliderX1() As Integer
        Get
            SliderX1 = mvarSliderX1
        End Get
        Set(ByVal Value As Integer)
            mvarSliderX1 = Value
        End Set
    End Property

    Public Property IntegerOnly() As Boolean
        Get
            IntegerOnly = mvarIntegerOnly
        End Get
        Set(ByVal Value As Boolean)
            mvarIntegerOnly = Value
        End Set
    End Property

    Public Property SliderColor() As Integer
        Get
            SliderColor = mvarSliderColor
        End Get
        Set(ByVal Value As Integer)
            mvarSliderColor = Value
        End Set
    End Property

    Public Property MiddleColor() As Integer
        Get
            MiddleColor = mvarMiddleColor
        End Get
        Set(ByVal Value As Integer)
            mvarMiddleColor = Value
        End Set
    End Property

    Public Property EndColor() As Integer
        Get
            EndColor = mvarEndColor
        End Get
        Set(ByVal Value As Integer)
            mvarEndColor = Value
        End Set
    End Property

    Public Property LowValue() As Single
        Get
            LowValue = mvarLowValue
        End Get
        Set(ByVal Value As Single)
            mvarLowValue = Value
        End Set
    End Property

    Public Property HighValue() As Single
        Get
            HighValue = mvarHighValue
        End Get
        Set(ByVal Value As Single)
            mvarHighValue = Value
        End Set
    End Property


    ''' <summary>
    ''' This is the only property whose field Show leaves alone, so a value set here or by a click
    ''' persists between frames.
    ''' </summary>
    Public Property Value() As Single
        Get
            Value = mvarValue
        End Get
        Set(ByVal Value As Single)
            mvarValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates the drawing, input and math helpers, and runs from New so they exist before the
    ''' first Show.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        TV2DImm = New MTV3D65.TVScreen2DImmediate
        TVInp = New MTV3D65.TVInputEngine
        TVMath = New MTV3D65.TVMathLibrary

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()

    End Sub
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
