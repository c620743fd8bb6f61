''' <summary>
''' Draws the lander's meshes each frame, partly as single objects and partly as index lists handed
''' to Scene.RenderMeshList. Before the cockpit and ascent-stage lists are drawn, fixed slots in
''' them are overwritten with the hatch or radar mesh that matches the EVA and orbital flags.
''' </summary>
Module Render_Mesh

    Public Sub JoyLM_Render()

        JoyLM.Render()
        JoyLMAscent.Render()
        JoyLMDescent.Render()
        JoyLMDescentGold.Render()

    End Sub

    Public Sub CM_Render()

        Scene.RenderMeshList(CMNumMesh, CM_MeshList)

    End Sub

    Public Sub LMDescent_Render()


        Scene.RenderMeshList(LMDescentNumMesh, LMDescent_MeshList)

    End Sub

    Public Sub ExhaustPlumes_Render()

        Dim i As Integer

        ExhaustPlumes.Render()

        ' The 16 numbered RCS plumes and the four offset plumes are each drawn only while enabled,
        ' so thruster state set elsewhere decides which appear.
        For i = 1 To 16

            If RCSPlume(i).IsEnabled Then : RCSPlume(i).Render() : End If
        Next

        If RCSPlumeOffset2.IsEnabled Then : RCSPlumeOffset2.Render() : End If
        If RCSPlumeOffset6.IsEnabled Then : RCSPlumeOffset6.Render() : End If
        If RCSPlumeOffset10.IsEnabled Then : RCSPlumeOffset10.Render() : End If
        If RCSPlumeOffset14.IsEnabled Then : RCSPlumeOffset14.Render() : End If


    End Sub


    Public Sub VirtualCockpit_Render()

        ' Slot 68 of the cockpit list is rewritten every frame, so toggling EVA changes the hatch
        ' on the next draw.
        If EVAEnabled Then

            VirtualCockpit_MeshList(68) = HatchOpen.GetIndex

        Else
            VirtualCockpit_MeshList(68) = HatchClosedInner.GetIndex
        End If


        Scene.RenderMeshList(VirtualCockpitNumMesh, VirtualCockpit_MeshList)

    End Sub


    Public Sub LMAscent_Render()


        If EVAEnabled Then
            LMAscent_MeshList(9) = HatchOpenA.GetIndex
            LMAscentRearBody.Render()

        Else
            LMAscent_MeshList(9) = HatchClosedOuter.GetIndex
            LMAscentRearPlane.Render()
        End If


        If OrbitalConfiguration Then
            LMAscent_MeshList(10) = LMAscentRadarOrbit.GetIndex
        Else
            LMAscent_MeshList(10) = LMAscentRadar.GetIndex
        End If

        ' The count is three more than LMAscentNumMesh, so three entries past that count are drawn
        ' too.
        Scene.RenderMeshList(LMAscentNumMesh + 3, LMAscent_MeshList)

    End Sub

    Public Sub DustMesh_and_Particles_Render()

        ' Dust needs altitude under 500, flight started, no crash and a mission other than 98.
        ' DustMesh and DustParticles also need the descent stage still attached, DustParticles1
        ' does not, and KillEngine stops both particle sets.
        If Altitude < 500 And MissionNum <> 98 And StartFlying And Not Crashed Then

            If Not Staged Then

                DustMesh.Render()

                If Not KillEngine Then

                    DustParticles.Update()

                    DustParticles.Render()

                End If
            End If

            If Not KillEngine Then

                DustParticles1.Update()

                DustParticles1.Render()
            End If


        End If

    End Sub


End Module
