' Lays out the lunar module's meshes around a vertical offset, temporarily hides some of them for
' a partial render, and tears down graphics and sound at shutdown. Set_Vertical_Center optionally
' shifts the stored ascent and descent state positions, gives a long list of child meshes the
' local position (0, CenterPoint, 0), refreshes the LMAscent world matrix and only then reads
' world positions to derive the ascent sound offset. The two Render_Temp routines work on the
' enabled flags of shadow and body meshes around the LMAscent render. Unload_Everything releases
' fonts, materials, render surfaces, meshes, lights and sounds in a fixed order, relying on On
' Error Resume Next so a failing release does not stop the rest.
Imports MicrosoftDirectInput = Microsoft.DirectX.DirectInput
Imports MTV3D65

Partial Module Global_Renamed

    'Declarations for the context-sensitive help.
    'If HELP_CONTEXT Display correct page of help file.
    'If HELP_CONTEXT_MENU - Display help for the popup menu

    'Variables used by the display routines.

    'Variables specific to the RCS routines.

#Region " Set Default Vertical Center for the LM "
    ''' <summary>
    ''' CenterPoint is read but never assigned, so the ByRef has no effect on the caller. The state
    ''' shift below only happens when AscentMode is False and CenterPoint is negative. It adds to
    ''' the current state, so each qualifying call moves the states again.
    ''' </summary>
    Public Sub Set_Vertical_Center(ByRef CenterPoint As Single)
        Dim RCSLocation As TV_3DVECTOR
        Dim i As Integer
        Dim P1, P2, P3, P4, RCSVector As TV_3DVECTOR
        Dim Delta As Single

        'Change the AscentState.state location to account for the position of the
        'RCS thruster in the ascent stage so that the CM remains in the right place.
        If AscentMode = False And CenterPoint < 0.0# Then
            ' Converts the local point (0, 3, 0) of CameraPivot into world coordinates; that world
            ' vector is then added to both stage states.
            RCSLocation = CameraPivot.GetWorldPosition(UpgradeSupport.TVGlobals.Vector3(0.0#, 3.0#, 0.0#))
            ' Each component is stored as Decimal, then copied to the Single fields Xs/Ys/Zs below
            ' so both forms agree.
            AscentState.x = CType(AscentState.x + RCSLocation.x, Decimal)
            AscentState.y = CType(AscentState.y + RCSLocation.y, Decimal)
            AscentState.z = CType(AscentState.z + RCSLocation.z, Decimal)
            AscentState.Xs = CSng(AscentState.x)
            AscentState.Ys = CSng(AscentState.y)
            AscentState.Zs = CSng(AscentState.z)

            'Change the DescentState.state location to account for the position of the
            'RCS thruster in the ascent stage so that the LM remains in the right place.
            DescentState.x = CType(DescentState.x + RCSLocation.x, Decimal)
            DescentState.y = CType(DescentState.y + RCSLocation.y, Decimal)
            DescentState.z = CType(DescentState.z + RCSLocation.z, Decimal)
            DescentState.Xs = CSng(DescentState.x)
            DescentState.Ys = CSng(DescentState.y)
            DescentState.Zs = CSng(DescentState.z)

            ' ShipLocation is rebuilt from the shifted ascent Singles; it is also the input to the
            ' sound offset computed after the matrix update.
            ShipLocation.x = AscentState.Xs
            ShipLocation.y = AscentState.Ys
            ShipLocation.z = AscentState.Zs
            AscentState.Location = ShipLocation

            Dim FocusY As Single = -11.1
            AscentState.FocusAltitudeBody = UpgradeSupport.TVGlobals.Vector3(0.0#, FocusY, 0.0#)
        End If

        'Set the relative positions of the different parts of the LM.
        CMMain.SetPosition(0.0#, 0.0#, 0.0#)
        CMShiny.SetPosition(0.0#, 0.0#, 0.0#)
        CMWindows.SetPosition(0.0#, 0.0#, 0.0#)

        ' These parts are placed at (0, CenterPoint, 0) relative to their parent, so a CenterPoint
        ' of -3 drops each of them 3 units below the parent origin.
        LMAscentBody.SetPosition(0.0#, CenterPoint, 0.0#)

        LMAscentRadar.SetPosition(0.0#, CenterPoint, 0.0#)
        ' The orbit radar mesh is only moved when VerySimple is False, the same guard used for the
        ' orbit radar shadow and the COAS meshes further down.
        If VerySimple = False Then
            LMAscentRadarOrbit.SetPosition(0.0#, CenterPoint, 0.0#)
        End If

        AscentEngineFlame.SetPosition(0.0#, CenterPoint, 0.0#)

        LMAscentRearPlane.SetPosition(0.0#, CenterPoint, 0.0#)
        LMAscentRearBody.SetPosition(0.0#, CenterPoint, 0.0#)

        LMAscentBags.SetPosition(0.0#, CenterPoint, 0.0#)
        LMDescentBody.SetPosition(0.0#, CenterPoint, 0.0#)
        ' Foil, window and shadowed parts are only moved when SimpleLM is False, matching the
        ' SimpleLM guards in Render_Temp_Ascent and Unload_Everything.
        If SimpleLM = False Then
            LMAscentGoldFoilParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMAscentSilverFoilParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMAscentSilverParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMAscentGoldLegWrapParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMAscentWindows.SetPosition(0.0#, CenterPoint, 0.0#)

            LMDescentGoldFoilParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMDescentSilverFoilParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMDescentRedFoilParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMDescentLegFoilParts.SetPosition(0.0#, CenterPoint, 0.0#)
            LMDescentPartsWithShadow.SetPosition(0.0#, CenterPoint, 0.0#)
        End If

        ' Leg positions are read before being overwritten. When Landed, each leg keeps its current
        ' Y plus CenterPoint and gets a sideways offset of 0.6 times that current Y: with P1.y = 2
        ' and CenterPoint = -3, P1 goes to (1.2, -1, 0). P1 to P4 spread along +X, +Z, -X and -Z.
        ' Because the new Y builds on the current Y, repeated calls keep shifting it.
        P1 = LMDescentP1.GetPosition()
        P2 = LMDescentP2.GetPosition()
        P3 = LMDescentP3.GetPosition()
        P4 = LMDescentP4.GetPosition()
        Delta = 0.6!
        If Landed = True Then
            LMDescentP1.SetPosition(P1.y * Delta, P1.y + CenterPoint, 0.0!)
            LMDescentP2.SetPosition(0.0!, P2.y + CenterPoint, P2.y * Delta)
            LMDescentP3.SetPosition(-P3.y * Delta, P3.y + CenterPoint, 0.0!)
            LMDescentP4.SetPosition(0.0!, P4.y + CenterPoint, -P4.y * Delta)
        Else
            ' When not landed, all four legs collapse to the same (0, CenterPoint, 0) position.
            LMDescentP1.SetPosition(0.0#, CenterPoint, 0.0#)
            LMDescentP2.SetPosition(0.0#, CenterPoint, 0.0#)
            LMDescentP3.SetPosition(0.0#, CenterPoint, 0.0#)
            LMDescentP4.SetPosition(0.0#, CenterPoint, 0.0#)
        End If

        'Recalculate the world matrix for the whole LM.
        LMAscent.ForceMatrixUpdate()

        'Calculate the offset for the Ascent 3d sound.
        RCSVector = Math.VSubtract(ShipLocation, ReferenceLocation)
        AscentOffset = Math.VSubtract(LMAscentBody.GetWorldPosition(ZeroVector), RCSVector)

        'Render the shadows.
        If AscentMode = False Then
            LMAscentShadowMesh.SetPosition(0.0#, CenterPoint, 0.0#)
            LMAscentRadarShadow.SetPosition(0.0#, CenterPoint, 0.0#)
            If VerySimple = False Then
                LMAscentRadarShadowOrbit.SetPosition(0.0#, CenterPoint, 0.0#)
            End If
        Else
            LMAscentShadowMesh.SetPosition(0.0#, 0.0#, 0.0#)
            LMAscentRadarShadow.SetPosition(0.0#, 0.0#, 0.0#)
            If VerySimple = False Then
                LMAscentRadarShadowOrbit.SetPosition(0.0#, 0.0#, 0.0#)
            End If
        End If
        LMDescentShadowMesh.SetPosition(0.0!, CenterPoint, 0.0!)

        'Set the location of the interior light.
        If CenterPoint <> 0.0# Then
            InteriorLightPosition = UpgradeSupport.TVGlobals.Vector3(-3.5!, 3.7!, 0.1!)
        Else
            InteriorLightPosition = UpgradeSupport.TVGlobals.Vector3(-3.5!, 6.7!, 0.1!)
        End If

        'Recalculate the relative places for each of the parts of the CM and LM
        'when we bring down the vertical center line.
        For i = 1 To 16
            RCSPlume(i).SetPosition(0.0#, CenterPoint, 0.0#)
            RCSPlumeOffset2.SetPosition(0.0#, CenterPoint, 0.0#)

            RCSPlumeOffset6.SetPosition(0.0#, CenterPoint, 0.0#)

            RCSPlumeOffset10.SetPosition(0.0#, CenterPoint, 0.0#)

            RCSPlumeOffset14.SetPosition(0.0#, CenterPoint, 0.0#)

        Next

        ' Cockpit, instrument, clip and mouse-box meshes all take the same offset so the interior
        ' stays aligned with the ascent body.
        Cockpit.SetPosition(0.0#, CenterPoint, 0.0#)
        Cockpit2.SetPosition(0.0#, CenterPoint, 0.0#)
        Cockpit3.SetPosition(0.0#, CenterPoint, 0.0#)
        Cockpit4.SetPosition(0.0#, CenterPoint, 0.0#)
        Cockpit5.SetPosition(0.0#, CenterPoint, 0.0#)
        Cockpit6.SetPosition(0.0#, CenterPoint, 0.0#)
        Cockpit7.SetPosition(0.0#, CenterPoint, 0.0#)

        Coil.SetPosition(0.0#, CenterPoint, 0.0#)
        Net_for_Periscope.SetPosition(0.0#, CenterPoint, 0.0#)
        RCS_Virtual.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAICdr.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAICdr_Sphere.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAICdr_Bezel.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAICdr_Box.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAILmp.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAILmp_Sphere.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAILmp_Bezel.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAILmp_Box.SetPosition(0.0#, CenterPoint, 0.0#)
        XPointerCdr.SetPosition(0.0#, CenterPoint, 0.0#)
        FDAILmp.SetPosition(0.0#, CenterPoint, 0.0#)
        XPointerLmp.SetPosition(0.0#, CenterPoint, 0.0#)
        Tape_Altitude_and_Rate.SetPosition(0.0#, CenterPoint, 0.0#)
        EngineThrottleGauge.SetPosition(0.0#, CenterPoint, 0.0#)
        Helium_Pressure.SetPosition(0.0#, CenterPoint, 0.0#)
        Fuel_Quantity.SetPosition(0.0#, CenterPoint, 0.0#)
        Oxy_Quantity.SetPosition(0.0#, CenterPoint, 0.0#)
        Event_Timer.SetPosition(0.0#, CenterPoint, 0.0#)
        Mission_Timer_MinSec.SetPosition(0.0#, CenterPoint, 0.0#)
        Mission_Timer_Hours.SetPosition(0.0#, CenterPoint, 0.0#)
        DesQty.SetPosition(0.0#, CenterPoint, 0.0#)
        ContactLight_Mesh.SetPosition(0.0#, CenterPoint, 0.0#)

        Clip_Console.SetPosition(0.0!, CenterPoint, 0.0!)
        Clip_Overhead.SetPosition(0.0!, CenterPoint, 0.0!)

        Abort_Stage_Button.SetPosition(0.0!, CenterPoint, 0.0!)
        Abort_Button.SetPosition(0.0!, CenterPoint, 0.0!)

        Mouse_Box.SetPosition(0.0!, CenterPoint, 0.0!)

        ' COAS and docking-window meshes are only moved when VerySimple is False.
        If VerySimple = False Then
            COASmask.SetPosition(0.0#, CenterPoint, 0.0#)
            COASdisplay.SetPosition(0.0#, CenterPoint, 0.0#)
            COAS.SetPosition(0.0#, CenterPoint, 0.0#)
            COASreticle.SetPosition(0.0#, CenterPoint, 0.0#)
            COASStow.SetPosition(0.0#, CenterPoint, 0.0#)
            COASreticleStow.SetPosition(0.0#, CenterPoint, 0.0#)
            DockingWindowOutside.SetPosition(0.0!, CenterPoint, 0.0!)
            DockingWindowInside.SetPosition(0.0!, CenterPoint, 0.0!)
        End If

        TW_Mesh.SetPosition(0.0!, CenterPoint, 0.0!)

        ' DSKY keys, display and lights share the same offset as the rest of the panel.
        Key0.SetPosition(0.0#, CenterPoint, 0.0#)
        Key1.SetPosition(0.0#, CenterPoint, 0.0#)
        Key2.SetPosition(0.0#, CenterPoint, 0.0#)
        Key3.SetPosition(0.0#, CenterPoint, 0.0#)
        Key4.SetPosition(0.0#, CenterPoint, 0.0#)
        Key5.SetPosition(0.0#, CenterPoint, 0.0#)
        Key6.SetPosition(0.0#, CenterPoint, 0.0#)
        Key7.SetPosition(0.0#, CenterPoint, 0.0#)
        Key8.SetPosition(0.0#, CenterPoint, 0.0#)
        Key9.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyPlus.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyMinus.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyEntr.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyKeyRel.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyClr.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyRset.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyPro.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyNoun.SetPosition(0.0#, CenterPoint, 0.0#)
        KeyVerb.SetPosition(0.0#, CenterPoint, 0.0#)

        DSKYDisp.SetPosition(0.0!, CenterPoint, 0.0!)
        DSKYLights.SetPosition(0.0!, CenterPoint, 0.0!)

        LPDOutside.SetPosition(0.0!, CenterPoint, 0.0!)
        LPDInside.SetPosition(0.0!, CenterPoint, 0.0!)

        HatchClosedOuter.SetPosition(0.0!, CenterPoint, 0.0!)
        HatchClosedInner.SetPosition(0.0!, CenterPoint, 0.0!)
        HatchOpen.SetPosition(0.0!, CenterPoint, 0.0!)
        HatchOpenA.SetPosition(0.0!, CenterPoint, 0.0!)

        ' Each position of a multi-position switch is its own mesh, and all of them get the offset
        ' regardless of which one is enabled.
        SW_AGS_Off.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_AGS_Hold.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_AGS_Auto.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_PGNS_Off.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_PGNS_Hold.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_PGNS_Auto.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_YawMode_Off.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_YawMode_Pulse.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_YawMode_Cont.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_PitchMode_Off.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_PitchMode_Pulse.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_PitchMode_Cont.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_RollMode_Off.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_RollMode_Pulse.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_RollMode_Cont.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_DeadBand_Max.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_DeadBand_Min.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_ThrottleControl_Auto.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_ThrottleControl_Manual.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_RateScale_Max.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_RateScale_Min.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_XPointer_LoMult.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_XPointer_HiMult.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_Stage_Safe_Down.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_Stage_Fire_UP.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_MasterArmOff_Down.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_MasterArmFire_UP.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_Abort.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_Abort_Stage.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_EngAlt_Monitor_up.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_EngAlt_Monitor_down.SetPosition(0.0!, CenterPoint, 0.0!)

        SW_EngineArmAPS_up.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_EngineArmOff_mid.SetPosition(0.0!, CenterPoint, 0.0!)
        SW_EngineArmDPS_down.SetPosition(0.0!, CenterPoint, 0.0!)
    End Sub
#End Region

#Region " Render Temp "
    ''' <summary>
    ''' Refreshes the shadow matrices, then disables three shadow meshes and leaves them disabled.
    ''' In ascent mode the descent shadow matrix is only refreshed below an Altitude of 900; outside
    ''' ascent mode it always is. LMAscentShadow_Mesh and LMAscentShadowMesh are separate names: one
    ''' gets the matrix update, the other is disabled.
    ''' </summary>
    Public Sub Render_Temp_Ascent_Descent()
        LMAscentRadarShadow.ForceMatrixUpdate()
        LMAscentShadow_Mesh.ForceMatrixUpdate()
        If AscentMode = False Then
            LMDescentShadow_Mesh.ForceMatrixUpdate()
        Else
            If Altitude < 900 Then
                LMDescentShadow_Mesh.ForceMatrixUpdate()
            End If
        End If

        LMAscentRadarShadow.Enable(False)
        LMAscentShadowMesh.Enable(False)

        LMDescentShadowMesh.Enable(False)
    End Sub

    ''' <summary>
    ''' Disables the body, radar and, depending on settings, foil, window and shadow meshes, renders
    ''' LMAscent, then enables the same set again. The same SimpleLM and UseShadows tests decide
    ''' both sets, so every mesh turned off is turned back on. A mesh that was already disabled
    ''' before the call ends up enabled.
    ''' </summary>
    Public Sub Render_Temp_Ascent()
        'Now render the NEW Ascent Stage
        LMAscentBody.Enable(False)
        LMAscentRadar.Enable(False)
        If SimpleLM = False Then
            LMAscentWindows.Enable(False)
            LMAscentGoldFoilParts.Enable(False)
        End If
        If UseShadows Then
            LMAscentRadarShadow.Enable(False)
            LMAscentShadowMesh.Enable(False)
        End If

        LMAscent.Render()

        LMAscentBody.Enable(True)
        LMAscentRadar.Enable(True)
        If SimpleLM = False Then
            LMAscentWindows.Enable(True)
            LMAscentGoldFoilParts.Enable(True)
        End If
        If UseShadows Then
            LMAscentRadarShadow.Enable(True)
            LMAscentShadowMesh.Enable(True)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' On Error Resume Next lets each release step run even if an earlier one raises, so the
    ''' teardown always reaches the cursor restore.
    ''' </summary>
    Public Sub Unload_Everything()
        Dim i As Integer = 0

        On Error Resume Next

        ' The normal-shutdown flag is written first, before any resource is released.
        INI.Write_Normal_Shutdown(True)

        'Destroy the main objects created at initialization.
        Screen2DText.Font_DeleteAll()

        ' DoEvents between teardown stages pumps the Windows message queue so the form keeps
        ' processing messages during a long shutdown.
        System.Windows.Forms.Application.DoEvents()

        ' Delete all materials
        MatFactory.DeleteAllMaterials()

        System.Windows.Forms.Application.DoEvents()

        ' Destroy all render surfaces
        RenderSurfaceFDAI.Destroy()
        RenderSurfaceFDAI_2D.Destroy()
        RenderSurfaceXPointer.Destroy()
        RenderSurfaceThrottle.Destroy()
        RenderSurfaceAlt.Destroy()
        RenderSurfaceTW.Destroy()
        ShadowRenderSurface.Destroy()
        RenderSurfaceDSKY.Destroy()
        RenderSurfaceDSKYLights.Destroy()
        RenderSurfaceEnva.Destroy()
        If SimpleLM = False Then
            RenderSurfaceFoil1.Destroy()
        End If
        RenderSurfaceMTMS.Destroy()
        RenderSurfaceMTH.Destroy()
        RenderSurfaceETMS.Destroy()
        RenderSurfaceOxy.Destroy()
        RenderSurfaceHelium.Destroy()
        RenderSurfaceFuelLED.Destroy()


        ' Destroy scene
        Scene.DestroyAllMeshes()

        'Destroy the light manager
        Light.DeleteAllLights()

        System.Windows.Forms.Application.DoEvents()

        ' The voice-call arrays are 1-based and bounded by their Num...Calls counts. A count of
        ' zero skips its loop.
        For i = 1 To NumAltitudeCalls
            SndAlt(i).Dispose()
        Next i
        For i = 1 To NumDescentCalls
            SndDes(i).Dispose()
        Next i
        For i = 1 To NumLPDCalls
            SndLPD(i).Dispose()
        Next i
        For i = 1 To NumFuelCalls
            SndFuel(i).Dispose()
        Next i
        For i = 1 To NumTimeCalls
            SndTime(i).Dispose()
        Next i

        System.Windows.Forms.Application.DoEvents()

        SndStart.Dispose()
        SndStarted.Dispose()
        SndSurface.Dispose()
        SndDPSEngine.Dispose()
        SndRCS.Dispose()
        SndClick.Dispose()
        SndBoom.Dispose()

        SndLanded.Dispose()

        ' Mission-specific sounds: mission 11 disposes five, mission 12 disposes two and mission
        ' 15 disposes one. MissionNum holds a single value, so SndDowntheLadder is disposed by at
        ' most one branch.
        If MissionNum = 11 Then
            SndOnthePorch.Dispose()
            SndDowntheLadder.Dispose()
            SndFootofLadder.Dispose()
            SndDrifting.Dispose()
            SndForward.Dispose()
        End If
        If MissionNum = 12 Then
            SndDowntheLadder.Dispose()
            SndFootofLadder.Dispose()
        End If

        System.Windows.Forms.Application.DoEvents()

        If MissionNum = 15 Then
            SndDowntheLadder.Dispose()
        End If

        ' Makes the Windows cursor visible again as the last teardown step.
        TV8.ShowWinCursor(True)
        Exit Sub

Unload_Error:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
