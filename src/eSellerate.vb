' Handles product registration through the eSellerate control. Buy runs the purchase, reads back
' the newest serial number, validates it with Check_Valid_Serial_Number and then stores it with
' Save_Registration_Info. Validation reads the module-level SerialNumber and RegisteredTo and sets
' the shared RegistrationOK flag, which callers check afterwards, so both fields must be filled
' before it runs. A fixed list of serials is always refused. ComlineSN splits a string into at
' most eight tokens.
Imports ESELLERATECONTROL365Lib
Module eSellerate

    ''' <summary>
    ''' Shared by validation, purchase and saving. Check_Valid_Serial_Number rewrites it in lower
    ''' case, so every later use sees the lowered form.
    ''' </summary>
    Public SerialNumber As String
    Public RegisteredTo As String


    Private Declare Function GetModuleFileName Lib "KERNEL32" Alias "GetModuleFileNameA" (ByVal hModule As Integer, ByVal lpFileName As String, ByVal nSize As Integer) As Integer


    ''' <summary>
    ''' Returns True when SerialNumber matches one of the fourteen listed entries, meaning the
    ''' serial must be refused. Both sides are upper-cased, so the match ignores case.
    ''' </summary>
    Public Function Check_for_Bad_Serial_Numbers() As Boolean
        Dim GoodSN(14) As String
        Dim i As Integer
        Dim BadSerialNumber As Boolean

        GoodSN(1) = UCase("eagle3d000-DF0C-02N1-845E-E4TB-YE1D")
        GoodSN(2) = UCase("eagle3d000-135E-6NQE-1HLW-70HB-5800")
        GoodSN(3) = UCase("eagle3d000-J380-MEDY-BBXA-LXN0-00KF")
        GoodSN(4) = UCase("eagle3d000-9BM0-3BF7-SFS4-W55Q-21M4")
        GoodSN(5) = UCase("eagle3d000-743F-3MA5-MCD5-JHAT-DBDE")
        GoodSN(6) = UCase("eagle3d000-V0E1-8S9A-9H54-1R38-0D37")
        GoodSN(7) = UCase("eagle3d000-7ED1-420S-0Q34-10ND-4BYF")
        GoodSN(8) = UCase("eagle3d000-6568-3N22-RE25-G2Q2-9AR1")
        GoodSN(9) = UCase("eagle3d000-944E-FV5N-38E9-63F3-A0J0")
        GoodSN(10) = UCase("eagle3d000-0APM-BG0K-2W80-76H0-H5M2")
        GoodSN(11) = UCase("eagle3d000-294V-0D1E-FFCA-G00B-ATN8")
        GoodSN(12) = UCase("eagle3d000-5F4M-019P-5Q2E-B0HB-APN1")
        GoodSN(13) = UCase("eagle3d000-K52F-0C00-019H-9PC5-97D2")
        GoodSN(14) = UCase("eagle3d000-052N-BR4P-LF50-783Q-VPS5")

        BadSerialNumber = False
        ' Index 0 of the array is never filled or checked, so the loop runs from 1 to 14.
        For i = 1 To 14
            If UCase(SerialNumber) = GoodSN(i) Then
                BadSerialNumber = True
                Exit For
            End If

        Next i

        Return BadSerialNumber

    End Function
    ''' <summary>
    ''' Sets RegistrationOK from SerialNumber and RegisteredTo. A serial passes only if the control
    ''' returns a positive code, it starts with the expected prefix, and it is not on the refused
    ''' list.
    ''' </summary>
    Public Sub Check_Valid_Serial_Number()

        Dim eSeller As New eSellerClass
        Dim iRet As Integer
        Dim expSN As String

        ' The manual-registration fields are filled before SerialNumber is lowered, so they show
        ' the text as it was entered.
        ManualRegister.Text1.Text = RegisteredTo
        ManualRegister.Text2.Text = SerialNumber

        SerialNumber = LCase(SerialNumber)
        ' For "nonreg" no check is made, and RegistrationOK and the tooltip are left as they were.
        If (SerialNumber = "nonreg") Then
            iRet = 0
        Else
            iRet = eSeller.ValidateSerialNumber(SerialNumber, _
                                                 RegisteredTo, "", _
                                                 "YOUR-PUBLISHER-KEY")
            expSN = "EAGLE3D"
            ' The registration button tells "not registered" until a serial passes below.
            DriverDialog.ToolTip1.SetToolTip(DriverDialog.Command4, AstrNotRegisterdTip)

            If iRet > 0 Then

                ' Compares the first seven characters, upper-cased. For example, "eagle3d000-…"
                ' gives "EAGLE3D" and passes; any other prefix sets RegistrationOK to False even
                ' after the control accepted it.
                If (expSN = UCase(Left(SerialNumber, 7))) Then
                    If Check_for_Bad_Serial_Numbers() Then
                        iRet = 0
                        RegistrationOK = False
                    Else
                        RegistrationOK = True
                        DriverDialog.ToolTip1.SetToolTip(DriverDialog.Command4, AstrRegisteredToTip & " " & RegisteredTo)
                        DriverDialog.Combo1.Enabled = True
                        DriverDialog.Combo2.Enabled = True
                    End If
                Else
                    iRet = 0
                    RegistrationOK = False
                End If
            Else
                iRet = 0
                RegistrationOK = False
            End If

        End If
    End Sub

    Public Sub Buy()
        Dim eSeller As New eSellerClass
        Dim iRet As Integer
        Dim DriverMainString As String


        ' The return code selects the outcome below. Zero means a completed purchase; -3 and -1
        ' fall through with no message.
        iRet = eSeller.Purchase("YOUR-PUBLISHER-ID", "YOUR-SKU-ID", "", _
                                  "http://www.moonsim.example", "", _
                                  "", 0, "", "", "", "", "")

        Select Case iRet
            Case Is = -3 'was not expexting a error code

            Case Is = -2
                MsgBox("The eSellerate Purchase engine was not found!!")
            Case Is = -1

            Case Is = -25000
                iRet = MsgBox("Product activation for Eagle Lander 3D failed. Please contact the makers of Eagle Lander 3D for further information." & CR & CR & "(Error = -25000)", MsgBoxStyle.Exclamation, "Error")
            Case Is = -25001
                iRet = MsgBox("Product activation for Eagle Lander 3D failed. Our server may not have finished processing your order yet. Please recheck your serial number and try again in a few minutes." & CR & CR & "(Error = -25001", MsgBoxStyle.Exclamation, "Error")
            Case Is = -25002
                iRet = MsgBox("Product activation for Eagle Lander 3D failed. Please contact the makers of Eagle Lander 3D for further information." & CR & CR & "(Error = -25002)", MsgBoxStyle.Exclamation, "Error")
            Case Is = -25003
                iRet = MsgBox("Product activation for Eagle Lander 3D failed. Please contact the makers of Eagle Lander 3D for further information." & CR & CR & "(Error = -25003)", MsgBoxStyle.Exclamation, "Error")
            Case Is = -25004
                iRet = MsgBox("Product activation for Eagle Lander 3D failed. Please contact the makers of Eagle Lander 3D for further information." & CR & CR & "(Error = -25004)", MsgBoxStyle.Exclamation, "Error")
            Case Is = -25005
                iRet = MsgBox("Product activation for Eagle Lander 3D failed. Eagle Lander 3D has already been registered on another computer. Please contact the makers of Eagle Lander 3D for further information." & CR & CR & "(Error = -25005", MsgBoxStyle.Exclamation, "Error")
            Case Is = -25009
                iRet = MsgBox("Product activation for Eagle Lander 3D failed. Eagle Lander 3D has already been registered on another computer. Please contact the makers of Eagle Lander 3D for further information." & CR & CR & "(Error = -25009", MsgBoxStyle.Exclamation, "Error")
            Case Is = 0

                ' The serial at the position equal to the count is read back as the one just
                ' bought. Its validation then relies on RegisteredTo already holding the owner
                ' name.
                Dim num As Integer = eSeller.GetSerialNumberCount()
                SerialNumber = eSeller.GetSerialNumber(num)

                Call Check_Valid_Serial_Number()

                ' RegistrationOK was just set by Check_Valid_Serial_Number. On failure nothing is
                ' saved, and the manual form opens already filled with the rejected values.
                If RegistrationOK Then
                    DriverDialog.Label10.Text = RegisteredTo
                    DriverDialog.Label7.Text = UCase(SerialNumber)
                    DriverDialog.Label13.Text = AstrSN
                    MsgBox(AstrVeryNice)
                    If VerySimple Then
                        DriverMainString = "You are registered, but..." & CR
                        DriverMainString = DriverMainString & "in order to experience the full capabilites of EL3D, you should download" & CR
                        DriverMainString = DriverMainString & "and install the complete setup." & CR & CR
                        DriverMainString = DriverMainString & "This version is a bare bones installation designed to minimize download time" & CR
                        DriverMainString = DriverMainString & "and introduce you to Eagle Lander 3D.  The full package can be downloaded at" & CR
                        DriverMainString = DriverMainString & "http://www.moonsim.example"
                        MsgBox(DriverMainString, , "Bare Bones installation warning...")
                    End If

                    ' Saving comes before the mission combos are updated, so the stored file
                    ' already holds the new registration.
                    Save_Registration_Info()
                    Update_Mission_Combos()
                Else
                    MsgBox(AstrProblem1 & CR & CR & AstrProblem2 & CR & CR & AstrProblem3)
                    ManualRegister.Show()
                End If

        End Select


    End Sub


    ''' <summary>
    ''' Writes the serial and owner as two keys under the Registration section of Eagle.ini in
    ''' AppDataPath. The serial is stored as currently held, which is lower case after validation.
    ''' </summary>
    Public Sub Save_Registration_Info()
        Const AppName = "Registration"
        Dim KeyName As String
        Dim ThisIsTheInfoYouAreLookingFor As String
        Dim FileName As String

        FileName = AppDataPath & "\Eagle.ini"
        KeyName = "Serial Number"
        ThisIsTheInfoYouAreLookingFor = SerialNumber
        ProfileSaveItem(AppName, KeyName, ThisIsTheInfoYouAreLookingFor, FileName)

        KeyName = "Registered To"
        ThisIsTheInfoYouAreLookingFor = RegisteredTo

        ProfileSaveItem(AppName, KeyName, ThisIsTheInfoYouAreLookingFor, FileName)

    End Sub
    ''' <summary>
    ''' Dashes and spaces both separate tokens, and runs of them count as one break. For example,
    ''' "ab-cd  ef" gives args(1)="ab", args(2)="cd", args(3)="ef" and Numargs=3. Tokens go into
    ''' slots from 1 up, so args needs at least nine elements.
    ''' </summary>
    Public Sub ComlineSN(ByRef s As String, ByVal args() As String, ByRef Numargs As Integer)
        ' parses s into at most numargs arguments and places them into args
        ' on return numargs contains the number of arguments found

        Dim c As String
        Dim i As Integer
        Dim inArg As Short
        Dim ls As Integer
        Dim ma As Integer

        ' Once eight tokens are found, scanning stops when a ninth would begin, so later text is
        ' ignored.
        ma = 8 ' max args

        Numargs = 0
        inArg = 0
        ls = Len(s)
        For i = 1 To ls
            c = Mid(s, i, 1)
            ' Any character other than a dash or space belongs to a token. Reaching one while
            ' outside a token starts the next slot.
            If c <> "-" And c <> " " Then
                If Not inArg Then
                    If Numargs = ma Then Exit For
                    Numargs = Numargs + 1
                    inArg = True
                End If
                ' Characters are appended to whatever the slot already holds, so args should be
                ' empty on entry or the old text stays in front.
                args(Numargs) = args(Numargs) & c
            Else
                inArg = False
            End If
        Next i

    End Sub


End Module
