' Drags a block reference during insertion so that its base lands at a computed offset from the
' cursor rather than under it. Sampler reads the cursor and drops it to Z = 0. It then picks a
' target from the shared strObjekat (the kind) and strTocka (a letter), using an angle of rotacija
' plus a fixed turn and a distance built from shared size factors. The target is kept in
' lastmousePosition, which Update writes to the block's Position, so each Update depends on the
' Sampler call before it. Sampler also writes the shared identifikator and centralna_tocka as the
' drag proceeds or ends.
Imports ZwManaged
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput
Public Class insertBlock
    Inherits EntityJig


    ''' <summary>
    ''' Target chosen by the last Sampler call that returned OK; Update copies it to the block, so
    ''' before any such call it is still the zero point.
    ''' </summary>
    Dim lastmousePosition As New Point3d

    ''' <summary>
    ''' The entity passed in must be a BlockReference, because jiggedBlockReference casts it with
    ''' CType, which throws for any other type.
    ''' </summary>
    Public Sub New(ent As Entity)
        MyBase.New(ent)
    End Sub

    ''' <summary>
    ''' Reads the jigged entity back as a BlockReference; currentPosition reads its base through
    ''' this, and Update moves it.
    ''' </summary>
    Public Property jiggedBlockReference As BlockReference
        Get
            Return CType(Entity, BlockReference)
        End Get
        Set(ByVal Value As BlockReference)
        End Set
    End Property

    ''' <summary>
    ''' Base point of the jigged block, read fresh on each access; Sampler compares each new target
    ''' with it to choose between NoChange and OK.
    ''' </summary>
    Public Property currentPosition As Point3d
        Get
            Return jiggedBlockReference.Position
        End Get
        Set(ByVal Value As Point3d)
        End Set
    End Property

    ''' <summary>
    ''' Called by the jig for each cursor sample. It maps the raw point to a target for the block's
    ''' base and returns Cancel when the prompt does not end OK. It returns NoChange when the target
    ''' is within 0.01 of the block's current base, and OK otherwise.
    ''' </summary>
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim PntJigOpts As New JigPromptPointOptions("Tocka ubacaja :")
        ' Accept3dCoordinates lets a point carry a Z value; the offset targets are flattened
        ' through ptOrigin, but a kind or letter that matches no case below keeps the raw Z.
        PntJigOpts.UserInputControls = UserInputControls.Accept3dCoordinates

        Dim PntJiggingRes = prompts.AcquirePoint(PntJigOpts)

        ' Any status but OK clears identifikator and ends the drag, leaving lastmousePosition and
        ' centralna_tocka as they were.
        If PntJiggingRes.Status <> PromptStatus.OK Then
            identifikator = 0
            Return SamplerStatus.Cancel
        End If
        Dim MousePoint = New Point3d

        MousePoint = PntJiggingRes.Value

        ' Every offset is measured from this copy of the cursor with Z forced to 0. If strObjekat
        ' or strTocka matches none of the cases below, MousePoint stays the raw point and the
        ' block's base simply follows the cursor.
        Dim ptOrigin As Point3d = New Point3d(MousePoint.X, MousePoint.Y, 0)
        ' nultatacka serves the branch kinds whose extra point lies at the fixed distance kf4
        ' instead of a sum of size terms.
        Dim selobjtacka1, selobjtacka2, selobjtacka3, nultatacka As Point3d

        ' The Ifs are independent, but their strObjekat values differ, so at most one runs. Angles
        ' are radians added to rotacija; the zero-degree term leaves just rotacija, and 2.35619449
        ' is a 135 degree turn. With decRazlika, kf and sirinaDN all 1, the distance is 4.4 +
        ' 1.0627 = 5.4627, so under M the base lands 5.4627 from the cursor at angle rotacija.
        If strObjekat = "elbow45" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (4.4 * decRazlika * kf) + (1.0627 * sirinaDN))
            selobjtacka2 = PolarPoint(ptOrigin, 2.35619449 + rotacija, (4.4 * decRazlika * kf) + (1.0627 * sirinaDN))
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2
            End If
        End If

        ' Same distances as elbow45, but G turns 225 degrees instead of 135, the mirror of
        ' elbow45's G across the rotacija direction.
        If strObjekat = "relbow45" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (4.4 * decRazlika * kf) + (1.0627 * sirinaDN))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.92699082 + rotacija, (4.4 * decRazlika * kf) + (1.0627 * sirinaDN))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If

        ' The 90 degree kinds use 2 * sirinaDN in place of 1.0627 * sirinaDN; with all factors 1,
        ' both points lie 6.4 away, and G sits a quarter turn past rotacija.
        If strObjekat = "elbow90" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (4.4 * decRazlika * kf) + (2 * sirinaDN))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 1.57079633 + rotacija, (4.4 * decRazlika * kf) + (2 * sirinaDN))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If

        ' Mirrors elbow90: G sits 270 degrees past rotacija, on the opposite side from elbow90's
        ' G.
        If strObjekat = "relbow90" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (4.4 * decRazlika * kf) + (2 * sirinaDN))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 4.71238898 + rotacija, (4.4 * decRazlika * kf) + (2 * sirinaDN))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If


        ' rc1 offers only M and places it a half turn from rotacija; with the factors at 1, its
        ' distance is 4.4 + 2.3 = 6.7.
        If strObjekat = "rc1" Then
            selobjtacka1 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (4.4 * decRazlika * kf) + (2.3 * sirinaDN))
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
        End If

        ' rc2 offers only M, along rotacija itself, at 4.4 + 2.7 = 7.1 with the factors at 1.
        If strObjekat = "rc2" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (4.4 * decRazlika * kf) + (2.7 * sirinaDN))
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
        End If

        ' The dxelbow kinds take their distances directly from the shared udaljenost3 and
        ' udaljenost4. They are computed again in the OK branch below to set centralna_tocka.
        If strObjekat = "dxelbow45" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost3)
            selobjtacka2 = PolarPoint(ptOrigin, 1.57079633 + rotacija, udaljenost4)
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2
            End If
        End If
        ' Differs from dxelbow45 only in turning G by 270 degrees instead of 90.
        If strObjekat = "dxelbow451" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost3)
            selobjtacka2 = PolarPoint(ptOrigin, 4.71238898 + rotacija, udaljenost4)
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2
            End If
        End If
        ' Sifon distances depend only on kf1: with kf1 = 1, the distance is 6.875 + 0.625 + 6.25 =
        ' 13.75.
        If strObjekat = "sifon" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
        End If

        ' sifon1 to sifon3 share this M point and differ only in G: a half turn here, 270 degrees
        ' for sifon2 and 90 degrees for sifon3.
        If strObjekat = "sifon1" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If

        If strObjekat = "sifon2" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 4.71238898 + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If

        If strObjekat = "sifon3" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 1.57079633 + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If

        ' sifon4 keeps sifon3's G at 90 degrees and adds a third point, B, at 270 degrees, all at
        ' the same distance.
        If strObjekat = "sifon4" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 1.57079633 + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka2r As Point3d = selobjtacka2
            selobjtacka3 = PolarPoint(ptOrigin, 4.71238898 + rotacija, (6.875000000000001 * kf1) + 0.625 + 6.25)
            Dim selobjtacka3r As Point3d = selobjtacka3
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
            If strTocka = "B" Then
                MousePoint = selobjtacka3r
            End If
        End If

        ' kf3 is subtracted on the M side and added on the opposite G side, so it slides both
        ' targets along one line without changing their separation. B lies at the fixed distance
        ' kf4 at 135 degrees. With kDNveci, kDNmanji, kf1 and kf2 at 1 and kfb1 and kf3 at 0, M is
        ' 0.6627 + 4.4 + 0.4 = 5.4627 and G is 3.8627 + 4.4 + 0.4 = 8.6627.
        If strObjekat = "branche45" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (0.6627 * kDNmanji * kf2) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci) - kf3)
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (3.8627000000000002 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci) + kf3)
            Dim selobjtacka1r As Point3d = selobjtacka1
            Dim selobjtacka2r As Point3d = selobjtacka2
            nultatacka = PolarPoint(ptOrigin, 2.35619449 + rotacija, kf4)
            Dim nultatacka1r As Point3d = nultatacka

            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
            If strTocka = "B" Then
                MousePoint = nultatacka1r
            End If
        End If

        ' Same M and G as branche45; only B changes, turning 225 degrees instead of 135.
        If strObjekat = "rbranche45" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (0.6627 * kDNmanji * kf2) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci) - kf3)
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (3.8627000000000002 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci) + kf3)
            Dim selobjtacka2r As Point3d = selobjtacka2
            nultatacka = PolarPoint(ptOrigin, 3.92699082 + rotacija, kf4)
            Dim nultatacka1r As Point3d = nultatacka

            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
            If strTocka = "B" Then
                MousePoint = nultatacka1r
            End If
        End If
        ' M and G are symmetric about the cursor: with kDNmanji, kDNveci, kf1 and kf2 at 1 and
        ' kfb1 at 0, each lies 1.6 + 4.4 + 0.4 = 6.4 away.
        If strObjekat = "branche90" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (1.6 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (1.6 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci))
            Dim selobjtacka2r As Point3d = selobjtacka2
            ' On the branch leg, the roles of kDNveci and kDNmanji are swapped and kf2 replaces
            ' kf1, with no kfb term, as in the drawn branch and its XData.
            selobjtacka3 = PolarPoint(ptOrigin, 1.57079633 + rotacija, (1.6 * kDNveci) + (4.4 * kDNmanji * kf2) + (0.4 * kDNmanji))
            Dim selobjtacka3r As Point3d = selobjtacka3
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
            If strTocka = "B" Then
                MousePoint = selobjtacka3r
            End If
        End If

        ' Mirror of branche90: B moves from 90 degrees to 270.
        If strObjekat = "rbranche90" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (1.6 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (1.6 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci))
            Dim selobjtacka2r As Point3d = selobjtacka2
            selobjtacka3 = PolarPoint(ptOrigin, 4.71238898 + rotacija, (1.6 * kDNveci) + (4.4 * kDNmanji * kf2) + (0.4 * kDNmanji))
            Dim selobjtacka3r As Point3d = selobjtacka3
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
            If strTocka = "B" Then
                MousePoint = selobjtacka3r
            End If
        End If
        ' dbranche45 offers both extra points, the 135 degree one from branche45 under B and the
        ' 225 degree one from rbranche45 under the letter O.
        If strObjekat = "dbranche45" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (0.6627 * kDNmanji * kf2) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci) - kf3)
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (3.8627000000000002 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci) + kf3)
            Dim selobjtacka1r As Point3d = selobjtacka1
            Dim selobjtacka2r As Point3d = selobjtacka2
            nultatacka = PolarPoint(ptOrigin, 2.35619449 + rotacija, kf4)
            Dim nultatacka1r As Point3d = nultatacka
            Dim nultatacka2 As Point3d = PolarPoint(ptOrigin, 3.92699082 + rotacija, kf4)

            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
            If strTocka = "B" Then
                MousePoint = nultatacka1r
            End If
            If strTocka = "O" Then
                MousePoint = nultatacka2
            End If
        End If

        ' dbranche90 likewise offers B at 90 degrees and O at 270 degrees, combining branche90 and
        ' rbranche90.
        If strObjekat = "dbranche90" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (1.6 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (1.6 * kDNmanji) + (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci))
            Dim selobjtacka2r As Point3d = selobjtacka2
            selobjtacka3 = PolarPoint(ptOrigin, 1.57079633 + rotacija, (1.6 * kDNveci) + (4.4 * kDNmanji * kf2) + (0.4 * kDNmanji))
            Dim selobjtacka3r As Point3d = selobjtacka3
            Dim selobjtacka4 As Point3d = PolarPoint(ptOrigin, 4.71238898 + rotacija, (1.6 * kDNveci) + (4.4 * kDNmanji * kf2) + (0.4 * kDNmanji))
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
            If strTocka = "B" Then
                MousePoint = selobjtacka3r
            End If
            If strTocka = "O" Then
                MousePoint = selobjtacka4
            End If
        End If
        ' The brancheelbow kinds take M, G and B distances from the shared udaljenost7,
        ' udaljenost9 and udaljenost8. They are computed again in the OK branch to set
        ' centralna_tocka.
        If strObjekat = "brancheelbow" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost7)
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, udaljenost9)
            selobjtacka3 = PolarPoint(ptOrigin, 1.57079633 + rotacija, udaljenost8)
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2
            End If
            If strTocka = "B" Then
                MousePoint = selobjtacka3
            End If
        End If

        ' Same as brancheelbow except that B turns 270 degrees.
        If strObjekat = "brancheelbow_1" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost7)
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, udaljenost9)
            selobjtacka3 = PolarPoint(ptOrigin, 4.71238898 + rotacija, udaljenost8)
            If strTocka = "M" Then
                MousePoint = selobjtacka1
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2
            End If
            If strTocka = "B" Then
                MousePoint = selobjtacka3
            End If
        End If


        ' rotb places M and G symmetrically; with all factors 1, each lies 4.4 + 2.3 + 0.4 = 7.1
        ' away.
        If strObjekat = "rotb" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, 4.4 * kDNveci * kf1 + (2.3 * kDNmanji) + (0.4 * kDNveci))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, 4.4 * kDNveci * kf1 + (2.3 * kDNmanji) + (0.4 * kDNveci))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If


        ' rt offers only M, placed a half turn from rotacija; with all factors 1, its distance is
        ' 4.4 + 2.3 + 0.4 = 7.1.
        If strObjekat = "rt" Then
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, 4.4 * kDNmanji * kf2 + (2.3 * kDNveci) + (0.4 * kDNmanji))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka2r
            End If
        End If

        ' rg adds 3.4 * kDNveci * kf1 + 0.4 * kDNveci to rt's terms, so with all factors 1, its
        ' single M point lies 3.8 + 7.1 = 10.9 away.
        If strObjekat = "rg" Then
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (3.4 * kDNveci * kf1) + (0.4 * kDNveci) + (4.4 * kDNmanji * kf2) + (2.3 * kDNveci) + (0.4 * kDNmanji))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka2r
            End If
        End If

        ' revizija uses the decRazlika and sirinaDN factors like the elbows, plus 0.4 *
        ' decRazlika; with all factors 1, both sides lie 7.1 away.
        If strObjekat = "revizija" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (4.4 * decRazlika * kf + (2.3 * sirinaDN) + (0.4 * decRazlika)))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (4.4 * decRazlika * kf + (2.3 * sirinaDN) + (0.4 * decRazlika)))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If

        ' The two sides use different factor sets: M uses kDNveci, kf1 and kfb1, and G uses
        ' kDNmanji, kf2 and kfb2. With kDNveci 2, kf1 1 and kfb1 0, M is 4.4 * 2 + 0.8 = 9.6; with
        ' kDNmanji 1, kf2 1 and kfb2 0.4, G is 4.0 + 0.4 = 4.4.
        If strObjekat = "reduction" Then
            selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, (4.4 - kfb1) * kDNveci * kf1 + (0.4 * kDNveci))
            Dim selobjtacka1r As Point3d = selobjtacka1
            selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, (4.4 - kfb2) * kDNmanji * kf2 + (0.4 * kDNmanji))
            Dim selobjtacka2r As Point3d = selobjtacka2
            If strTocka = "M" Then
                MousePoint = selobjtacka1r
            End If
            If strTocka = "G" Then
                MousePoint = selobjtacka2r
            End If
        End If
        ' Compares the target, not the raw cursor, with the block's present base. Within 0.01
        ' nothing is stored, so the jig skips Update, and identifikator and centralna_tocka keep
        ' their earlier values.
        If MousePoint.IsEqualTo(currentPosition, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else
            ' Must be set before OK is returned, because the jig then calls Update, which reads
            ' this field to move the block.
            lastmousePosition = MousePoint
            identifikator = 1
            ' centralna_tocka defaults to the flattened cursor; only the four kinds below
            ' overwrite it, and only when strTocka matches one of their letters.
            centralna_tocka = ptOrigin
            ' These repeat the first-pass formulas for the same four kinds, so a change to one of
            ' their angles or distances must be made in both places to keep the block's base and
            ' centralna_tocka on the same point.
            If strObjekat = "dxelbow45" Then
                selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost3)
                selobjtacka2 = PolarPoint(ptOrigin, 1.57079633 + rotacija, udaljenost4)
                If strTocka = "M" Then
                    centralna_tocka = selobjtacka1
                End If
                If strTocka = "G" Then
                    centralna_tocka = selobjtacka2
                End If
            End If
            If strObjekat = "dxelbow451" Then
                selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost3)
                selobjtacka2 = PolarPoint(ptOrigin, 4.71238898 + rotacija, udaljenost4)
                If strTocka = "M" Then
                    centralna_tocka = selobjtacka1
                End If
                If strTocka = "G" Then
                    centralna_tocka = selobjtacka2
                End If
            End If
            If strObjekat = "brancheelbow" Then
                selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost7)
                selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, udaljenost9)
                selobjtacka3 = PolarPoint(ptOrigin, 1.57079633 + rotacija, udaljenost8)
                If strTocka = "M" Then
                    centralna_tocka = selobjtacka1
                End If
                If strTocka = "G" Then
                    centralna_tocka = selobjtacka2
                End If
                If strTocka = "B" Then
                    centralna_tocka = selobjtacka3
                End If
            End If
            If strObjekat = "brancheelbow_1" Then
                selobjtacka1 = PolarPoint(ptOrigin, (0 * (Math.PI / 180)) + rotacija, udaljenost7)
                selobjtacka2 = PolarPoint(ptOrigin, 3.14159265 + rotacija, udaljenost9)
                selobjtacka3 = PolarPoint(ptOrigin, 4.71238898 + rotacija, udaljenost8)
                If strTocka = "M" Then
                    centralna_tocka = selobjtacka1
                End If
                If strTocka = "G" Then
                    centralna_tocka = selobjtacka2
                End If
                If strTocka = "B" Then
                    centralna_tocka = selobjtacka3
                End If
            End If
            Return SamplerStatus.OK

        End If
    End Function

    ''' <summary>
    ''' Called by the jig only after Sampler returns OK. It moves the block's base to the stored
    ''' target and returns True to report that the entity was updated.
    ''' </summary>
    Protected Overrides Function Update() As Boolean


        jiggedBlockReference.Position = lastmousePosition

        Return True
    End Function

End Class
