' Shows a live preview of a line-based outline while the user picks a second point, then passes
' the pick on through shared variables. StartJig runs the editor drag. During the drag, Sampler
' runs on each cursor move and WorldDraw redraws the preview. Sampler keeps the latest cursor
' point in BasePt and copies it to vrati_tocku1. The outline runs between the shared point
' prva_tocka and the cursor, sized by sirinaDN and decRazlika * kf. ident_boja decides at which
' end the stepped detail is drawn.
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.GraphicsInterface

Public Class AU_DrawJig
    Inherits ZwSoft.ZwCAD.EditorInput.DrawJig

    ''' <summary>
    ''' BasePt holds the last sampled cursor point and anchors the drawing. myPR keeps the last Drag
    ''' result.
    ''' </summary>
    Private BasePt As Point3d
    Private myPR As PromptPointResult

    Public Function StartJig() As PromptPointResult
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        myPR = ed.Drag(Me)
        ' The loop body runs at most once. An OK result sets identifikator_tocka1 to 1 and returns
        ' at once. Any other status, Cancel included, falls through to set it to 0.
        Do While myPR.Status <> PromptStatus.Cancel
            If myPR.Status = PromptStatus.OK Then
                identifikator_tocka1 = 1
                Return myPR
            Else
                Exit Do
            End If
           
        Loop
        identifikator_tocka1 = 0
        Return myPR
    End Function

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) _
    As SamplerStatus
        Dim opt As JigPromptPointOptions = _
        New JigPromptPointOptions("Oznaci drugu tocku :")
        ' A null response (Enter) is accepted, so Drag can end with a status other than OK or
        ' Cancel. StartJig treats that like a cancel.
        opt.UserInputControls = (UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted)
        Dim dRes As PromptPointResult = prompts.AcquirePoint(opt)
        ' A point within 0.01 of the previous sample returns NoChange, so the preview is not
        ' redrawn for tiny cursor jitter.
        If dRes.Value.IsEqualTo(BasePt, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else
            BasePt = dRes.Value
            ' Publishes the cursor point to the shared variable while the drag is still running.
            vrati_tocku1 = BasePt
            Return SamplerStatus.OK
        End If

    End Function

    ''' <summary>
    ''' Both branches lay out thirteen points and fourteen lines. They differ in the direction ang
    ''' and in which end carries the stepped detail.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean

        If ident_boja = "Crvena" Then

            Dim pt00 As New ZwSoft.ZwCAD.Geometry.Point2d(BasePt.X, BasePt.Y)
            Dim pt01 As New ZwSoft.ZwCAD.Geometry.Point2d(prva_tocka.X, prva_tocka.Y)
            Dim ang As Double
            ang = pt01.GetVectorTo(pt00).Angle
            ' Adding roughly pi reverses the direction, so the detail is built at prva_tocka and
            ' steps away from the cursor.
            ang = ang + 3.14159265
            Dim prt1 As Point3d = prva_tocka
            ' ang + pi/2 and ang + 3*pi/2 are the two perpendiculars to ang. With sirinaDN = 10,
            ' the sides lie 16 to each side, 32 apart.
            Dim prt2 As Point3d = PolarPoint(BasePt, ang + 3 * pi / 2, 1.6 * sirinaDN)
            Dim prt3 As Point3d = PolarPoint(BasePt, ang + pi / 2, 1.6 * sirinaDN)
            Dim prt4 As Point3d = PolarPoint(prt1, ang + 3 * pi / 2, 1.6 * sirinaDN)
            Dim prt5 As Point3d = PolarPoint(prt4, ang + pi / 2, 3.2 * sirinaDN) 'donji desni kvadrat
            ' 0.5657 is about 0.4 times the square root of 2, so this diagonal step covers 0.4 *
            ' sirinaDN along ang and 0.4 * sirinaDN sideways. With sirinaDN = 10, that is 4 and 4.
            Dim prt6 As Point3d = PolarPoint(prt4, ang + 7 * pi / 4, 0.5657 * sirinaDN) 'crveni kvadrat
            ' With decRazlika * kf = 5, prt7 lies 10 along ang from prt6, and prt9 lies a further
            ' 2 from prt8.
            Dim prt7 As Point3d = PolarPoint(prt6, ang, 2 * decRazlika * kf) 'crveni kvadrat
            Dim prt8 As Point3d = PolarPoint(prt7, ang + 3 * pi / 2, 0.3 * sirinaDN) 'crveni kvadrat
            Dim prt9 As Point3d = PolarPoint(prt8, ang, 0.4 * decRazlika * kf) 'crveni kvadrat
            Dim prt10 As Point3d = PolarPoint(prt5, ang + pi / 4, 0.5657 * sirinaDN) 'crveni kvadrat
            Dim prt11 As Point3d = PolarPoint(prt10, ang, 2 * decRazlika * kf) 'crveni kvadrat
            Dim prt12 As Point3d = PolarPoint(prt11, ang + pi / 2, 0.3 * sirinaDN) 'crveni kvadrat
            Dim prt13 As Point3d = PolarPoint(prt12, ang, 0.4 * decRazlika * kf) 'crveni kvadrat

            draw.Geometry.WorldLine(prt2, prt4)
            draw.Geometry.WorldLine(prt3, prt5)
            draw.Geometry.WorldLine(prt4, prt5)
            draw.Geometry.WorldLine(prt4, prt6)
            draw.Geometry.WorldLine(prt6, prt7)
            draw.Geometry.WorldLine(prt7, prt8)
            draw.Geometry.WorldLine(prt8, prt9)
            draw.Geometry.WorldLine(prt5, prt10)
            draw.Geometry.WorldLine(prt10, prt11)
            draw.Geometry.WorldLine(prt11, prt12)
            draw.Geometry.WorldLine(prt12, prt13)
            ' These three cross lines join the matching points of both sides. prt2 and prt3 are
            ' never joined, so that end stays open.
            draw.Geometry.WorldLine(prt8, prt12)
            draw.Geometry.WorldLine(prt6, prt10)
            draw.Geometry.WorldLine(prt9, prt13)
        Else

            Dim pt00 As New ZwSoft.ZwCAD.Geometry.Point2d(BasePt.X, BasePt.Y)
            Dim pt01 As New ZwSoft.ZwCAD.Geometry.Point2d(prva_tocka.X, prva_tocka.Y)
            Dim ang As Double
            ' Here ang is not reversed, so the detail is built at BasePt and steps out beyond the
            ' cursor.
            ang = pt01.GetVectorTo(pt00).Angle
            Dim prt1 As Point3d = BasePt
            Dim prt2 As Point3d = PolarPoint(prva_tocka, ang + 3 * pi / 2, 1.6 * sirinaDN)
            Dim prt3 As Point3d = PolarPoint(prva_tocka, ang + pi / 2, 1.6 * sirinaDN)
            Dim prt4 As Point3d = PolarPoint(prt1, ang + 3 * pi / 2, 1.6 * sirinaDN)
            Dim prt5 As Point3d = PolarPoint(prt4, ang + pi / 2, 3.2 * sirinaDN) 'donji desni kvadrat
            Dim prt6 As Point3d = PolarPoint(prt4, ang + 7 * pi / 4, 0.5657 * sirinaDN) 'crveni kvadrat
            Dim prt7 As Point3d = PolarPoint(prt6, ang, 2 * decRazlika * kf) 'crveni kvadrat
            Dim prt8 As Point3d = PolarPoint(prt7, ang + 3 * pi / 2, 0.3 * sirinaDN) 'crveni kvadrat
            Dim prt9 As Point3d = PolarPoint(prt8, ang, 0.4 * decRazlika * kf) 'crveni kvadrat
            Dim prt10 As Point3d = PolarPoint(prt5, ang + pi / 4, 0.5657 * sirinaDN) 'crveni kvadrat
            Dim prt11 As Point3d = PolarPoint(prt10, ang, 2 * decRazlika * kf) 'crveni kvadrat
            Dim prt12 As Point3d = PolarPoint(prt11, ang + pi / 2, 0.3 * sirinaDN) 'crveni kvadrat
            Dim prt13 As Point3d = PolarPoint(prt12, ang, 0.4 * decRazlika * kf) 'crveni kvadrat

            draw.Geometry.WorldLine(prt2, prt4)
            draw.Geometry.WorldLine(prt3, prt5)
            draw.Geometry.WorldLine(prt4, prt5)
            draw.Geometry.WorldLine(prt4, prt6)
            draw.Geometry.WorldLine(prt6, prt7)
            draw.Geometry.WorldLine(prt7, prt8)
            draw.Geometry.WorldLine(prt8, prt9)
            draw.Geometry.WorldLine(prt5, prt10)
            draw.Geometry.WorldLine(prt10, prt11)
            draw.Geometry.WorldLine(prt11, prt12)
            draw.Geometry.WorldLine(prt12, prt13)
            draw.Geometry.WorldLine(prt8, prt12)
            draw.Geometry.WorldLine(prt6, prt10)
            draw.Geometry.WorldLine(prt9, prt13)

        End If
        ' Returning True reports that the geometry was fully drawn in WorldDraw.
        Return True

    End Function

End Class
