' Dialog that lets the user pick a pipe size and then draws that pipe in the current ZwCAD drawing
' as a named block reference carrying ISSObjekt extended data. Each size button stores the shared
' sizing values decRazlika, sirinaDN and kf, hides the form and calls Tube. Tube reads those
' values together with the globals Tip_kan, Mat_kan, Pro_kan and strLejer and the radio buttons on
' frm_c. It gets two points, either from two prompts or from a prompt plus AU_DrawJig, builds a
' block definition sized to the picked length unless one with the same name already exists, and
' inserts a reference at the midpoint, rotated along the picked direction. The load, shown and
' constructor handlers only prepare captions, the preview image and the form position.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports System.Math
Imports ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.Windows.Data
Imports System
Imports System.Exception
Imports System.Drawing.Imaging
Imports Microsoft.Win32

Public Class Form5_CIJEV

    ''' <summary>
    ''' Returns keyboard focus to the CAD main window and hides the form rather than closing it, so
    ''' the same instance and its radio-button choices remain for the next display.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        SetFocus(Application.MainWindow.Handle)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Every size button keeps the same order: set the shared values that Tube reads (decRazlika,
    ''' sirinaDN, kf), hide the dialog before Tube prompts for points, run Tube, then give focus
    ''' back to the main window. For DN 32 sirinaDN is 1, so the outline sits 1.6 units either side
    ''' of the axis. Only this handler also sets frm.Enabled.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim strDN As String = "DN 32"

        frm.Enabled = True
        decRazlika = 2.5
        sirinaDN = 1
        kf = 0.6
        Me.Hide()

        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' Below DN 110 sirinaDN is smaller than decRazlika. The string passed to Tube stays 'DN 50'
    ''' even when Load relabels this button as 'DN 56' for As material; Tube maps it back to the
    ''' caption text for the XData.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim strDN As String = "DN 50"

        decRazlika = 2.8125
        sirinaDN = 1.5625
        kf = 0.6
        Me.Hide()

        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' strdn stays 'DN 75'; for SML or As Tube records 'DN 80' or 'DN 70', matching the caption
    ''' Load gives this button.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim strDN As String = "DN 75"

        decRazlika = 3.125
        sirinaDN = 2.34375
        kf = 0.6
        Me.Hide()

        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    ''' <summary>
    ''' From this size on sirinaDN copies decRazlika, so the outline offset (1.6 × 3.4375 = 5.5
    ''' either side) and the flange lengths scale with the same number.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        Dim strDN As String = "DN 110"

        decRazlika = 3.4375
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()

        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        Dim strDN As String = "DN 125"

        ' Same pattern as DN 110: outline offset 1.6 × 3.90625 = 6.25 either side of the axis.
        decRazlika = 3.90625
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Dim strDN As String = "DN 160"

        ' For DN 160 the caption becomes 'DN 150' for SML and As, and Tube records 'DN 150' for
        ' both.
        decRazlika = 5
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        Dim strDN As String = "DN 200"

        decRazlika = 6.25
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        Dim strDN As String = "DN 250"

        ' Largest size here: the outline sits 1.6 × 7.8125 = 12.5 units either side of the axis.
        decRazlika = 7.8125
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Call Tube(strDN, decRazlika)
        SetFocus(Application.MainWindow.Handle)

    End Sub

    Private Sub Form5_CIJEV_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim acCurDb As Database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database

        ' Shows the three shared classification values as they stand when the form loads.
        Label1.Text = "Tip kanalizacije: " & Tip_kan
        Label2.Text = "Materijal: " & Mat_kan
        Label3.Text = "Proizvođač: " & Pro_kan

        ' Default captions are set first and then replaced when Mat_kan is 'SML' or 'As'; any
        ' other material keeps the defaults. Captions only change what the user reads, since each
        ' handler passes a fixed DN string to Tube.
        Button2.Text = "DN 50"
        Button3.Text = "DN 75"
        Button4.Text = "DN 110"
        Button6.Text = "DN 160"

        If Mat_kan = "SML" Then
            Button2.Text = "DN 50"
            Button3.Text = "DN 80"
            Button4.Text = "DN 100"
            Button6.Text = "DN 150"
        End If
        If Mat_kan = "As" Then
            Button2.Text = "DN 56"
            Button3.Text = "DN 70"
            Button4.Text = "DN 100"
            Button6.Text = "DN 150"
        End If

    End Sub

    ''' <summary>
    ''' Returns the point at distance dDist from pPt in direction dAng (radians, from the X axis),
    ''' keeping pPt's Z. Example: from (1, 2, 0) with angle 1.57079633 and distance 3 the result is
    ''' about (1, 5, 0). Angles used below are π, ±π/2 (1.57079633), 3π/2 (4.71238898), 7π/4
    ''' (5.49778714) and π/4 (0.78539816).
    ''' </summary>
    Public Shared Function PolarPoint(ByVal pPt As Point3d, ByVal dAng As Double, ByVal dDist As Double)
        Return New Point3d(pPt.X + dDist * Math.Cos(dAng), pPt.Y + dDist * Math.Sin(dAng), pPt.Z)
    End Function

    ''' <summary>
    ''' RadioButton1 on frm_c selects the path: checked uses one prompt plus AU_DrawJig and builds a
    ''' full outline with a flanged end; unchecked uses two prompts and builds an axis line with an
    ''' arc. In both paths RadioButton4 decides which pick becomes p1 and which p2, and the
    ''' reference is rotated from p1 towards p2, so the flange or arc end lands on p2. The caller
    ''' must set decRad, sirinaDN and kf first.
    ''' </summary>
    Public Shared Sub Tube(ByVal strdn As String, ByVal decRad As Decimal)

        Dim p1 As Point3d
        Dim p2 As Point3d

        ' These layer helpers run before any prompt, so they run even when the user later cancels
        ' a pick.
        kreiraj_lejer("ISS_SHEMA", 6)
        provjera_SP_lejera("ISS_SHEMA")

        If frm_c.RadioButton1.Checked = True Then

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Dim hh As String
            Dim mm As String
            Dim ss As String
            Dim strvr As String
            hh = TimeOfDay.Hour.ToString
            mm = TimeOfDay.Minute.ToString
            ss = TimeOfDay.Second.ToString
            strvr = hh & mm & ss
            Dim d As String
            Dim M As String
            Dim y As String

            d = Day(Date.Now).ToString
            M = Month(Date.Now).ToString
            y = Year(Date.Now).ToString

            Dim PP1 As Point3d
            Dim PP2 As Point3d

            Dim ptOpts As PromptPointOptions = New PromptPointOptions("")
            ptOpts.Message = ControlChars.Lf & "Oznaci prvu tocku: "
            ' The first pick goes to p1 when RadioButton4 is checked and to p2 otherwise; the
            ' point from the jig fills the other one.
            Dim ptRes As PromptPointResult = acDoc.Editor.GetPoint(ptOpts)

            If frm_c.RadioButton4.Checked = True Then

                PP1 = ptRes.Value
                p1 = New Point3d(PP1.X, PP1.Y, 0)

            Else

                PP2 = ptRes.Value
                p2 = New Point3d(PP2.X, PP2.Y, 0)

            End If

            ' A cancelled first pick ends the method before the jig starts and before any database
            ' change.
            If ptRes.Status = PromptStatus.Cancel Then Exit Sub
            ' prva_tocka keeps the raw first pick, Z included, in shared state set before the jig
            ' starts.
            prva_tocka = ptRes.Value

            ident_boja = "Crvena"

            ' ident_boja ends up 'Crvena' when RadioButton3 is checked and 'Magenta' otherwise,
            ' set before StartJig.
            If frm_c.RadioButton3.Checked = True Then

                ident_boja = "Crvena"

            Else

                ident_boja = "Magenta"

            End If

            ' identifikator_tocka1 is reset to 0 before StartJig; the pipe is drawn only if it is
            ' non-zero afterwards, and the second point is then read from vrati_tocku1.
            identifikator_tocka1 = 0
            Dim drawtubejig = New AU_DrawJig
            drawtubejig.StartJig()
            If identifikator_tocka1 = 0 Then Exit Sub

            If frm_c.RadioButton4.Checked = False Then

                PP1 = vrati_tocku1
                p1 = New Point3d(PP1.X, PP1.Y, 0)

            Else

                PP2 = vrati_tocku1
                p2 = New Point3d(PP2.X, PP2.Y, 0)

            End If

            'vrijednosti za pisanje imena bloka cijevi

            Dim d1 As Double
            ' Only X and Y take part; both points were flattened to Z = 0, so dRez is the plan
            ' length between them.
            d1 = (p1.X - p2.X) ^ 2
            Dim d2 As Double
            d2 = (p1.Y - p2.Y) ^ 2

            Dim dRez As Double
            Dim strDuzina As String
            Dim intLen As Integer
            Dim i1 As Integer
            Dim strZamjena As String
            Dim strDNbroj As String

            Dim arazlika As Double

            dRez = Math.Sqrt(d1 + d2)
            ' Two roundings are kept: arazlika (2 decimals) sizes the geometry, strDuzina (4
            ' decimals) goes into the block name. Example: a length of 12.34567 gives arazlika
            ' 12.35 and strDuzina '12.3457'.
            arazlika = Math.Round(dRez, 2)
            strDuzina = Math.Round(dRez, 4).ToString


            intLen = Len(strDuzina)

            ' Replaces the decimal separator, whichever of '.' or ',' the current culture
            ' produced, with '_'. The replacement keeps the string length, so intLen stays valid
            ' through the loop. Example: '12.3457' becomes '12_3457'; a whole length such as '12'
            ' has no separator and stays as is.
            For i1 = 1 To intLen
                strZamjena = Mid(strDuzina, i1, 1)
                If strZamjena = "." Or strZamjena = "," Then
                    strDuzina = Strings.Left(strDuzina, i1 - 1) & "_" & Mid(strDuzina, i1 + 1, intLen - i1)
                End If

            Next

            ' Drops the leading 'DN ' (three characters) and keeps the number, so 'DN 110' gives
            ' '110'. The block name thus uses the nominal size, not the material-specific caption.
            strDNbroj = Mid(strdn, 4, Len(strdn) - 3)
            Dim a1 As Point2d
            Dim a2 As Point2d

            a1 = New Point2d(p1.X, p1.Y)
            a2 = New Point2d(p2.X, p2.Y)
            ' Angle of the vector p1→p2 in radians, counter-clockwise from X; it becomes the
            ' reference's rotation, so the block's +X side points at p2.
            Dim angle As Double = a1.GetVectorTo(a2).Angle

            'izračunavanje točaka

            Dim Origin As Point3d = New Point3d(0, 0, 0)

            ' The block is defined around the origin: ptUp1 and ptUp2 are the axis ends at (−L/2,
            ' 0) and (L/2, 0), with L = arazlika. For L = 10 they are (−5, 0) and (5, 0).
            Dim ptUp1 As Point3d = PolarPoint(Origin, 3.1415926535898, arazlika / 2)
            Dim ptUp2 As Point3d = PolarPoint(Origin, 0, arazlika / 2)

            ' Insertion point: p1 moved half the length towards p2, i.e. the midpoint, which
            ' matches the block origin at the centre of the axis.
            Dim UpOrg As Point3d = PolarPoint(p1, angle, arazlika / 2)

            Dim ut1 As Point3d
            Dim ut2 As Point3d
            Dim ut3 As Point3d
            Dim ut4 As Point3d

            ' Outline corners, 1.6 × sirinaDN above and below each axis end. With L = 10 and
            ' sirinaDN = 1: ut1 (−5, 1.6), ut2 (−5, −1.6), ut3 (5, 1.6), ut4 (5, −1.6).
            ut1 = PolarPoint(ptUp1, 1.57079633, 1.6 * sirinaDN)
            ut2 = PolarPoint(ptUp1, -1.57079633, 1.6 * sirinaDN)
            ut3 = PolarPoint(ptUp2, 1.57079633, 1.6 * sirinaDN)
            ut4 = PolarPoint(ptUp2, -1.57079633, 1.6 * sirinaDN)

            'pravljenje bloka

            Using tr As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                ' The name combines length, nominal size and strLejer, so identical pipes share
                ' one definition; when it already exists the definition branch is skipped and only
                ' a new reference is inserted further down.
                If bt.Has("ISSTube_REAL" & strDuzina & "_" & strDNbroj & strLejer.ToString) = False Then

                    bt.UpgradeOpen()

                    Dim btr As New BlockTableRecord
                    btr.Name = "ISSTube_REAL" & strDuzina & "_" & strDNbroj & strLejer.ToString
                    ' Non-explodable, so the pipe cannot be broken back into its separate lines.
                    btr.Explodable = False
                    bt.Add(btr)
                    ' The record joins the block table and the transaction before any entity is
                    ' appended to it.
                    tr.AddNewlyCreatedDBObject(btr, True)

                    ' The axis line stays in the block but invisible; the visible outline is the
                    ' two long edges (mline2, mline3) and the two end caps (mline4, mline5, colour
                    ' index 50).
                    Dim mline1 As New Line(ptUp1, ptUp2)

                    ' SetDatabaseDefaults gives each entity the drawing's current defaults before
                    ' the explicit colour index overrides the colour.
                    mline1.SetDatabaseDefaults(acCurDb)
                    mline1.Visible = False
                    btr.AppendEntity(mline1)


                    Dim mline2 As New Line(ut1, ut3)
                    mline2.SetDatabaseDefaults(acCurDb)
                    btr.AppendEntity(mline2)

                    Dim mline3 As New Line(ut2, ut4)
                    mline3.SetDatabaseDefaults(acCurDb)
                    btr.AppendEntity(mline3)

                    Dim mline4 As New Line(ut2, ut1)
                    mline4.SetDatabaseDefaults(acCurDb)
                    mline4.ColorIndex = 50
                    btr.AppendEntity(mline4)

                    Dim mline5 As New Line(ut4, ut3)
                    mline5.SetDatabaseDefaults(acCurDb)
                    mline5.ColorIndex = 50
                    btr.AppendEntity(mline5)

                    'Prednji diel cijevi - Lijevi rub

                    Dim ptUp0 As Point3d = PolarPoint(ptUp2, 4.71238898, 1.6 * sirinaDN)
                    ' ptUp0 lands on ut4 (right end, bottom edge) and ptUp1A on ut3, so mlineA
                    ' retraces the right end cap; the flange lines below grow from this end.
                    Dim ptUp1A As Point3d = PolarPoint(ptUp0, 1.57079633, 3.2 * sirinaDN)
                    Dim mlineA As New Line(ptUp0, ptUp1A)
                    mlineA.SetDatabaseDefaults(acCurDb)
                    mlineA.ColorIndex = 50
                    btr.AppendEntity(mlineA)

                    'Prednji diel cijevi - Vrh leve strane

                    Dim ptUp2A As Point3d = PolarPoint(ptUp0, 5.49778714, 0.5657 * sirinaDN)
                    ' ptUp2A is ptUp0 moved 0.5657 × sirinaDN at 7π/4, about 0.4 × sirinaDN right
                    ' and 0.4 × sirinaDN down; ptUp2B mirrors it upward from ptUp1A at π/4.
                    Dim mlineB As New Line(ptUp0, ptUp2A)
                    mlineB.SetDatabaseDefaults(acCurDb)
                    mlineB.ColorIndex = 50
                    btr.AppendEntity(mlineB)

                    ' Each flange side then runs along +X for 2 × decRad × kf, steps outward 0.3 ×
                    ' sirinaDN (down on the A side, up on the B side) and runs another 0.4 ×
                    ' decRad × kf. For DN 110 (decRad 3.4375, kf 0.6) these are 4.125, 1.03125 and
                    ' 0.825.
                    Dim ptUp3A As Point3d = PolarPoint(ptUp2A, 0, 2 * CDec(decRad) * kf)
                    Dim mlineC As New Line(ptUp2A, ptUp3A)
                    mlineC.SetDatabaseDefaults(acCurDb)
                    mlineC.ColorIndex = 50
                    btr.AppendEntity(mlineC)

                    Dim ptUp4A As Point3d = PolarPoint(ptUp3A, 4.71238898, 0.3 * sirinaDN)
                    Dim mlineD As New Line(ptUp3A, ptUp4A)
                    mlineD.SetDatabaseDefaults(acCurDb)
                    mlineD.ColorIndex = 50
                    btr.AppendEntity(mlineD)

                    Dim ptUp5A As Point3d = PolarPoint(ptUp4A, 0, 0.4 * CDec(decRad) * kf)
                    Dim mlineE As New Line(ptUp4A, ptUp5A)
                    mlineE.SetDatabaseDefaults(acCurDb)
                    mlineE.ColorIndex = 50
                    btr.AppendEntity(mlineE)

                    Dim ptUp2B As Point3d = PolarPoint(ptUp1A, 0.78539816, 0.5657 * sirinaDN)
                    Dim mlineF As New Line(ptUp1A, ptUp2B)
                    mlineF.SetDatabaseDefaults(acCurDb)
                    mlineF.ColorIndex = 50
                    btr.AppendEntity(mlineF)

                    Dim ptUp3B As Point3d = PolarPoint(ptUp2B, 0, 2 * CDec(decRad) * kf)
                    Dim mlineG As New Line(ptUp2B, ptUp3B)
                    mlineG.SetDatabaseDefaults(acCurDb)
                    mlineG.ColorIndex = 50
                    btr.AppendEntity(mlineG)

                    Dim ptUp4B As Point3d = PolarPoint(ptUp3B, 1.57079633, 0.3 * sirinaDN)
                    Dim mlineH As New Line(ptUp3B, ptUp4B)
                    mlineH.SetDatabaseDefaults(acCurDb)
                    mlineH.ColorIndex = 50
                    btr.AppendEntity(mlineH)

                    Dim ptUp5B As Point3d = PolarPoint(ptUp4B, 0, 0.4 * decRad * kf)
                    Dim mlineI As New Line(ptUp4B, ptUp5B)
                    mlineI.SetDatabaseDefaults(acCurDb)
                    mlineI.ColorIndex = 50
                    btr.AppendEntity(mlineI)

                    ' mlineJ, mlineK and mlineL join each lower A point to the upper B point at
                    ' the same X, closing the flange at its three stations.
                    Dim mlineJ As New Line(ptUp4A, ptUp4B)
                    mlineJ.SetDatabaseDefaults(acCurDb)
                    mlineJ.ColorIndex = 50
                    btr.AppendEntity(mlineJ)

                    Dim mlineK As New Line(ptUp2A, ptUp2B)
                    mlineK.SetDatabaseDefaults(acCurDb)
                    mlineK.ColorIndex = 50
                    btr.AppendEntity(mlineK)

                    Dim mlineL As New Line(ptUp5A, ptUp5B)
                    mlineL.SetDatabaseDefaults(acCurDb)
                    mlineL.ColorIndex = 50
                    btr.AppendEntity(mlineL)

                    'KRAJNJA TOCKA KOD CRTANJA TBL-a

                    Dim ptUpm As Point3d = PolarPoint(ptUp5B, 4.71238898, 0.7 * decRad)
                    Dim ptTBL As Point3d = PolarPoint(ptUp5A, 1.57079633, 0.7 * decRad)

                    '-----------------------------------

                    Dim objId As ObjectId = bt.Item(btr.Name)
                    ' The reference uses the definition just added and sits at UpOrg; it is
                    ' appended to model space further down.
                    Dim BlkRef As New BlockReference(UpOrg, objId)

                    Dim regTbl As RegAppTable = tr.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    ' 'ISSObjekt' is registered in the RegAppTable when missing, because XData can
                    ' only name an application already present there.
                    If regTbl.Has("ISSObjekt") = False Then

                        regTbl.UpgradeOpen()
                        Dim regTblRcd As New RegAppTableRecord
                        regTblRcd.Name = "ISSObjekt"
                        regTbl.Add(regTblRcd)
                        tr.AddNewlyCreatedDBObject(regTblRcd, True)

                    End If
                    ' Turns the nominal size from the buttons into the caption shown for SML or As
                    ' material, e.g. 'DN 110' with SML becomes 'DN 100'; every other combination
                    ' keeps strdn.
                    Dim cor_sDN As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then cor_sDN = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then cor_sDN = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then cor_sDN = "DN 150"
                    If strdn = "DN 50" And Mat_kan = "As" Then cor_sDN = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then cor_sDN = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then cor_sDN = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then cor_sDN = "DN 150"

                    ' tub033 is half the pipe length; tub034 is how far the flange reaches beyond
                    ' the axis end: 0.4 × sirinaDN for the slanted step plus 2 × decRad × kf and
                    ' 0.4 × decRad × kf along X. For DN 32 (decRad 2.5, sirinaDN 1, kf 0.6) that
                    ' is 3.6 + 0.4 = 4.0.
                    Dim tub033 As Double = arazlika / 2
                    Dim tub034 As Double = 2.4 * CDec(decRad) * kf + 0.4 * sirinaDN
                    ' Sixteen XData entries: group code 1001 with the application name, then
                    ' fifteen 1000 strings: two 'half;reach' pairs each followed by two '0;0', the
                    ' size caption, Tip_kan, Mat_kan, Pro_kan, 'Cijev', 'ISScijev_', decRad as
                    ' text and 'IssObjekt' twice.
                    Dim tub035 As New TypedValue(1001, "ISSObjekt")
                    Dim tub036 As New TypedValue(1000, tub033.ToString & ";" & tub034.ToString)
                    Dim tub037 As New TypedValue(1000, "0;0")
                    Dim tub038 As New TypedValue(1000, "0;0")
                    Dim tub040 As New TypedValue(1000, tub033.ToString & ";" & tub034.ToString)
                    Dim tub041 As New TypedValue(1000, "0;0")
                    Dim tub042 As New TypedValue(1000, "0;0")
                    Dim tub043 As New TypedValue(1000, cor_sDN)
                    Dim tub044 As New TypedValue(1000, Tip_kan)
                    Dim tub045 As New TypedValue(1000, Mat_kan)
                    Dim tub046 As New TypedValue(1000, Pro_kan)
                    Dim tub047 As New TypedValue(1000, "Cijev")
                    Dim tub048 As New TypedValue(1000, "ISScijev_")
                    Dim tub049 As New TypedValue(1000, decRad.ToString)
                    Dim tub050 As New TypedValue(1000, "IssObjekt")
                    Dim tub051 As New TypedValue(1000, "IssObjekt")

                    ' str12(15) has indices 0 to 15, one per value above; the fill order here is
                    ' the order of the entries in the XData.
                    Dim str12(15) As TypedValue
                    str12.SetValue(tub035, 0)
                    str12.SetValue(tub036, 1)
                    str12.SetValue(tub037, 2)
                    str12.SetValue(tub038, 3)
                    str12.SetValue(tub040, 4)
                    str12.SetValue(tub041, 5)
                    str12.SetValue(tub042, 6)
                    str12.SetValue(tub043, 7)
                    str12.SetValue(tub044, 8)
                    str12.SetValue(tub045, 9)
                    str12.SetValue(tub046, 10)
                    str12.SetValue(tub047, 11)
                    str12.SetValue(tub048, 12)
                    str12.SetValue(tub049, 13)
                    str12.SetValue(tub050, 14)
                    str12.SetValue(tub051, 15)

                    Dim tub1B73 As New ResultBuffer(str12)

                    BlkRef.XData = tub1B73

                    Dim btr1 As BlockTableRecord = tr.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr1.AppendEntity(BlkRef)

                    ' Rotation points the flanged end at p2; the layer is strLejer, the same value
                    ' used in the block name.
                    BlkRef.Rotation = angle
                    BlkRef.Layer = strLejer
                    tr.AddNewlyCreatedDBObject(BlkRef, True)

                    ' Commit happens inside this branch and Exit Sub then leaves the Using block,
                    ' so the code below runs only when the definition already existed.
                    regTbl.Dispose()
                    tr.Commit()
                    tr.Dispose()

                    Exit Sub

                End If

                ' Existing-definition path: the same name is rebuilt, the stored definition is
                ' reused unchanged, and a new reference with freshly built XData is inserted
                ' exactly as above.
                Dim blkName As String = "ISSTube_REAL" & strDuzina & "_" & strDNbroj & strLejer.ToString

                Dim objId1 As ObjectId = bt.Item(blkName)
                Dim BlkRef1 As New BlockReference(UpOrg, objId1)

                Dim regTbl1 As RegAppTable = tr.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                If regTbl1.Has("ISSObjekt") = False Then

                    regTbl1.UpgradeOpen()
                    Dim regTblRcd1 As New RegAppTableRecord
                    regTblRcd1.Name = "ISSObjekt"
                    regTbl1.Add(regTblRcd1)
                    tr.AddNewlyCreatedDBObject(regTblRcd1, True)

                End If
                Dim cor_sDN1 As String = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then cor_sDN1 = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then cor_sDN1 = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then cor_sDN1 = "DN 150"
                If strdn = "DN 50" And Mat_kan = "As" Then cor_sDN1 = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then cor_sDN1 = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then cor_sDN1 = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then cor_sDN1 = "DN 150"

                ' XData values come from the current length and sizing values, not from the stored
                ' definition.
                Dim tub033A As Double = arazlika / 2
                Dim tub034A As Double = 2.4 * CDec(decRad) * kf + 0.4 * sirinaDN
                Dim tub035A As New TypedValue(1001, "ISSObjekt")
                Dim tub036A As New TypedValue(1000, tub033A.ToString & ";" & tub034A.ToString)
                Dim tub037A As New TypedValue(1000, "0;0")
                Dim tub038A As New TypedValue(1000, "0;0")
                Dim tub040A As New TypedValue(1000, tub033A.ToString & ";" & tub034A.ToString)
                Dim tub041A As New TypedValue(1000, "0;0")
                Dim tub042A As New TypedValue(1000, "0;0")
                Dim tub043A As New TypedValue(1000, cor_sDN1)
                Dim tub044A As New TypedValue(1000, Tip_kan)
                Dim tub045A As New TypedValue(1000, Mat_kan)
                Dim tub046A As New TypedValue(1000, Pro_kan)
                Dim tub047A As New TypedValue(1000, "Cijev")
                Dim tub048A As New TypedValue(1000, "ISScijev_")
                Dim tub049A As New TypedValue(1000, decRad.ToString)
                Dim tub050A As New TypedValue(1000, "IssObjekt")
                Dim tub051A As New TypedValue(1000, "IssObjekt")

                Dim str12A(15) As TypedValue
                str12A.SetValue(tub035A, 0)
                str12A.SetValue(tub036A, 1)
                str12A.SetValue(tub037A, 2)
                str12A.SetValue(tub038A, 3)
                str12A.SetValue(tub040A, 4)
                str12A.SetValue(tub041A, 5)
                str12A.SetValue(tub042A, 6)
                str12A.SetValue(tub043A, 7)
                str12A.SetValue(tub044A, 8)
                str12A.SetValue(tub045A, 9)
                str12A.SetValue(tub046A, 10)
                str12A.SetValue(tub047A, 11)
                str12A.SetValue(tub048A, 12)
                str12A.SetValue(tub049A, 13)
                str12A.SetValue(tub050A, 14)
                str12A.SetValue(tub051A, 15)

                Dim tub1B73A As New ResultBuffer(str12A)

                BlkRef1.XData = tub1B73A

                Dim btr2 As BlockTableRecord = tr.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                btr2.AppendEntity(BlkRef1)

                BlkRef1.Rotation = angle
                BlkRef1.Layer = strLejer
                tr.AddNewlyCreatedDBObject(BlkRef1, True)

                regTbl1.Dispose()
                tr.Commit()
                tr.Dispose()
            End Using

        End If

        ' Second path: two plain prompts instead of the jig, a simpler symbol, a block name
        ' prefixed 's' and the fixed layer 'ISS_SHEMA'.
        If frm_c.RadioButton1.Checked = False Then

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            Dim PP1 As Point3d
            Dim PP2 As Point3d

            Dim ptOpts As PromptPointOptions = New PromptPointOptions("")
            ptOpts.Message = ControlChars.Lf & "Oznaci prvu tocku: "
            Dim ptRes As PromptPointResult = acDoc.Editor.GetPoint(ptOpts)

            If frm_c.RadioButton4.Checked = True Then

                PP1 = ptRes.Value
                p1 = New Point3d(PP1.X, PP1.Y, 0)

            Else

                PP2 = ptRes.Value
                p2 = New Point3d(PP2.X, PP2.Y, 0)

            End If

            ' Cancelling the first pick ends here with no database change.
            If ptRes.Status = PromptStatus.Cancel Then Exit Sub

            ptOpts.Message = ControlChars.Lf & "Oznaci drugu tocku: "
            ' The second prompt shows a rubber band from the point already picked: p1 when
            ' RadioButton4 is checked, else p2, which is the first pick either way.
            ptOpts.UseBasePoint = True

            ptOpts.BasePoint = p1

            If frm_c.RadioButton4.Checked = True Then

                ptOpts.BasePoint = p1

            Else

                ptOpts.BasePoint = p2

            End If

            ptRes = acDoc.Editor.GetPoint(ptOpts)

            ' The second pick fills whichever of p1 and p2 the first pick left empty.
            If frm_c.RadioButton4.Checked = False Then

                PP1 = ptRes.Value
                p1 = New Point3d(PP1.X, PP1.Y, 0)

            Else

                PP2 = ptRes.Value
                p2 = New Point3d(PP2.X, PP2.Y, 0)

            End If

            ' Cancelling the second pick also ends without drawing.
            If ptRes.Status = PromptStatus.Cancel Then Exit Sub

            Dim Absciss As Decimal
            Dim sLineLen As Decimal

            Dim Width As Decimal

            Dim intLen As Integer
            Dim strLineLen As String
            Dim cCut As String

            Dim sDN As String

            Dim sRotAng As Double

            Dim a1 As Point2d
            Dim a2 As Point2d

            ' Squared differences are summed as Decimal and the root rounded two ways as in the
            ' other path: Width (2 decimals) for geometry, strLineLen (4 decimals, separator
            ' replaced by '_') for the block name.
            Absciss = CDec((p1.X - p2.X) ^ 2) + CDec((p1.Y - p2.Y) ^ 2)
            sLineLen = Math.Sqrt(Absciss)
            Width = Math.Round(sLineLen, 2)

            strLineLen = Math.Round(sLineLen, 4).ToString

            intLen = Len(strLineLen)

            For i = 1 To intLen

                cCut = Mid(strLineLen, i, 1)

                If cCut = "." Or cCut = "," Then

                    strLineLen = Strings.Left(strLineLen, i - 1) & "_" & Mid(strLineLen, CInt(i + 1), CInt(intLen - i))

                End If

            Next

            sDN = Mid(strdn, 4, Len(strdn) - 3)

            a1 = New Point2d(p1.X, p1.Y)
            a2 = New Point2d(p2.X, p2.Y)
            sRotAng = a1.GetVectorTo(a2).Angle

            'izračunavanje točaka

            Dim stPt As Point3d = New Point3d(0, 0, 0)

            ' mbg1 and mbg2 are the axis ends at (−Width/2, 0) and (Width/2, 0); mLocP1 is the
            ' midpoint of p1–p2, where the block origin goes.
            Dim mbg1 As Point3d = PolarPoint(stPt, 3.1415926535898, Width / 2)
            Dim mbg2 As Point3d = PolarPoint(stPt, 0, Width / 2)

            Dim mLocP1 As Point3d = PolarPoint(p1, sRotAng, Width / 2)

            Dim mLocP2 As Point3d
            Dim mPt1 As Point3d
            Dim mPt2 As Point3d
            Dim mPt3 As Point3d

            mLocP2 = PolarPoint(mbg1, 1.57079633, 1.6 * CDec(decRad))
            mPt1 = PolarPoint(mbg1, -1.57079633, 1.6 * CDec(decRad))
            mPt2 = PolarPoint(mbg2, 1.57079633, 1.6 * CDec(decRad))
            mPt3 = PolarPoint(mbg2, -1.57079633, 1.6 * CDec(decRad))

            Using Trans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim objblt As BlockTable = Trans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' The 's' prefix keeps these symbol blocks apart from the outline blocks; unlike
                ' there, strLejer is not part of the name.
                If objblt.Has("sISSTube_REAL" & strLineLen & "_" & sDN) = False Then

                    objblt.UpgradeOpen()

                    Dim objblTR As New BlockTableRecord
                    objblTR.Name = "sISSTube_REAL" & strLineLen & "_" & sDN
                    objblTR.Explodable = False
                    objblt.Add(objblTR)
                    Trans.AddNewlyCreatedDBObject(objblTR, True)

                    ' The symbol is the visible axis line plus an arc at the +X end, both colour
                    ' index 50.
                    Dim tub04 As New Line(mbg1, mbg2)
                    tub04.SetDatabaseDefaults(acCurDb)

                    tub04.ColorIndex = 50
                    objblTR.AppendEntity(tub04)

                    Dim objArc3 As Point3d
                    ' The arc's centre is R beyond mbg2 along +X, R = 2.4 × decRad × kf + 0.4 ×
                    ' decRad, and it runs counter-clockwise from π/2 to −π/2, sweeping the left
                    ' half so its leftmost point touches mbg2. For DN 110 R = 4.95 + 1.375 =
                    ' 6.325.
                    objArc3 = PolarPoint(mbg2, 0, 2.4 * CDec(decRad) * kf + 0.4 * CDec(decRad))
                    Dim objCirc1 As New Arc(objArc3, 2.4 * CDec(decRad) * kf + 0.4 * CDec(decRad), 1.57079633, -1.57079633)
                    objCirc1.Center = objArc3
                    objCirc1.SetDatabaseDefaults(acCurDb)
                    objCirc1.ColorIndex = 50
                    objblTR.AppendEntity(objCirc1)

                    Dim locBlkRef1 As ObjectId
                    locBlkRef1 = objblt.Item(objblTR.Name)
                    Dim objBlkRef1 As New BlockReference(mLocP1, locBlkRef1)

                    Dim regTbl3 As RegAppTable = Trans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    If regTbl3.Has("ISSObjekt") = False Then

                        regTbl3.UpgradeOpen()
                        Dim regTblRcd3 As New RegAppTableRecord
                        regTblRcd3.Name = "ISSObjekt"
                        regTbl3.Add(regTblRcd3)
                        Trans.AddNewlyCreatedDBObject(regTblRcd3, True)

                    End If

                    Dim cor_sDN3 As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then cor_sDN3 = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then cor_sDN3 = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then cor_sDN3 = "DN 150"
                    If strdn = "DN 50" And Mat_kan = "As" Then cor_sDN3 = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then cor_sDN3 = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then cor_sDN3 = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then cor_sDN3 = "DN 150"

                    ' offs4 = 2.4 × decRad × kf + 0.4 × sirinaDN; from DN 110 upward it equals the
                    ' arc radius R, since there sirinaDN equals decRad.
                    Dim Origin As Double = Width / 2
                    Dim offs4 As Double = 2.4 * CDec(decRad) * kf + 0.4 * sirinaDN
                    ' Same sixteen-entry layout as the outline pipe, except entry 12 is
                    ' 'sISScijev_' and entry 13 is '0' instead of decRad.
                    Dim tub24 As New TypedValue(1001, "ISSObjekt")
                    Dim tub25 As New TypedValue(1000, Origin.ToString & ";" & offs4.ToString)
                    Dim tub26 As New TypedValue(1000, "0;0")
                    Dim tub27 As New TypedValue(1000, "0;0")
                    Dim tub29 As New TypedValue(1000, Origin.ToString & ";" & offs4.ToString)
                    Dim tub30 As New TypedValue(1000, "0;0")
                    Dim tub31 As New TypedValue(1000, "0;0")
                    Dim tub32 As New TypedValue(1000, cor_sDN3)
                    Dim tub33 As New TypedValue(1000, Tip_kan)
                    Dim tub34 As New TypedValue(1000, Mat_kan)
                    Dim tub35 As New TypedValue(1000, Pro_kan)
                    Dim tub36 As New TypedValue(1000, "Cijev")
                    Dim tub37 As New TypedValue(1000, "sISScijev_")
                    Dim tub38 As New TypedValue(1000, "0")
                    Dim tub39 As New TypedValue(1000, "IssObjekt")
                    Dim tub440 As New TypedValue(1000, "IssObjekt")

                    Dim str7(15) As TypedValue
                    str7.SetValue(tub24, 0)
                    str7.SetValue(tub25, 1)
                    str7.SetValue(tub26, 2)
                    str7.SetValue(tub27, 3)
                    str7.SetValue(tub29, 4)
                    str7.SetValue(tub30, 5)
                    str7.SetValue(tub31, 6)
                    str7.SetValue(tub32, 7)
                    str7.SetValue(tub33, 8)
                    str7.SetValue(tub34, 9)
                    str7.SetValue(tub35, 10)
                    str7.SetValue(tub36, 11)
                    str7.SetValue(tub37, 12)
                    str7.SetValue(tub38, 13)
                    str7.SetValue(tub39, 14)
                    str7.SetValue(tub440, 15)

                    Dim rb4 As New ResultBuffer(str7)
                    objBlkRef1.XData = rb4


                    Dim objbtr1 As BlockTableRecord = Trans.GetObject(objblt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    objbtr1.AppendEntity(objBlkRef1)

                    ' Rotation points the arc end at p2; the layer is always 'ISS_SHEMA' in this
                    ' path.
                    objBlkRef1.Rotation = sRotAng
                    objBlkRef1.Layer = "ISS_SHEMA"

                    Trans.AddNewlyCreatedDBObject(objBlkRef1, True)
                    regTbl3.Dispose()
                    Trans.Commit()
                    Trans.Dispose()

                    ' As in the other path, the code after this branch runs only for an existing
                    ' definition.
                    Exit Sub

                End If

                Dim str6 As String
                str6 = "sISSTube_REAL" & strLineLen & "_" & sDN

                Dim locBlkRef2 As ObjectId
                locBlkRef2 = objblt.Item(str6)
                Dim objBlkRef2 As New BlockReference(mLocP1, locBlkRef2)

                Dim regTbl4 As RegAppTable = Trans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                If regTbl4.Has("ISSObjekt") = False Then

                    regTbl4.UpgradeOpen()
                    Dim regTblRcd4 As New RegAppTableRecord
                    regTblRcd4.Name = "ISSObjekt"
                    regTbl4.Add(regTblRcd4)
                    Trans.AddNewlyCreatedDBObject(regTblRcd4, True)

                End If

                Dim cor_sDN4 As String = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then cor_sDN4 = "DN 80"
                If strdn = "DN 110" And Mat_kan = "SML" Then cor_sDN4 = "DN 100"
                If strdn = "DN 160" And Mat_kan = "SML" Then cor_sDN4 = "DN 150"
                If strdn = "DN 50" And Mat_kan = "As" Then cor_sDN4 = "DN 56"
                If strdn = "DN 75" And Mat_kan = "As" Then cor_sDN4 = "DN 70"
                If strdn = "DN 110" And Mat_kan = "As" Then cor_sDN4 = "DN 100"
                If strdn = "DN 160" And Mat_kan = "As" Then cor_sDN4 = "DN 150"

                Dim Origin1 As Double = Width / 2
                Dim offs5 As Double = 2.4 * CDec(decRad) * kf + 0.4 * sirinaDN
                Dim tub24A As New TypedValue(1001, "ISSObjekt")
                Dim tub25A As New TypedValue(1000, Origin1.ToString & ";" & offs5.ToString)
                Dim tub26A As New TypedValue(1000, "0;0")
                Dim tub27A As New TypedValue(1000, "0;0")
                Dim tub29A As New TypedValue(1000, Origin1.ToString & ";" & offs5.ToString)
                Dim tub30A As New TypedValue(1000, "0;0")
                Dim tub31A As New TypedValue(1000, "0;0")
                Dim tub32A As New TypedValue(1000, cor_sDN4)
                Dim tub33A As New TypedValue(1000, Tip_kan)
                Dim tub34A As New TypedValue(1000, Mat_kan)
                Dim tub35A As New TypedValue(1000, Pro_kan)
                Dim tub36A As New TypedValue(1000, "Cijev")
                Dim tub37A As New TypedValue(1000, "sISScijev_")
                Dim tub38A As New TypedValue(1000, "0")
                Dim tub39A As New TypedValue(1000, "IssObjekt")
                Dim tub440A As New TypedValue(1000, "IssObjekt")

                Dim str8(15) As TypedValue
                str8.SetValue(tub24A, 0)
                str8.SetValue(tub25A, 1)
                str8.SetValue(tub26A, 2)
                str8.SetValue(tub27A, 3)
                str8.SetValue(tub29A, 4)
                str8.SetValue(tub30A, 5)
                str8.SetValue(tub31A, 6)
                str8.SetValue(tub32A, 7)
                str8.SetValue(tub33A, 8)
                str8.SetValue(tub34A, 9)
                str8.SetValue(tub35A, 10)
                str8.SetValue(tub36A, 11)
                str8.SetValue(tub37A, 12)
                str8.SetValue(tub38A, 13)
                str8.SetValue(tub39A, 14)
                str8.SetValue(tub440A, 15)

                Dim rb5 As New ResultBuffer(str8)
                objBlkRef2.XData = rb5

                Dim objbtr2 As BlockTableRecord = Trans.GetObject(objblt.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                objbtr2.AppendEntity(objBlkRef2)

                objBlkRef2.Rotation = sRotAng
                objBlkRef2.Layer = "ISS_SHEMA"

                Trans.AddNewlyCreatedDBObject(objBlkRef2, True)
                regTbl4.Dispose()
                Trans.Commit()
                Trans.Dispose()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' RadioButton3 and RadioButton1 start checked, with image 0 of ImageList1 as the preview
    ''' matching RadioButton1.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        RadioButton3.Checked = True
        RadioButton1.Checked = True
        PictureBox1.Image = ImageList1.Images.Item(0)
    End Sub

    ''' <summary>
    ''' Shows preview image 0 whenever RadioButton1's checked state changes; RadioButton2 uses image
    ''' 1.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        PictureBox1.Image = ImageList1.Images.Item(0)
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        PictureBox1.Image = ImageList1.Images.Item(1)
    End Sub

    ''' <summary>
    ''' Sizes the close icon to the button, then centres the form on the monitor whose device name
    ''' is stored in the ESSmonitor registry value.
    ''' </summary>
    Private Sub Form5_CIJEV_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Dim img2 As Image = My.Resources.zatvori
        Button9.Image = ResizeImageForButton(img2, Button9, 30)
        Button9.ImageAlign = ContentAlignment.MiddleCenter
        Button9.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim scr As Screen

        Dim MyMonitor As String

        ' MyMonitor stays '0' when the value is missing; if no screen's DeviceName matches, the
        ' loop changes nothing and the form keeps its default placement.
        MyMonitor = "0"

        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then

            MyMonitor = CStr(Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing))

        End If
        Dim allScreen As Screen() = Screen.AllScreens
        For Each scr In allScreen
            If scr.DeviceName.ToString = MyMonitor Then
                ' Manual start position lets the explicit Location below take effect.
                Me.StartPosition = FormStartPosition.Manual

                ' Offsets inside the working area: half the free width horizontally (t) and half
                ' the free height vertically (l), converted to Integer. Example: a 1920 × 1040
                ' working area and a 400 × 300 form give t = 760 and l = 370, added to the working
                ' area's top-left corner.
                Dim l As Integer = (scr.WorkingArea.Height / 2) - (Me.Height / 2)  'top coordinate 
                Dim t As Integer = (scr.WorkingArea.Width / 2) - (Me.Width / 2) 'left coordinate

                Me.Location = scr.WorkingArea.Location + New Point(t, l)
                Exit For
            End If

        Next

    End Sub

End Class
