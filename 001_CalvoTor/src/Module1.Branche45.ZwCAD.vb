' Draws, on first use, a block definition made of straight lines for a 45-degree branch sized from
' two DN values. It then lets the user drag a rotated reference of that block into place and, if
' the drag is accepted, attaches extended data and adds the reference to model space. The block
' name is built from the layer argument and the DN text, so a later call with the same pair reuses
' the stored definition and skips the drawing. The geometry and the data string both read
' module-level factors (kf1, kf2, kfb1, kfb2) that must be set before the call; kf3 and kf4 are
' overwritten here from the DN pair. The insertBlock jig reports acceptance through the shared
' identifikator flag, which is reset to 0 before each Drag and read right after it.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.GraphicsSystem
Imports ZwSoft.ZwCAD.Geometry
Imports System.Reflection

Partial Public Module Module1

    ''' <summary>
    ''' strdn is the "larger/smaller" text and must contain "/". decDNveci and decDNmanji drive the
    ''' factor lookup and the drawing scale. dbRot is the rotation the reference starts the drag
    ''' with. imeLejera only goes into the block name, while the placed reference goes on the
    ''' module-level layer strLejer.
    ''' </summary>
    Public Sub Branche45(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim Db As Database
        Dim objDoc As Document
        ' Everything below works on the active document inside one transaction, which is committed
        ' only when the drag is accepted.
        objDoc = Application.DocumentManager.MdiActiveDocument
        Db = objDoc.Database

        ' Index 1 throws if strdn has no "/". The two parts are joined without the separator, so
        ' "110/50" gives "11050" and the block is named "MELREMEXOb45_REAL" + imeLejera + "11050".
        Dim dijeloviDN() As String = strdn.Split("/"c)
        Dim strDN1 As String = dijeloviDN(0) + dijeloviDN(1)
        ' Both factors are reset first, so a pair that matches none of the cases below leaves both
        ' at 0.0. Equal pairs set only kf4; reducing pairs set both. For 110 and 50, only the
        ' 110/50 case matches, giving kf4 = 15.5597 and kf3 = 3. Both are module-level, feed PP00
        ' and the data calculation, and keep these values after the call.
        kf3 = 0.0
        kf4 = 0.0
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.0250
        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569
        If decDNveci = 50 And decDNmanji = 32 Then
            kf4 = 10.2969
            kf3 = 0.9
        End If

        If decDNveci = 75 And decDNmanji = 50 Then
            kf4 = 13.0848
            kf3 = 1.25
        End If

        If decDNveci = 110 And decDNmanji = 50 Then
            kf4 = 15.5597
            kf3 = 3
        End If

        If decDNveci = 110 And decDNmanji = 75 Then
            kf4 = 17.6049
            kf3 = 1.75
        End If

        If decDNveci = 125 And decDNmanji = 75 Then
            kf4 = 19.603
            kf3 = 2.5
        End If

        If decDNveci = 125 And decDNmanji = 110 Then
            kf4 = 23.0857
            kf3 = 0.75
        End If

        If decDNveci = 160 And decDNmanji = 110 Then
            kf4 = 25.5606
            kf3 = 2.5
        End If

        If decDNveci = 160 And decDNmanji = 125 Then
            kf4 = 27.5033
            kf3 = 1.75
        End If

        If decDNveci = 200 And decDNmanji = 160 Then
            kf4 = 34.8648
            kf3 = 2
        End If

        If decDNveci = 250 And decDNmanji = 200 Then
            kf4 = 43.581
            kf3 = 2.5
        End If


        ' All lengths below are a fixed number multiplied by one of these scales relative to 32.
        ' For 110/50, dblmod = 110/32 = 3.4375 sizes the larger ends and dblmman = 50/32 = 1.5625
        ' sizes the smaller outline.
        Dim dblmod As Double
        dblmod = decDNveci / 32
        Dim dblrvel As Double
        dblrvel = decDNveci / decDNmanji
        Dim dblmman As Double
        dblmman = decDNmanji / 32
        ' The definition is drawn around the origin, and the reference also starts there until the
        ' drag moves it.
        Dim StartPt As New Point3d(0.0, 0.0, 0.0)
        Using trans As Transaction = Db.TransactionManager.StartTransaction
            ' The table is opened for read and upgraded only when a definition has to be added, so
            ' reusing an existing block never writes to it.
            Dim bt As BlockTable = trans.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            Dim PP00 As Point3d, PP01 As Point3d, PP02 As Point3d, PP03 As Point3d, PP04 As Point3d
            Dim PP05 As Point3d, PP06 As Point3d, PP07 As Point3d, PP08 As Point3d, PP09 As Point3d
            Dim PP10 As Point3d, PP11 As Point3d, PP12 As Point3d, PP13 As Point3d, PP14 As Point3d
            Dim PP15 As Point3d, PP17 As Point3d, PP18 As Point3d, PP19 As Point3d
            Dim PP20 As Point3d, PP21 As Point3d, PP22 As Point3d, PP23 As Point3d, PP24 As Point3d
            Dim PP25 As Point3d, PP26 As Point3d, PP27 As Point3d, PP28 As Point3d, PP29 As Point3d
            Dim PP30 As Point3d, PP31 As Point3d, PP32 As Point3d, PP33 As Point3d

            Dim PP As Point3d, PP1 As Point3d, PP2 As Point3d, PP3 As Point3d, PP4 As Point3d
            Dim PP5 As Point3d

            Dim Idbr As ObjectId
            Dim XLn As Line

            ' The existence check on the composed name chooses between drawing a new definition
            ' and reusing the stored one. Both branches then run the same drag, label and data
            ' sequence.
            If bt.Has("MELREMEXOb45_REAL" + imeLejera + strDN1) = False Then
                bt.UpgradeOpen()
                btr = New BlockTableRecord
                btr.Name = "MELREMEXOb45_REAL" + imeLejera + strDN1
                btr.Explodable = False
                bt.Add(btr)
                trans.AddNewlyCreatedDBObject(btr, True)
                ' PP00 is the origin moved right by kf3 (3 for 110/50, 0 for equal pairs) and
                ' anchors all three groups of lines. Angles are radians in steps of π/4: 0 is
                ' right, 1.5708 up, 3.1416 left, 4.7124 down, and the other four are the
                ' diagonals. Each point is derived from an earlier one, so the order of these
                ' assignments matters.
                PP00 = PolarPoint(StartPt, 0.0, kf3)
                ' PP01 lies 1.6*dblmod below PP00 and sets the bottom edge. For 110/50 that edge
                ' is at y = -5.5. PP02 to PP15 build the diagonal smaller-size outline with
                ' lengths scaled by dblmman, and some are also multiplied by kf2. PP05's distance
                ' also subtracts kfb2 before scaling.
                PP01 = PolarPoint(PP00, 4.71238898, 1.6 * dblmod)
                PP02 = PolarPoint(PP01, 0.0, 1.6 * dblmman)
                PP03 = PolarPoint(PP01, 3.14159265, 0.6627 * dblmman * kf2)
                PP04 = PolarPoint(PP01, 0.0, 3.2 * dblmman + 0.6627 * dblmman * kf2)
                PP05 = PolarPoint(PP02, 5.49778714, (6.2409 - kfb2) * dblmman * kf2 + 0.4 * dblmman)
                PP06 = PolarPoint(PP05, 3.92699082, 2.3 * dblmman)
                PP07 = PolarPoint(PP06, 0.78539816, 4.6 * dblmman)
                PP08 = PolarPoint(PP06, 2.35619449, 0.4 * dblmman * kf2)
                PP09 = PolarPoint(PP08, 0.78539816, 0.3 * dblmman)
                PP10 = PolarPoint(PP09, 2.35619449, 2.0 * dblmman * kf2)
                PP11 = PolarPoint(PP10, 1.57079633, 0.5657 * dblmman)
                PP12 = PolarPoint(PP07, 2.35619449, 0.4 * dblmman * kf2)
                PP13 = PolarPoint(PP12, 3.92699082, 0.3 * dblmman)
                PP14 = PolarPoint(PP13, 2.35619449, 2.0 * dblmman * kf2)
                PP15 = PolarPoint(PP14, 3.14159265, 0.5657 * dblmman)
                ' The ten outline lines from PP06 to PP15 get color index 50. The two joins that
                ' follow, PP11–PP03 and PP15–PP04, set no color and keep the database default. The
                ' later joining lines follow the same rule.
                XLn = New Line(PP06, PP07)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP06, PP08)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP07, PP12)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP08, PP12)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP09, PP10)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP13, PP14)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP10, PP11)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP14, PP15)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP10, PP14)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP11, PP15)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP11, PP03)
                XLn.SetDatabaseDefaults(Db)
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP15, PP04)
                XLn.SetDatabaseDefaults(Db)
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)


                ' PP lies left of PP00 by 0.6627*dblmman*kf2 + (4.4 - kfb1)*dblmod*kf1 +
                ' 0.4*dblmod. PP17 and PP18 then form a vertical edge 3.2*dblmod tall centred on y
                ' = 0. For 110/50 that edge runs from -5.5 to +5.5.
                PP = PolarPoint(PP00, 3.14159265, 0.6627 * dblmman * kf2 + (4.4 - kfb1) * dblmod * kf1 + 0.4 * dblmod)
                PP17 = PolarPoint(PP, 4.71238898, 1.6 * dblmod)
                PP18 = PolarPoint(PP17, 1.57079633, 3.2 * dblmod)

                XLn = New Line(PP17, PP18)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                ' The left end is symmetric about the x axis. From PP17 the lower side steps
                ' down-right, right by 2.0*dblmod*kf1, down 0.3*dblmod, then right 0.4*dblmod*kf1.
                ' From PP18 the upper side takes the same steps upward. A diagonal of 0.5657 moves
                ' 0.4 on each axis, so PP19 sits at y = -2.0*dblmod and PP21 at -2.3*dblmod.
                PP19 = PolarPoint(PP17, 5.49778714, 0.5657 * dblmod)
                XLn = New Line(PP17, PP19)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP20 = PolarPoint(PP19, 0.0, 2.0 * dblmod * kf1)
                XLn = New Line(PP19, PP20)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP21 = PolarPoint(PP20, 4.71238898, 0.3 * dblmod)
                XLn = New Line(PP20, PP21)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP22 = PolarPoint(PP21, 0.0, 0.4 * dblmod * kf1)
                XLn = New Line(PP21, PP22)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                PP23 = PolarPoint(PP18, 0.78539816, 0.5657 * dblmod)
                XLn = New Line(PP18, PP23)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP24 = PolarPoint(PP23, 0.0, 2.0 * dblmod * kf1)
                XLn = New Line(PP23, PP24)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP25 = PolarPoint(PP24, 1.57079633, 0.3 * dblmod)
                XLn = New Line(PP24, PP25)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP26 = PolarPoint(PP25, 0.0, 0.4 * dblmod * kf1)
                XLn = New Line(PP25, PP26)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)


                ' 3 rebro
                XLn = New Line(PP21, PP25)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP19, PP23)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                XLn = New Line(PP22, PP26)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                ' PP27 and PP28 sit 0.7*dblmod inward from the outer corners PP26 and PP22, which
                ' puts them at y = +1.6*dblmod and -1.6*dblmod. They are not drawn on their own;
                ' they serve as ends of the joining lines to PP5 and PP03.
                PP27 = PolarPoint(PP26, 4.71238898, 0.7 * dblmod)
                PP28 = PolarPoint(PP22, 1.57079633, 0.7 * dblmod)

                ' drugo uže uglovi na desno
                PP = PolarPoint(PP00, 0.0, (3.2 + 0.6627) * dblmman + (4.4 - kfb1) * dblmod * kf1 + 0.4 * dblmod)
                PP29 = PolarPoint(PP, 4.71238898, 2.3 * dblmod)
                PP30 = PolarPoint(PP29, 1.57079633, 4.6 * dblmod)

                XLn = New Line(PP29, PP30)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                ' The lower side goes PP31 (left 0.4*dblmod*kf1), PP32 (up 0.3*dblmod), PP33 (left
                ' 2.0*dblmod*kf1), then up-left to PP1 at y = -1.6*dblmod. The upper side PP2 to
                ' PP5 mirrors it downward, ending at +1.6*dblmod. For 110/50, PP1 and PP5 land at
                ' y = -5.5 and +5.5.
                PP31 = PolarPoint(PP29, 3.14159265, 0.4 * dblmod * kf1)
                XLn = New Line(PP29, PP31)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP32 = PolarPoint(PP31, 1.57079633, 0.3 * dblmod)
                XLn = New Line(PP31, PP32)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                PP33 = PolarPoint(PP32, 3.14159265, 2.0 * dblmod * kf1)
                XLn = New Line(PP32, PP33)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                PP1 = PolarPoint(PP33, 2.35619449, 0.5657 * dblmod)
                XLn = New Line(PP33, PP1)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                PP2 = PolarPoint(PP30, 3.14159265, 0.4 * dblmod * kf1)
                XLn = New Line(PP30, PP2)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP3 = PolarPoint(PP2, 4.71238898, 0.3 * dblmod)
                XLn = New Line(PP2, PP31)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)
                PP4 = PolarPoint(PP3, 3.14159265, 2.0 * dblmod * kf1)
                XLn = New Line(PP3, PP4)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                PP5 = PolarPoint(PP4, 3.92699082, 0.5657 * dblmod)
                XLn = New Line(PP4, PP5)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                XLn = New Line(PP33, PP4)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                XLn = New Line(PP1, PP5)
                XLn.SetDatabaseDefaults(Db)
                XLn.ColorIndex = 50
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                ' These default-colour joins close the shape along y = ±1.6*dblmod. PP28–PP03 and
                ' PP04–PP1 run along the bottom, linking the left end, the smaller outline and the
                ' right end. PP27–PP5 runs along the top. They only line up if the matching step
                ' lengths in all three groups stay in step.
                XLn = New Line(PP28, PP03)
                XLn.SetDatabaseDefaults(Db)
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                XLn = New Line(PP04, PP1)
                XLn.SetDatabaseDefaults(Db)
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)


                XLn = New Line(PP27, PP5)
                XLn.SetDatabaseDefaults(Db)
                btr.AppendEntity(XLn)
                trans.AddNewlyCreatedDBObject(XLn, True)

                ' The new definition is found by name, and a reference to it is created at the
                ' origin with rotation dbRot before it is handed to the jig.
                Idbr = bt.Item(btr.Name)
                Dim blr As New BlockReference(StartPt, Idbr)
                ' The flag is cleared before Drag, so only a value of 1 set during this drag leads
                ' to saving. Any other value discards the reference.
                identifikator = 0
                blr.Rotation = dbRot
                Dim jig As New insertBlock(blr)
                objDoc.Editor.Drag(jig)

                If identifikator = 1 Then
                    ' Code 1001 entries need their application name present in the RegApp table,
                    ' so "MELREMEXObjekt" is added once per drawing when missing.
                    Dim rat As RegAppTable = trans.GetObject(Db.RegAppTableId, OpenMode.ForRead)
                    If rat.Has("MELREMEXObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "MELREMEXObjekt"
                        rat.Add(ratr)
                        trans.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    ' strDN3 only changes the "DN" text stored in the data. The block name and
                    ' geometry still use strdn. Each test compares the whole string, so at most
                    ' one line matches per material. For example, "110/75" becomes "100/80" for
                    ' SML and "100/70" for As, and any other material or pair keeps strdn.
                    Dim strDN3 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then strDN3 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strDN3 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strDN3 = "150/150"

                    If strdn = "75/50" And Mat_kan = "SML" Then strDN3 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strDN3 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strDN3 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strDN3 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strDN3 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strDN3 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strDN3 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strDN3 = "200/150"

                    ' dodavanje asureta
                    If strdn = "50/50" And Mat_kan = "As" Then strDN3 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strDN3 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strDN3 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strDN3 = "150/150"

                    If strdn = "50/32" And Mat_kan = "As" Then strDN3 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strDN3 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strDN3 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strDN3 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strDN3 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strDN3 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strDN3 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strDN3 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strDN3 = "200/150"


                    ' The returned text must split on "/" into at least seven fields: field 0
                    ' becomes the 1001 entry and fields 1 to 6 the next six strings. Fewer fields
                    ' make the indexing below throw. Its inputs are the same scales and factors
                    ' used for the geometry.
                    Dim str_Branche45_broj As String = ISSdllv17.racunanje_branche45_S(dblmman, kf2, dblmod, kf1, kf3, kf4, kfb1)
                    ' The separator in the data is matched to how kf2 prints. If kf2 prints as
                    ' "1.5", commas in the result become dots; if it prints as "1,5", dots become
                    ' commas. When the second character is neither, as for "1" or "12.5", the text
                    ' is left unchanged.
                    If Mid(kf2.ToString, 2, 1) = "." Then str_Branche45_broj = str_Branche45_broj.Replace(",", ".")
                    If Mid(kf2.ToString, 2, 1) = "," Then str_Branche45_broj = str_Branche45_broj.Replace(".", ",")

                    Dim slovoA() As String = str_Branche45_broj.Split("/"c)
                    ' arg(15) holds 16 entries, indexes 0 to 15. All are filled below, and
                    ' together they replace the reference's extended data.
                    Dim arg(15) As TypedValue
                    ' Code 1001 must name a registered application. The value comes from the first
                    ' field of the computed string, and the only name registered here is
                    ' "MELREMEXObjekt".
                    arg.SetValue(New TypedValue(1001, slovoA(0)), 0)
                    arg.SetValue(New TypedValue(1000, slovoA(1)), 1)                                    'N1
                    arg.SetValue(New TypedValue(1000, slovoA(2)), 2)                                    'N2
                    arg.SetValue(New TypedValue(1000, slovoA(3)), 3)                                    'N3
                    arg.SetValue(New TypedValue(1000, slovoA(4)), 4)                                    'N4
                    arg.SetValue(New TypedValue(1000, slovoA(5)), 5)                                    'N5
                    arg.SetValue(New TypedValue(1000, slovoA(6)), 6)                                    'N6
                    arg.SetValue(New TypedValue(1000, "DN " & strDN3), 7)           'DN
                    arg.SetValue(New TypedValue(1000, Tip_kan), 8)             'tip
                    arg.SetValue(New TypedValue(1000, Mat_kan), 9)             'materijal
                    arg.SetValue(New TypedValue(1000, Pro_kan), 10)            'promjer
                    arg.SetValue(New TypedValue(1000, "R45"), 11)                                       'vrsta utora
                    arg.SetValue(New TypedValue(1000, "MELREMEXOb45_"), 12)                                       'vrsta utora
                    arg.SetValue(New TypedValue(1000, "0"), 13)                            'broj rupa
                    arg.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)                         'vrsta objekta, ovdje nije bitno
                    arg.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)                         'vrsta objekta, ovdje nije bitno
                    Dim rb As New ResultBuffer(arg)
                    blr.XData = rb
                    ' Keeps the X and Y where the drag left the reference and forces Z to 0.
                    blr.Position = New Point3d(blr.Position.X, blr.Position.Y, 0.0)                                                                    'pozicioniranje u zeljenu tocku
                    ' Database defaults are applied first, so the Layer assignment that follows is
                    ' the one that remains.
                    blr.SetDatabaseDefaults(Db)
                    blr.Layer = strLejer
                    ' Model space is opened for write only after acceptance, so a rejected drag
                    ' never touches it.
                    Dim blokTbl As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)               'postavljanje u prostor modela
                    blokTbl.Origin = StartPt
                    blokTbl.AppendEntity(blr)
                    trans.AddNewlyCreatedDBObject(blr, True)
                    rat.Dispose()
                    ' This is the only commit in this branch. When the drag is rejected, the Using
                    ' block ends without a commit, so the new block definition and its lines are
                    ' discarded as well, and the next call draws them again.
                    trans.Commit()
                    trans.Dispose()
                Else
                    ' This reference was never added to the database, so it is disposed here
                    ' explicitly.
                    blr.Dispose()
                End If
            Else
                ' Reuses the stored definition without drawing. Its shape therefore stays as it
                ' was first built, even if kf1, kf2, kfb1 or kfb2 have changed since, while the
                ' data string at 496 uses their current values.
                Dim idbrr As ObjectId = bt.Item("MELREMEXOb45_REAL" + imeLejera + strDN1)
                Dim blre As New BlockReference(StartPt, idbrr)
                identifikator = 0
                blre.Rotation = dbRot
                Dim jige As New insertBlock(blre)
                objDoc.Editor.Drag(jige)
                ' Same acceptance rule as the first branch: only identifikator = 1 after Drag
                ' leads to the data, the model space append and the commit.
                If identifikator = 1 Then
                    Dim rate As RegAppTable = trans.GetObject(Db.RegAppTableId, OpenMode.ForRead)
                    If rate.Has("MELREMEXObjekt") = False Then
                        rate.UpgradeOpen()
                        Dim rater As New RegAppTableRecord
                        rater.Name = "MELREMEXObjekt"
                        rate.Add(rater)
                        trans.AddNewlyCreatedDBObject(rater, True)
                    End If

                    ' This table repeats the one in the first branch. Editing one does not affect
                    ' the other, so the two branches would then label the same pair differently.
                    Dim strDN3 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then strDN3 = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strDN3 = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strDN3 = "150/150"

                    If strdn = "75/50" And Mat_kan = "SML" Then strDN3 = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strDN3 = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strDN3 = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strDN3 = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strDN3 = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strDN3 = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strDN3 = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strDN3 = "200/150"

                    ' dodavanje asureta
                    If strdn = "50/50" And Mat_kan = "As" Then strDN3 = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strDN3 = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strDN3 = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strDN3 = "150/150"

                    If strdn = "50/32" And Mat_kan = "As" Then strDN3 = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strDN3 = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strDN3 = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strDN3 = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strDN3 = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strDN3 = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strDN3 = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strDN3 = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strDN3 = "200/150"

                    ' Same requirement as above: at least seven "/"-separated fields, and the
                    ' separator is matched to how kf2 prints.
                    Dim str_Branche45_broj As String = ISSdllv17.racunanje_branche45_S(dblmman, kf2, dblmod, kf1, kf3, kf4, kfb1)
                    If Mid(kf2.ToString, 2, 1) = "." Then str_Branche45_broj = str_Branche45_broj.Replace(",", ".")
                    If Mid(kf2.ToString, 2, 1) = "," Then str_Branche45_broj = str_Branche45_broj.Replace(".", ",")

                    Dim slovoA() As String = str_Branche45_broj.Split("/"c)
                    Dim arg(15) As TypedValue
                    arg.SetValue(New TypedValue(1001, slovoA(0)), 0)
                    arg.SetValue(New TypedValue(1000, slovoA(1)), 1)                                    'N1
                    arg.SetValue(New TypedValue(1000, slovoA(2)), 2)                                    'N2
                    arg.SetValue(New TypedValue(1000, slovoA(3)), 3)                                    'N3
                    arg.SetValue(New TypedValue(1000, slovoA(4)), 4)                                    'N4
                    arg.SetValue(New TypedValue(1000, slovoA(5)), 5)                                    'N5
                    arg.SetValue(New TypedValue(1000, slovoA(6)), 6)                                    'N6
                    arg.SetValue(New TypedValue(1000, "DN " & strDN3), 7)           'DN
                    arg.SetValue(New TypedValue(1000, Tip_kan), 8)             'tip
                    arg.SetValue(New TypedValue(1000, Mat_kan), 9)             'materijal
                    arg.SetValue(New TypedValue(1000, Pro_kan), 10)            'promjer
                    arg.SetValue(New TypedValue(1000, "R45"), 11)                                       'vrsta utora
                    arg.SetValue(New TypedValue(1000, "MELREMEXOb45_"), 12)                                       'vrsta utora
                    arg.SetValue(New TypedValue(1000, "0"), 13)                            'broj rupa
                    arg.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)                         'vrsta objekta, ovdje nije bitno
                    arg.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)                         'vrsta objekta, ovdje nije bitno
                    Dim rb As New ResultBuffer(arg)
                    blre.XData = rb
                    ' Z is forced to 0 while the dragged X and Y are kept, the same as for a newly
                    ' drawn block.
                    blre.Position = New Point3d(blre.Position.X, blre.Position.Y, 0.0)                                                               'pozicioniranje u zeljenu tocku
                    blre.SetDatabaseDefaults(Db)
                    blre.Layer = strLejer
                    Dim blokTj As BlockTableRecord = trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)               'postavljanje u prostor modela
                    blokTj.AppendEntity(blre)
                    trans.AddNewlyCreatedDBObject(blre, True)
                    rate.Dispose()
                    ' When the drag is rejected nothing is committed, and since the definition
                    ' already existed, the drawing stays unchanged.
                    trans.Commit()
                    trans.Dispose()
                Else
                    ' The unused reference was never added to the database, so it is disposed
                    ' here.
                    blre.Dispose()
                End If
            End If

        End Using
    End Sub


End Module
