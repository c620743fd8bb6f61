<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main_Display
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents NoFuelTimer As System.Windows.Forms.Timer
    Public WithEvents Timer_MouseMove As System.Windows.Forms.Timer
    Public WithEvents TimerTVPause As System.Windows.Forms.Timer
    Public WithEvents TimerAutoNode As System.Windows.Forms.Timer
    Public WithEvents Timer_Program_Message2 As System.Windows.Forms.Timer
    Public WithEvents Timer_Test_Exit As System.Windows.Forms.Timer
    Public WithEvents DSKY_Display_Update As System.Windows.Forms.Timer
    Public WithEvents TimerSpecialCharacter As System.Windows.Forms.Timer
    Public WithEvents Timer_Ascent_Particle As System.Windows.Forms.Timer
    Public WithEvents Timer_Program_Message As System.Windows.Forms.Timer
    Public WithEvents DSKYStartProgram As System.Windows.Forms.Timer
    Public WithEvents DSKYReset As System.Windows.Forms.Timer
    Public WithEvents DSKYFlash As System.Windows.Forms.Timer
    Public WithEvents ButtonTimer As System.Windows.Forms.Timer
    Public WithEvents TimerRCSP64 As System.Windows.Forms.Timer
    Public WithEvents TimerP64 As System.Windows.Forms.Timer
    Public WithEvents Timer_Replay As System.Windows.Forms.Timer
    Public WithEvents TimerExplosion As System.Windows.Forms.Timer
    Public WithEvents TimerAverage As System.Windows.Forms.Timer
    Public WithEvents TimerMovie As System.Windows.Forms.Timer
    Public WithEvents TimerKeyPress As System.Windows.Forms.Timer
    Public WithEvents _TimerTalk_0 As System.Windows.Forms.Timer
    Public WithEvents TimerTalk As Microsoft.VisualBasic.Compatibility.VB6.TimerArray
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main_Display))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.NoFuelTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_MouseMove = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTVPause = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAutoNode = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Program_Message2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Test_Exit = New System.Windows.Forms.Timer(Me.components)
        Me.DSKY_Display_Update = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSpecialCharacter = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Ascent_Particle = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Program_Message = New System.Windows.Forms.Timer(Me.components)
        Me.DSKYStartProgram = New System.Windows.Forms.Timer(Me.components)
        Me.DSKYReset = New System.Windows.Forms.Timer(Me.components)
        Me.DSKYFlash = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRCSP64 = New System.Windows.Forms.Timer(Me.components)
        Me.TimerP64 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Replay = New System.Windows.Forms.Timer(Me.components)
        Me.TimerExplosion = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAverage = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMovie = New System.Windows.Forms.Timer(Me.components)
        Me.TimerKeyPress = New System.Windows.Forms.Timer(Me.components)
        Me._TimerTalk_0 = New System.Windows.Forms.Timer(Me.components)
        Me.TimerTalk = New Microsoft.VisualBasic.Compatibility.VB6.TimerArray(Me.components)
        Me.Timer_NoRegistration = New System.Windows.Forms.Timer(Me.components)
        Me.Timer_Mouse_Pointer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.TimerTalk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NoFuelTimer
        '
        Me.NoFuelTimer.Interval = 1
        '
        'Timer_MouseMove
        '
        Me.Timer_MouseMove.Interval = 3000
        '
        'TimerTVPause
        '
        '
        'TimerAutoNode
        '
        Me.TimerAutoNode.Interval = 1000
        '
        'Timer_Program_Message2
        '
        Me.Timer_Program_Message2.Interval = 1000
        '
        'Timer_Test_Exit
        '
        Me.Timer_Test_Exit.Interval = 10
        '
        'DSKY_Display_Update
        '
        Me.DSKY_Display_Update.Interval = 1000
        '
        'TimerSpecialCharacter
        '
        Me.TimerSpecialCharacter.Enabled = True
        Me.TimerSpecialCharacter.Interval = 500
        '
        'Timer_Ascent_Particle
        '
        Me.Timer_Ascent_Particle.Interval = 3000
        '
        'Timer_Program_Message
        '
        Me.Timer_Program_Message.Interval = 1000
        '
        'DSKYStartProgram
        '
        Me.DSKYStartProgram.Interval = 2000
        '
        'DSKYReset
        '
        Me.DSKYReset.Interval = 2000
        '
        'DSKYFlash
        '
        Me.DSKYFlash.Interval = 500
        '
        'ButtonTimer
        '
        Me.ButtonTimer.Interval = 200
        '
        'TimerRCSP64
        '
        Me.TimerRCSP64.Interval = 200
        '
        'TimerP64
        '
        Me.TimerP64.Interval = 500
        '
        'Timer_Replay
        '
        '
        'TimerExplosion
        '
        Me.TimerExplosion.Interval = 7000
        '
        'TimerAverage
        '
        '
        'TimerMovie
        '
        '
        'TimerKeyPress
        '
        Me.TimerKeyPress.Interval = 200
        '
        '_TimerTalk_0
        '
        Me.TimerTalk.SetIndex(Me._TimerTalk_0, CType(0, Short))
        Me._TimerTalk_0.Interval = 3000
        '
        'Timer_NoRegistration
        '
        Me.Timer_NoRegistration.Interval = 3000
        '
        'Timer_Mouse_Pointer
        '
        Me.Timer_Mouse_Pointer.Interval = 2000
        '
        'Main_Display
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1035, 763)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(75, 74)
        Me.Name = "Main_Display"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Eagle Lander 3D"
        CType(Me.TimerTalk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer_NoRegistration As System.Windows.Forms.Timer
    Friend WithEvents Timer_Mouse_Pointer As System.Windows.Forms.Timer
End Class
