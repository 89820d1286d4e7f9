' Draws a symbol made of line segments, sized from two DN diameters, and lets the user place it in
' the active AutoCAD drawing with fitting data attached as extended data. Branche45 first reads
' the two sizes to set the module-level kf3 and kf4 and two scale factors. It then builds a
' non-explodable block definition from three groups of lines the first time a given name is
' needed, and reuses that definition on later calls. In both cases a rotated reference is dragged
' through insertBlock and Editor.Drag, and it is stored, tagged and committed only when the
' module-level identifikator reads 1 afterwards. kf1, kf2, kfb1, kfb2, Mat_kan, Tip_kan and
' Pro_kan are module state read here but not set.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Colors
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Windows


Partial Public Module Module1
    ''' <summary>
    ''' strdn is expected in "a/b" form, while the integer pair decDNveci and decDNmanji drives
    ''' every size lookup and scale below. dbRot becomes the reference rotation, and imeLejera
    ''' becomes part of the block name.
    ''' </summary>
    Public Sub Branche45(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' Splitting and joining the first two parts turns "110/75" into "11075". A value without
        ' "/" throws IndexOutOfRangeException at nizdn(1), and any parts after the second are
        ' ignored.
        Dim nizdn As String() = strdn.Split("/")
        Dim sdn As String = nizdn(0) & nizdn(1)

        ' kf3 and kf4 are module-level, so they are reset on every call. A pair not listed below
        ' then leaves both at 0 instead of keeping the values from an earlier call.
        kf3 = 0 : kf4 = 0
        ' Equal-diameter pairs set only kf4. kf3 stays 0, so tocka1_T1 below coincides with
        ' tocka1.
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.025
        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569

        ' Reducing pairs set both values, e.g. 110/75 gives kf4 = 17.6049 and kf3 = 1.75, which
        ' puts tocka1_T1 1.75 units from the insertion point. A pair missing from both lists, such
        ' as 160/75, keeps both values at 0.
        If decDNveci = 50 And decDNmanji = 32 Then kf4 = 10.2969 : kf3 = 0.9
        If decDNveci = 75 And decDNmanji = 50 Then kf4 = 13.0848 : kf3 = 1.25
        If decDNveci = 110 And decDNmanji = 50 Then kf4 = 15.5597 : kf3 = 3.0
        If decDNveci = 110 And decDNmanji = 75 Then kf4 = 17.6049 : kf3 = 1.75
        If decDNveci = 125 And decDNmanji = 75 Then kf4 = 19.603 : kf3 = 2.5
        If decDNveci = 125 And decDNmanji = 110 Then kf4 = 23.0857 : kf3 = 0.75
        If decDNveci = 160 And decDNmanji = 110 Then kf4 = 25.5606 : kf3 = 2.5
        If decDNveci = 160 And decDNmanji = 125 Then kf4 = 27.5033 : kf3 = 1.75
        If decDNveci = 200 And decDNmanji = 160 Then kf4 = 34.8648 : kf3 = 2.0
        If decDNveci = 250 And decDNmanji = 200 Then kf4 = 43.581 : kf3 = 2.5

        Dim dbscale As Double
        ' dbscale scales the parts driven by the larger size and dbscale1 the part driven by the
        ' smaller one, both relative to 32. For example, 110 gives 3.4375 and 75 gives 2.34375, so
        ' a 32/32 pair draws at scale 1.
        dbscale = decDNveci / 32
        Dim mscaleX As Double = decDNveci / decDNmanji
        Dim dbscale1 As Double
        dbscale1 = decDNmanji / 32

        ' tocka1 is both the base of all definition geometry and the insertion point of the
        ' reference, so the definition coordinates are relative to it.
        Dim tocka1 As New Point3d(0, 0, 0)

        ' Nothing is written unless Commit runs. If the drag ends without identifikator = 1, the
        ' Using block disposes the uncommitted transaction, which aborts it and discards any block
        ' definition created in this call.
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable
            bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            Dim linija As Line

            ' Because kf1, kf2, kfb1 and kfb2 are not part of the name, an existing definition
            ' with the same layer text and digits is reused even if those values have changed
            ' since it was built.
            If bt.Has("ISSOb45_REAL" & imeLejera & sdn) = False Then
                ' The table must be open for write before bt.Add further down.
                bt.UpgradeOpen()
                btr = New BlockTableRecord
                btr.Name = "ISSOb45_REAL" & imeLejera & sdn
                ' The second argument of every PolarPoint call here is a multiple of π/4 (0,
                ' 0.785…, 1.571…, 2.356…, 3.142…, 3.927…, 4.712…, 5.498…). tocka2 through tocka14
                ' form the group scaled by dbscale1, kf2 and kfb2.
                Dim tocka1_T1 As Point3d = PolarPoint(tocka1, 0, kf3)
                Dim tocka1_T2 As Point3d = PolarPoint(tocka1_T1, 4.71238898, 1.6 * dbscale)
                Dim tocka2 As Point3d = PolarPoint(tocka1_T2, 0, 1.6 * dbscale1)
                ' tocka3 and tocka4 lie on opposite sides of tocka1_T2. They are the two points
                ' where the other groups are linked to this one.
                Dim tocka3 As Point3d = PolarPoint(tocka1_T2, 3.14159265, 0.6627 * dbscale1 * kf2)
                Dim tocka4 As Point3d = PolarPoint(tocka1_T2, 0, 3.2 * dbscale1 + 0.6627 * dbscale1 * kf2)
                ' The distance mixes scaled and fixed terms: with dbscale1 = 1, kf2 = 1 and kfb2 =
                ' 0 it is 6.2409 + 0.4 = 6.6409.
                Dim tocka4_T1 As Point3d = PolarPoint(tocka2, 5.49778714, (6.2409 - kfb2) * dbscale1 * kf2 + 0.4 * dbscale1)
                Dim tocka5 As Point3d = PolarPoint(tocka4_T1, 3.92699082, 2.3 * dbscale1)
                Dim tocka6 As Point3d = PolarPoint(tocka5, 0.78539816, 4.6 * dbscale1)
                Dim tocka7 As Point3d = PolarPoint(tocka5, 2.35619449, 0.4 * dbscale1 * kf2)
                Dim tocka8 As Point3d = PolarPoint(tocka7, 0.78539816, 0.3 * dbscale1)
                Dim tocka9 As Point3d = PolarPoint(tocka8, 2.35619449, 2 * dbscale1 * kf2)
                Dim tocka10 As Point3d = PolarPoint(tocka9, 1.57079633, 0.5657 * dbscale1)
                Dim tocka11 As Point3d = PolarPoint(tocka6, 2.35619449, 0.4 * dbscale1 * kf2)
                Dim tocka12 As Point3d = PolarPoint(tocka11, 3.92699082, 0.3 * dbscale1)
                Dim tocka13 As Point3d = PolarPoint(tocka12, 2.35619449, 2 * dbscale1 * kf2)
                Dim tocka14 As Point3d = PolarPoint(tocka13, 3.14159265, 0.5657 * dbscale1)

                ' Each line gets SetDatabaseDefaults before AppendEntity, so its layer, linetype
                ' and other properties come from the drawing's current settings. ColorIndex 50
                ' then overrides only the color.
                linija = New Line(tocka5, tocka6)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka5, tocka7)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka6, tocka11)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka7, tocka11)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka8, tocka9)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka12, tocka13)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka9, tocka10)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka13, tocka14)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka9, tocka13)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka10, tocka14)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                ' These two linking lines get no ColorIndex, so they keep the color taken from the
                ' database defaults, unlike the outline lines.
                linija = New Line(tocka10, tocka3)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                linija = New Line(tocka14, tocka4)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)

                ' The second group is scaled by dbscale, kf1 and kfb1 and is placed in the
                ' 3.14159265 direction from tocka1_T1. Its distance includes the first group's
                ' 0.6627 * dbscale1 * kf2 term. With all scale factors 1 and kfb1 = 0, the
                ' distance is 0.6627 + 4.4 + 0.4 = 5.4627.
                Dim tocka15 As Point3d = PolarPoint(tocka1_T1, 3.14159265, 0.6627 * dbscale1 * kf2 + (4.4 - kfb1) * dbscale * kf1 + 0.4 * dbscale)
                Dim tocka16 As Point3d = PolarPoint(tocka15, 4.71238898, 1.6 * dbscale)
                Dim tocka17 As Point3d = PolarPoint(tocka16, 1.57079633, 3.2 * dbscale)
                linija = New Line(tocka16, tocka17)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka18 As Point3d = PolarPoint(tocka16, 5.49778714, 0.5657 * dbscale)
                linija = New Line(tocka16, tocka18)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka19 As Point3d = PolarPoint(tocka18, 0, 2 * dbscale * kf1)
                linija = New Line(tocka18, tocka19)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka20 As Point3d = PolarPoint(tocka19, 4.71238898, 0.3 * dbscale)
                linija = New Line(tocka19, tocka20)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka21 As Point3d = PolarPoint(tocka20, 0, 0.4 * dbscale * kf1)
                linija = New Line(tocka20, tocka21)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka22 As Point3d = PolarPoint(tocka17, 0.78539816, 0.5657 * dbscale)
                linija = New Line(tocka17, tocka22)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka23 As Point3d = PolarPoint(tocka22, 0, 2 * dbscale * kf1)
                linija = New Line(tocka22, tocka23)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka24 As Point3d = PolarPoint(tocka23, 1.57079633, 0.3 * dbscale)
                linija = New Line(tocka23, tocka24)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka25 As Point3d = PolarPoint(tocka24, 0, 0.4 * dbscale * kf1)
                linija = New Line(tocka24, tocka25)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka20, tocka24)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka18, tocka22)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka21, tocka25)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                ' tocka26 and tocka27 are not used by outline lines. They are endpoints of the
                ' uncolored links drawn at the end, tocka27 to tocka3 and tocka26 to tocka38.
                Dim tocka26 As Point3d = PolarPoint(tocka25, 4.71238898, 0.7 * dbscale)
                Dim tocka27 As Point3d = PolarPoint(tocka21, 1.57079633, 0.7 * dbscale)

                ' The third group uses the same factors as the second but lies in the 0 direction.
                ' Its 3.8627 * dbscale1 term equals tocka4's 3.2 * dbscale1 + 0.6627 * dbscale1 *
                ' kf2 only when kf2 is 1.
                Dim tocka28 As Point3d = PolarPoint(tocka1_T1, 0, 3.8627 * dbscale1 + (4.4 - kfb1) * dbscale * kf1 + 0.4 * dbscale)
                Dim tocka29 As Point3d = PolarPoint(tocka28, 4.71238898, 2.3 * dbscale)
                Dim tocka30 As Point3d = PolarPoint(tocka29, 1.57079633, 4.6 * dbscale)
                linija = New Line(tocka29, tocka30)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka31 As Point3d = PolarPoint(tocka29, 3.14159265, 0.4 * dbscale * kf1)
                linija = New Line(tocka29, tocka31)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka32 As Point3d = PolarPoint(tocka31, 1.57079633, 0.3 * dbscale)
                linija = New Line(tocka31, tocka32)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka33 As Point3d = PolarPoint(tocka32, 3.14159265, 2 * dbscale * kf1)
                linija = New Line(tocka32, tocka33)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka34 As Point3d = PolarPoint(tocka33, 2.35619449, 0.5657 * dbscale)
                linija = New Line(tocka33, tocka34)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka35 As Point3d = PolarPoint(tocka30, 3.14159265, 0.4 * dbscale * kf1)
                linija = New Line(tocka30, tocka35)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka36 As Point3d = PolarPoint(tocka35, 4.71238898, 0.3 * dbscale)
                linija = New Line(tocka35, tocka31)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka37 As Point3d = PolarPoint(tocka36, 3.14159265, 2 * dbscale * kf1)
                linija = New Line(tocka36, tocka37)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                Dim tocka38 As Point3d = PolarPoint(tocka37, 3.92699082, 0.5657 * dbscale)
                linija = New Line(tocka37, tocka38)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka33, tocka37)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                linija = New Line(tocka34, tocka38)
                linija.SetDatabaseDefaults(db)
                linija.ColorIndex = 50
                btr.AppendEntity(linija)
                ' These three uncolored lines join the outer groups to tocka3 and tocka4 of the
                ' first group and close the outline between tocka26 and tocka38.
                linija = New Line(tocka27, tocka3)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                linija = New Line(tocka4, tocka34)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                linija = New Line(tocka26, tocka38)
                linija.SetDatabaseDefaults(db)
                btr.AppendEntity(linija)
                ' References to this definition cannot be exploded in the editor.
                btr.Explodable = False
                ' The record is added to the table and then registered with the transaction, so a
                ' commit keeps it and an abort rolls it back.
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                ' The new record's id is fetched from the table by the name just assigned.
                Dim blocktableid As ObjectId = bt(btr.Name)
                Dim blref As New BlockReference(tocka1, blocktableid)
                ' identifikator is reset before the drag, so the check below reacts only to a
                ' value set during this drag.
                identifikator = 0
                blref.Rotation = dbRot
                ' The reference is wrapped in insertBlock and dragged with Editor.Drag. The X and
                ' Y of blref.Position after the drag are what gets stored.
                Dim jg As New insertBlock(blref)
                doc.Editor.Drag(jg)

                ' Only a value of exactly 1 stores the reference. Any other value leads to the
                ' Dispose in the Else branch.
                If identifikator = 1 Then
                    Dim regAppTbl As RegAppTable
                    regAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    ' XData can only be attached under a registered application name, so ISSObjekt
                    ' is added when it is absent. The table is opened for read and upgraded only
                    ' when a record has to be created.
                    If regAppTbl.Has("ISSObjekt") = False Then
                        regAppTbl.UpgradeOpen()
                        Dim regAppTblRec As RegAppTableRecord
                        regAppTblRec = New RegAppTableRecord()
                        regAppTblRec.Name = "ISSObjekt"
                        regAppTbl.Add(regAppTblRec)
                        tr.AddNewlyCreatedDBObject(regAppTblRec, True)
                    End If

                    ' The label keeps strdn unless Mat_kan is SML or As and the pair appears in
                    ' the lists below. For example, "110/75" with As becomes "100/70" and is
                    ' stored as "DN 100/70". Any other material keeps the text unchanged.
                    Dim fiti_rac_DN As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then fiti_rac_DN = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then fiti_rac_DN = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then fiti_rac_DN = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then fiti_rac_DN = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then fiti_rac_DN = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then fiti_rac_DN = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then fiti_rac_DN = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then fiti_rac_DN = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then fiti_rac_DN = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then fiti_rac_DN = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then fiti_rac_DN = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then fiti_rac_DN = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then fiti_rac_DN = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then fiti_rac_DN = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then fiti_rac_DN = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then fiti_rac_DN = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then fiti_rac_DN = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then fiti_rac_DN = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then fiti_rac_DN = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then fiti_rac_DN = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then fiti_rac_DN = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then fiti_rac_DN = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then fiti_rac_DN = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then fiti_rac_DN = "200/150"

                    ' The returned string is split on "/" below and must yield at least seven
                    ' fields, izv_dim(0) to izv_dim(6). With fewer fields, indexing throws.
                    Dim fiti_rac_1 As String = ISSdllv17.racunanje_branche45_S(dbscale1, kf2, dbscale, kf1, kf3, kf4, kfb1)

                    ' The decimal separator follows the second character of kf2's
                    ' culture-formatted text. kf2 = 1.5 formatted as "1.5" turns commas into dots,
                    ' and "1,5" turns dots into commas. A kf2 such as 1 or 12.5 matches neither
                    ' test, so the result is left as returned.
                    If Mid(kf2.ToString, 2, 1) = "." Then fiti_rac_1 = fiti_rac_1.Replace(",", ".")
                    If Mid(kf2.ToString, 2, 1) = "," Then fiti_rac_1 = fiti_rac_1.Replace(".", ",")

                    Dim izv_dim As String() = fiti_rac_1.Split("/")

                    ' Entry 0 uses group code 1001, which AutoCAD reads as the application name
                    ' for the XData, so izv_dim(0) must name a registered application. The other
                    ' fifteen entries are 1000 strings and are positional only: reordering them
                    ' changes which value sits at each index.
                    Dim entDat(15) As TypedValue
                    entDat.SetValue(New TypedValue(1001, izv_dim(0)), 0)
                    entDat.SetValue(New TypedValue(1000, izv_dim(1)), 1)
                    entDat.SetValue(New TypedValue(1000, izv_dim(2)), 2)
                    entDat.SetValue(New TypedValue(1000, izv_dim(3)), 3)
                    entDat.SetValue(New TypedValue(1000, izv_dim(4)), 4)
                    entDat.SetValue(New TypedValue(1000, izv_dim(5)), 5)
                    entDat.SetValue(New TypedValue(1000, izv_dim(6)), 6)
                    ' Entries 7 to 10 hold the DN label and the module's Tip_kan, Mat_kan and
                    ' Pro_kan. Entries 11 to 15 are fixed tags.
                    entDat.SetValue(New TypedValue(1000, "DN " & fiti_rac_DN), 7)
                    entDat.SetValue(New TypedValue(1000, Tip_kan), 8)
                    entDat.SetValue(New TypedValue(1000, Mat_kan), 9)
                    entDat.SetValue(New TypedValue(1000, Pro_kan), 10)
                    entDat.SetValue(New TypedValue(1000, "R45"), 11)
                    entDat.SetValue(New TypedValue(1000, "ISSOb45_"), 12)
                    entDat.SetValue(New TypedValue(1000, "0"), 13)
                    entDat.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    entDat.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim rb As New ResultBuffer(entDat)
                    blref.XData = rb

                    ' The dragged X and Y are kept, but Z is forced to 0, so the reference is
                    ' stored on the XY plane.
                    blref.Position = New Point3d(blref.Position.X, blref.Position.Y, 0)
                    ' "U listu entiteta dodajemo novostvorenu referencu bloka
                    Dim btr2 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' This branch also sets model space's Origin to tocka1, which is (0,0,0).
                    btr2.Origin = tocka1
                    ' The reference is appended to model space and then registered with the
                    ' transaction, so the commit keeps it.
                    btr2.AppendEntity(blref)
                    tr.AddNewlyCreatedDBObject(blref, True)
                    regAppTbl.Dispose()
                    ' The commit happens here inside the Using block. End Using later disposes a
                    ' transaction that is already committed.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' The reference was never added to the database, so it is disposed here.
                    ' Without a commit, the block definition created above is rolled back with the
                    ' transaction.
                    blref.Dispose()
                End If
            Else
                ' The definition already exists. Placement and tagging below follow the first
                ' branch, except that model space's Origin is not changed.
                Dim blockName As String = "ISSOb45_REAL" & imeLejera & sdn
                ' The lookup by name succeeds because Has returned True for the same string.
                Dim blockId As ObjectId = bt.Item(blockName)
                Dim blockRef As New BlockReference(tocka1, blockId)

                ' As in the first branch, identifikator is reset before dragging so only this drag
                ' can set it to 1.
                identifikator = 0
                blockRef.Rotation = dbRot
                Dim jg As New insertBlock(blockRef)
                doc.Editor.Drag(jg)
                If identifikator = 1 Then

                    Dim regAppTbl As RegAppTable
                    regAppTbl = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    ' The ISSObjekt check is repeated because this branch can run in a drawing
                    ' where it was never registered.
                    If regAppTbl.Has("ISSObjekt") = False Then
                        regAppTbl.UpgradeOpen()
                        Dim regAppTblRec As RegAppTableRecord
                        regAppTblRec = New RegAppTableRecord()
                        regAppTblRec.Name = "ISSObjekt"
                        regAppTbl.Add(regAppTblRec)
                        tr.AddNewlyCreatedDBObject(regAppTblRec, True)
                    End If

                    Dim fiti_rac_DN As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then fiti_rac_DN = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then fiti_rac_DN = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then fiti_rac_DN = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then fiti_rac_DN = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then fiti_rac_DN = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then fiti_rac_DN = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then fiti_rac_DN = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then fiti_rac_DN = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then fiti_rac_DN = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then fiti_rac_DN = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then fiti_rac_DN = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then fiti_rac_DN = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then fiti_rac_DN = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then fiti_rac_DN = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then fiti_rac_DN = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then fiti_rac_DN = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then fiti_rac_DN = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then fiti_rac_DN = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then fiti_rac_DN = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then fiti_rac_DN = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then fiti_rac_DN = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then fiti_rac_DN = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then fiti_rac_DN = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then fiti_rac_DN = "200/150"

                    ' The same seven-field rule applies: fewer fields than izv_dim(6) needs makes
                    ' the indexing throw.
                    Dim fiti_rac_1 As String = ISSdllv17.racunanje_branche45_S(dbscale1, kf2, dbscale, kf1, kf3, kf4, kfb1)

                    ' The same second-character test on kf2 decides the separator, with the same
                    ' no-change outcome when it matches neither.
                    If Mid(kf2.ToString, 2, 1) = "." Then fiti_rac_1 = fiti_rac_1.Replace(",", ".")
                    If Mid(kf2.ToString, 2, 1) = "," Then fiti_rac_1 = fiti_rac_1.Replace(".", ",")

                    Dim izv_dim As String() = fiti_rac_1.Split("/")

                    ' This is the same sixteen-entry layout as the first branch, with entry 0 as
                    ' the 1001 application name.
                    Dim entDat(15) As TypedValue
                    entDat.SetValue(New TypedValue(1001, izv_dim(0)), 0)
                    entDat.SetValue(New TypedValue(1000, izv_dim(1)), 1)
                    entDat.SetValue(New TypedValue(1000, izv_dim(2)), 2)
                    entDat.SetValue(New TypedValue(1000, izv_dim(3)), 3)
                    entDat.SetValue(New TypedValue(1000, izv_dim(4)), 4)
                    entDat.SetValue(New TypedValue(1000, izv_dim(5)), 5)
                    entDat.SetValue(New TypedValue(1000, izv_dim(6)), 6)
                    entDat.SetValue(New TypedValue(1000, "DN " & fiti_rac_DN), 7)
                    entDat.SetValue(New TypedValue(1000, Tip_kan), 8)
                    entDat.SetValue(New TypedValue(1000, Mat_kan), 9)
                    entDat.SetValue(New TypedValue(1000, Pro_kan), 10)
                    entDat.SetValue(New TypedValue(1000, "R45"), 11)
                    entDat.SetValue(New TypedValue(1000, "ISSOb45_"), 12)
                    entDat.SetValue(New TypedValue(1000, "0"), 13)
                    entDat.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    entDat.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim rb As New ResultBuffer(entDat)
                    blockRef.XData = rb

                    ' Z is flattened to 0 before appending, keeping the dragged X and Y.
                    blockRef.Position = New Point3d(blockRef.Position.X, blockRef.Position.Y, 0)
                    Dim btr2 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr2.AppendEntity(blockRef)
                    tr.AddNewlyCreatedDBObject(blockRef, True)
                    regAppTbl.Dispose()
                    ' The commit keeps only the new reference and a newly registered ISSObjekt,
                    ' because the definition already existed.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' The drag was not accepted. The reference is discarded, and the uncommitted
                    ' transaction leaves the drawing unchanged.
                    blockRef.Dispose()
                End If
            End If
        End Using
    End Sub
End Module
