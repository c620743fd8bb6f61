''' <summary>
''' Holds the program's user-visible texts as public String fields and fills them from an INI file.
''' Get_Language_Strings makes one Get_Language_String call per text, passing a key, the field
''' itself by reference and an English default. Get_Language_String asks GetPrivateProfileString for
''' that key in one fixed section of one fixed file and writes the result straight into the field.
''' No field is assigned anywhere else in this module. Until Get_Language_Strings runs, each field
''' therefore holds Nothing, the default for a String field; after it runs, each loaded field holds
''' either the file's text or its default.
''' </summary>
Module LanguageStrings

    ''' <summary>
    ''' Get_Language_String never reads this field or LanguageChangeInProgress, and
    ''' Get_Language_Strings never writes them. The file name and section used for every lookup are
    ''' literals, so a different value here does not by itself change which texts get loaded.
    ''' </summary>
    Public GlobalLanguageNumber As Integer

    Public LanguageChangeInProgress As Boolean

    ''' <summary>
    ''' In the calls in Get_Language_Strings, the key for each Astr field is the field's own name,
    ''' sometimes followed by a blank. A translated file therefore has to use these names as its
    ''' keys. This first group holds general labels: author credits, the volume, gamma and shading
    ''' settings, the flight readouts and the paused notice.
    ''' </summary>
    Public AstrFullScreenModeSelected As String
    Public AstrLoadingdotdotdot As String
    Public AstrAuthor As String
    Public AstrAcknowledgments As String
    Public AstrTechnicalConsultant As String
    Public Astr3DModeling As String
    Public AstrMasterVolume As String
    Public AstrMusicVolume As String
    Public AstrRCSVolume As String
    Public AstrEngineVolume As String
    Public AstrGamma As String
    Public AstrShipShading As String
    Public AstrDisplayFPS As String
    Public AstrRCSFiring As String
    Public AstrLPDRedesignate As String
    ''' <summary>
    ''' The readout labels keep short defaults such as VertV, Alt and FwdV, while their keys are the
    ''' longer field names. Changing a default changes only what appears when the file lacks the
    ''' key.
    ''' </summary>
    Public AstrVertV As String
    Public AstrAlt As String
    Public AstrFwdV As String
    Public AstrFuel As String
    Public AstrLPD As String
    Public AstrTminus As String
    Public AstrCmdVV As String
    Public AstrVertmRad As String
    Public AstrHorzmRad As String
    Public AstrClosingVel As String
    Public AstrRange As String
    Public AstrFPS As String
    Public AstrPaused As String

    ''' <summary>
    ''' The texts from here through AstrScreen1of2F1fornextscreen belong to the keyboard help. There
    ''' are headings such as AstrViews and AstrMovement, one label per command, and a line whose
    ''' default calls itself screen 1 of 2. Of these headings, only AstrViews has an empty default.
    ''' </summary>
    Public AstrProgram As String
    Public AstrKeyboardAssignments As String
    Public AstrBasicCommands As String
    Public AstrGeneralHelp As String
    Public AstrComputerHelp As String
    Public AstrShowOrginalSite As String
    Public AstrFullscreenWindowedSwitch As String
    Public AstrStartFlying As String
    Public AstrStartReplay As String
    Public AstrScreenDumpFileName As String
    Public AstrScreenDump As String
    Public AstrExitIntroScreen As String
    Public AstrShowMenu As String
    Public AstrEscape As String
    Public AstrCenterControls As String
    Public AstrPause As String
    Public AstrUndock As String
    Public AstrEngineShutdown As String
    Public AstrPlantFlag As String
    Public AstrViews As String
    Public AstrVirtualView1 As String
    Public AstrVirtualView2 As String
    Public AstrVirtualView3 As String
    Public AstrCockpitView1 As String
    Public AstrCockpitView2 As String
    Public AstrCockpitView3 As String
    Public AstrSpotView1 As String
    Public AstrSpotView2 As String
    Public AstrGroundView As String
    Public AstrEVAView As String
    Public AstrMovement As String
    Public AstrWalkLeft As String
    Public AstrWalkRight As String
    Public AstrWalkForward As String
    Public AstrWalkBackward As String
    Public AstrRollLeft As String
    Public AstrRollRight As String
    Public AstrPitchUp As String
    Public AstrPitchDown As String
    Public AstrYawLeft As String
    Public AstrYawRight As String
    ''' <summary>
    ''' The Joy labels have defaults without the Joy prefix, for example Roll for AstrJoyRoll. They
    ''' are still separate keys from the keyboard labels such as AstrRollLeft, so a file can word
    ''' them differently.
    ''' </summary>
    Public AstrJoyRoll As String
    Public AstrJoyPitch As String
    Public AstrJoyThrottle As String
    Public AstrJoyYaw As String
    Public AstrJoyTranslateX As String
    Public AstrJoyTranslateY As String
    Public AstrJoyTranslateZ As String
    Public AstrJoyNone As String
    ''' <summary>
    ''' The six keyboard translation labels pair up as P and M for each axis X, Y and Z. They are
    ''' loaded in one block in Get_Language_Strings, between the walk and roll labels.
    ''' </summary>
    Public AstrKeyTranslatePX As String
    Public AstrKeyTranslateMX As String
    Public AstrKeyTranslatePY As String
    Public AstrKeyTranslateMY As String
    Public AstrKeyTranslatePZ As String
    Public AstrKeyTranslateMZ As String

    ''' <summary>
    ''' Camera control and cockpit switch labels. The toggle labels here are separate from the
    ''' position labels further down, such as AstrDeadbandLarge and AstrDeadbandSmall, so a file can
    ''' give each one its own wording.
    ''' </summary>
    Public AstrCameraControl As String
    Public AstrVirtualUp As String
    Public AstrVirtualDown As String
    Public AstrVirtualLeft As String
    Public AstrVirtualRight As String
    Public AstrLowerCamera As String
    Public AstrRaiseCamera As String
    Public AstrWiderCameraAngle As String
    Public AstrNarrowerCameraAngle As String
    Public AstrResetSpotView As String
    Public AstrCockpitSwitches As String
    Public AstrRODUp As String
    Public AstrRODDown As String
    Public AstrRatescaleToggle As String
    Public AstrDeadbandToggle As String
    Public AstrRollModeToggle As String
    Public AstrPitchModeToggle As String
    Public AstrYawModeToggle As String
    Public AstrAGSToggle As String
    Public AstrPGNSToggle As String
    Public AstrATTMONToggle As String
    Public AstrThrottleToggle As String
    Public AstrXPointerToggle As String
    Public AstrAbortAscent As String
    Public AstrAbortDescent As String
    Public AstrScreen1of2F1fornextscreen As String


    ''' <summary>
    ''' The DSKY key labels. Each digit key from 0 to 9 is loaded with a trailing blank in its key
    ''' string, while the function keys from AstrKeyPadPlus on mostly are not.
    ''' </summary>
    Public AstrDSKYKeys As String
    Public AstrKeyPad0 As String
    Public AstrKeyPad1 As String
    Public AstrKeyPad2 As String
    Public AstrKeyPad3 As String
    Public AstrKeyPad4 As String
    Public AstrKeyPad5 As String
    Public AstrKeyPad6 As String
    Public AstrKeyPad7 As String
    Public AstrKeyPad8 As String
    Public AstrKeyPad9 As String
    Public AstrKeyPadPlus As String
    Public AstrKeyPadMinus As String
    Public AstrKeyPadEntr As String
    Public AstrKeyPadClr As String
    Public AstrKeyPadRset As String
    Public AstrKeyPadPro As String
    Public AstrKeyPadNoun As String
    Public AstrKeyPadVerb As String

    ''' <summary>
    ''' The second help screen: continuous-switch labels and the labels for each position of each
    ''' mode switch. There are three positions each for AGS, PGNS, yaw, pitch and roll, and two each
    ''' for deadband, ratescale and throttle.
    ''' </summary>
    Public AstrKeyPadRelease As String
    Public AstrContinuousSwitches As String
    Public AstrKeyXpointerUp As String
    Public AstrKeyXpointerDown As String
    Public AstrManThrottleUp As String
    Public AstrManThrottleDown As String
    Public AstrATTMONPGNS As String
    Public AstrATTMONAGS As String
    Public AstrAGSOff As String
    Public AstrAGSHold As String
    Public AstrAGSAuto As String
    Public AstrPGNSOff As String
    Public AstrPGNSHold As String
    Public AstrPGNSAuto As String
    Public AstrYawModeOff As String
    Public AstrYawModePulse As String
    Public AstrYawModeAuto As String
    Public AstrPitchModeOff As String
    Public AstrPitchModePulse As String
    Public AstrPitchModeAuto As String
    Public AstrRollModeOff As String
    Public AstrRollModePulse As String
    Public AstrRollModeAuto As String
    Public AstrDeadbandLarge As String
    Public AstrDeadbandSmall As String
    Public AstrRatescaleHigh As String
    Public AstrRatescaleLow As String
    Public AstrThrottleAuto As String
    Public AstrThrottleMan As String
    ''' <summary>
    ''' Two versions of the closing line of the second help screen. Their defaults differ only by
    ''' the note about switching to windowed mode. Both are loaded every time; choosing between them
    ''' is left to the code that displays them.
    ''' </summary>
    Public AstrScreen2of2a As String
    Public AstrScreen2of2b As String

    ''' <summary>
    ''' Labels for the score table. AstrMaxPossible has the default Possible, so the field name
    ''' alone does not tell what text appears.
    ''' </summary>
    Public AstrScore As String
    Public AstrPilot As String
    Public AstrCategory As String
    Public AstrMaxPossible As String
    Public AstrHistorical As String
    Public AstrAccuracy As String
    Public AstrSmoothness As String
    Public AstrLandingSite As String
    Public AstrVelocity As String
    Public AstrManualThrottle As String
    Public AstrManualFlightTime As String
    Public AstrBonus As String
    Public AstrTotal As String
    Public AstrBestEver As String
    Public AstrAltitude As String
    Public AstrTime As String

    ''' <summary>
    ''' Short status messages. AstrPMEVAView is loaded twice in Get_Language_Strings with the same
    ''' key and default, so the second load only repeats the result of the first. AstrPMPGNSOff and
    ''' AstrPGNSOff share a default but are separate keys.
    ''' </summary>
    Public AstrPMAlreadyStaged As String
    Public AstrPMStaged As String
    Public AstrPMPGNSOff As String
    Public AstrPMPGNSAttitudeHold As String
    Public AstrPMPGNSAuto As String
    Public AstrPMReplayStarted As String
    Public AstrPMReplaySaved As String
    Public AstrPMSpotViewReset As String
    Public AstrPMNoEVAuntilLanding As String
    Public AstrPMNoEVAleaving As String
    Public AstrPMNoAbortsallowedinReplay As String
    Public AstrPMPressPROtoactivateLPDcapabilities As String
    Public AstrPMEVAView As String
    Public AstrPMEVAMode As String
    Public AstrPMYoucannotoperatetheDSKYduringEVA As String
    Public AstrPMProceed As String
    Public AstrPMDSKYReset As String
    Public AstrPMRoutineLightTest As String
    Public AstrPMProgram As String
    Public AstrPMStarted As String
    Public AstrPMCapture As String
    Public AstrPMNotenoughspeedforcapture As String
    Public AstrPMNoCaptureAngletoohigh As String
    Public AstrPMRetractingProbe As String
    Public AstrPMHardDock As String
    Public AstrPMOuch As String
    Public AstrPMKeyReleased As String
    Public AstrPMPGNStoAuto As String
    Public AstrPMYouarealeadyundocked As String
    Public AstrPMScreendumpFilename As String
    Public AstrPMLandedRaceEnded As String
    Public AstrPMRacingScore As String
    Public AstrPMTotalScore As String
    Public AstrPMRaceStarted As String
    Public AstrPMFinishedLineCrossed As String
    Public AstrPMManualThrottle As String
    Public AstrPMAutoThrottle As String
    Public AstrPMVirtualView As String
    Public AstrPMCockpitView As String
    Public AstrPMSpotViewChase As String
    Public AstrPMSpotView As String
    Public AstrPMGroundView As String

    ''' <summary>
    ''' The replay dialog texts and the option labels for texture quality, shadows, landscape
    ''' detail, rock graphics and rock density. Each level of each option has its own key, so a file
    ''' has to supply each of them.
    ''' </summary>
    Public AstrNone As String
    Public AstrStoredReplays As String
    Public AstrFileNametoSave As String
    Public AstrLoadReplay As String
    Public AstrQuickSave As String
    Public AstrTextureQualityLow As String
    Public AstrTextureQualityMedium As String
    Public AstrTextureQualityHigh As String
    Public AstrShadowsNone As String
    Public AstrShadowsSynthetic As String
    Public AstrShadowsMixed As String
    Public AstrShadowsReal As String
    Public AstrLandscapeDetailLOW As String
    Public AstrLandscapeDetailMEDIUM As String
    Public AstrLandscapeDetailHIGH As String
    Public AstrRockGraphicMostlyCrude As String
    Public AstrRockGraphicMoreCrude As String
    Public AstrRockGraphicMix As String
    Public AstrRockGraphicMoreReal As String
    Public AstrRockGraphicMostlyReal As String
    Public AstrRockDensityVeryLight As String
    Public AstrRockDensityLight As String
    Public AstrRockDensityMedium As String
    Public AstrRockDensityHeavy As String
    Public AstrRockDensityVeryHeavy As String

    ''' <summary>
    ''' Button and menu captions. AstrShowOpen and AstrMusic are loaded with empty defaults, so with
    ''' no matching key they become empty strings rather than English text.
    ''' </summary>
    Public AstrOK As String
    Public AstrCancel As String
    Public AstrStart As String
    Public AstrExit As String
    Public AstrReplay As String
    Public AstrSaveReplay As String
    Public AstrSave As String
    Public AstrLoad As String
    Public AstrContinue As String
    Public AstrEnd As String
    Public AstrShowOpen As String
    Public AstrMusic As String

    ''' <summary>
    ''' Registration dialog texts. AstrNotRegisterd and AstrNotRegistered are separate fields with
    ''' separate keys.
    ''' </summary>
    Public AstrNotValid As String
    ''' <summary>
    ''' AstrNotRegisterdTip and AstrRegisteredToTip are each loaded twice, once among the status
    ''' messages and again among the registration texts. The later call decides the final value.
    ''' </summary>
    Public AstrVeryNice As String
    Public AstrNotRegisterdTip As String
    Public AstrRegisteredToTip As String
    Public AstrProblem1 As String
    Public AstrProblem2 As String
    Public AstrProblem3 As String
    Public AstrNotRegisterd As String

    ''' <summary>
    ''' The four screen depth texts have defaults that read as one message when joined in order 1 to
    ''' 4. Each part must fit the 127-character limit on its own.
    ''' </summary>
    Public AstrErrorSceenDepth1 As String
    Public AstrErrorSceenDepth2 As String
    Public AstrErrorSceenDepth3 As String
    Public AstrErrorSceenDepth4 As String
    Public AstrErrorWrongScreen As String
    Public AstrColors As String

    ''' <summary>
    ''' Progress texts shown while loading. AstrInitiatingInputEngine and
    ''' AstrInitializingInputEngine are separate keys with the same default, so they show the same
    ''' words unless the file gives them different ones.
    ''' </summary>
    Public AstrInitializingMathLibrary As String
    Public AstrCreatingScreen2DImmediate As String
    Public AstrInitializingInputEngine As String
    Public AstrInitiatingGraphics As String
    Public AstrLoadingLargeMoonSurface As String
    Public AstrLoadingCSMTextures As String
    Public AstrLoadingCSM As String
    Public AstrLoadingLunarSurface As String
    Public AstrLoadingLandscapeTextures As String
    Public AstrCreatingLand As String
    Public AstrInitiatingStartFinishLine As String
    Public AstrSurveyorInitiated As String
    Public AstrInitiatingRocks As String
    Public AstrInitiatingStarfieldAndEarth As String
    Public AstrInitializingScene As String
    Public AstrCreatingLights As String
    Public AstrCreatingScreen2DText As String
    Public AstrCreatingFonts As String
    Public AstrCreatingCamera As String
    Public AstrInitiatingInputEngine As String
    Public AstrInitializingSounds As String
    Public AstrInitializingEffect As String
    Public AstrCreatingMaterials As String
    Public AstrCreatingRenderSurfaces As String
    Public AstrLoadingTextures As String
    Public AstrLoadingButtonTextures As String
    Public AstrInitializingParticleSystem As String
    Public AstrCreatingAtmosphere As String
    Public AstrInitiatingOpenCloseHatch As String
    Public AstrInitiatingVirtualCockpitModel As String
    Public AstrInitiatingSwitches As String
    Public AstrInitiatingLMAscentStage As String
    Public AstrInitiatingLMDescentStage As String
    Public AstrInitiatingRCSPlumes As String
    Public AstrInitiatingCameraPivot As String
    Public AstrDustSurfaceInitiated As String
    Public AstrCraterDebriInitiated As String
    Public AstrUSFlagInitiated As String
    Public AstrCreatingExplosion As String
    Public AstrFDAIBallInitiated As String
    Public AstrLoadingCommandModule As String
    Public AstrLoadingdetailedmoonsurface As String
    Public AstrSyntheticShadowInitiated As String
    Public AstrInitiatingBigMoon As String
    Public AstrInitializingButtons As String
    ''' <summary>
    ''' Texts for the error messages. Like every other field, they are filled only after
    ''' Get_Language_Strings has run, so any code that reads them earlier gets Nothing.
    ''' </summary>
    Public AstrGraphicError1 As String
    Public AstrGraphicError2 As String
    Public AstrFatalError As String
    Public AstrLoadingIniFile As String
    Public AstrLoadingLargeMoonSurfaceTexture As String
    Public Astrnotfound As String
    Public AstrBackMusic As String
    ''' <summary>
    ''' AstrSN has the default SN followed by a comma. AstrNotRegistered has the same default as
    ''' AstrNotRegisterd, but each reads its own key.
    ''' </summary>
    Public AstrSN As String
    Public AstrNotRegistered As String

    ''' <summary>
    ''' Labels for the staging, master arm, engine alternate monitor and engine arm switches. Their
    ''' defaults are identifier-like words such as KeyStage_Toggle, so without a file entry that is
    ''' the literal text these fields hold.
    ''' </summary>
    Public AstrStage_Toggle As String
    Public AstrMasterArm_Toggle As String
    Public AstrEngAlt_Monitor_Toggle As String
    Public AstrEngineArm_Toggle As String
    Public AstrStage_Safe_Down As String
    Public AstrStage_Fire_UP As String
    Public AstrMasterArmOff_Down As String
    Public AstrMasterArmFire_UP As String
    Public AstrEngAlt_Monitor_up As String
    Public AstrEngAlt_Monitor_down As String
    Public AstrEngineArmAPS_up As String
    Public AstrEngineArmOff_mid As String
    Public AstrEngineArmDPS_down As String

    ''' <summary>
    ''' Looks up one text under key StoUse in the "English Language" section of
    ''' EagleLangEnglish.ini, in the program folder, and writes it into SActual. SActual is ByRef,
    ''' which is how each module field gets filled; the caller passes the field itself. If the file
    ''' or the key is missing, sDefault is used. A key that exists with an empty value gives "", not
    ''' the default. Both the key and the default reach GetPrivateProfileString unchanged. It
    ''' ignores blanks at the ends of the key, so a key with a trailing space finds the entry
    ''' without it. The result never exceeds 127 characters, because the buffer holds 128 and one
    ''' place goes to the terminating null.
    ''' </summary>
    Public Sub Get_Language_String(ByRef StoUse As String, ByRef SActual As String, ByRef sDefault As String)

        ' Path, section and the two size values are locals, rebuilt on each call. No state carries
        ' over from one lookup to the next, so the order of calls in Get_Language_Strings matters
        ' only when a field is loaded twice.
        Dim sTempLanguageFile As String
        Dim sSection As String
        Dim tmp As String

        Dim STemp As String
        ' sSize receives the count of characters returned, and lSize is the buffer length passed
        ' in. With a 128-character buffer, neither value comes near the limits of Integer.
        Dim sSize, lSize As Integer

        ' The path is put together on every call. If Global_Renamed.MainPath changes between
        ' calls, later lookups read from the new folder. The file name is a literal, so every
        ' language setting reads this same file.
        sTempLanguageFile = Global_Renamed.MainPath & "\" & "EagleLangEnglish.ini"
        tmp = ""

        'store initial string
        STemp = Space(128)
        'size of temp space
        lSize = Len(STemp)

        'section/group INI file is looking for
        sSection = "English Language"
        ' The return value is the number of characters copied, not counting the null. For example,
        ' with the key AstrGamma missing and the default Gamma, the function copies Gamma into
        ' STemp and returns 5. With the key present and holding Gamma Level, it returns 11.
        sSize = INI.GetPrivateProfileString(sSection, StoUse, sDefault, STemp, lSize, sTempLanguageFile)

        ' Left keeps only the characters that were copied. Without it, the field would also carry
        ' the null and the unused blanks of the 128-character buffer. In the example, Left(STemp,
        ' 5) gives Gamma. When the default is empty and the key is missing, sSize is 0 and the
        ' field becomes "", which is not the same as Nothing.
        SActual = Left(STemp, sSize)
    End Sub

    ''' <summary>
    ''' Fills the Astr fields in one pass, in the order written, with one file lookup per call.
    ''' Because each call assigns to the field through ByRef, a field loaded more than once keeps
    ''' the result of its last call. Running it again overwrites every field listed, which is how
    ''' new file contents would be picked up. It never assigns GlobalLanguageNumber or
    ''' LanguageChangeInProgress.
    ''' </summary>
    Public Sub Get_Language_Strings()

        ' The key and default here are string literals passed to ByRef parameters. Visual Basic
        ' passes temporary copies of them, so only the second argument, a real field, is written
        ' back.
        Get_Language_String("AstrFullScreenModeSelected", AstrFullScreenModeSelected, "Full Screen Mode Selected")
        Get_Language_String("AstrLoadingdotdotdot", AstrLoadingdotdotdot, "Loading...")
        Get_Language_String("AstrAuthor", AstrAuthor, "Author")
        ' A key with a trailing blank, like this one and many below, finds the same file entry as
        ' the bare field name, under the lookup rule of Get_Language_String. Translators can
        ' therefore write keys without the blank.
        Get_Language_String("AstrAcknowledgments ", AstrAcknowledgments, "Acknowledgments")
        Get_Language_String("AstrTechnicalConsultant ", AstrTechnicalConsultant, "Technical Consultant")
        Get_Language_String("Astr3DModeling", Astr3DModeling, "3D Modeling")
        Get_Language_String("AstrMasterVolume", AstrMasterVolume, "Master Volume")
        Get_Language_String("AstrMusicVolume ", AstrMusicVolume, "Music Volume")
        Get_Language_String("AstrRCSVolume", AstrRCSVolume, "RCS Volume")
        Get_Language_String("AstrEngineVolume", AstrEngineVolume, "Engine Volume")
        Get_Language_String("AstrGamma", AstrGamma, "Gamma")
        Get_Language_String("AstrShipShading ", AstrShipShading, "Ship Shading")
        Get_Language_String("AstrDisplayFPS", AstrDisplayFPS, "Display FPS")
        ' AstrPaused is loaded here, out of its declaration order. Since each call is independent,
        ' where a single-load field appears in this list has no effect on its value.
        Get_Language_String("AstrPaused", AstrPaused, "Simulation Paused")
        Get_Language_String("AstrRCSFiring", AstrRCSFiring, "RCS Firing")
        Get_Language_String("AstrLPDRedesignate", AstrLPDRedesignate, "LPD Redesignate")
        Get_Language_String("AstrVertV", AstrVertV, "VertV")
        Get_Language_String("AstrAlt ", AstrAlt, "Alt")
        Get_Language_String("AstrFwdV", AstrFwdV, "FwdV")
        Get_Language_String("AstrFuel", AstrFuel, "Fuel")
        Get_Language_String("AstrLPD ", AstrLPD, "LPD")
        Get_Language_String("AstrTminus", AstrTminus, "Tminus")
        Get_Language_String("AstrCmdVV", AstrCmdVV, "CmdVV")
        Get_Language_String("AstrVertmRad", AstrVertmRad, "Vert.mRad")
        Get_Language_String("AstrHorzmRad", AstrHorzmRad, "Horz.mRad")
        Get_Language_String("AstrClosingVel", AstrClosingVel, "Closing Vel")
        Get_Language_String("AstrRange", AstrRange, "Range")
        Get_Language_String("AstrFPS ", AstrFPS, "FPS")

        Get_Language_String("AstrProgram ", AstrProgram, "Program")
        Get_Language_String("AstrKeyboardAssignments ", AstrKeyboardAssignments, "KeyboardAssignments")
        Get_Language_String("AstrBasicCommands", AstrBasicCommands, "Basic Commands")
        Get_Language_String("AstrGeneralHelp ", AstrGeneralHelp, "General Help")
        Get_Language_String("AstrComputerHelp", AstrComputerHelp, "Computer Help")
        Get_Language_String("AstrShowOrginalSite ", AstrShowOrginalSite, "Show Orginal Site")
        Get_Language_String("AstrFullscreenWindowedSwitch", AstrFullscreenWindowedSwitch, "Fullscreen Windowed Switch")
        Get_Language_String("AstrStartFlying ", AstrStartFlying, "Start Flying")
        Get_Language_String("AstrStartReplay ", AstrStartReplay, "Start Replay")
        ' AstrSaveReplay and AstrSave are declared with the button captions but loaded here among
        ' the help texts. Each is loaded only once, so this position gives the same result as any
        ' other.
        Get_Language_String("AstrSaveReplay", AstrSaveReplay, "Save Replay")
        Get_Language_String("AstrSave", AstrSave, "Save")
        Get_Language_String("AstrScreenDumpFileName", AstrScreenDumpFileName, "Screen Dump File Name")
        Get_Language_String("AstrScreenDump", AstrScreenDump, "Screen Dump")
        Get_Language_String("AstrExitIntroScreen ", AstrExitIntroScreen, "Exit IntroScreen")
        Get_Language_String("AstrShowMenu", AstrShowMenu, "Show Menu")
        Get_Language_String("AstrEscape", AstrEscape, "Escape")
        Get_Language_String("AstrCenterControls", AstrCenterControls, "Center Controls")
        Get_Language_String("AstrPause", AstrPause, "Pause")
        Get_Language_String("AstrUndock", AstrUndock, "Undock")
        Get_Language_String("AstrEngineShutdown", AstrEngineShutdown, "Engine Shutdown")
        Get_Language_String("AstrPlantFlag", AstrPlantFlag, "Plant Flag")
        ' With an empty default, a missing key leaves AstrViews as "". This heading therefore has
        ' no English fallback, unlike its neighbours, whose defaults spell out their text.
        Get_Language_String("AstrViews", AstrViews, "")
        Get_Language_String("AstrVirtualView1", AstrVirtualView1, "Virtual Cockpit 1")
        Get_Language_String("AstrVirtualView2", AstrVirtualView2, "Virtual Cockpit 2")
        Get_Language_String("AstrVirtualView3", AstrVirtualView3, "Virtual Cockpit 3")
        Get_Language_String("AstrCockpitView1", AstrCockpitView1, "Cockpit View 1")
        Get_Language_String("AstrCockpitView2", AstrCockpitView2, "Cockpit View 2")
        Get_Language_String("AstrCockpitView3", AstrCockpitView3, "Cockpit View 3")
        Get_Language_String("AstrSpotView1", AstrSpotView1, "Spot View 1")
        Get_Language_String("AstrSpotView2", AstrSpotView2, "Spot View 2")
        Get_Language_String("AstrGroundView", AstrGroundView, "Ground View")
        Get_Language_String("AstrEVAView ", AstrEVAView, "EVA View")
        Get_Language_String("AstrMovement", AstrMovement, "Movement")
        Get_Language_String("AstrWalkLeft", AstrWalkLeft, "Walk Left")
        Get_Language_String("AstrWalkRight", AstrWalkRight, "Walk Right")
        Get_Language_String("AstrWalkForward ", AstrWalkForward, "Walk Forward")
        Get_Language_String("AstrWalkBackward", AstrWalkBackward, "Walk Backward")


        ' The translation labels are loaded in their own block here, between the walk and roll
        ' labels. The value is the same whatever the position, because no field in this block is
        ' loaded anywhere else.
        Get_Language_String("AstrKeyTranslatePX", AstrKeyTranslatePX, "Key TranslatePX")
        Get_Language_String("AstrKeyTranslateMX", AstrKeyTranslateMX, "Key TranslateMX")
        Get_Language_String("AstrKeyTranslatePY", AstrKeyTranslatePY, "Key TranslatePY")
        Get_Language_String("AstrKeyTranslateMY", AstrKeyTranslateMY, "Key TranslateMY")
        Get_Language_String("AstrKeyTranslatePZ", AstrKeyTranslatePZ, "Key TranslatePZ")
        Get_Language_String("AstrKeyTranslateMZ", AstrKeyTranslateMZ, "Key TranslateMZ")


        Get_Language_String("AstrRollLeft", AstrRollLeft, "Roll Left")
        Get_Language_String("AstrRollRight", AstrRollRight, "Roll Right")
        Get_Language_String("AstrPitchUp ", AstrPitchUp, "Pitch Up")
        Get_Language_String("AstrPitchDown", AstrPitchDown, "Pitch Down")
        Get_Language_String("AstrYawLeft ", AstrYawLeft, "Yaw Left")
        Get_Language_String("AstrYawRight", AstrYawRight, "Yaw Right")

        ' Several Joy keys carry a trailing blank while others do not. Under the lookup rule all
        ' of them match entries named exactly after the fields.
        Get_Language_String("AstrJoyRoll ", AstrJoyRoll, "Roll")
        Get_Language_String("AstrJoyPitch", AstrJoyPitch, "Pitch")
        Get_Language_String("AstrJoyThrottle ", AstrJoyThrottle, "Throttle")
        Get_Language_String("AstrJoyYaw", AstrJoyYaw, "Yaw")
        Get_Language_String("AstrJoyTranslateX", AstrJoyTranslateX, "TranslateX")
        Get_Language_String("AstrJoyTranslateY", AstrJoyTranslateY, "TranslateY")
        Get_Language_String("AstrJoyTranslateZ", AstrJoyTranslateZ, "TranslateZ")
        Get_Language_String("AstrJoyNone ", AstrJoyNone, "None")

        Get_Language_String("AstrCameraControl", AstrCameraControl, "Camera Control")
        Get_Language_String("AstrVirtualUp", AstrVirtualUp, "Virtual Up")
        Get_Language_String("AstrVirtualDown ", AstrVirtualDown, "Virtual Down")
        Get_Language_String("AstrVirtualLeft ", AstrVirtualLeft, "Virtual Left")
        Get_Language_String("AstrVirtualRight", AstrVirtualRight, "Virtual Right")
        Get_Language_String("AstrLowerCamera ", AstrLowerCamera, "Lower Camera")
        Get_Language_String("AstrRaiseCamera ", AstrRaiseCamera, "Raise Camera")
        Get_Language_String("AstrWiderCameraAngle", AstrWiderCameraAngle, "Wider Camera Angle")
        Get_Language_String("AstrNarrowerCameraAngle ", AstrNarrowerCameraAngle, "Narrower Camera Angle")
        Get_Language_String("AstrResetSpotView", AstrResetSpotView, "Reset Spot View")

        Get_Language_String("AstrCockpitSwitches ", AstrCockpitSwitches, "Cockpit Switches")
        Get_Language_String("AstrRODUp", AstrRODUp, "ROD Up")
        Get_Language_String("AstrRODDown ", AstrRODDown, "ROD Down")
        Get_Language_String("AstrRatescaleToggle ", AstrRatescaleToggle, "Ratescale Toggle")
        Get_Language_String("AstrDeadbandToggle", AstrDeadbandToggle, "Deadband Toggle")
        Get_Language_String("AstrRollModeToggle", AstrRollModeToggle, "Roll Mode Toggle")
        Get_Language_String("AstrPitchModeToggle ", AstrPitchModeToggle, "Pitch Mode Toggle")
        Get_Language_String("AstrYawModeToggle", AstrYawModeToggle, "Yaw Mode Toggle")
        Get_Language_String("AstrAGSToggle", AstrAGSToggle, "AGS Toggle")
        Get_Language_String("AstrPGNSToggle", AstrPGNSToggle, "PGNS Toggle")
        Get_Language_String("AstrATTMONToggle", AstrATTMONToggle, "ATTMON Toggle")
        Get_Language_String("AstrThrottleToggle", AstrThrottleToggle, "Throttle Toggle")
        Get_Language_String("AstrXPointerToggle", AstrXPointerToggle, "XPointer Toggle")

        Get_Language_String("AstrAbortAscent ", AstrAbortAscent, "Abort Ascent")
        Get_Language_String("AstrAbortDescent", AstrAbortDescent, "Abort Descent")


        ' This default is 35 characters, well under the 127-character limit. A translated help
        ' line in the file can therefore be more than three times as long before it is cut.
        Get_Language_String("AstrScreen1of2F1fornextscreen", AstrScreen1of2F1fornextscreen, "Screen 1 of 2 - F1 for next screen.")

        Get_Language_String("AstrDSKYKeys", AstrDSKYKeys, "DSKY Keys")
        ' All ten digit keys have a trailing blank. Their file entries can be written without it
        ' and are still found.
        Get_Language_String("AstrKeyPad0 ", AstrKeyPad0, "KeyPad 0")
        Get_Language_String("AstrKeyPad1 ", AstrKeyPad1, "KeyPad 1")
        Get_Language_String("AstrKeyPad2 ", AstrKeyPad2, "KeyPad 2")
        Get_Language_String("AstrKeyPad3 ", AstrKeyPad3, "KeyPad 3")
        Get_Language_String("AstrKeyPad4 ", AstrKeyPad4, "KeyPad 4")
        Get_Language_String("AstrKeyPad5 ", AstrKeyPad5, "KeyPad 5")
        Get_Language_String("AstrKeyPad6 ", AstrKeyPad6, "KeyPad 6")
        Get_Language_String("AstrKeyPad7 ", AstrKeyPad7, "KeyPad 7")
        Get_Language_String("AstrKeyPad8 ", AstrKeyPad8, "KeyPad 8")
        Get_Language_String("AstrKeyPad9 ", AstrKeyPad9, "KeyPad 9")


        Get_Language_String("AstrKeyPadPlus", AstrKeyPadPlus, "KeyPad Plus")
        Get_Language_String("AstrKeyPadMinus ", AstrKeyPadMinus, "KeyPad Minus")
        Get_Language_String("AstrKeyPadEntr", AstrKeyPadEntr, "KeyPad Entr")
        Get_Language_String("AstrKeyPadClr", AstrKeyPadClr, "KeyPad Clr")
        Get_Language_String("AstrKeyPadRset", AstrKeyPadRset, "KeyPad Rset")

        Get_Language_String("AstrKeyPadPro", AstrKeyPadPro, "KeyPad Pro")
        Get_Language_String("AstrKeyPadNoun", AstrKeyPadNoun, "KeyPad Noun")
        Get_Language_String("AstrKeyPadVerb", AstrKeyPadVerb, "KeyPad Verb")


        Get_Language_String("AstrKeyPadRelease", AstrKeyPadRelease, "KeyPad Release")
        Get_Language_String("AstrContinuousSwitches", AstrContinuousSwitches, "Continuous Switches")
        Get_Language_String("AstrKeyXpointerUp", AstrKeyXpointerUp, "Key Xpointer Up")
        Get_Language_String("AstrKeyXpointerDown ", AstrKeyXpointerDown, "Key Xpointer Down")
        Get_Language_String("AstrManThrottleUp", AstrManThrottleUp, "Man Throttle Up")
        Get_Language_String("AstrManThrottleDown ", AstrManThrottleDown, "Man Throttle Down")
        Get_Language_String("AstrATTMONPGNS", AstrATTMONPGNS, "ATTMON PGNS")
        Get_Language_String("AstrATTMONAGS", AstrATTMONAGS, "ATTMON AGS")
        Get_Language_String("AstrAGSOff", AstrAGSOff, "AGS Off")
        Get_Language_String("AstrAGSHold ", AstrAGSHold, "AGS Hold")
        ' What appears is the default exactly as written here, whenever the file lacks the key.
        ' Correcting the wording of a default changes only that fallback case.
        Get_Language_String("AstrAGSAuto ", AstrAGSAuto, "AGSA Auto")
        Get_Language_String("AstrPGNSOff ", AstrPGNSOff, "PGNS Off")
        Get_Language_String("AstrPGNSHold", AstrPGNSHold, "PGNS Hold")
        Get_Language_String("AstrPGNSAuto", AstrPGNSAuto, "PGNS Auto")
        Get_Language_String("AstrYawModeOff", AstrYawModeOff, "Yaw Mode Off")
        Get_Language_String("AstrYawModePulse", AstrYawModePulse, "Yaw Mode Pulse")
        Get_Language_String("AstrYawModeAuto ", AstrYawModeAuto, "Yaw Mode Auto")
        Get_Language_String("AstrPitchModeOff", AstrPitchModeOff, "Pitch Mode Off")
        Get_Language_String("AstrPitchModePulse", AstrPitchModePulse, "Pitch Mode Pulse")
        Get_Language_String("AstrPitchModeAuto", AstrPitchModeAuto, "Pitch ModeA uto")
        Get_Language_String("AstrRollModeOff ", AstrRollModeOff, "Roll Mode Off")
        Get_Language_String("AstrRollModePulse", AstrRollModePulse, "Roll Mode Pulse")
        Get_Language_String("AstrRollModeAuto", AstrRollModeAuto, "Roll Mode Auto")
        Get_Language_String("AstrDeadbandLarge", AstrDeadbandLarge, "Deadband Large")
        Get_Language_String("AstrDeadbandSmall", AstrDeadbandSmall, "Deadband Small")
        Get_Language_String("AstrRatescaleHigh", AstrRatescaleHigh, "Ratescale High")
        Get_Language_String("AstrRatescaleLow", AstrRatescaleLow, "Ratescale Low")
        Get_Language_String("AstrThrottleAuto", AstrThrottleAuto, "Throttle Auto")
        Get_Language_String("AstrThrottleMan ", AstrThrottleMan, "Throttle Man")


        ' At 76 characters, this is one of the longest help defaults. It leaves 51 characters of
        ' room under the 127-character cut for a longer translation.
        Get_Language_String("AstrScreen2of2a ", AstrScreen2of2a, "Screen 2 of 2 - F1 again for main help (switch to windowed) or ESC to exit.")
        Get_Language_String("AstrScreen2of2b ", AstrScreen2of2b, "Screen 2 of 2 - F1 again for main help or ESC to exit.")

        Get_Language_String("AstrScore", AstrScore, "Score")
        Get_Language_String("AstrPilot", AstrPilot, "Pilot")
        Get_Language_String("AstrCategory", AstrCategory, "Category")
        ' The key follows the field name AstrMaxPossible, but the default is just Possible. A file
        ' entry under this key replaces that shorter word.
        Get_Language_String("AstrMaxPossible ", AstrMaxPossible, "Possible")
        Get_Language_String("AstrHistorical", AstrHistorical, "Historical")
        Get_Language_String("AstrAccuracy", AstrAccuracy, "Accuracy")
        Get_Language_String("AstrSmoothness", AstrSmoothness, "Smoothness")
        Get_Language_String("AstrLandingSite ", AstrLandingSite, "Landing Site")
        Get_Language_String("AstrVelocity", AstrVelocity, "Velocity")
        Get_Language_String("AstrManualThrottle", AstrManualThrottle, "Manual Throttle")
        Get_Language_String("AstrManualFlightTime", AstrManualFlightTime, "Manual Flight Time")
        Get_Language_String("AstrBonus", AstrBonus, "Bonus")
        Get_Language_String("AstrTotal", AstrTotal, "Total")
        Get_Language_String("AstrBestEver", AstrBestEver, "Best Ever")
        Get_Language_String("AstrAltitude", AstrAltitude, "Altitude")
        Get_Language_String("AstrTime", AstrTime, "Time")

        ' The status messages start here. None of them has an empty default, so each field holds
        ' readable English even without a file.
        Get_Language_String("AstrPMAlreadyStaged ", AstrPMAlreadyStaged, "Already Staged")
        Get_Language_String("AstrPMStaged", AstrPMStaged, "Staged")
        Get_Language_String("AstrPMPGNSOff", AstrPMPGNSOff, "PGNS Off")
        Get_Language_String("AstrPMPGNSAttitudeHold", AstrPMPGNSAttitudeHold, "PGNS Attitude Hold")
        Get_Language_String("AstrPMPGNSAuto", AstrPMPGNSAuto, "PGNS Auto")
        Get_Language_String("AstrPMReplayStarted ", AstrPMReplayStarted, "Replay Started")
        Get_Language_String("AstrPMReplaySaved", AstrPMReplaySaved, "Replay Saved")
        Get_Language_String("AstrPMSpotViewReset ", AstrPMSpotViewReset, "Spot View Reset")
        Get_Language_String("AstrPMNoEVAuntilLanding ", AstrPMNoEVAuntilLanding, "No EVA until Landing!")
        Get_Language_String("AstrPMNoEVAleaving", AstrPMNoEVAleaving, "No EVA")
        Get_Language_String("AstrPMNoAbortsallowedinReplay", AstrPMNoAbortsallowedinReplay, "No Aborts allowed in Replay.")
        Get_Language_String("AstrPMPressPROtoactivateLPDcapabilities", AstrPMPressPROtoactivateLPDcapabilities, "Press PRO to activate LPD capabilities.")
        ' AstrPMEVAView is loaded here and again further down with the same key and default. Both
        ' calls produce the same value, and the later one simply overwrites it.
        Get_Language_String("AstrPMEVAView", AstrPMEVAView, "EVA View")
        Get_Language_String("AstrPMEVAMode", AstrPMEVAMode, "EVA Mode")
        Get_Language_String("AstrPMYoucannotoperatetheDSKYduringEVA", AstrPMYoucannotoperatetheDSKYduringEVA, "You cannot operate the DSKY during EVA.")
        Get_Language_String("AstrPMProceed", AstrPMProceed, "Proceed")
        Get_Language_String("AstrPMDSKYReset ", AstrPMDSKYReset, "DSKY Reset")
        Get_Language_String("AstrPMRoutineLightTest", AstrPMRoutineLightTest, "Routine Light Test")
        Get_Language_String("AstrPMProgram", AstrPMProgram, "Program")
        Get_Language_String("AstrPMStarted", AstrPMStarted, "Started")
        Get_Language_String("AstrPMCapture", AstrPMCapture, "Capture")
        Get_Language_String("AstrPMNotenoughspeedforcapture", AstrPMNotenoughspeedforcapture, "Not enough speed for capture.")
        Get_Language_String("AstrPMNoCaptureAngletoohigh ", AstrPMNoCaptureAngletoohigh, "No Capture - Angle too high.")
        Get_Language_String("AstrPMRetractingProbe", AstrPMRetractingProbe, "Retracting Probe...")
        Get_Language_String("AstrPMHardDock", AstrPMHardDock, "Hard Dock!")
        Get_Language_String("AstrPMOuch", AstrPMOuch, "Ouch!")
        Get_Language_String("AstrPMKeyReleased", AstrPMKeyReleased, "Key Released")
        ' The default wording differs from the field name, which mentions only PGNS and Auto.
        ' Translators should follow the text of the default, not the key.
        Get_Language_String("AstrPMPGNStoAuto", AstrPMPGNStoAuto, "Checklist Item, PGNS must be in Auto")
        Get_Language_String("AstrPMYouarealeadyundocked", AstrPMYouarealeadyundocked, "You are aleady undocked.")
        Get_Language_String("AstrPMScreendumpFilename", AstrPMScreendumpFilename, "Screendump Filename")
        Get_Language_String("AstrPMLandedRaceEnded", AstrPMLandedRaceEnded, "Landed! Race Ended.")
        Get_Language_String("AstrPMRacingScore", AstrPMRacingScore, "Racing Score")
        Get_Language_String("AstrPMTotalScore", AstrPMTotalScore, "Total Score")
        Get_Language_String("AstrPMRaceStarted", AstrPMRaceStarted, "Race Started")
        Get_Language_String("AstrPMFinishedLineCrossed", AstrPMFinishedLineCrossed, "Finish Line Crossed!")
        Get_Language_String("AstrSN", AstrSN, "SN,")
        Get_Language_String("AstrNotRegistered", AstrNotRegistered, "Not Registered")
        ' This default ends with a double-quote character, because the doubled quote inside the
        ' literal stands for one quote. The second load of this field further down has no quote
        ' and runs later. So when the key is missing, the final text has no quote; when the key is
        ' present, both loads give the file text.
        Get_Language_String("AstrNotRegisterdTip ", AstrNotRegisterdTip, "Not Registered - You can do a lot more flying with a registered copy!""")
        ' This field is loaded again further down with an identical key and default. The final
        ' value is therefore the same whichever of the two calls is kept.
        Get_Language_String("AstrRegisteredToTip ", AstrRegisteredToTip, "Registered to                                                                                                                                      ,")
        Get_Language_String("AstrPMManualThrottle", AstrPMManualThrottle, "Manual Throttle")
        Get_Language_String("AstrPMAutoThrottle", AstrPMAutoThrottle, "Auto Throttle")

        Get_Language_String("AstrPMVirtualView", AstrPMVirtualView, "Virtual View")
        ' This second load of AstrPMEVAView gives the value the field finally keeps. Since its key
        ' and default match the earlier call, the result does not change.
        Get_Language_String("AstrPMEVAView", AstrPMEVAView, "EVA View")
        Get_Language_String("AstrPMCockpitView", AstrPMCockpitView, "Cockpit View")
        Get_Language_String("AstrPMSpotViewChase ", AstrPMSpotViewChase, "Spot View Chase")
        Get_Language_String("AstrPMSpotView", AstrPMSpotView, "Spot View")
        Get_Language_String("AstrPMGroundView", AstrPMGroundView, "Ground View")


        ' The replay dialog texts. AstrNone is loaded here and AstrJoyNone separately above; both
        ' default to None but read different keys.
        Get_Language_String("AstrStoredReplays", AstrStoredReplays, "Stored Replays")
        Get_Language_String("AstrFileNametoSave", AstrFileNametoSave, "File Name to Save")
        Get_Language_String("AstrLoadReplay", AstrLoadReplay, "Load Replay")
        Get_Language_String("AstrNone", AstrNone, "None")
        ' As with every default, this text is used as written only when the file has no
        ' AstrQuickSave entry.
        Get_Language_String("AstrQuickSave", AstrQuickSave, "Quick kSave")

        ' The option labels are loaded in ascending order of level within each setting. Each is
        ' independent, so a missing key affects only its own label.
        Get_Language_String("AstrTextureQualityLow", AstrTextureQualityLow, "Texture Quality Low")
        Get_Language_String("AstrTextureQualityMedium", AstrTextureQualityMedium, "Texture Quality Medium")
        Get_Language_String("AstrTextureQualityHigh", AstrTextureQualityHigh, "Texture Quality High")
        Get_Language_String("AstrShadowsNone ", AstrShadowsNone, "Shadows, None")
        Get_Language_String("AstrShadowsSynthetic", AstrShadowsSynthetic, "Shadows, Synthetic")
        Get_Language_String("AstrShadowsMixed", AstrShadowsMixed, "Shadows, Mixed")
        Get_Language_String("AstrShadowsReal ", AstrShadowsReal, "Shadows, Real")
        Get_Language_String("AstrLandscapeDetailLOW", AstrLandscapeDetailLOW, "Landscape Detail, LOW")
        Get_Language_String("AstrLandscapeDetailMEDIUM", AstrLandscapeDetailMEDIUM, "Landscape Detail, MEDIUM")
        Get_Language_String("AstrLandscapeDetailHIGH ", AstrLandscapeDetailHIGH, "Landscape Detail, HIGH")
        Get_Language_String("AstrRockGraphicMostlyCrude", AstrRockGraphicMostlyCrude, "Rock Graphic, Mostly Crude")
        Get_Language_String("AstrRockGraphicMoreCrude", AstrRockGraphicMoreCrude, "Rock Graphic, More Crude")
        Get_Language_String("AstrRockGraphicMix", AstrRockGraphicMix, "Rock Graphic, Mix")
        Get_Language_String("AstrRockGraphicMoreReal ", AstrRockGraphicMoreReal, "Rock Graphic, More Real")
        Get_Language_String("AstrRockGraphicMostlyReal", AstrRockGraphicMostlyReal, "Rock Graphic, Mostly Real")
        Get_Language_String("AstrRockDensityVeryLight", AstrRockDensityVeryLight, "Rock Density, Very Light")
        Get_Language_String("AstrRockDensityLight", AstrRockDensityLight, "Rock Density, Light")
        Get_Language_String("AstrRockDensityMedium", AstrRockDensityMedium, "Rock Density, Medium")
        Get_Language_String("AstrRockDensityHeavy", AstrRockDensityHeavy, "Rock Density, Heavy")
        Get_Language_String("AstrRockDensityVeryHeavy", AstrRockDensityVeryHeavy, "Rock Density, Very Heavy")

        ' These button captions all have non-empty defaults. The last two calls in this block are
        ' the exceptions, with empty defaults.
        Get_Language_String("AstrOK", AstrOK, "OK")
        Get_Language_String("AstrCancel", AstrCancel, "Cancel")
        Get_Language_String("AstrStart", AstrStart, "Start")
        Get_Language_String("AstrExit", AstrExit, "Exit")
        Get_Language_String("AstrReplay", AstrReplay, "Replay")
        Get_Language_String("AstrLoad", AstrLoad, "Load")
        Get_Language_String("AstrContinue", AstrContinue, "Continue")
        Get_Language_String("AstrEnd ", AstrEnd, "End")
        ' AstrShowOpen and AstrMusic default to "". Without file entries they end up empty, so any
        ' caption built from them shows nothing in that place.
        Get_Language_String("AstrShowOpen", AstrShowOpen, "")
        Get_Language_String("AstrMusic", AstrMusic, "")

        ' The registration texts. At 74 characters, this default leaves 53 characters of room
        ' under the 127-character cut.
        Get_Language_String("AstrNotValid", AstrNotValid, "Not a valid serial number or mismatched first/last name. Check your entry.")
        Get_Language_String("AstrVeryNice", AstrVeryNice, "Very nice!  You are now registered.")
        ' This is the final load of AstrNotRegisterdTip, so its quote-free default is the one a
        ' missing key leaves in the field.
        Get_Language_String("AstrNotRegisterdTip ", AstrNotRegisterdTip, "Not Registered - You can do a lot more flying with a registered copy!")
        Get_Language_String("AstrRegisteredToTip ", AstrRegisteredToTip, "Registered to                                                                                                                                      ,")
        Get_Language_String("AstrProblem1", AstrProblem1, "The online registration was succesful but there seems to be a problem.")
        ' At 103 characters, this default leaves only 24 characters of room under the
        ' 127-character cut. A longer translation in the file will lose its end.
        Get_Language_String("AstrProblem2", AstrProblem2, "Perhaps the First/Last name entered on the registration is different then the one you put in the boxes.")
        Get_Language_String("AstrProblem3", AstrProblem3, "Try entering the First/Last name from the online registration in manual entry.")
        ' AstrNotRegisterd reads its own key, distinct from AstrNotRegistered loaded above,
        ' although both default to Not Registered.
        Get_Language_String("AstrNotRegisterd", AstrNotRegisterd, "Not Registered")

        ' The four depth texts are separate keys. A translation has to split its sentence across
        ' the same four entries, and each entry is cut at 127 characters on its own.
        Get_Language_String("AstrErrorSceenDepth1", AstrErrorSceenDepth1, "Your current screen color depth is                                                                                                                                      ,")
        Get_Language_String("AstrErrorSceenDepth2", AstrErrorSceenDepth2, "If you wish to run in windowed mode")
        Get_Language_String("AstrErrorSceenDepth3", AstrErrorSceenDepth3, "you must select 16 bit or 32 bit color depth")
        Get_Language_String("AstrErrorSceenDepth4", AstrErrorSceenDepth4, "from Windows Display Properties settings.")
        Get_Language_String("AstrErrorWrongScreen", AstrErrorWrongScreen, "Wrong screen color depth")
        Get_Language_String("AstrColors", AstrColors, "Colors")


        ' The loading progress texts. Their defaults often differ slightly from the field names,
        ' such as Creating 2D Screen for AstrCreatingScreen2DImmediate.
        Get_Language_String("AstrInitializingMathLibrary ", AstrInitializingMathLibrary, "Initializing Math Library")
        Get_Language_String("AstrCreatingScreen2DImmediate", AstrCreatingScreen2DImmediate, "Creating 2D Screen")
        Get_Language_String("AstrInitializingInputEngine ", AstrInitializingInputEngine, "Initializing Input Engine")
        Get_Language_String("AstrInitiatingGraphics", AstrInitiatingGraphics, "Initiating Graphics")
        Get_Language_String("AstrLoadingLargeMoonSurface ", AstrLoadingLargeMoonSurface, "Loading Large Moon Surface...")
        Get_Language_String("AstrLoadingCSMTextures", AstrLoadingCSMTextures, "Loading CSM Textures...")
        Get_Language_String("AstrLoadingCSM", AstrLoadingCSM, "Loading CSM...")
        Get_Language_String("AstrLoadingLunarSurface ", AstrLoadingLunarSurface, "Loading lunar surface")
        Get_Language_String("AstrLoadingLandscapeTextures", AstrLoadingLandscapeTextures, "Loading Landscape Textures")
        Get_Language_String("AstrCreatingLand", AstrCreatingLand, "Creating Land")
        Get_Language_String("AstrInitiatingStartFinishLine", AstrInitiatingStartFinishLine, "Initiating Start-Finish Line")
        Get_Language_String("AstrSurveyorInitiated", AstrSurveyorInitiated, "Surveyor Initiated")
        Get_Language_String("AstrInitiatingRocks ", AstrInitiatingRocks, "Initiating Rocks")
        Get_Language_String("AstrInitiatingStarfieldAndEarth ", AstrInitiatingStarfieldAndEarth, "Initiating Starfield and Earth")
        Get_Language_String("AstrInitializingScene", AstrInitializingScene, "Initializing Scene")
        Get_Language_String("AstrCreatingLights", AstrCreatingLights, "Creating Lights")
        Get_Language_String("AstrCreatingScreen2DText", AstrCreatingScreen2DText, "Creating Screen2DText")
        Get_Language_String("AstrCreatingFonts", AstrCreatingFonts, "Creating Fonts")
        Get_Language_String("AstrCreatingCamera", AstrCreatingCamera, "Creating Camera")
        ' The key reads Initiating, while the default reads Initializing, the same as
        ' AstrInitializingInputEngine above. The two fields show identical text unless the file
        ' gives them different entries.
        Get_Language_String("AstrInitiatingInputEngine", AstrInitiatingInputEngine, "Initializing Input Engine")
        Get_Language_String("AstrInitializingSounds", AstrInitializingSounds, "Initializing Sounds")
        Get_Language_String("AstrInitializingEffect", AstrInitializingEffect, "Initializing Effect")
        Get_Language_String("AstrCreatingMaterials", AstrCreatingMaterials, "Creating Materials")
        Get_Language_String("AstrCreatingRenderSurfaces", AstrCreatingRenderSurfaces, "Creating Render Surfaces")
        Get_Language_String("AstrLoadingTextures ", AstrLoadingTextures, "Loading Textures")
        Get_Language_String("AstrLoadingButtonTextures", AstrLoadingButtonTextures, "Loading Button Textures")
        Get_Language_String("AstrInitializingParticleSystem", AstrInitializingParticleSystem, "Initializing Particle System")
        ' At 41 characters this default is far under the limit. Like every default, it appears
        ' only when the key is absent.
        Get_Language_String("AstrCreatingAtmosphere", AstrCreatingAtmosphere, "Creating Atmosphere - well space actually")
        Get_Language_String("AstrInitiatingOpenCloseHatch", AstrInitiatingOpenCloseHatch, "Initiating Open Close Hatch")
        Get_Language_String("AstrInitiatingVirtualCockpitModel", AstrInitiatingVirtualCockpitModel, "Initiating Virtual Cockpit Model")
        Get_Language_String("AstrInitiatingSwitches", AstrInitiatingSwitches, "Initiating Switches")
        Get_Language_String("AstrInitiatingLMAscentStage ", AstrInitiatingLMAscentStage, "Initiating LM Ascent Stage")
        Get_Language_String("AstrInitiatingLMDescentStage", AstrInitiatingLMDescentStage, "Initiating LM Descent Stage")
        Get_Language_String("AstrInitiatingRCSPlumes ", AstrInitiatingRCSPlumes, "Initiating RCS Plumes")
        Get_Language_String("AstrInitiatingCameraPivot", AstrInitiatingCameraPivot, "InitiatingCameraPivot")
        Get_Language_String("AstrDustSurfaceInitiated", AstrDustSurfaceInitiated, "Dust Surface Initiated")
        Get_Language_String("AstrCraterDebriInitiated", AstrCraterDebriInitiated, "Crater Debri Initiated")


        ' The default is Flag Initiated, shorter than the field name suggests. A file entry under
        ' this key replaces it.
        Get_Language_String("AstrUSFlagInitiated ", AstrUSFlagInitiated, "Flag Initiated")
        Get_Language_String("AstrCreatingExplosion", AstrCreatingExplosion, "Creating Explosion")
        Get_Language_String("AstrFDAIBallInitiated", AstrFDAIBallInitiated, "FDAI Ball Initiated")
        Get_Language_String("AstrLoadingCommandModule", AstrLoadingCommandModule, "Loading Command Module")
        Get_Language_String("AstrLoadingdetailedmoonsurface", AstrLoadingdetailedmoonsurface, "Loading detailed moon surface")
        Get_Language_String("AstrSyntheticShadowInitiated", AstrSyntheticShadowInitiated, "Synthetic Shadow Initiated")
        Get_Language_String("AstrInitiatingBigMoon", AstrInitiatingBigMoon, "Initiating Big Moon")
        Get_Language_String("AstrInitializingButtons ", AstrInitializingButtons, "Initializing Buttons")

        ' The error texts are loaded near the end of the list. Any error shown before this method
        ' finishes would find these fields still Nothing.
        Get_Language_String("AstrGraphicError1", AstrGraphicError1, "Graphic engine dlls may not be registered")
        Get_Language_String("AstrGraphicError2", AstrGraphicError2, "Sorry, this error is fatal - bye.")
        Get_Language_String("AstrFatalError", AstrFatalError, "Fatal Error")

        Get_Language_String("AstrLoadingIniFile", AstrLoadingIniFile, "Loading Ini File")
        Get_Language_String("AstrLoadingLargeMoonSurfaceTexture", AstrLoadingLargeMoonSurfaceTexture, "Loading Large Moon Surface Texture")
        ' AstrLoadingLandscapeTextures was already loaded earlier with the same key and default.
        ' This call reads the file again and stores the same value.
        Get_Language_String("AstrLoadingLandscapeTextures", AstrLoadingLandscapeTextures, "Loading Landscape Textures")

        Get_Language_String("Astrnotfound", Astrnotfound, "Not Found")
        ' This default starts with a blank. Since the default reaches GetPrivateProfileString
        ' unchanged, a missing key leaves that leading blank in the field.
        Get_Language_String("AstrBackMusic", AstrBackMusic, " not found. Using default background music.")


        ' The defaults for the switch labels are identifier-like words. Readable text for these
        ' fields comes only from entries in the file.
        Get_Language_String("AstrStage_Toggle", AstrStage_Toggle, "KeyStage_Toggle")
        Get_Language_String("AstrMasterArm_Toggle", AstrMasterArm_Toggle, "KeyMasterArm_Toggle")
        Get_Language_String("AstrEngAlt_Monitor_Toggle", AstrEngAlt_Monitor_Toggle, "KeyEngAlt_Monitor_Toggle")
        Get_Language_String("AstrEngineArm_Toggle", AstrEngineArm_Toggle, "KeyEngineArm_Toggle")
        Get_Language_String("AstrStage_Safe_Down ", AstrStage_Safe_Down, "KeyStage_Safe_Down")
        Get_Language_String("AstrStage_Fire_UP", AstrStage_Fire_UP, "KeyStage_Fire_UP")
        Get_Language_String("AstrMasterArmOff_Down", AstrMasterArmOff_Down, "KeyMasterArmOff_Down")
        Get_Language_String("AstrMasterArmFire_UP", AstrMasterArmFire_UP, "KeyMasterArmFire_UP")
        Get_Language_String("AstrEngAlt_Monitor_up", AstrEngAlt_Monitor_up, "KeyEngAlt_Monitor_up")
        Get_Language_String("AstrEngAlt_Monitor_down ", AstrEngAlt_Monitor_down, "KeyEngAlt_Monitor_down")
        Get_Language_String("AstrEngineArmAPS_up ", AstrEngineArmAPS_up, "KeyEngineArmAPS_up")
        Get_Language_String("AstrEngineArmOff_mid", AstrEngineArmOff_mid, "KeyEngineArmOff_mid")
        ' The last call. After it returns, every field assigned in this method holds either its
        ' file text or its default, and none is left as Nothing.
        Get_Language_String("AstrEngineArmDPS_down", AstrEngineArmDPS_down, "KeyEngineArmDPS_down")

    End Sub

End Module
