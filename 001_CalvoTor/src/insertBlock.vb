' Lets the user drag a block reference into place while keeping a chosen connection point of a
' pipe fitting, not the block's own base point, under the cursor. Sampler reads the cursor, drops
' its Z to 0 and, from shared values set outside this class (strObjekat for the fitting, strTocka
' for the connection letter, rotacija and size factors), works out where the block base must sit;
' Update then moves the block there. Sampler also writes shared state: identifikator (0 on cancel,
' 1 after a new position) and centralna_tocka, which code outside this class can read once the
' drag ends.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' EntityJig calls Sampler for each input sample; only when it returns OK does it call Update and
''' redraw the entity, so Update always sees the point stored by the last successful sample.
''' </summary>
Public Class insertBlock
    Inherits EntityJig
    ''' <summary>
    ''' Position chosen by the last OK sample, handed from Sampler to Update; it starts at the
    ''' origin until the first sample.
    ''' </summary>
    Dim lastmousePosition As Point3d = New Point3d()
    ''' <summary>
    ''' The entity passed in must be a BlockReference, because jiggedBlockReference hands Me.Entity
    ''' back as that type.
    ''' </summary>
    Public Sub New(ent As Entity)
        MyBase.New(ent)
    End Sub

    ''' <summary>
    ''' The getter relies on an implicit Entity-to-BlockReference conversion; the setter is empty,
    ''' so assigning this property has no effect.
    ''' </summary>
    Public Property jiggedBlockReference As BlockReference
        Get
            Return Me.Entity
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' Reads the block's live position so Sampler can compare against where the block already is;
    ''' the empty setter discards any assignment.
    ''' </summary>
    Public Property currentPosition As Point3d
        Get
            Return jiggedBlockReference.Position
        End Get

        Set
        End Set
    End Property


    ''' <summary>
    ''' Each fitting branch below is tested on its own, and a later match would overwrite an earlier
    ''' one. If strObjekat matches no branch, or strTocka matches none of that branch's letters,
    ''' loadPnt stays the raw picked point, so the block base follows the cursor directly.
    ''' </summary>
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim optsJig As New JigPromptPointOptions("Tocka ubacaja :")
        ' Lets typed 3D coordinates be accepted as the sample, not just picks.
        optsJig.UserInputControls = UserInputControls.Accept3dCoordinates
        Dim resultJig As PromptPointResult = prompts.AcquirePoint(optsJig)
        ' Any non-OK status (Escape or another input) ends the jig; identifikator = 0 tells the
        ' caller no position was chosen.
        If resultJig.Status <> PromptStatus.OK Then
            identifikator = 0
            Return SamplerStatus.Cancel
        End If
        ' P1 is the cursor with Z forced to 0, the base for all offsets; loadPnt still holds the
        ' unflattened Z and keeps it when no branch replaces it.
        Dim P1 As Point3d = New Point3d
        Dim loadPnt As New Point3d
        loadPnt = resultJig.Value
        P1 = New Point3d(loadPnt.X, loadPnt.Y, 0)

        ' Angles are radians added to rotacija: 1.57079633 is 90°, 2.35619449 is 135°, 3.14159265
        ' is 180°, 3.92699082 is 225° and 4.71238898 is 270°. P1, an angle and a distance go to
        ' PolarPoint; "M" takes the candidate on the 0° side, "G" the other leg.
        If strObjekat = "elbow45" Then
            ' Example: decRazlika = 2, kf = 1, sirinaDN = 0.5 gives a distance of 4.4*2*1 +
            ' 1.0627*0.5 = 9.33135.
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 4.4 * decRazlika * kf + 1.0627 * sirinaDN)
            Dim P3 As Point3d = PolarPoint(P1, 2.35619449 + rotacija, 4.4 * decRazlika * kf + 1.0627 * sirinaDN)

            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' Mirror of elbow45: the second leg sits at 225° instead of 135°, with the same distance.
        If strObjekat = "relbow45" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 4.4 * decRazlika * kf + 1.0627 * sirinaDN)
            Dim P3 As Point3d = PolarPoint(P1, 3.92699082 + rotacija, 4.4 * decRazlika * kf + 1.0627 * sirinaDN)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' Same distance form as elbow45 but with a 2*sirinaDN term, e.g. decRazlika = 2, kf = 1,
        ' sirinaDN = 0.5 gives 8.8 + 1 = 9.8; the second leg is at 90°.
        If strObjekat = "elbow90" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 4.4 * decRazlika * kf + 2 * sirinaDN)
            Dim P3 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, 4.4 * decRazlika * kf + 2 * sirinaDN)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' Mirror of elbow90 with the second leg at 270°.
        If strObjekat = "relbow90" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 4.4 * decRazlika * kf + 2 * sirinaDN)
            Dim P3 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, 4.4 * decRazlika * kf + 2 * sirinaDN)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' Only "M" is handled here and it points at 180°; "G" or another letter leaves the block
        ' at the picked point.
        If strObjekat = "rc1" Then
            Dim P2 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 4.4 * decRazlika * kf + 2.3 * sirinaDN)
            If strTocka = "M" Then
                loadPnt = P2
            End If
        End If

        ' Like rc1 but at 0° and with 2.7*sirinaDN.
        If strObjekat = "rc2" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 4.4 * decRazlika * kf + 2.7 * sirinaDN)
            If strTocka = "M" Then
                loadPnt = P2
            End If
        End If

        ' Distances come from udaljenost3 and udaljenost4, read, not declared, in this class; the
        ' same points are computed again below to set centralna_tocka.
        If strObjekat = "dxelbow45" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost3)
            Dim P3 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, udaljenost4)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        If strObjekat = "dxelbow451" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost3)
            Dim P3 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, udaljenost4)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' The distance depends only on kf1: 6.875*kf1 + 0.625 + 6.25, so kf1 = 1 gives 13.75.
        If strObjekat = "sifon" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            If strTocka = "M" Then
                loadPnt = P2
            End If
        End If

        ' Same distance as sifon, with the "G" leg at 180°.
        If strObjekat = "sifon1" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        If strObjekat = "sifon2" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            Dim P3 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        If strObjekat = "sifon3" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            Dim P3 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' Three choices: "M" at 0°, "G" at 90° and "B" at 270°, all at the sifon distance.
        If strObjekat = "sifon4" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            Dim P3 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            Dim P4 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, 6.875000000000001 * kf1 + 0.625 + 10 * 0.625)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
        End If

        ' The two run ends differ in form: "M" uses 0.6627*kDNmanji*kf2 and subtracts kf3, "G"
        ' uses 3.8627*kDNmanji and adds kf3. "B" goes to the side outlet at 135°, at distance kf4.
        If strObjekat = "branche45" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 0.6627 * kDNmanji * kf2 + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci - kf3)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 3.8627000000000002 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci + kf3)
            Dim P4 As Point3d = PolarPoint(P1, 2.35619449 + rotacija, kf4)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
        End If

        ' Same as branche45, with the side outlet at 225°.
        If strObjekat = "rbranche45" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 0.6627 * kDNmanji * kf2 + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci - kf3)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 3.8627000000000002 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci + kf3)
            Dim P4 As Point3d = PolarPoint(P1, 3.92699082 + rotacija, kf4)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
        End If

        ' "M" and "G" share one distance, so the run ends are symmetric about P1; "B" at 90° uses
        ' kDNveci and kDNmanji in swapped roles.
        If strObjekat = "branche90" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci)
            Dim P4 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, 1.6 * kDNveci + 4.4 * kDNmanji * kf2 + 0.4 * kDNmanji)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
        End If

        ' Same as branche90, with the side outlet at 270°.
        If strObjekat = "rbranche90" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci)
            Dim P4 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, 1.6 * kDNveci + 4.4 * kDNmanji * kf2 + 0.4 * kDNmanji)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
        End If

        ' Double branch: branche45's points plus "O" for the second side outlet at 225°.
        If strObjekat = "dbranche45" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 0.6627 * kDNmanji * kf2 + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci - kf3)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 3.8627000000000002 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci + kf3)
            Dim P4 As Point3d = PolarPoint(P1, 2.35619449 + rotacija, kf4)
            Dim P5 As Point3d = PolarPoint(P1, 3.92699082 + rotacija, kf4)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
            If strTocka = "O" Then
                loadPnt = P5
            End If
        End If

        ' Double branch of the 90° type: "B" at 90° and "O" at 270° share one distance.
        If strObjekat = "dbranche90" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci)
            Dim P4 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, 1.6 * kDNveci + 4.4 * kDNmanji * kf2 + 0.4 * kDNmanji)
            Dim P5 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, 1.6 * kDNveci + 4.4 * kDNmanji * kf2 + 0.4 * kDNmanji)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
            If strTocka = "O" Then
                loadPnt = P5
            End If
        End If

        ' Distances come from udaljenost7, udaljenost8 and udaljenost9; like the dxelbow shapes,
        ' these points are repeated for centralna_tocka.
        If strObjekat = "brancheelbow" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost7)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, udaljenost9)
            Dim P4 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, udaljenost8)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
        End If

        ' Same as brancheelbow with "B" at 270°.
        If strObjekat = "brancheelbow_1" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost7)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, udaljenost9)
            Dim P4 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, udaljenost8)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
            If strTocka = "B" Then
                loadPnt = P4
            End If
        End If

        ' Symmetric pair at 0° and 180° built from the larger and smaller size factors.
        If strObjekat = "rotb" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 4.4 * kDNveci * kf1 + 2.3 * kDNmanji + 0.4 * kDNveci)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 4.4 * kDNveci * kf1 + 2.3 * kDNmanji + 0.4 * kDNveci)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' Only "M" is handled, at 180°.
        If strObjekat = "rt" Then
            Dim P2 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 4.4 * kDNmanji * kf2 + 2.3 * kDNveci + 0.4 * kDNmanji)
            If strTocka = "M" Then
                loadPnt = P2
            End If
        End If

        ' Single "M" point at 180°; its distance is the rt distance plus 3.4*kDNveci*kf1 +
        ' 0.4*kDNveci.
        If strObjekat = "rg" Then
            Dim P2 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 3.4 * kDNveci * kf1 + 0.4 * kDNveci + 4.4 * kDNmanji * kf2 + 2.3 * kDNveci + 0.4 * kDNmanji)
            If strTocka = "M" Then
                loadPnt = P2
            End If
        End If

        ' Symmetric pair at 0° and 180°, built from decRazlika and sirinaDN like the elbows.
        If strObjekat = "revizija" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, 4.4 * decRazlika * kf + 2.3 * sirinaDN + 0.4 * decRazlika)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, 4.4 * decRazlika * kf + 2.3 * sirinaDN + 0.4 * decRazlika)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' The two ends use different sizes: "M" uses kfb1 and kDNveci, "G" uses kfb2 and kDNmanji,
        ' so they are generally not the same distance from P1.
        If strObjekat = "reduction" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, (4.4 - kfb1) * kDNveci * kf1 + 0.4 * kDNveci)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, (4.4 - kfb2) * kDNmanji * kf2 + 0.4 * kDNmanji)
            If strTocka = "M" Then
                loadPnt = P2
            End If
            If strTocka = "G" Then
                loadPnt = P3
            End If
        End If

        ' A move under 0.01 from the current block position returns NoChange, so neither Update
        ' nor a redraw happens.
        If loadPnt.IsEqualTo(currentPosition, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        End If

        ' Stored only after the NoChange test; Update copies this value onto the block.
        lastmousePosition = loadPnt
        identifikator = 1

        ' For most fittings centralna_tocka is the flattened cursor P1 even when the block base
        ' moved to an offset point; only the four shapes below set it to the offset point.
        centralna_tocka = P1
        ' These blocks repeat the loadPnt choices above for the same strObjekat and strTocka, so
        ' for these shapes centralna_tocka equals the new block base.
        If strObjekat = "dxelbow45" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost3)
            Dim P3 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, udaljenost4)
            If strTocka = "M" Then
                centralna_tocka = P2
            End If
            If strTocka = "G" Then
                centralna_tocka = P3
            End If
        End If
        If strObjekat = "dxelbow451" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost3)
            Dim P3 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, udaljenost4)
            If strTocka = "M" Then
                centralna_tocka = P2
            End If
            If strTocka = "G" Then
                centralna_tocka = P3
            End If
        End If
        If strObjekat = "brancheelbow" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost7)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, udaljenost9)
            Dim P4 As Point3d = PolarPoint(P1, 1.57079633 + rotacija, udaljenost8)
            If strTocka = "M" Then
                centralna_tocka = P2
            End If
            If strTocka = "G" Then
                centralna_tocka = P3
            End If
            If strTocka = "B" Then
                centralna_tocka = P4
            End If
        End If
        If strObjekat = "brancheelbow_1" Then
            Dim P2 As Point3d = PolarPoint(P1, 0 + rotacija, udaljenost7)
            Dim P3 As Point3d = PolarPoint(P1, 3.14159265 + rotacija, udaljenost9)
            Dim P4 As Point3d = PolarPoint(P1, 4.71238898 + rotacija, udaljenost8)
            If strTocka = "M" Then
                centralna_tocka = P2
            End If
            If strTocka = "G" Then
                centralna_tocka = P3
            End If
            If strTocka = "B" Then
                centralna_tocka = P4
            End If
        End If
        ' OK makes EntityJig call Update and redraw with lastmousePosition.
        Return SamplerStatus.OK
    End Function

    ''' <summary>
    ''' Moves the block to the point Sampler chose; returning True reports that the entity changed.
    ''' </summary>
    Protected Overrides Function Update() As Boolean

        jiggedBlockReference.Position = lastmousePosition
        Return True
    End Function

End Class
