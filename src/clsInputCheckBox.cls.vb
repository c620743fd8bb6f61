''' <summary>
''' Checkbox drawn over the 3D view each frame; Show both reads the mouse and draws, so it has to be
''' called once per frame to respond to clicks.
''' </summary>
Friend Class clsInputCheckBox
    'Checkbox GUI Item class
    Dim TV2DImm As MTV3D65.TVScreen2DImmediate
    Dim TVInp As MTV3D65.TVInputEngine
    Dim mvarIsMarked As Boolean
    Dim mvarBoxX As Integer
    Dim mvarBoxY As Integer
    Dim mvarBorderColor As Integer 'local copy
    Dim mvarFillColor As Single 'local copy
    Dim mvarSelectColor As Integer 'local copy
    Dim mvarBoxBehavior As eBehavior
    Dim mvarBoxStyle As eStyle
    Private TimeLas As Single
    Enum eStyle
        Bullet = 1
        check = 2

    End Enum
    Enum eBehavior
        AllowUnmark = 1
        DisAllowUnmark = 2
    End Enum
    Public Property BoxStyle() As eStyle
        Get
            BoxStyle = mvarBoxStyle
        End Get
        Set(ByVal Value As eStyle)
            mvarBoxStyle = Value
        End Set
    End Property
    Public Property BoxBehavior() As eBehavior
        Get
            BoxBehavior = mvarBoxBehavior
        End Get
        Set(ByVal Value As eBehavior)
            mvarBoxBehavior = Value
        End Set
    End Property
    Public Property IsMarked() As Boolean
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.IsMarked
            IsMarked = mvarIsMarked
        End Get
        Set(ByVal Value As Boolean)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.IsMarked = 5
            mvarIsMarked = Value
        End Set
    End Property
    Public Property SelectColor() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.SelectColor
            SelectColor = mvarSelectColor
        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.SelectColor = 5
            mvarSelectColor = Value
        End Set
    End Property
    Public Property FillColor() As Single
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.FillColor
            FillColor = mvarFillColor
        End Get
        Set(ByVal Value As Single)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.FillColor = 5
            mvarFillColor = Value
        End Set
    End Property
    Public Property BorderColor() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.BorderColor
            BorderColor = mvarBorderColor
        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.BorderColor = 5
            mvarBorderColor = Value
        End Set
    End Property
    Public Property BoxY() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.BoxY
            BoxY = mvarBoxY
        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.BoxY = 5
            mvarBoxY = Value
        End Set
    End Property
    Public Property BoxX() As Integer
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.BoxX
            BoxX = mvarBoxX
        End Get
        Set(ByVal Value As Integer)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.BoxX = 5
            mvarBoxX = Value
        End Set
    End Property
    Private Sub Class_Initialize_Renamed()
        TV2DImm = New MTV3D65.TVScreen2DImmediate
        TVInp = New MTV3D65.TVInputEngine
        mvarIsMarked = False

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
    Private Sub IsClicked()

        Dim RMsg As Boolean
        Dim tmpX As Integer
        Dim tmpY As Integer
        TVInp.GetAbsMouseState(tmpX, tmpY, RMsg)
        ' A click counts only 0.25 seconds after the last accepted one, so a held button does not
        ' flip the mark every frame.
        If RMsg = True And TimeLas + 0.25 < Microsoft.VisualBasic.Timer Then
            ' The hit area is a 16 by 16 square around the centre, exclusive of its edges, which
            ' is larger than the drawn 10 pixel box or radius 5 bullet.
            If tmpX > mvarBoxX - 8 And tmpX < mvarBoxX + 8 And tmpY > mvarBoxY - 8 And tmpY < mvarBoxY + 8 Then
                ' Marking is always allowed, but unmarking only happens with AllowUnmark;
                ' DisAllowUnmark makes it act like a radio bullet.
                If mvarIsMarked = False Then
                    mvarIsMarked = True
                Else
                    If mvarBoxBehavior = eBehavior.AllowUnmark Then
                        mvarIsMarked = False
                    End If
                End If
                ' The debounce time is only reset by a click inside the box, so clicks elsewhere
                ' never delay this box.
                TimeLas = Microsoft.VisualBasic.Timer
            End If
        End If

    End Sub

    Public Sub Show(ByRef BoxX As Single, ByRef BoxY As Single, ByRef BorderColor As Single, ByRef FillColor As Integer, ByRef SelectColor As Integer, ByRef Style As eStyle, ByRef Behavior As eBehavior)
        ' A colour of 0 leaves the stored colour unchanged, so 0 cannot be used to set a colour
        ' here.
        If BorderColor <> 0 Then mvarBorderColor = BorderColor
        If FillColor <> 0 Then mvarFillColor = FillColor
        If SelectColor <> 0 Then mvarSelectColor = SelectColor
        ' Style and behaviour passed in always overwrite the values set through the properties.
        mvarBoxBehavior = Behavior
        mvarBoxStyle = Style
        ' Positions are given in design units and scaled by WidthFact and HeightFact into screen
        ' pixels.
        mvarBoxX = BoxX * WidthFact
        mvarBoxY = BoxY * HeightFact
        ' The click is handled before drawing, so the frame already shows the new state.
        IsClicked()
        ' With a style other than Bullet or check nothing is drawn, but clicks still change the
        ' mark.
        If mvarBoxStyle = eStyle.Bullet Then
            TV2DImm.Draw_Circle(mvarBoxX, mvarBoxY, 5, 10, mvarBorderColor)
            If mvarIsMarked = True Then
                TV2DImm.Draw_FilledCircle(mvarBoxX, mvarBoxY, 5, 10, mvarSelectColor)
            Else
                TV2DImm.Draw_FilledCircle(mvarBoxX, mvarBoxY, 5, 10, mvarFillColor)
            End If
            Exit Sub
        End If
        If mvarBoxStyle = eStyle.check Then
            TV2DImm.Draw_Box(mvarBoxX - 5, mvarBoxY - 5, mvarBoxX + 5, mvarBoxY + 5, mvarBorderColor)
            TV2DImm.Draw_FilledBox(mvarBoxX - 5, mvarBoxY - 5, mvarBoxX + 5, mvarBoxY + 5, mvarFillColor)
            If mvarIsMarked = False Then Exit Sub
            ' The cross is inset by one pixel on each side so it stays inside the border.
            TV2DImm.Draw_Line(mvarBoxX - 4, mvarBoxY - 4, mvarBoxX + 4, mvarBoxY + 4, mvarSelectColor)
            TV2DImm.Draw_Line(mvarBoxX - 4, mvarBoxY + 4, mvarBoxX + 4, mvarBoxY - 4, mvarSelectColor)
        End If


    End Sub
End Class
