' Previews a two-point outline while the user picks a second point in AutoCAD: StartJig hands the
' jig to Editor.Drag, which repeatedly calls Sampler to read the cursor and WorldDraw to redraw
' the outline. Sampler and WorldDraw share BasePt, the latest sampled point. They also read
' module-level values such as prva_tocka, sirinaDN, decRazlika, kf and ident_boja, which must be
' set before StartJig runs. Results come back through identifikator_tocka1 and vrati_tocku1 as
' well as the returned PromptPointResult.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Public Class AU_DrawJig
    Inherits DrawJig
    ''' <summary>
    ''' Latest point accepted by Sampler. It starts at the default origin, so a first sample within
    ''' 0.01 of the origin yields NoChange and nothing is stored.
    ''' </summary>
    Private Dim BasePt As Point3d
    Private Dim myPR As PromptPointResult

    ''' <summary>
    ''' Drag blocks until the user picks a point, presses Enter or cancels, calling Sampler and
    ''' WorldDraw meanwhile.
    ''' </summary>
    Public Function StartJig() As PromptPointResult
        Dim AU_Ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        myPR = CType(AU_Ed.Drag(Me), PromptPointResult)
        ' The loop body runs at most once: it is entered only when the status is OK and returns at
        ' once, so it acts as an If. The flag becomes 1 on OK and 0 for any other status.
        Do Until myPR.Status <> PromptStatus.OK
            identifikator_tocka1 = 1
            Return myPR
        Loop
        identifikator_tocka1 = 0
        Return myPR
    End Function
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim pjpo As New JigPromptPointOptions("Oznaci drugu tocku :")
        ' Accepting a null response lets Enter end the drag with a non-OK status instead of
        ' prompting again.
        pjpo.UserInputControls = UserInputControls.Accept3dCoordinates Or _
            UserInputControls.NullResponseAccepted

        Dim pdr As Point3d = prompts.AcquirePoint(pjpo).Value
        ' Samples within 0.01 of BasePt return NoChange, so the preview is not redrawn for jitter;
        ' moving from (5,5,0) to (5.004,5,0) keeps the old preview.
        If pdr.IsEqualTo(BasePt, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else
            BasePt = pdr
            ' Copied to vrati_tocku1 so code outside the jig can read the last sampled point.
            vrati_tocku1 = BasePt
            Return SamplerStatus.OK
        End If
    End Function

    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        ' Both branches draw the same shape and differ in which end carries it: for "Crvena" the
        ' angle is reversed and pre_pnt3/pre_pnt4 are built from prva_tocka, otherwise from
        ' BasePt.
        If ident_boja = "Crvena" Then
            Dim PnpPt1 As New Point2d(BasePt.X, BasePt.Y)
            Dim PnpPt2 As New Point2d(prva_tocka.X, prva_tocka.Y)
            Dim vektor As Double = Nothing
            ' Angle in radians from prva_tocka to the cursor; adding about π reverses it. The
            ' offsets used below are about 3π/2, π/2, 7π/4 and π/4.
            vektor = PnpPt2.GetVectorTo(PnpPt1).Angle()
            vektor += 3.14159265
            Dim r1_pnt1 As Point3d = prva_tocka
            Dim pre_pnt1 As Point3d = PolarPoint(BasePt, vektor + 4.71238898, 1.6 * sirinaDN)
            Dim pre_pnt2 As Point3d = PolarPoint(BasePt, vektor + 1.57079633, 1.6 * sirinaDN)
            Dim pre_pnt3 As Point3d = PolarPoint(r1_pnt1, vektor + 4.71238898, 1.6 * sirinaDN)
            ' 3.2 is twice the 1.6 used for pre_pnt3, with the opposite perpendicular offset.
            Dim pre_pnt4 As Point3d = PolarPoint(pre_pnt3, vektor + 1.57079633, 3.2 * sirinaDN)

            'iskos prelaz crta
            draw.Geometry.WorldLine(pre_pnt1, pre_pnt3)
            draw.Geometry.WorldLine(pre_pnt2, pre_pnt4)
            draw.Geometry.WorldLine(pre_pnt3, pre_pnt4)

            ' The ivica points form a chain from pre_pnt3 and a matching chain from pre_pnt4 with
            ' mirrored offsets; widths scale with sirinaDN, steps along vektor with decRazlika
            ' times kf.
            Dim ivica1 As Point3d = PolarPoint(pre_pnt3, vektor + 5.49778714, 0.5657 * sirinaDN)
            draw.Geometry.WorldLine(pre_pnt3, ivica1)

            Dim ivica2 As Point3d = PolarPoint(ivica1, vektor, 2 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica1, ivica2)

            Dim ivica3 As Point3d = PolarPoint(ivica2, vektor + 4.71238898, 0.3 * sirinaDN)
            draw.Geometry.WorldLine(ivica2, ivica3)

            Dim ivica4 As Point3d = PolarPoint(ivica3, vektor, 0.4 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica3, ivica4)

            Dim ivica5 As Point3d = PolarPoint(pre_pnt4, vektor + 0.78539816, 0.5657 * sirinaDN)
            draw.Geometry.WorldLine(pre_pnt4, ivica5)

            Dim ivica6 As Point3d = PolarPoint(ivica5, vektor, 2 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica5, ivica6)

            Dim ivica7 As Point3d = PolarPoint(ivica6, vektor + 1.57079633, 0.3 * sirinaDN)
            draw.Geometry.WorldLine(ivica6, ivica7)

            Dim ivica8 As Point3d = PolarPoint(ivica7, vektor, 0.4 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica7, ivica8)

            ' These lines join corresponding points of the two chains.
            draw.Geometry.WorldLine(ivica3, ivica7)
            draw.Geometry.WorldLine(ivica1, ivica5)
            draw.Geometry.WorldLine(ivica4, ivica8)
        Else
            Dim PnpPt1 As New Point2d(BasePt.X, BasePt.Y)
            Dim PnpPt2 As New Point2d(prva_tocka.X, prva_tocka.Y)
            ' The angle is not reversed here, so the chains start from the cursor end.
            Dim vektor As Double = PnpPt2.GetVectorTo(PnpPt1).Angle()
            Dim pre_pnt1 As Point3d = PolarPoint(prva_tocka, vektor + 4.71238898, 1.6 * sirinaDN)
            Dim pre_pnt2 As Point3d = PolarPoint(prva_tocka, vektor + 1.57079633, 1.6 * sirinaDN)
            Dim pre_pnt3 As Point3d = PolarPoint(BasePt, vektor + 4.71238898, 1.6 * sirinaDN)
            Dim pre_pnt4 As Point3d = PolarPoint(pre_pnt3, vektor + 1.57079633, 3.2 * sirinaDN)

            'iskos prelaz crta
            draw.Geometry.WorldLine(pre_pnt1, pre_pnt3)
            draw.Geometry.WorldLine(pre_pnt2, pre_pnt4)
            draw.Geometry.WorldLine(pre_pnt3, pre_pnt4)

            Dim ivica1 As Point3d = PolarPoint(pre_pnt3, vektor + 5.49778714, 0.5657 * sirinaDN)
            draw.Geometry.WorldLine(pre_pnt3, ivica1)

            Dim ivica2 As Point3d = PolarPoint(ivica1, vektor, 2 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica1, ivica2)

            Dim ivica3 As Point3d = PolarPoint(ivica2, vektor + 4.71238898, 0.3 * sirinaDN)
            draw.Geometry.WorldLine(ivica2, ivica3)

            Dim ivica4 As Point3d = PolarPoint(ivica3, vektor, 0.4 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica3, ivica4)

            Dim ivica5 As Point3d = PolarPoint(pre_pnt4, vektor + 0.78539816, 0.5657 * sirinaDN)
            draw.Geometry.WorldLine(pre_pnt4, ivica5)

            Dim ivica6 As Point3d = PolarPoint(ivica5, vektor, 2 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica5, ivica6)

            Dim ivica7 As Point3d = PolarPoint(ivica6, vektor + 1.57079633, 0.3 * sirinaDN)
            draw.Geometry.WorldLine(ivica6, ivica7)

            Dim ivica8 As Point3d = PolarPoint(ivica7, vektor, 0.4 * decRazlika * kf)
            draw.Geometry.WorldLine(ivica7, ivica8)

            draw.Geometry.WorldLine(ivica3, ivica7)
            draw.Geometry.WorldLine(ivica1, ivica5)
            draw.Geometry.WorldLine(ivica4, ivica8)
        End If
        ' Returning True tells AutoCAD the drawing is complete, so ViewportDraw is not requested.
        Return True


    End Function

End Class
