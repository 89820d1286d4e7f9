' Shows a pipe-size picker. Buttons 1 to 8 each store that size's dimensions in the shared
' decRazlika, sirinaDN and kf, hide the form and call Tube. Tube takes two points, builds a block
' definition once per name and reuses it afterwards, then inserts a reference at the midpoint and
' rotates it along the points. The reference gets ISSObjekt extended data holding size, material
' and offset strings. RadioButton1 on frm_c picks plan mode, where the second point comes from
' AU_DrawJig through prva_tocka, identifikator_tocka1 and vrati_tocku1. Otherwise Tube works in
' schematic mode and prompts twice.
Imports AcEd = Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class Form5_CIJEV
    ''' <summary>
    ''' Hide keeps this instance and its radio-button state, so the form can be shown again without
    ''' being rebuilt.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        Me.Hide()

    End Sub
    ''' <summary>
    ''' Each size button follows the same pattern. It assigns the shared dimensions before Tube
    ''' runs, because Tube reads sirinaDN and kf as shared values rather than as arguments. It hides
    ''' the form before Tube, so the dialog is out of view while Tube prompts. This handler is the
    ''' only one that also sets frm.Enabled.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim strDN As String
        strDN = "DN 32"
        frm.Enabled = True
        decRazlika = 2.5
        sirinaDN = 1
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)
    End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim strDN As String
        ' strDN stays at the default label even when Load has relabelled Button2 for SML or As.
        ' Tube maps it back to the shown label (for example "DN 50" with As becomes "DN 56") only
        ' in the extended data, not in the block name.
        strDN = "DN 50"
        decRazlika = 2.8125
        sirinaDN = 1.5625
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim strDN As String
        strDN = "DN 75"
        decRazlika = 3.125
        sirinaDN = 2.34375
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim strDN As String
        strDN = "DN 110"
        decRazlika = 3.4375
        ' From DN 110 up, sirinaDN equals decRazlika, so the outline width and the marker length
        ' scale together. Below DN 110 they differ: DN 32 uses 1 against 2.5.
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim strDN As String
        strDN = "DN 125"
        decRazlika = 3.90625
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim strDN As String
        strDN = "DN 160"
        decRazlika = 5
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim strDN As String
        strDN = "DN 200"
        decRazlika = 6.25
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)
    End Sub


    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim strDN As String
        strDN = "DN 250"
        decRazlika = 7.8125
        sirinaDN = decRazlika
        kf = 0.6
        Me.Hide()
        Tube(strDN, decRazlika)
    End Sub

    Private Sub Form5_CIJEV_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Labels show the three shared strings. Button texts are first reset to the defaults, then
        ' overridden for the materials "SML" and "As". Any other material keeps the defaults. Only
        ' Buttons 2, 3, 4 and 6 vary, and these are exactly the sizes Tube remaps for the extended
        ' data.
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database

        Label1.Text = "Tip kanalizacije: " & Tip_kan
        Label2.Text = "Materijal: " & Mat_kan
        Label3.Text = "Proizvođač: " & Pro_kan

        Button2.Text = "DN 50"
        Button3.Text = "DN 75"
        Button4.Text = "DN 110"
        Button6.Text = "DN 160"


        If (Mat_kan = "SML") = True Then
            Button2.Text = "DN 50"
            Button3.Text = "DN 80"
            Button4.Text = "DN 100"
            Button6.Text = "DN 150"
        End If

        If (Mat_kan = "As") = True Then
            Button2.Text = "DN 56"
            Button3.Text = "DN 70"
            Button4.Text = "DN 100"
            Button6.Text = "DN 150"


        End If

    End Sub

    ''' <summary>
    ''' Offsets a point by dDist along angle dAng (radians) in the XY plane and keeps Z. For
    ''' example, (0,0,0) with π and 2.5 gives about (−2.5, 0, 0). There is no declared return type,
    ''' so the Point3d comes back as Object and is converted at each "As Point3d" declaration.
    ''' </summary>
    Public Shared Function PolarPoint(pPt As Point3d, dAng As Double, dDist As Double)
        ' Calculate the X coordinate
        Dim polarX As Double = pPt.X + dDist * Cos(dAng)

        ' Calculate the Y coordinate
        Dim polarY As Double = pPt.Y + dDist * Sin(dAng)

        ' Return the polar point
        Return New Point3d(polarX, polarY, pPt.Z)
    End Function

    ''' <summary>
    ''' Tube is Shared, so it reads the options through frm_c rather than through the instance whose
    ''' button was clicked. With RadioButton1 checked it draws the plan outline. Otherwise it draws
    ''' the schematic symbol on ISS_SHEMA.
    ''' </summary>
    Public Shared Sub Tube(strdn As String, decRad As Decimal)

        ' Both calls run in either mode, before any prompt, because the schematic branch assigns
        ' its references to ISS_SHEMA.
        kreiraj_lejer("ISS_SHEMA", 6)
        provjera_SP_lejera("ISS_SHEMA")

        If (frm_c.RadioButton1.Checked = True) Then


            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database


            Dim strSat As String = TimeOfDay().Hour.ToString
            Dim strMinuta = TimeOfDay().Minute.ToString
            Dim strSekundi = TimeOfDay().Second.ToString
            Dim strVrijeme As String = strSat + strMinuta + strSekundi
            Dim strDan = Date.Now.Day.ToString
            Dim strMjesec = Date.Now.Month.ToString
            Dim strGodina = Date.Now.Year.ToString
            ' First pick. A cancelled prompt still yields a PromptPointResult, and the Status is
            ' checked only after the value is stored.
            Dim optPoint As New AcEd.PromptPointOptions("")
            optPoint.Message = vbLf & "Oznaci prvu tocku: "
            Dim resPoint As AcEd.PromptPointResult = acDoc.Editor.GetPoint(optPoint)

            Dim point2R As Point3d
            Dim pointToR As Point3d


            Dim ptR As New Point3d
            Dim pt2R As New Point3d

            ' RadioButton4 decides which slot the first pick fills: ptR when checked, pt2R
            ' otherwise. The second point fills the other slot. The rotation is the angle from ptR
            ' to pt2R, so toggling RadioButton4 turns the reference by 180° while the midpoint
            ' stays the same. Z is dropped to 0.
            If frm_c.RadioButton4.Checked() = True Then

                point2R = resPoint.Value

                ptR = New Point3d(point2R.X, point2R.Y, 0)
            Else

                pointToR = resPoint.Value

                pt2R = New Point3d(pointToR.X, pointToR.Y, 0)

            End If

            ' Only Cancel ends Tube here, before anything is added to the drawing.
            If resPoint.Status = PromptStatus.Cancel Then Exit Sub

            ' prva_tocka keeps the raw picked point, Z included, and is set before the jig starts.
            prva_tocka = resPoint.Value

            ident_boja = "Crvena"

            ' ident_boja is chosen from RadioButton3 before the jig runs. The default on the line
            ' above is always overwritten.
            If frm_c.RadioButton3.Checked = True Then
                ident_boja = "Crvena"
            Else
                ident_boja = "Magenta"
            End If
            ' Resetting identifikator_tocka1 to 0 before StartJig means a value left over from an
            ' earlier call cannot let Tube continue. If it is still 0 after the jig, Tube exits
            ' with nothing drawn.
            identifikator_tocka1 = 0

            Dim ravno As New AU_DrawJig
            ravno.StartJig()


            If identifikator_tocka1 = 0 Then Exit Sub

            ' The test is the inverse of the first-pick test, so vrati_tocku1 goes into the slot
            ' the first pick left empty.
            If frm_c.RadioButton4.Checked = False Then
                point2R = vrati_tocku1
                ptR = New Point3d(point2R.X, point2R.Y, 0)
            Else
                pointToR = vrati_tocku1
                pt2R = New Point3d(pointToR.X, pointToR.Y, 0)
            End If


            ' Planar distance between the two points. Geometry uses the value rounded to 2
            ' decimals, while the block name uses 4 decimals. Example: (0,0) and (1,1) give
            ' 1.41421…, so razlika2 is 1.41 and strRazlika is "1.4142".
            Dim razlikaX, razlikaY, razlika, razlika2 As Double
            razlikaX = Math.Pow(ptR.X - pt2R.X, 2)
            razlikaY = Math.Pow(ptR.Y - pt2R.Y, 2)
            razlika = Math.Sqrt(razlikaX + razlikaY)
            razlika2 = Math.Round(razlika, 2)

            ' Replaces the decimal separator, which ToString makes "." or "," depending on
            ' culture, with "_": "1.4142" becomes "1_4142". A whole-number length has no separator
            ' and stays as is, for example "3". duzina is fixed before the loop, which holds
            ' because the swap keeps the length unchanged.
            Dim strRazlika = Math.Round(razlika, 4).ToString
            Dim duzina = Len(strRazlika)
            For i = 1 To duzina
                Dim xxx As String
                xxx = Mid(strRazlika, i, 1)
                If xxx = "." Or xxx = "," Then
                    strRazlika = Strings.Left(strRazlika, i - 1) & "_" & Mid(strRazlika, i + 1, duzina - i)
                End If
            Next

            Dim Prvih3 As String
            ' Takes everything from the fourth character on, so strdn must begin with a
            ' three-character prefix: "DN 110" gives "110".
            Prvih3 = Mid(strdn, 4, Len(strdn) - 3)

            Dim Pt2o As New Point2d(ptR.X, ptR.Y)
            Dim Pto2 As New Point2d(pt2R.X, pt2R.Y)

            Dim uhao As Double

            ' Angle of the vector ptR→pt2R in radians, used later as the reference rotation.
            uhao = Pt2o.GetVectorTo(Pto2).Angle

            ' The block is drawn around the origin along +X, from −L/2 to +L/2. Inserting it at
            ' Pt1Real (ptR moved L/2 along uhao, i.e. the midpoint) with rotation uhao lays it
            ' over the picked points. Example: L = 1.41 gives Pt1Var (−0.705, 0) and Pt2Var
            ' (0.705, 0).
            Dim ptVarrab As New Point3d(0, 0, 0)

            Dim Pt1Var As Point3d = PolarPoint(ptVarrab, 3.1415926535898, razlika2 / 2)

            Dim Pt2Var As Point3d = PolarPoint(ptVarrab, 0, razlika2 / 2)

            Dim Pt1Real As Point3d = PolarPoint(ptR, uhao, razlika2 / 2)

            ' Corners sit at ±1.6·sirinaDN across the axis at each end. For DN 110, 1.6 × 3.4375 =
            ' 5.5, so the outline is 11 units wide.
            Dim point1L As Point3d = PolarPoint(Pt1Var, 1.57079633, 1.6 * sirinaDN)

            Dim point2L As Point3d = PolarPoint(Pt1Var, -1.57079633, 1.6 * sirinaDN)

            Dim point1L2 As Point3d = PolarPoint(Pt2Var, 1.57079633, 1.6 * sirinaDN)

            Dim point2L2 As Point3d = PolarPoint(Pt2Var, -1.57079633, 1.6 * sirinaDN)

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' The name is prefix, length, "_", size and then strLejer, e.g.
                ' "MELREMEXTube_REAL1_4142_110" followed by strLejer. The same pipe on a different
                ' strLejer gets its own definition.
                If Not acBlkTbl.Has("MELREMEXTube_REAL" & strRazlika & "_" & Prvih3 & strLejer.ToString) Then
                    ' The block table is opened for write only when a definition has to be added.
                    acBlkTbl.UpgradeOpen()
                    Dim acBlkTblRec As New BlockTableRecord

                    acBlkTblRec.Name = "MELREMEXTube_REAL" & strRazlika & "_" & Prvih3 & strLejer.ToString

                    ' The definition holds an invisible axis line, the two long edges, and end
                    ' caps plus a marker in ColorIndex 50.
                    Dim acLine As New Line(Pt1Var, Pt2Var)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.Visible = False

                    acBlkTblRec.AppendEntity(acLine)

                    acLine = New Line(point1L, point1L2)
                    acLine.SetDatabaseDefaults(acCurDb)
                    acBlkTblRec.AppendEntity(acLine)

                    Dim acLine1 = New Line(point2L, point2L2)

                    acLine1.SetDatabaseDefaults(acCurDb)
                    acBlkTblRec.AppendEntity(acLine1)

                    Dim acLine2 = New Line(point2L, point1L)

                    acLine2.SetDatabaseDefaults(acCurDb)
                    acLine2.ColorIndex = 50
                    acBlkTblRec.AppendEntity(acLine2)

                    Dim acLine3 = New Line(point2L2, point1L2)

                    acLine3.SetDatabaseDefaults(acCurDb)
                    acLine3.ColorIndex = 50
                    acBlkTblRec.AppendEntity(acLine3)


                    ' The marker starts at the lower right corner (3π/2 is straight down) and runs
                    ' up to the upper right corner. It then flares out on diagonals at 7π/4 and
                    ' π/4. For DN 110 with kf 0.6: the diagonal is 0.5657 × 3.4375 ≈ 1.945, giving
                    ' about 1.375 in X, then 4.125 straight, then a 1.031 step and a 0.825 run.
                    ' The total reach beyond the right end is about 6.325.
                    Dim pt1L As Point3d = PolarPoint(Pt2Var, 4.71238898, 1.6 * sirinaDN)

                    Dim pt2L As Point3d = PolarPoint(pt1L, 1.57079633, 3.2 * sirinaDN)

                    acLine = New Line(pt1L, pt2L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)

                    Dim pt3L As Point3d = PolarPoint(pt1L, 5.49778714, 0.5657 * sirinaDN)

                    acLine = New Line(pt1L, pt3L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)


                    Dim pt4L As Point3d = PolarPoint(pt3L, 0, decRad * 2 * kf)

                    acLine = New Line(pt3L, pt4L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)

                    Dim pt5L As Point3d = PolarPoint(pt4L, 4.71238898, 0.3 * sirinaDN)

                    acLine = New Line(pt4L, pt5L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)

                    Dim pt6L As Point3d = PolarPoint(pt5L, 0, 0.4 * decRad * kf)

                    acLine = New Line(pt5L, pt6L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)

                    Dim pt7L As Point3d = PolarPoint(pt2L, 0.78539816, 0.5657 * sirinaDN)

                    acLine = New Line(pt2L, pt7L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)

                    Dim pt8L As Point3d = PolarPoint(pt7L, 0, decRad * 2 * kf)

                    acLine = New Line(pt7L, pt8L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)


                    Dim pt9L As Point3d = PolarPoint(pt8L, 1.57079633, 0.3 * sirinaDN)

                    acLine = New Line(pt8L, pt9L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)

                    Dim pt10L As Point3d = PolarPoint(pt9L, 0, 0.4 * decRad * kf)

                    acLine = New Line(pt9L, pt10L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)


                    ' These three verticals close the marker. They join the two steps, the two
                    ' diagonal ends and the two far tips.
                    acLine = New Line(pt5L, pt9L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)


                    acLine = New Line(pt3L, pt7L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)



                    acLine = New Line(pt6L, pt10L)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)


                    Dim pt11L As Point3d = PolarPoint(pt10L, 4.71238898, decRad * 0.7)

                    Dim pt12L As Point3d = PolarPoint(pt6L, 1.57079633, decRad * 0.7)

                    ' The definition is marked non-explodable. It is added to the block table and
                    ' registered with the transaction as a pair, as new database objects require.
                    acBlkTblRec.Explodable = False

                    acBlkTbl.Add(acBlkTblRec)
                    acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                    Dim objBlkTblRec1 As ObjectId

                    objBlkTblRec1 = acBlkTbl.Item(acBlkTblRec.Name)



                    ' The reference is inserted at the midpoint computed from the picked points.
                    Dim myref As New BlockReference(Pt1Real, objBlkTblRec1)

                    Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)


                    ' An application name must be in the RegApp table before extended data naming
                    ' it can be attached, so it is added once per drawing when missing.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord

                        acRegAppTblRec.Name = "ISSObjekt"

                        ' Append the new AppId to the RegApp table

                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    ' This maps the default size labels to the ones Load showed. SML: 75→80,
                    ' 110→100, 160→150. As: 50→56, 75→70, 110→100, 160→150. Any other combination
                    ' keeps strdn.
                    Dim strdn1 = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        strdn1 = "DN 80"
                    End If

                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        strdn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        strdn1 = "DN 150"
                    End If


                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strdn1 = "DN 56"
                    End If

                    If strdn = "DN 75" And Mat_kan = "As" Then
                        strdn1 = "DN 70"
                    End If

                    If strdn = "DN 110" And Mat_kan = "As" Then
                        strdn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        strdn1 = "DN 150"
                    End If

                    Dim xDistance As Double

                    ' The offsets are half the rounded length and 2.4·decRad·kf + 0.4·sirinaDN.
                    ' For DN 110 the second is 4.95 + 1.375 = 6.325, which matches the marker's
                    ' reach past the right end. ToString formats both with the current culture's
                    ' decimal separator.
                    xDistance = razlika2 / 2

                    Dim yDistance As Double
                    yDistance = 2.4 * decRad * kf + 0.4 * sirinaDN

                    ' There are sixteen slots. Slot 0 is the application name. Slots 1 and 4 hold
                    ' "x;y" offsets, and slots 2, 3, 5 and 6 hold "0;0". Slot 7 is the shown size,
                    ' and slots 8–10 are the three shared strings. Slot 11 is "Cijev", slot 12 a
                    ' prefix, slot 13 decRad, and slots 14–15 "IssObjekt".
                    Dim myAdStudDataType(15) As TypedValue

                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance.ToString() & ";" & yDistance.ToString()), 1)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance.ToString() & ";" & yDistance.ToString()), 4)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdn1), 7)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISScijev_"), 12)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, decRad.ToString), 13)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim myRB As New ResultBuffer(myAdStudDataType)

                    myref.XData = myRB
                    Dim acBlkTblRec2 As BlockTableRecord
                    acBlkTblRec2 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    acBlkTblRec2.AppendEntity(myref)
                    ' Rotation and layer are set after the reference is appended to model space
                    ' and before the transaction registers it. strLejer also makes up part of the
                    ' block name.
                    myref.Rotation = uhao
                    myref.Layer = strLejer

                    acTrans.AddNewlyCreatedDBObject(myref, True)
                    acRegAppTbl.Dispose()
                    ' Commit the changes and dispose of the transaction
                    acTrans.Commit()
                    acTrans.Dispose()

                Else
                    ' A block with this name already exists: the same rounded length, size digits
                    ' and strLejer. Its geometry is not rebuilt. Only a new reference with fresh
                    ' extended data is added.
                    Dim strBlokName As String = "MELREMEXTube_REAL" & strRazlika & "_" & Prvih3 & strLejer.ToString()
                    Dim objBlkTblRec As ObjectId

                    objBlkTblRec = acBlkTbl.Item(strBlokName)


                    Dim blkRef As New BlockReference(Pt1Real, objBlkTblRec)
                    Dim acRegAppTbl1 As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)


                    If acRegAppTbl1.Has("ISSObjekt") = False Then
                        acRegAppTbl1.UpgradeOpen()
                        Dim acRegAppTblRec1 As New RegAppTableRecord

                        acRegAppTblRec1.Name = "ISSObjekt"

                        ' Append the new AppId to the RegApp table

                        acRegAppTbl1.Add(acRegAppTblRec1)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec1, True)

                    End If

                    ' The same label mapping and slot layout as the new-definition path, so
                    ' references look the same whichever path created them.
                    Dim strdn2 = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        strdn2 = "DN 80"
                    End If

                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        strdn2 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        strdn2 = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strdn2 = "DN 56"
                    End If

                    If strdn = "DN 75" And Mat_kan = "As" Then
                        strdn2 = "DN 70"
                    End If

                    If strdn = "DN 110" And Mat_kan = "As" Then
                        strdn2 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        strdn2 = "DN 150"
                    End If

                    Dim xDistance2 As Double
                    xDistance2 = razlika2 / 2
                    Dim yDistance2 As Double
                    yDistance2 = 2.4 * decRad * kf + 0.4 * sirinaDN

                    Dim myAdStudDataType2(15) As TypedValue

                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance2.ToString() & ";" & yDistance2.ToString()), 1)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance2.ToString() & ";" & yDistance2.ToString()), 4)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdn2), 7)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISScijev_"), 12)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, decRad.ToString), 13)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim myRB2 As New ResultBuffer(myAdStudDataType2)

                    blkRef.XData = myRB2

                    Dim acBlkTblRec21 As BlockTableRecord
                    acBlkTblRec21 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    acBlkTblRec21.AppendEntity(blkRef)
                    blkRef.Rotation = uhao
                    blkRef.Layer = strLejer

                    acTrans.AddNewlyCreatedDBObject(blkRef, True)
                    acRegAppTbl1.Dispose()
                    ' Commit the changes and dispose of the transaction
                    acTrans.Commit()
                    acTrans.Dispose()
                End If

            End Using

        End If

        If (frm_c.RadioButton1.Checked = False) Then

            Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database

            ' Schematic mode prompts twice. The second prompt shows a rubber band from the first
            ' pick.
            Dim optPoint As New AcEd.PromptPointOptions("")
            optPoint.Message = vbLf & "Oznaci prvu tocku: "
            Dim resPoint As AcEd.PromptPointResult = acDoc.Editor.GetPoint(optPoint)

            Dim point2R As Point3d
            Dim pointToR As Point3d


            Dim ptR As New Point3d
            Dim pt2R As New Point3d

            If frm_c.RadioButton4.Checked() = True Then

                point2R = resPoint.Value

                ptR = New Point3d(point2R.X, point2R.Y, 0)
            Else

                pointToR = resPoint.Value

                pt2R = New Point3d(pointToR.X, pointToR.Y, 0)

            End If

            If resPoint.Status = PromptStatus.Cancel Then Exit Sub


            optPoint.Message = vbLf & "Oznaci drugu tocku: "
            ' BasePoint is reassigned on the lines below so it is always the slot the first pick
            ' went into, whatever RadioButton4 says.
            optPoint.UseBasePoint = True
            optPoint.BasePoint = ptR

            If frm_c.RadioButton4.Checked() = True Then
                optPoint.BasePoint = ptR
            Else
                optPoint.BasePoint = pt2R
            End If


            resPoint = acDoc.Editor.GetPoint(optPoint)


            ' The inverse test again, so the second pick fills the other slot.
            If frm_c.RadioButton4.Checked() = False Then

                point2R = resPoint.Value

                ptR = New Point3d(point2R.X, point2R.Y, 0)
            Else

                pointToR = resPoint.Value

                pt2R = New Point3d(pointToR.X, pointToR.Y, 0)

            End If

            If resPoint.Status = PromptStatus.Cancel Then Exit Sub


            'ocitava razliku tocaka

            Dim iksR, ipsilonR As Decimal

            ' The arithmetic runs in Decimal, with the square root taken in Double and converted
            ' back. The rounded razlika2R then drives both the geometry and the name.
            iksR = (ptR.X - pt2R.X) ^ 2
            ipsilonR = (ptR.Y - pt2R.Y) ^ 2

            Dim razlikaR As Decimal

            'ocitava razliku tocaka
            razlikaR = CDec(Math.Sqrt(CDbl(iksR + ipsilonR)))
            Dim razlika2R As Decimal
            razlika2R = Math.Round(razlikaR, 2)

            Dim strRazlika = Math.Round(razlikaR, 4).ToString

            Dim duzina = Len(strRazlika)
            For i = 1 To duzina
                Dim xxx As String
                xxx = Mid(strRazlika, i, 1)
                If xxx = "." Or xxx = "," Then
                    strRazlika = Strings.Left(strRazlika, i - 1) & "_" & Mid(strRazlika, i + 1, duzina - i)
                End If
            Next

            Dim Prvih3 As String
            Prvih3 = Mid(strdn, 4, Len(strdn) - 3)


            Dim Pt2o As New Point2d(ptR.X, ptR.Y)
            Dim Pto2 As New Point2d(pt2R.X, pt2R.Y)

            Dim uhao As Double

            uhao = Pt2o.GetVectorTo(Pto2).Angle


            Dim ptVarrab As New Point3d(0, 0, 0)

            Dim Pt1Var As Point3d = PolarPoint(ptVarrab, 3.1415926535898, razlika2R / 2)

            Dim Pt2Var As Point3d = PolarPoint(ptVarrab, 0, razlika2R / 2)

            Dim Pt1Real As Point3d = PolarPoint(ptR, uhao, CDbl(razlika2R / 2))

            Dim point1L As Point3d = PolarPoint(Pt1Var, 1.57079633, 1.6 * decRad)

            Dim point2L As Point3d = PolarPoint(Pt1Var, -1.57079633, 1.6 * decRad)


            Dim point1L2 As Point3d = PolarPoint(Pt2Var, 1.57079633, 1.6 * decRad)

            Dim point2L2 As Point3d = PolarPoint(Pt2Var, -1.57079633, 1.6 * decRad)

            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
                Dim acBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' Schematic names carry an "s" prefix and no strLejer. These references always go
                ' on ISS_SHEMA.
                If Not acBlkTbl.Has("sMELREMEXTube_REAL" & strRazlika & "_" & Prvih3) Then
                    acBlkTbl.UpgradeOpen()
                    Dim acBlkTblRec As New BlockTableRecord
                    acBlkTblRec.Name = "sMELREMEXTube_REAL" & strRazlika & "_" & Prvih3

                    ' Unlike the plan block, the axis line here is visible and coloured.
                    Dim acLine = New Line(Pt1Var, Pt2Var)

                    acLine.SetDatabaseDefaults(acCurDb)
                    acLine.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine)


                    ' The arc centre lies r = 2.4·decRad·kf + 0.4·decRad beyond Pt2Var, and the
                    ' arc sweeps counterclockwise from π/2 to −π/2. That makes it the half circle
                    ' whose leftmost point is Pt2Var. DN 110 gives r = 6.325. DN 32 gives r = 3.6
                    ' + 1.0 = 4.6, while the stored y offset is 3.6 + 0.4 = 4.0.
                    Dim pt3L As Point3d = PolarPoint(Pt2Var, 0, 2.4 * decRad * kf + 0.4 * decRad)

                    Dim acLine3 As New Arc(pt3L, 2.4 * decRad * kf + 0.4 * decRad, 1.57079633, -1.57079633)
                    acLine3.SetDatabaseDefaults(acCurDb)
                    acLine3.ColorIndex = 50

                    acBlkTblRec.AppendEntity(acLine3)


                    acBlkTblRec.Explodable = False

                    acBlkTbl.Add(acBlkTblRec)
                    acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                    Dim objBlkTblRec1 As ObjectId

                    objBlkTblRec1 = acBlkTbl.Item(acBlkTblRec.Name)



                    Dim myref As New BlockReference(Pt1Real, objBlkTblRec1)

                    Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)


                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord

                        acRegAppTblRec.Name = "ISSObjekt"

                        ' Append the new AppId to the RegApp table

                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    Dim strdn1 = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        strdn1 = "DN 80"
                    End If

                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        strdn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        strdn1 = "DN 150"
                    End If


                    If strdn = "DN 50" And Mat_kan = "As" Then
                        strdn1 = "DN 56"
                    End If

                    If strdn = "DN 75" And Mat_kan = "As" Then
                        strdn1 = "DN 70"
                    End If

                    If strdn = "DN 110" And Mat_kan = "As" Then
                        strdn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        strdn1 = "DN 150"
                    End If

                    Dim xDistance As Double

                    xDistance = razlika2R / 2

                    Dim yDistance As Double
                    yDistance = 2.4 * decRad * kf + 0.4 * sirinaDN


                    Dim myAdStudDataType(15) As TypedValue

                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance.ToString() & ";" & yDistance.ToString()), 1)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance.ToString() & ";" & yDistance.ToString()), 4)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdn1), 7)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                    ' Slot 12 carries "sISScijev_" and slot 13 "0" here, where the plan branch
                    ' stores "ISScijev_" and decRad.
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    myAdStudDataType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim myRB As New ResultBuffer(myAdStudDataType)

                    myref.XData = myRB


                    myref.Layer = "ISS_SHEMA"

                    Dim acBlkTblRec2 As BlockTableRecord
                    acBlkTblRec2 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    acBlkTblRec2.AppendEntity(myref)
                    myref.Rotation = uhao

                    myref.Layer = "ISS_SHEMA"

                    acTrans.AddNewlyCreatedDBObject(myref, True)
                    acRegAppTbl.Dispose()
                    ' Commit the changes and dispose of the transaction
                    acTrans.Commit()
                    acTrans.Dispose()
                    ' Without this exit, control would fall through into the reuse code below,
                    ' which sits outside an Else, and a second reference would be inserted.
                    Exit Sub
                End If

                ' Reuse path for an existing schematic definition: one reference, always placed on
                ' ISS_SHEMA.
                Dim strBlokName As String = "sMELREMEXTube_REAL" & strRazlika & "_" & Prvih3
                Dim objBlkTblRec As ObjectId

                objBlkTblRec = acBlkTbl.Item(strBlokName)

                Dim blkRef As New BlockReference(Pt1Real, objBlkTblRec)

                Dim acRegAppTbl1 As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                If acRegAppTbl1.Has("ISSObjekt") = False Then
                    acRegAppTbl1.UpgradeOpen()
                    Dim acRegAppTblRec1 As New RegAppTableRecord

                    acRegAppTblRec1.Name = "ISSObjekt"

                    ' Append the new AppId to the RegApp table

                    acRegAppTbl1.Add(acRegAppTblRec1)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec1, True)

                End If

                Dim strdn2 = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    strdn2 = "DN 80"
                End If

                If strdn = "DN 110" And Mat_kan = "SML" Then
                    strdn2 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "SML" Then
                    strdn2 = "DN 150"
                End If

                If strdn = "DN 50" And Mat_kan = "As" Then
                    strdn2 = "DN 56"
                End If

                If strdn = "DN 75" And Mat_kan = "As" Then
                    strdn2 = "DN 70"
                End If

                If strdn = "DN 110" And Mat_kan = "As" Then
                    strdn2 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "As" Then
                    strdn2 = "DN 150"
                End If
                Dim xDistance2 As Double
                xDistance2 = razlika2R / 2
                Dim yDistance2 As Double
                yDistance2 = 2.4 * decRad * kf + 0.4 * sirinaDN
                Dim myAdStudDataType2(15) As TypedValue

                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance2.ToString() & ";" & yDistance2.ToString()), 1)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xDistance2.ToString() & ";" & yDistance2.ToString()), 4)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdn2), 7)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                myAdStudDataType2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                Dim myRB2 As New ResultBuffer(myAdStudDataType2)

                blkRef.XData = myRB2

                blkRef.Layer = "ISS_SHEMA"

                Dim acBlkTblRec21 As BlockTableRecord
                acBlkTblRec21 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                acBlkTblRec21.AppendEntity(blkRef)
                blkRef.Rotation = uhao

                blkRef.Layer = "ISS_SHEMA"
                acTrans.AddNewlyCreatedDBObject(blkRef, True)
                acRegAppTbl1.Dispose()
                ' Commit the changes and dispose of the transaction
                acTrans.Commit()

                acTrans.Dispose()

            End Using

        End If


    End Sub


    ''' <summary>
    ''' RadioButton3 and RadioButton1 start checked, so the defaults are red identification and plan
    ''' mode. Preview image 0 is the one RadioButton1_CheckedChanged also shows.
    ''' </summary>
    Sub New()
        ' Ovaj poziv je potreban za dizajnera
        InitializeComponent()

        ' Dodajte sve inicijalizacije nakon poziva InitializeComponent().
        RadioButton3.Checked = True
        RadioButton1.Checked = True
        PictureBox1.Image = ImageList1.Images(0)


    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the button is checked and when it is unchecked. Neither
    ''' handler looks at Checked.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged

        PictureBox1.Image = ImageList1.Images(0)

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged

        PictureBox1.Image = ImageList1.Images(1)

    End Sub

    Private Sub Form5_CIJEV_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The close button gets the resized "zatvori" resource image, centred ahead of any text.
        Dim img1 As System.Drawing.Image = My.Resources.zatvori
        Button9.Image = ResizeImageForButton(img1, Button9, 30)
        Button9.ImageAlign = ContentAlignment.MiddleCenter

        Button9.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim S As System.Windows.Forms.Screen
        Dim strMon As String = "0"
        ' The registry value holds a screen DeviceName. When a screen matches, the form is centred
        ' on that screen's working area, offset from its origin. Example: a 1920×1040
        ' working area and a 720×550 form give x = 600 and y = 245. If the value is missing or no
        ' screen matches, the form is not moved.
        If Not Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) Is Nothing Then

            strMon = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor",
                                  "ESSmonitor",
                                  Nothing)


        End If
        For Each S In System.Windows.Forms.Screen.AllScreens
            If S.DeviceName.ToString = strMon Then
                ' Manual positioning lets the assigned Location take effect. Adding
                ' WorkingArea.Location shifts the centred offset onto the chosen screen, even one
                ' whose origin is not (0,0).
                Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                Dim y = CInt(S.WorkingArea.Height / 2 - Me.Height / 2)
                Dim x = CInt(S.WorkingArea.Width / 2 - Me.Width / 2)
                Me.Location = S.WorkingArea.Location + New Point(x, y)
                Exit For
            End If
        Next

        ' With no control box, the title-bar buttons are gone and Button9 is the way to hide the
        ' form.
        Me.ControlBox = False

    End Sub
End Class
