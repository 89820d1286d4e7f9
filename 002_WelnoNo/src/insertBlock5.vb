' Drags a block reference interactively in AutoCAD and places it at an offset from the picked
' point instead of on the point itself. On every cursor move, Sampler reads a point and then runs
' a series of independent sections. Each section is switched on by a palette button whose
' UseVisualStyleBackColor is False. It looks up up to four distances for the PROFIL_PUBLIC string
' and builds candidate points, shifted horizontally when CheckBox1 is checked and vertically when
' CheckBox2 is checked. RadioButton11 to RadioButton14 choose which candidate replaces the point.
' The chosen point goes to lastmousePosition and the module value ins_TOCKA, Update then moves the
' block there, and Module1_n.identifikator records 0 for a cancel or 1 for an accepted move.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application


''' <summary>
''' Jig run through the editor's Drag call. AutoCAD calls Sampler for each cursor movement and calls
''' Update and redraws only when Sampler returns OK. NoChange skips Update and Cancel ends the drag.
''' The only state carried from Sampler to Update is lastmousePosition. The offset rules read
''' palette controls and module-level values on every sample, so if those change during a drag, the
''' next sample follows the new settings.
''' </summary>
Public Class insertBlock5
    Inherits EntityJig

    ''' <summary>
    ''' Point handed from Sampler to Update. It is written only on Sampler's OK path, so Update sees
    ''' the most recent accepted point. It starts at the origin, because New Point3d yields (0,0,0).
    ''' </summary>
    Private lastmousePosition As New Point3d
    ''' <summary>
    ''' The entity becomes the jig's Entity. It must be a BlockReference, because
    ''' jiggedBlockReference converts Entity to that type and both currentPosition and Update go
    ''' through that property.
    ''' </summary>
    Public Sub New(ByVal ent As Entity)
        MyBase.New(ent)
    End Sub

    ''' <summary>
    ''' Typed view of the dragged entity, used to read and write Position. The getter narrows Entity
    ''' to BlockReference, so any other entity type given to the constructor fails here at run time,
    ''' on the first sample or update.
    ''' </summary>
    Public Property jiggedBlockReference() As BlockReference
        Get
            Return Me.Entity
        End Get
        Set(ByVal Value As BlockReference)

        End Set
    End Property


    ''' <summary>
    ''' The block's present Position, which is the point Update last wrote, or the position the
    ''' block had when the jig was built. Sampler compares each new candidate with it to choose
    ''' between NoChange and OK.
    ''' </summary>
    Public Property currentPosition() As Point3d
        Get
            Return Me.jiggedBlockReference.Position
        End Get
        Set(ByVal Value As Point3d)

        End Set
    End Property

    ''' <summary>
    ''' Produces one candidate insertion point per call in three steps: acquire the cursor point,
    ''' apply the offset of every enabled section in source order, then report whether the result
    ''' differs from the block's position. The sections are separate If statements, not an ElseIf
    ''' chain. If two palette buttons are enabled at once, the second section starts from the point
    ''' the first already shifted and overwrites the skok distances before using them.
    ''' </summary>
    Protected Overloads Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus

        ' Prompt shown on the command line during the drag. A fresh options object is built on
        ' every sample, because Sampler keeps no prompt state between calls.
        Dim jppo As New JigPromptPointOptions("Tocka ubacaja :")
        ' Accepts full X,Y,Z input, so the Z of a typed or picked 3D point is kept. The vertical
        ' offsets below add to or subtract from that Z.
        jppo.UserInputControls = UserInputControls.Accept3dCoordinates
        Dim ppr As PromptPointResult

        ' Returns the current cursor or typed point. In a jig this runs for every mouse movement,
        ' so the whole offset calculation below repeats per movement and must not depend on
        ' results from earlier calls.
        ppr = prompts.AcquirePoint(jppo)

        ' Any status other than OK, such as a cancelled or empty response, leaves the method here
        ' before any offset is computed.
        If ppr.Status <> PromptStatus.OK Then
            ' Reports the cancellation to code outside the jig. The accepted path sets the same
            ' flag to 1 further down, and a NoChange sample leaves it unchanged.
            Module1_n.identifikator = 0
            Return SamplerStatus.Cancel
        End If
        '' ---------------------------------------------------------------------------------------------
        Dim newMousePosition As New Point3d
        '------------------------------------------------------------------------------------------------

        newMousePosition = ppr.Value
        ' The four distances start at zero on every call. Only a section whose table contains the
        ' exact PROFIL_PUBLIC string fills them. A section with no matching row keeps whatever an
        ' earlier enabled section set, or zero if none did, so an unknown profile raises no error
        ' and the offsets use those leftover or zero distances.
        Dim skok_9 As Double = 0.0
        Dim skok_12 As Double = 0.0
        Dim skok_14 As Double = 0.0
        Dim skok_19 As Double = 0.0


        ' Candidate points filled by whichever section runs. Point3d is a structure, so assigning
        ' a candidate to newMousePosition copies the value, and later changes to newMousePosition
        ' do not alter the candidate.
        Dim newMousePosition1 As Point3d
        Dim newMousePosition2 As Point3d
        Dim newMousePosition3 As Point3d


        '''''-------------------------------------------IN-LINE --------------------------------------------------------

        If mypalleteWD.Button34.UseVisualStyleBackColor = False Then

            ' In-line section lookup by exact match on a single size. For example "110" gives
            ' skok_9 12.73, skok_12 6.4, skok_14 4.53 and skok_19 9.0. skok_9 and skok_12 feed the
            ' horizontal candidates, while skok_14 and skok_19 appear only in the vertical ones. A
            ' two-part key such as "110/110" matches no row here.
            If PROFIL_PUBLIC = "32" Then
                skok_9 = 7.66
                skok_12 = 3.66
                skok_14 = 2.59
                skok_19 = 5.42

            End If
            If PROFIL_PUBLIC = "50" Then
                skok_9 = 9.09
                skok_12 = 4.41
                skok_14 = 3.12


                skok_19 = 6.42

            End If
            If PROFIL_PUBLIC = "75" Then
                skok_9 = 10.74
                skok_12 = 5.3
                skok_14 = 3.75


                skok_19 = 7.59

            End If
            If PROFIL_PUBLIC = "110" Then
                skok_9 = 12.73
                skok_12 = 6.4
                skok_14 = 4.53


                skok_19 = 9.0

            End If
            If PROFIL_PUBLIC = "125" Then
                skok_9 = 14.46
                skok_12 = 7.28
                skok_14 = 5.15


                skok_19 = 10.23


            End If
            If PROFIL_PUBLIC = "160" Then
                skok_9 = 18.51
                skok_12 = 9.31
                skok_14 = 6.59


                skok_19 = 13.09

            End If
            If PROFIL_PUBLIC = "200" Then
                skok_9 = 23.14
                skok_12 = 11.64
                skok_14 = 8.23


                skok_19 = 16.36
            End If
            If PROFIL_PUBLIC = "250" Then
                skok_9 = 28.93
                skok_12 = 14.55
                skok_14 = 10.29

                skok_19 = 20.45

            End If


            ' Horizontal offsets: each candidate comes from PolarPoint with the current point, an
            ' angle built from KUT_H and the module angles kut45 and kut180, and a table distance.
            ' RadioButton11 selects the candidate built with KUT_H itself and skok_9, and
            ' RadioButton12 selects the turned one built with skok_12.
            If mypalleteWD.CheckBox1.Checked = True Then
                '-----------------------    pravi greske  1.   sifon  i hidroloski sifon   ----------------------------------


                If IME_OBJEKTA_3D = "Luk_451" Then
                    ' Example with profile "110" and RadioButton11 checked: the point becomes
                    ' PolarPoint(picked point, KUT_H, 12.73).
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)

                    ' For "Luk_451" the second angle subtracts kut45. The Else branch adds it, so
                    ' the two variants are symmetric about KUT_H - kut180. With "110" and
                    ' RadioButton12, this gives PolarPoint(point, KUT_H - kut45 - kut180, 6.4).
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut45 - kut180, skok_12)

                    ' The radio buttons are tested in turn. If neither is checked, the point
                    ' passes on unchanged, and if both were checked, the later test would win.
                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1
                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2
                    End If
                Else


                    ' Taken for every IME_OBJEKTA_3D other than "Luk_451", including names that
                    ' belong to other sections, so this section shifts the point for any name as
                    ' long as a radio button is checked.
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)

                    ' Same distance skok_12 as the Luk_451 case, but with the kut45 sign reversed.
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H + kut45 - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1
                    End If


                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2
                    End If

                End If

                End If

            ' Vertical offsets work on Z and on the angle KUT_V. When CheckBox1 is also checked,
            ' this block starts from the horizontally shifted point, so the two shifts add up
            ' rather than replace one another.
            If mypalleteWD.CheckBox2.Checked = True Then

                '-------------------  pravi greske  1. za vertikalni luk  pravi greske racva-------------------------------
                If IME_OBJEKTA_3D_2 = "V1_Luk_451" Then

                    ' Straight up by skok_9. For "32", the block sits 7.66 above the point's Z.
                    newMousePosition1 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)

                    ' First lowers the point by skok_14, then passes it to PolarPoint with angle
                    ' KUT_V - kut180 and the same distance skok_14. For "50", both steps use 3.12.
                    newMousePosition2 = PolarPoint(New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_14), KUT_V - kut180, skok_14)


                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1
                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2
                    End If

                Else




                    ' Variant for other names: the base is raised by skok_19 and then given to
                    ' PolarPoint with angle KUT_V and distance skok_19. For "75", both steps use
                    ' 7.59.
                    newMousePosition1 = PolarPoint(New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_19), KUT_V, skok_19)
                    ' This second candidate starts from the point itself, not from a raised or
                    ' lowered base, and uses skok_12. For "75" that distance is 5.3.
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_V - kut180, skok_12)


                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1
                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2
                    End If

                End If
            End If

            End If

        '''''------------------------------------------detail B ------------------------------------------------------------


        If mypalleteWD.Button39.UseVisualStyleBackColor = False Then
            ' Detail B table. For a matched profile, skok_14 and skok_19 are set to zero
            ' explicitly, so distances left by the In-line section cannot carry into this
            ' section's vertical cases.
            If PROFIL_PUBLIC = "32" Then
                skok_9 = 8.6
                skok_12 = 4.6
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "50" Then
                skok_9 = 10.55
                skok_12 = 5.88
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "75" Then
                skok_9 = 12.94
                skok_12 = 7.5
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110" Then
                skok_9 = 15.95
                skok_12 = 9.63
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125" Then
                skok_9 = 18.13
                skok_12 = 10.94
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160" Then
                skok_9 = 23.2
                skok_12 = 14.0
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200" Then
                skok_9 = 29.0
                skok_12 = 17.5
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250" Then
                skok_9 = 36.25
                skok_12 = 21.88
                skok_14 = 0.0
                skok_19 = 0.0

            End If


            ' Same shape as the In-line horizontal case, but keyed on "Luk_901" and turned by
            ' kut90 instead of kut45. For "125", RadioButton11 uses distance 18.13 and
            ' RadioButton12 uses 10.94.
            If mypalleteWD.CheckBox1.Checked = True Then

                '-----------------------    pravi greske  2.   sifon  i hidroloski sifon   ----------------------------------
                If IME_OBJEKTA_3D = "Luk_901" Then
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    ' kut90 is subtracted for Luk_901 and added in the Else branch, giving two
                    ' angles symmetric about KUT_H - kut180.
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut90 - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                Else
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H + kut90 - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2
                    End If


                End If

            End If


            If mypalleteWD.CheckBox2.Checked = True Then
                '-------------------  pravi greske  2. za vertikalni luk   ------------------------------------------------
                If IME_OBJEKTA_3D_2 = "V1_Luk_901" Then
                    ' V1_Luk_901: the first candidate rises by skok_9 in Z, and the second comes
                    ' from PolarPoint with KUT_V - kut180 and skok_12. Both start from the point
                    ' as it stands after any horizontal shift.
                    newMousePosition1 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)

                    newMousePosition2 = PolarPoint(newMousePosition, KUT_V - kut180, skok_12)


                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If


                Else

                    ' Other names swap the roles: the PolarPoint candidate uses KUT_V with skok_9,
                    ' and the Z-only candidate drops by skok_12. For "160", these are 23.2 and
                    ' 14.0.
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_V, skok_9)
                    newMousePosition2 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)


                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2
                    End If

                End If

            End If

        End If


        '''     ----------------------------------------------------detalj Revizije koji ne ide u luk  ------------------------------------------------------------

        If mypalleteWD.Button36.UseVisualStyleBackColor = False Then
            '''     ----------------------------------------------------DETAALJ -S-  ------------------------------------------------------------

            If PROFIL_PUBLIC = "32" Then
                ' Detail S table keyed on single sizes. For "32", it sets skok_9 to 7.1 and
                ' skok_12 to 3.1 and clears the other two distances.
                skok_9 = 7.1
                skok_12 = 3.1
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "50" Then
                skok_9 = 8.86
                skok_12 = 4.19
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "75" Then
                skok_9 = 11.06
                skok_12 = 5.62
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "110" Then
                skok_9 = 15.95
                skok_12 = 9.62
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "125" Then
                skok_9 = 18.12
                skok_12 = 10.94
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160" Then
                skok_9 = 23.2
                skok_12 = 14
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200" Then
                skok_9 = 29
                skok_12 = 17.5
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250" Then
                skok_9 = 36.25
                skok_12 = 21.87
                skok_14 = 0.0
                skok_19 = 0.0
            End If


            ' Only the name "Revizija" shifts the point here. There is no Else, so any other name
            ' leaves the point as the earlier sections left it.
            If mypalleteWD.CheckBox1.Checked = True Then

                '-----------------------    pravi greske  3.   sifon  i hidroloski sifon   ----------------------------------
                If IME_OBJEKTA_3D = "Revizija" Then
                    ' The second candidate below uses KUT_H - kut180 with no kut45 or kut90 term.
                    ' For "110", the two distances are 15.95 and 9.62.
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                End If
            End If

            '-------------------  pravi greske  3. za vertikalni luk   ------------------------------------------------
            If mypalleteWD.CheckBox2.Checked = True Then
                ' V1_Revizija moves only along Z, up by skok_9 or down by skok_12. For "200", the
                ' block lands 29 above or 17.5 below the point. The two candidates are declared
                ' inside this If and exist only there.
                If IME_OBJEKTA_3D_2 = "V1_Revizija" Then
                    Dim newMousePosition1_S As New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    Dim newMousePosition2_S As New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1_S

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2_S

                    End If

                End If
            End If

        End If


        ' Detail R uses two-part keys. A single size such as "110" matches no row, so the
        ' distances stay at zero or at the values of an earlier enabled section.
        If mypalleteWD.Button41.UseVisualStyleBackColor = False Then
            '''     ----------------------------------------------------DETAALJ -R-  ------------------------------------------------------------

            If PROFIL_PUBLIC = "40/32" Then
                skok_9 = 6.03
                skok_12 = 1.5
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "50/40" Then
                skok_9 = 6.36
                skok_12 = 1.62
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "75/50" Then
                skok_9 = 7.31
                skok_12 = 1.69
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            ' "110/50" and "110/75" share skok_9 10.45 and differ only in skok_12, 3.37 against
            ' 3.75, so only the RadioButton12 candidate differs between them.
            If PROFIL_PUBLIC = "110/50" Then
                skok_9 = 10.45
                skok_12 = 3.37
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/75" Then
                skok_9 = 10.45
                skok_12 = 3.75
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/110" Then
                skok_9 = 11.88
                skok_12 = 4.12
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/110" Then
                skok_9 = 15.2
                skok_12 = 4.12
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/125" Then
                skok_9 = 15.2
                skok_12 = 4.69
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200/160" Then
                skok_9 = 19
                skok_12 = 6
                skok_14 = 0.0
                skok_19 = 0.0

            End If


            '-----------------------   Part. B  pravi greske  4.   sifon  i hidroloski sifon   ----------------------------------

            If mypalleteWD.CheckBox1.Checked = True Then
                ' Redukcija follows the Revizija pattern with no Else branch. For "75/50", the
                ' shift is PolarPoint with KUT_H and 7.31, or with KUT_H - kut180 and 1.69.
                If IME_OBJEKTA_3D = "Redukcija" Then
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                End If
            End If


            '-------------------  pravi greske  4. za vertikalni luk   ------------------------------------------------
            If mypalleteWD.CheckBox2.Checked = True Then
                ' Z-only shift as for V1_Revizija. With "160/125", the block goes up 15.2 or down
                ' 4.69.
                If IME_OBJEKTA_3D_2 = "V1_Redukcija" Then
                    Dim newMousePosition1_S As New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    Dim newMousePosition2_S As New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1_S

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2_S

                    End If

                End If
            End If
        End If


        '''''-----------------------------------------------  DUPLI LUKOVI  DVOSTRUKI LUK ----------------------------------------------------

        If mypalleteWD.Button42.UseVisualStyleBackColor = False Then


            ' Table for the Button42 section. For the same size, its distances are larger than the
            ' In-line ones, for example 26.26 against 12.73 for "110", and it clears skok_14 and
            ' skok_19.
            If PROFIL_PUBLIC = "32" Then
                skok_9 = 15.67
                skok_12 = 11.67
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "50" Then
                skok_9 = 18.63
                skok_12 = 13.95
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "75" Then
                skok_9 = 22.09
                skok_12 = 16.65
                skok_14 = 0.0
                skok_19 = 0.0


            End If
            If PROFIL_PUBLIC = "110" Then
                skok_9 = 26.26
                skok_12 = 19.93
                skok_14 = 0.0
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "125" Then
                skok_9 = 29.84
                skok_12 = 22.65
                skok_14 = 0.0
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "160" Then
                skok_9 = 38.19
                skok_12 = 28.99
                skok_14 = 0.0
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "200" Then
                skok_9 = 47.74
                skok_12 = 36.24
                skok_14 = 0.0
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "250" Then
                skok_9 = 59.67
                skok_12 = 45.3
                skok_14 = 0.0
                skok_19 = 0.0
            End If


            If mypalleteWD.CheckBox1.Checked = True Then

                '-----------------------    pravi greske  5.  lukovi ----------------------------------
                If IME_OBJEKTA_3D = "DLuk_451" Then
                    ' The second angle is KUT_H - kut90 - kut180 for "DLuk_451" and KUT_H + kut90
                    ' - kut180 for every other name in the Else branch. For "50", the distances
                    ' are 18.63 and 13.95.
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut90 - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                Else

                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H + kut90 - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                End If
            End If


            '-------------------  pravi greske  5. za vertikalni luk   ------------------------------------------------

            If mypalleteWD.CheckBox2.Checked = True Then
                ' V1_DLuk_451 either rises by skok_9 or uses PolarPoint with KUT_V - kut180 and
                ' skok_12. Other names use PolarPoint with KUT_V and skok_9, or drop by skok_12.
                ' With "250", the distances are 59.67 and 45.3.
                If IME_OBJEKTA_3D_2 = "V1_DLuk_451" Then

                    newMousePosition1 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_V - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                Else

                    ' Same order of operations as the Luk_901 vertical Else branch, but fed from
                    ' the larger Button42 distances.
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_V, skok_9)
                    newMousePosition2 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If


                End If
            End If

        End If


        ''''''////////////////////----------------------------------------RACVA  45  UMETNUTA-------------------------------------------------
        If mypalleteWD.Button35.UseVisualStyleBackColor = False Then

            ' Table for the Button35 section. It is the first to fill all four distances: skok_9
            ' and skok_12 feed the first two candidates, skok_14 the third horizontal candidate,
            ' and skok_19 the vertical base drop and its PolarPoint distance.
            If PROFIL_PUBLIC = "32/32" Then
                skok_9 = 6.49
                skok_12 = 5.36
                skok_14 = 5.02
                skok_19 = 3.55
            End If
            If PROFIL_PUBLIC = "50/50" Then
                skok_9 = 7.48
                skok_12 = 7.72
                skok_14 = 6.64


                skok_19 = 4.7

            End If
            If PROFIL_PUBLIC = "75/75" Then
                skok_9 = 8.56
                skok_12 = 10.93
                skok_14 = 10.63


                skok_19 = 7.52

            End If
            If PROFIL_PUBLIC = "110/110" Then
                skok_9 = 11.82
                skok_12 = 17.4

                skok_14 = 15.7
                skok_19 = 11.1

            End If
            If PROFIL_PUBLIC = "125/125" Then
                skok_9 = 13.43
                skok_12 = 19.78
                skok_14 = 17.84


                skok_19 = 12.62

            End If
            If PROFIL_PUBLIC = "160/160" Then
                skok_9 = 17.19
                skok_12 = 25.31

                skok_14 = 22.84
                skok_19 = 16.15

            End If
            If PROFIL_PUBLIC = "200/200" Then
                skok_9 = 21.49
                skok_12 = 31.64
                skok_14 = 28.55


                skok_19 = 20.18

            End If
            If PROFIL_PUBLIC = "250/250" Then
                skok_9 = 26.86
                skok_12 = 39.55
                skok_14 = 35.68


                skok_19 = 25.23

            End If
            ' Rows for unequal sizes. Keys must match exactly, so "50/32" has a row while the
            ' reversed order "32/50" matches nothing.
            If PROFIL_PUBLIC = "50/32" Then
                skok_9 = 6.46
                skok_12 = 6.45
                skok_14 = 6.3
                skok_19 = 4.45
            End If
            If PROFIL_PUBLIC = "75/50" Then
                skok_9 = 7.18
                skok_12 = 9.16
                skok_14 = 8.41
                skok_19 = 5.95

            End If
            If PROFIL_PUBLIC = "110/50" Then
                skok_9 = 8.57
                skok_12 = 13.16
                skok_14 = 10.88
                skok_19 = 7.7

            End If
            If PROFIL_PUBLIC = "110/75" Then
                skok_9 = 9.94
                skok_12 = 14.93
                skok_14 = 12.17
                skok_19 = 8.6

            End If
            If PROFIL_PUBLIC = "125/75" Then
                skok_9 = 10.62
                skok_12 = 16.24
                skok_14 = 14.17
                skok_19 = 10.02

            End If
            If PROFIL_PUBLIC = "125/110" Then
                skok_9 = 12.49
                skok_12 = 18.72
                skok_14 = 16.76
                skok_19 = 11.85

            End If
            If PROFIL_PUBLIC = "160/110" Then

                skok_9 = 14.07
                skok_12 = 21.78
                skok_14 = 19.24
                skok_19 = 13.6

            End If
            If PROFIL_PUBLIC = "160/125" Then
                skok_9 = 15.0
                skok_12 = 22.84
                skok_14 = 20.32
                skok_19 = 14.37


            End If
            If PROFIL_PUBLIC = "200/160" Then
                skok_9 = 18.99
                skok_12 = 28.81

                skok_14 = 25.66
                skok_19 = 18.15

            End If
            If PROFIL_PUBLIC = "250/200" Then
                skok_9 = 23.74

                skok_12 = 36.02
                skok_14 = 32.08
                skok_19 = 22.68

            End If

            ' Three horizontal candidates: KUT_H with skok_9, KUT_H - kut180 with skok_12, and a
            ' third turned by kut45 with skok_14. The only difference between "Racva_451" and the
            ' Else branch is the sign of kut45 in the third.
            If mypalleteWD.CheckBox1.Checked = True Then
                '-----------------------    pravi greske  6.   sifon  i hidroloski sifon   ----------------------------------
                If IME_OBJEKTA_3D = "Racva_451" Then
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)
                    ' Example with "110/110" and RadioButton13 checked: the point becomes
                    ' PolarPoint(point, KUT_H - kut45 - kut180, 15.7).
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_H - kut45 - kut180, skok_14)
                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    ' RadioButton13 is read only in sections that build a third candidate. In
                    ' two-candidate sections, checking it leaves the point unchanged.
                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If
                Else

                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_H + kut45 - kut180, skok_14)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If
                End If


            End If
            ' Only V1_Racva_45 moves the point vertically. The Else is empty, so other names get
            ' no vertical shift in this section.
            If mypalleteWD.CheckBox2.Checked = True Then


                '-------------------  pravi greske  6. za vertikalni luk   ------------------------------------------------
                If IME_OBJEKTA_3D_2 = "V1_Racva_45" Then

                    ' Three Z moves from the same base: up by skok_9, down by skok_19 and down by
                    ' skok_12. For "110/110", these are +11.82, -11.1 and -17.4.
                    newMousePosition1 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    newMousePosition2 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_19)
                    newMousePosition3 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)
                    ' Starts from the point lowered by skok_19 and applies PolarPoint with KUT_V -
                    ' kut180 and skok_19 again. newMousePosition2 serves only as this base and is
                    ' never offered directly.
                    Dim newMousePosition_3 As Point3d = PolarPoint(newMousePosition2, KUT_V - kut180, skok_19)
                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    ' RadioButton12 picks newMousePosition3, the point lowered by skok_12, not
                    ' newMousePosition2.
                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If


                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition_3
                    End If

                Else


                End If
            End If
        End If
        '''''----------------------------------------------------R45 UMETNUTA DVOSTRUKA RACVA---------------------------------------------------------------------------------------------
        If mypalleteWD.Button44.UseVisualStyleBackColor = False Then
            ' The Button44 table repeats the Button35 table row for row with identical values.
            ' Editing one table does not change the other.
            If PROFIL_PUBLIC = "32/32" Then
                skok_9 = 6.49
                skok_12 = 5.36
                skok_14 = 5.02
                skok_19 = 3.55
            End If
            If PROFIL_PUBLIC = "50/50" Then
                skok_9 = 7.48
                skok_12 = 7.72
                skok_14 = 6.64
                skok_19 = 4.7

            End If
            If PROFIL_PUBLIC = "75/75" Then
                skok_9 = 8.56
                skok_12 = 10.93
                skok_14 = 10.63
                skok_19 = 7.52

            End If
            If PROFIL_PUBLIC = "110/110" Then
                skok_9 = 11.82
                skok_12 = 17.4
                skok_14 = 15.7
                skok_19 = 11.1

            End If
            If PROFIL_PUBLIC = "125/125" Then
                skok_9 = 13.43
                skok_12 = 19.78
                skok_14 = 17.84
                skok_19 = 12.62

            End If
            If PROFIL_PUBLIC = "160/160" Then
                skok_9 = 17.19
                skok_12 = 25.31
                skok_14 = 22.84
                skok_19 = 16.15

            End If
            If PROFIL_PUBLIC = "200/200" Then
                skok_9 = 21.49
                skok_12 = 31.64
                skok_14 = 28.55
                skok_19 = 20.18

            End If
            If PROFIL_PUBLIC = "250/250" Then
                skok_9 = 26.86
                skok_12 = 39.55
                skok_14 = 35.68
                skok_19 = 25.23

            End If
            If PROFIL_PUBLIC = "50/32" Then
                skok_9 = 6.46
                skok_12 = 6.45
                skok_14 = 6.3
                skok_19 = 4.45
            End If
            If PROFIL_PUBLIC = "75/50" Then
                skok_9 = 7.18
                skok_12 = 9.16
                skok_14 = 8.41
                skok_19 = 5.95

            End If
            If PROFIL_PUBLIC = "110/50" Then
                skok_9 = 8.57
                skok_12 = 13.16
                skok_14 = 10.88
                skok_19 = 7.7

            End If
            If PROFIL_PUBLIC = "110/75" Then
                skok_9 = 9.94
                skok_12 = 14.93
                skok_14 = 12.17
                skok_19 = 8.6

            End If
            If PROFIL_PUBLIC = "125/75" Then
                skok_9 = 10.62
                skok_12 = 16.24
                skok_14 = 14.17
                skok_19 = 10.02

            End If
            If PROFIL_PUBLIC = "125/110" Then
                skok_9 = 12.49
                skok_12 = 18.72
                skok_14 = 16.76
                skok_19 = 11.85

            End If
            If PROFIL_PUBLIC = "160/110" Then

                skok_9 = 14.07
                skok_12 = 21.78
                skok_14 = 19.24
                skok_19 = 13.6

            End If
            If PROFIL_PUBLIC = "160/125" Then

                skok_9 = 15
                skok_12 = 22.84
                skok_14 = 20.32
                skok_19 = 14.37

            End If
            If PROFIL_PUBLIC = "200/160" Then
                skok_9 = 18.99
                skok_12 = 28.81
                skok_14 = 25.66
                skok_19 = 18.15

            End If
            If PROFIL_PUBLIC = "250/200" Then
                skok_9 = 23.74
                skok_12 = 36.02
                skok_14 = 32.08
                skok_19 = 22.68

            End If


            ' Only "DRacva_45" shifts the point horizontally. The empty Else leaves other names
            ' untouched.
            If mypalleteWD.CheckBox1.Checked = True Then
                '-----------------------    pravi greske  6.   sifon  i hidroloski sifon   ----------------------------------
                If IME_OBJEKTA_3D = "DRacva_45" Then
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_H - kut45 - kut180, skok_14)

                    ' Fourth candidate: the same distance skok_14 as the third, with the opposite
                    ' kut45 sign. RadioButton13 and RadioButton14 therefore give two points at
                    ' angles symmetric about KUT_H - kut180.
                    Dim newMousePosition_2 As Point3d = PolarPoint(newMousePosition, KUT_H + kut45 - kut180, skok_14)
                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If

                    ' RadioButton14 is read only in the Button44 and Button45 sections, which are
                    ' the sections that build a fourth candidate.
                    If mypalleteWD.RadioButton14.Checked = True Then
                        newMousePosition = newMousePosition_2

                    End If

                Else

                End If


            End If
            '------------------  vertikalni luk dvostruko racva 45 --------------------------------------------------------
            If mypalleteWD.CheckBox2.Checked = True Then

                ' Same first three vertical candidates as V1_Racva_45, with a fourth added. For
                ' "75/75", the Z moves are +8.56, -7.52 and -10.93.
                If IME_OBJEKTA_3D_2 = "V1_DRacva_45" Then

                    newMousePosition1 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    newMousePosition2 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_19)
                    newMousePosition3 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)
                    Dim newMousePosition_3 As Point3d = PolarPoint(newMousePosition2, KUT_V - kut180, skok_19)
                    ' Rebuilds the same lowered base as newMousePosition2 but uses angle KUT_V
                    ' instead of KUT_V - kut180, both at distance skok_19. newMousePosition_3 and
                    ' newMousePosition_4 are the two turned choices from that base.
                    Dim newMousePosition_4 As Point3d = PolarPoint(New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_19), KUT_V, skok_19)
                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If


                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition_3

                    End If

                    If mypalleteWD.RadioButton14.Checked = True Then
                        newMousePosition = newMousePosition_4
                    End If


                Else

                End If

            End If
        End If
        '''''------------------------------------------------re45 pravokutno-------------------------------------------
        If mypalleteWD.Button40.UseVisualStyleBackColor = False Then

            ' Table for the Button40 section. For equal sizes from "110/110" up, skok_12 equals
            ' skok_14 (9.62, 10.94, 14.0, 17.5, 21.87), so the second and third candidates lie at
            ' the same distance.
            If PROFIL_PUBLIC = "32/32" Then
                skok_9 = 7.1
                skok_12 = 3.1
                skok_14 = 4.6
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "50/50" Then
                skok_9 = 8.86
                skok_12 = 4.19
                skok_14 = 5.87
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "75/75" Then
                skok_9 = 11.06
                skok_12 = 5.62
                skok_14 = 7.5
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/110" Then
                skok_9 = 15.95
                skok_12 = 9.62
                skok_14 = 9.62
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/125" Then
                skok_9 = 18.13
                skok_12 = 10.94
                skok_14 = 10.94
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/160" Then
                skok_9 = 23.2
                skok_12 = 14.0
                skok_14 = 14.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200/200" Then
                skok_9 = 29
                skok_12 = 17.5
                skok_14 = 17.5
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250/250" Then
                skok_9 = 36.25
                skok_12 = 21.87
                skok_14 = 21.87
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "50/32" Then
                skok_9 = 7.96
                skok_12 = 3.29
                skok_14 = 5.5
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "75/50" Then
                skok_9 = 9.81
                skok_12 = 4.37
                skok_14 = 7.12
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/50" Then
                skok_9 = 12.95
                skok_12 = 6.62
                skok_14 = 8.87
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/75" Then
                skok_9 = 14.2
                skok_12 = 7.87
                skok_14 = 9.25
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/75" Then
                skok_9 = 15.63
                skok_12 = 8.44
                skok_14 = 10.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/110" Then
                skok_9 = 17.38
                skok_12 = 10.19
                skok_14 = 10.37
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/110" Then
                skok_9 = 20.7
                skok_12 = 11.5
                skok_14 = 12.12
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/125" Then
                skok_9 = 21.45
                skok_12 = 12.25
                skok_14 = 12.69
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200/160" Then
                skok_9 = 27.0
                skok_12 = 15.5
                skok_14 = 16
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250/200" Then
                skok_9 = 33.75
                skok_12 = 19.37
                skok_14 = 20.0
                skok_19 = 0.0

            End If
            ' Same three-candidate scheme as the Button35 section, but turned by kut90. For
            ' "125/75", the distances are 15.63, 8.44 and 10.0.
            If mypalleteWD.CheckBox1.Checked = True Then

                '------------------------- pravi greske  7.   racva i hidroloski sifon   ------------------------------------'------------------
                If IME_OBJEKTA_3D = "Racva_901" Then
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)
                    ' kut90 is subtracted here for "Racva_901" and added in the Else branch.
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_H - kut90 - kut180, skok_14)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If

                Else

                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_H + kut90 - kut180, skok_14)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If


                End If
            End If
            '------------------------  vertikalnao luk racva  90 -------------------------------------------------------------------------------------------------------
            If mypalleteWD.CheckBox2.Checked = True Then

                ' V1_Racva_901 offers up by skok_9, down by skok_12, or PolarPoint with KUT_V -
                ' kut180 and skok_14.
                If IME_OBJEKTA_3D_2 = "V1_Racva_901" Then

                    newMousePosition1 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    newMousePosition2 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_V - kut180, skok_14)


                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If

                Else

                    ' Other names use different operations: PolarPoint with KUT_V and skok_9,
                    ' PolarPoint with KUT_V - kut180 and skok_12, or a drop by skok_14. For
                    ' "200/160", these distances are 27.0, 15.5 and 16.
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_V, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_V - kut180, skok_12)
                    newMousePosition3 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_14)


                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If

                End If
            End If

        End If


        '''''-----------------------------------------------------------------------Dracva  Dre-90  --------------------------------------------------

        If mypalleteWD.Button45.UseVisualStyleBackColor = False Then

            ' The Button45 table repeats the Button40 table row for row with identical values, so
            ' each must be edited on its own.
            If PROFIL_PUBLIC = "32/32" Then
                skok_9 = 7.1
                skok_12 = 3.1
                skok_14 = 4.6
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "50/50" Then
                skok_9 = 8.86
                skok_12 = 4.19
                skok_14 = 5.87
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "75/75" Then
                skok_9 = 11.06
                skok_12 = 5.62
                skok_14 = 7.5
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/110" Then
                skok_9 = 15.95
                skok_12 = 9.62
                skok_14 = 9.62
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/125" Then
                skok_9 = 18.13
                skok_12 = 10.94
                skok_14 = 10.94
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/160" Then
                skok_9 = 23.2
                skok_12 = 14.0
                skok_14 = 14.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200/200" Then
                skok_9 = 29
                skok_12 = 17.5
                skok_14 = 17.5
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250/250" Then
                skok_9 = 36.25
                skok_12 = 21.87
                skok_14 = 21.87
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "50/32" Then
                skok_9 = 7.96
                skok_12 = 3.29
                skok_14 = 5.5
                skok_19 = 0.0
            End If
            If PROFIL_PUBLIC = "75/50" Then
                skok_9 = 9.81
                skok_12 = 4.37
                skok_14 = 7.12
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/50" Then
                skok_9 = 12.95
                skok_12 = 6.62
                skok_14 = 8.87
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/75" Then
                skok_9 = 14.2
                skok_12 = 7.87
                skok_14 = 9.25
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/75" Then
                skok_9 = 15.63
                skok_12 = 8.44
                skok_14 = 10.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/110" Then
                skok_9 = 17.38
                skok_12 = 10.19
                skok_14 = 10.37
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/110" Then
                skok_9 = 20.7
                skok_12 = 11.5
                skok_14 = 12.12
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/125" Then
                skok_9 = 21.45
                skok_12 = 12.25
                skok_14 = 12.69
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200/160" Then
                skok_9 = 27.0
                skok_12 = 15.5
                skok_14 = 16
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250/200" Then
                skok_9 = 33.75
                skok_12 = 19.37
                skok_14 = 20.0
                skok_19 = 0.0

            End If


            ' "DRacva_90" offers four horizontal candidates, and the third and fourth differ only
            ' in the sign of kut90. Other names take the empty Else and are not shifted.
            If mypalleteWD.CheckBox1.Checked = True Then

                '-----------------------  pravi greske  odvojak 90   ----------------------------------
                If IME_OBJEKTA_3D = "DRacva_90" Then
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, skok_12)
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_H - kut90 - kut180, skok_14)
                    Dim newMousePosition_2 As Point3d
                    ' For "50/50" and RadioButton14 checked, this gives PolarPoint(point, KUT_H +
                    ' kut90 - kut180, 5.87).
                    newMousePosition_2 = PolarPoint(newMousePosition, KUT_H + kut90 - kut180, skok_14)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If

                    If mypalleteWD.RadioButton14.Checked = True Then
                        newMousePosition = newMousePosition_2

                    End If

                Else


                End If
            End If


            '------------------------  vertikalnao luk odvojak 90 -------------------------------------------------------------------------------------------------------

            If mypalleteWD.CheckBox2.Checked = True Then
                ' Vertical candidates for V1_DRacva_90: up by skok_9, down by skok_12, and two
                ' PolarPoint results at skok_14.
                If IME_OBJEKTA_3D_2 = "V1_DRacva_90" Then

                    newMousePosition1 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    newMousePosition2 = New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)
                    newMousePosition3 = PolarPoint(newMousePosition, KUT_V - kut180, skok_14)
                    Dim newMousePosition_4 As Point3d
                    ' Uses KUT_V from the current point and pairs with the KUT_V - kut180
                    ' candidate above. Both are 9.62 away for "110/110".
                    newMousePosition_4 = PolarPoint(newMousePosition, KUT_V, skok_14)
                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                    If mypalleteWD.RadioButton13.Checked = True Then
                        newMousePosition = newMousePosition3

                    End If

                    If mypalleteWD.RadioButton14.Checked = True Then
                        newMousePosition = newMousePosition_4

                    End If

                End If
            End If
        End If



        ''''''////////////////////////////////        skok za polamanu racvu  ili  za luk polamane racve //////////////////////////////////////////////

        If mypalleteWD.Button43.UseVisualStyleBackColor = False Then

            ' The Button43 table fills only skok_9 and skok_12 and clears the other two. Like the
            ' Button42 section, it turns the second candidate by kut90.
            If PROFIL_PUBLIC = "32/32" Then
                skok_9 = 14.71
                skok_12 = 11.22
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "50/50" Then
                skok_9 = 17.43
                skok_12 = 13.32
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "75/75" Then
                skok_9 = 21.91
                skok_12 = 17.1
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/110" Then
                skok_9 = 29.34
                skok_12 = 21.64
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/125" Then
                skok_9 = 33.34
                skok_12 = 24.59
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/160" Then
                skok_9 = 42.67
                skok_12 = 31.48
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200/200" Then
                skok_9 = 53.34
                skok_12 = 39.35
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250/250" Then
                skok_9 = 66.67
                skok_12 = 49.19
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "50/32" Then
                skok_9 = 15.58
                skok_12 = 12.12
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "75/50" Then
                skok_9 = 18.38
                skok_12 = 14.57
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/50" Then
                skok_9 = 21.52
                skok_12 = 16.32
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "110/75" Then
                skok_9 = 24.38
                skok_12 = 18.19
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/75" Then
                skok_9 = 26.47
                skok_12 = 19.6
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "125/110" Then
                skok_9 = 30.76
                skok_12 = 22.39
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/110" Then
                skok_9 = 34.09
                skok_12 = 24.14
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "160/125" Then
                skok_9 = 36.66

                skok_12 = 26.34
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "200/160" Then
                skok_9 = 46.47

                skok_12 = 33.48
                skok_14 = 0.0
                skok_19 = 0.0

            End If
            If PROFIL_PUBLIC = "250/200" Then
                skok_9 = 58.09

                skok_12 = 41.85
                skok_14 = 0.0
                skok_19 = 0.0

            End If

            If mypalleteWD.CheckBox1.Checked = True Then
                ' Same sign rule as the other arc sections: "R_Luk_451" subtracts kut90 and every
                ' other name adds it. For "32/32", the distances are 14.71 and 11.22.
                If IME_OBJEKTA_3D = "R_Luk_451" Then
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut90 - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                Else

                    newMousePosition1 = PolarPoint(newMousePosition, KUT_H, skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_H + kut90 - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                End If
            End If

            If mypalleteWD.CheckBox2.Checked = True Then
                ' V1_R_Luk_451 either rises by skok_9 or uses PolarPoint with KUT_V - kut180 and
                ' skok_12. With "200/160", these are 46.47 and 33.48.
                If IME_OBJEKTA_3D_2 = "V1_R_Luk_451" Then
                    Dim newMousePosition1_S As New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z + skok_9)
                    newMousePosition2 = PolarPoint(newMousePosition, KUT_V - kut180, skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1_S

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2

                    End If

                Else

                    ' Other names use PolarPoint with KUT_V and skok_9, or drop by skok_12. The
                    ' drop uses a local declared in this branch.
                    newMousePosition1 = PolarPoint(newMousePosition, KUT_V, skok_9)
                    Dim newMousePosition2_S As New Point3d(newMousePosition.X, newMousePosition.Y, newMousePosition.Z - skok_12)

                    If mypalleteWD.RadioButton11.Checked = True Then
                        newMousePosition = newMousePosition1

                    End If

                    If mypalleteWD.RadioButton12.Checked = True Then
                        newMousePosition = newMousePosition2_S

                    End If

                End If
            End If

        End If
        '''''''''''-----------------------------------------------------------------Sifon ----------------------------------------------------------------
        If mypalleteWD.Button48.UseVisualStyleBackColor = False Then

            ' The Button48 section reads neither PROFIL_PUBLIC, CheckBox1, CheckBox2 nor any skok
            ' value. It uses the fixed distances 14.3 with KUT_H and 9.62 for the other
            ' candidates. "Sifon_1" has only the RadioButton11 candidate, so with RadioButton12
            ' checked the point stays as it is.
            If IME_OBJEKTA_3D = "Sifon_1" Then

                newMousePosition1 = PolarPoint(newMousePosition, KUT_H, 14.3)
                If mypalleteWD.RadioButton11.Checked = True Then
                    newMousePosition = newMousePosition1

                End If
            End If

            ' Second candidate uses KUT_H - kut180 with no turn, like the Revizija case.
            If IME_OBJEKTA_3D = "Sifon_2" Then
                newMousePosition1 = PolarPoint(newMousePosition, KUT_H, 14.3)
                newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut180, 9.62)
                If mypalleteWD.RadioButton11.Checked = True Then
                    newMousePosition = newMousePosition1

                End If

                If mypalleteWD.RadioButton12.Checked = True Then
                    newMousePosition = newMousePosition2

                End If
            End If

            ' Second candidate is turned by subtracting kut90.
            If IME_OBJEKTA_3D = "Sifon_3" Then
                newMousePosition1 = PolarPoint(newMousePosition, KUT_H, 14.3)
                newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut90 - kut180, 9.62)
                If mypalleteWD.RadioButton11.Checked = True Then
                    newMousePosition = newMousePosition1

                End If

                If mypalleteWD.RadioButton12.Checked = True Then
                    newMousePosition = newMousePosition2

                End If
            End If

            ' Second candidate is turned by adding kut90, the mirror of "Sifon_3".
            If IME_OBJEKTA_3D = "Sifon_4" Then
                newMousePosition1 = PolarPoint(newMousePosition, KUT_H, 14.3)
                newMousePosition2 = PolarPoint(newMousePosition, KUT_H + kut90 - kut180, 9.62)
                If mypalleteWD.RadioButton11.Checked = True Then
                    newMousePosition = newMousePosition1

                End If

                If mypalleteWD.RadioButton12.Checked = True Then
                    newMousePosition = newMousePosition2

                End If
            End If

            ' Offers both kut90 turns, subtracted as the second candidate and added as the third,
            ' each at 9.62.
            If IME_OBJEKTA_3D = "Sifon_5" Then
                newMousePosition1 = PolarPoint(newMousePosition, KUT_H, 14.3)
                newMousePosition2 = PolarPoint(newMousePosition, KUT_H - kut90 - kut180, 9.62)
                newMousePosition3 = PolarPoint(newMousePosition, KUT_H + kut90 - kut180, 9.62)
                If mypalleteWD.RadioButton11.Checked = True Then
                    newMousePosition = newMousePosition1

                End If

                If mypalleteWD.RadioButton12.Checked = True Then
                    newMousePosition = newMousePosition2

                End If

                If mypalleteWD.RadioButton13.Checked = True Then
                    newMousePosition = newMousePosition3

                End If
            End If
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ins_TOCKA = newMousePosition

        ' ins_TOCKA was already updated just above, so it holds the new point even when this
        ' sample reports no change. The comparison uses the block's current Position with a 0.01
        ' tolerance. Moving from (100, 50, 0) to (100.005, 50, 0) falls within it and returns
        ' NoChange, so Update does not run and the block is not redrawn.
        If newMousePosition.IsEqualTo(currentPosition, New Tolerance(0.01, 0.01)) Then

            ' lastmousePosition and Module1_n.identifikator keep their previous values on this
            ' path.
            Return SamplerStatus.NoChange
        Else


            ' Stored for Update, which the jig calls only after this OK result.
            lastmousePosition = newMousePosition
            ins_TOCKA = newMousePosition
            ' Marks an accepted position for code outside the jig that reads
            ' Module1_n.identifikator. A later cancelled sample resets it to 0.
            Module1_n.identifikator = 1

            ' OK makes the jig call Update and redraw the block at the new point.
            Return SamplerStatus.OK
        End If
    End Function

    ''' <summary>
    ''' Applies the point Sampler accepted last. Returning True tells the jig the entity was updated
    ''' and should be drawn again.
    ''' </summary>
    Protected Overloads Overrides Function Update() As Boolean
        ' Writing Position moves the block; currentPosition reads this same value on the next
        ' sample for the NoChange test.
        Me.jiggedBlockReference.Position = lastmousePosition
        Return True
    End Function
End Class
