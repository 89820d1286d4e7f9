' Draws a 45-degree pipe elbow into the model space of the active drawing as two block references
' that share one block definition built from lines. The definition is created only the first time
' a given imeLejera and size are seen; later calls insert references to the existing definition.
' Sizes come from decRad together with the module-level sirinaDN and kf. Insertion points come
' from the module-level centralna_tocka, rotacija, udaljenost1 and udaljenost2, so callers must
' set those first. Each reference carries the same 16-item xdata list, built from
' ISSdllv17.racunanje_elbow45_S output plus the size, Tip_kan, Mat_kan and Pro_kan, all inside one
' transaction.
Imports System
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Runtime
Imports Microsoft.VisualBasic
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Newtonsoft.Json

Partial Public Module Module1
    ''' <summary>
    ''' strdn is expected as "DN " followed by the size, e.g. "DN 110". dbRot is the rotation in
    ''' radians given to the first reference, and imeLejera is joined into the block name.
    ''' </summary>
    Public Sub Elbow45fordxelbow45(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim ptNull As New Point3d(0, 0, 0)
        ' ptOffAkt lies udaljenost1 from centralna_tocka at rotacija + π, and ptOffPas lies
        ' udaljenost2 from it at rotacija + 3π/2. These points only place the two references; the
        ' definition's own geometry is built around (0,0,0).
        Dim ptOffAkt As Point3d = CType(PolarPoint(centralna_tocka, rotacija + 3.141592653, udaljenost1), Point3d)
        Dim ptOffPas As Point3d = CType(PolarPoint(centralna_tocka, rotacija + 4.71238898, udaljenost2), Point3d)
        ' Mid from character 4 drops the leading "DN ": "DN 110" has length 6, so Mid(strdn, 4, 3)
        ' gives "110". A strdn shorter than 3 characters gives a negative length, and Mid throws.
        Dim dn As String = Mid(strdn, 4, Len(strdn) - 3)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' The block name holds only the layer name and size, so layer "K1" with "DN 110" gives
            ' "MELREMEXOe45_REALK1_110". Later calls reuse the geometry drawn by the first call,
            ' whatever decRad, kf and sirinaDN are then.
            If bt.Has("MELREMEXOe45_REAL" & imeLejera & "_" & dn) = False Then
                'definisanje zavojnice
                bt.UpgradeOpen()
                Dim zavojnicaBtr As New BlockTableRecord()
                zavojnicaBtr.Name = "MELREMEXOe45_REAL" & imeLejera & "_" & dn
                ' The two walls start 1.6·sirinaDN above and below the origin, so the pipe body is
                ' 3.2·sirinaDN wide. Angles are in radians: 1.57079633 ≈ π/2 and 4.71238898 ≈
                ' 3π/2.
                Dim ptAkt1 As Point3d = CType(PolarPoint(ptNull, 1.57079633, 1.6 * sirinaDN), Point3d)
                Dim ptPas1 As Point3d = CType(PolarPoint(ptNull, 4.71238898, 1.6 * sirinaDN), Point3d)
                ' 0.6627 ≈ 1.6·tan 22.5°, so ptAkt2 and ptPas2 lie on a line through the origin at
                ' 67.5°. That line bisects the bend where the leg heading left (π) meets the leg
                ' heading down-right (7π/4).
                Dim ptAkt2 As Point3d = CType(PolarPoint(ptAkt1, 0, 0.6627 * sirinaDN), Point3d)
                Dim ptPas2 As Point3d = CType(PolarPoint(ptPas1, 3.141592653, 0.6627 * sirinaDN), Point3d)
                ' ptAkt3 is 2·decRad·kf to the left of ptPas2; with decRad 50 and kf 1 the
                ' straight leg is 100 units long.
                Dim ptAkt3 As Point3d = CType(PolarPoint(ptPas2, 3.14159265, 2 * decRad * kf), Point3d)
                Dim ln1 As Line = New Line(ptPas2, ptAkt3)
                ln1.SetDatabaseDefaults(db)
                zavojnicaBtr.AppendEntity(ln1)
                ' Rising 3.2·sirinaDN from y = -1.6·sirinaDN puts ptAkt4 on the upper wall. So
                ' ln2, from ptAkt2 to ptAkt4, is the upper wall of the first leg, and ln1 is its
                ' lower wall.
                Dim ptAkt4 As Point3d = CType(PolarPoint(ptAkt3, 1.57079633, 3.2 * sirinaDN), Point3d)
                Dim ln2 As Line = New Line(ptAkt2, ptAkt4)
                ln2.SetDatabaseDefaults(db)
                zavojnicaBtr.AppendEntity(ln2)
                ' Points 5–9 and 10–14 mirror each other about the x axis to outline the end of
                ' the first leg. ptAkt8 ends at y = (-1.6 - 0.7 + 0.3)·sirinaDN = -2.0·sirinaDN,
                ' and ptAkt13 at +2.0·sirinaDN.
                Dim ptAkt5 As Point3d = CType(PolarPoint(ptAkt3, 4.71238898, 0.7 * sirinaDN), Point3d)
                Dim ptAkt6 As Point3d = CType(PolarPoint(ptAkt5, 3.14159265, 0.4 * decRad * kf), Point3d)
                Dim ptAkt7 As Point3d = CType(PolarPoint(ptAkt6, 1.57079633, 0.3 * sirinaDN), Point3d)
                Dim ptAkt8 As Point3d = CType(PolarPoint(ptAkt7, 3.14159265, 2 * decRad * kf), Point3d)
                ' 0.5657 ≈ 0.4·√2, so the diagonal step at 3π/4 moves 0.4·sirinaDN left and
                ' 0.4·sirinaDN up, bringing ptAkt9 back to y = -1.6·sirinaDN. ptAkt14 does the
                ' same downward, so ln12 between them is vertical.
                Dim ptAkt9 As Point3d = CType(PolarPoint(ptAkt8, 2.35619449, 0.5657 * sirinaDN), Point3d)
                Dim ptAkt10 As Point3d = CType(PolarPoint(ptAkt4, 1.57079633, 0.7 * sirinaDN), Point3d)
                Dim ptAkt11 As Point3d = CType(PolarPoint(ptAkt10, 3.14159265, 0.4 * decRad * kf), Point3d)
                Dim ptAkt12 As Point3d = CType(PolarPoint(ptAkt11, 4.71238898, 0.3 * sirinaDN), Point3d)
                Dim ptAkt13 As Point3d = CType(PolarPoint(ptAkt12, 3.14159265, 2 * decRad * kf), Point3d)
                Dim ptAkt14 As Point3d = CType(PolarPoint(ptAkt13, 3.92699082, 0.5657 * sirinaDN), Point3d)
                ' Lines ln3 to ln12 and ln15 to ln24 get colour index 50. The wall lines ln1, ln2,
                ' ln13 and ln14 keep the database default colour.
                Dim ln3 As Line = New Line(ptAkt5, ptAkt10)
                ln3.SetDatabaseDefaults(db)
                ln3.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln3)
                Dim ln4 As Line = New Line(ptAkt5, ptAkt6)
                ln4.SetDatabaseDefaults(db)
                ln4.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln4)
                Dim ln5 As Line = New Line(ptAkt10, ptAkt11)
                ln5.SetDatabaseDefaults(db)
                ln5.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln5)
                Dim ln6 As Line = New Line(ptAkt11, ptAkt6)
                ln6.SetDatabaseDefaults(db)
                zavojnicaBtr.AppendEntity(ln6)
                ln6.ColorIndex = 50
                Dim ln7 As Line = New Line(ptAkt7, ptAkt8)
                ln7.SetDatabaseDefaults(db)
                ln7.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln7)
                Dim ln8 As Line = New Line(ptAkt12, ptAkt13)
                ln8.SetDatabaseDefaults(db)
                ln8.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln8)
                Dim ln9 As Line = New Line(ptAkt8, ptAkt13)
                ln9.SetDatabaseDefaults(db)
                ln9.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln9)
                Dim ln10 As Line = New Line(ptAkt13, ptAkt14)
                ln10.SetDatabaseDefaults(db)
                ln10.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln10)
                Dim ln11 As Line = New Line(ptAkt8, ptAkt9)
                ln11.SetDatabaseDefaults(db)
                ln11.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln11)
                Dim ln12 As Line = New Line(ptAkt9, ptAkt14)
                ln12.SetDatabaseDefaults(db)
                ln12.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln12)

                ' The second leg runs at 7π/4 (down and right) from the lower bend corner ptPas2,
                ' again 2·decRad·kf long, with ln13 as its lower wall.
                Dim ptPas4 As Point3d = CType(PolarPoint(ptPas2, 5.49778714, 2 * decRad * kf), Point3d)
                Dim ln13 As Line = New Line(ptPas2, ptPas4)
                ln13.SetDatabaseDefaults(db)
                zavojnicaBtr.AppendEntity(ln13)
                ' ptPas5 is 3.2·sirinaDN across the leg at π/4, so ln14, drawn from the upper
                ' corner ptAkt2, closes the upper wall of the second leg.
                Dim ptPas5 As Point3d = CType(PolarPoint(ptPas4, 0.78539816, 3.2 * sirinaDN), Point3d)
                Dim ln14 As Line = New Line(ptAkt2, ptPas5)
                ln14.SetDatabaseDefaults(db)
                zavojnicaBtr.AppendEntity(ln14)
                ' The end detail of the second leg reuses the step sizes of the first leg
                ' (0.5657·sirinaDN, 0.3·sirinaDN and 0.4·decRad·kf) along directions fitted to the
                ' 7π/4 leg.
                Dim ptPas6 As Point3d = CType(PolarPoint(ptPas4, 4.71238898, 0.5657 * sirinaDN), Point3d)
                Dim ptPas7 As Point3d = CType(PolarPoint(ptPas6, 5.49778714, 2 * decRad * kf), Point3d)
                Dim ptPas8 As Point3d = CType(PolarPoint(ptPas7, 3.92699082, 0.3 * sirinaDN), Point3d)
                Dim ptPas9 As Point3d = CType(PolarPoint(ptPas8, 5.49778714, 0.4 * decRad * kf), Point3d)
                Dim ptPas10 As Point3d = CType(PolarPoint(ptPas5, 0, 0.5657 * sirinaDN), Point3d)
                Dim ptPas11 As Point3d = CType(PolarPoint(ptPas10, 5.49778714, 2 * decRad * kf), Point3d)
                Dim ptPas12 As Point3d = CType(PolarPoint(ptPas11, 0.78539816, 0.3 * sirinaDN), Point3d)
                Dim ptPas13 As Point3d = CType(PolarPoint(ptPas12, 5.49778714, 0.4 * decRad * kf), Point3d)

                Dim ln15 As Line = New Line(ptPas4, ptPas5)
                ln15.SetDatabaseDefaults(db)
                ln15.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln15)
                Dim ln16 As Line = New Line(ptPas4, ptPas6)
                ln16.SetDatabaseDefaults(db)
                ln16.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln16)
                Dim ln17 As Line = New Line(ptPas5, ptPas10)
                ln17.SetDatabaseDefaults(db)
                ln17.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln17)
                Dim ln18 As Line = New Line(ptPas6, ptPas10)
                ln18.SetDatabaseDefaults(db)
                ln18.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln18)
                Dim ln19 As Line = New Line(ptPas6, ptPas7)
                ln19.SetDatabaseDefaults(db)
                ln19.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln19)
                Dim ln20 As Line = New Line(ptPas10, ptPas11)
                ln20.SetDatabaseDefaults(db)
                ln20.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln20)
                Dim ln21 As Line = New Line(ptPas8, ptPas12)
                ln21.SetDatabaseDefaults(db)
                ln21.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln21)
                Dim ln22 As Line = New Line(ptPas8, ptPas9)
                ln22.SetDatabaseDefaults(db)
                ln22.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln22)
                Dim ln23 As Line = New Line(ptPas12, ptPas13)
                ln23.SetDatabaseDefaults(db)
                ln23.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln23)
                Dim ln24 As Line = New Line(ptPas9, ptPas13)
                ln24.SetDatabaseDefaults(db)
                ln24.ColorIndex = 50
                zavojnicaBtr.AppendEntity(ln24)

                ' With Explodable set to False, references to this definition cannot be exploded
                ' into loose lines.
                zavojnicaBtr.Explodable = False
                ' The lines were appended to zavojnicaBtr before it was added, so they enter the
                ' database together with the definition here.
                bt.Add(zavojnicaBtr)
                tr.AddNewlyCreatedDBObject(zavojnicaBtr, True)
                ' Reading the id back from bt by name after the add gives the ObjectId that both
                ' references need.
                Dim btrId As ObjectId = bt(zavojnicaBtr.Name)
                ' Both references point at the same definition and differ only in position and
                ' rotation.
                Dim br As BlockReference = New BlockReference(ptOffAkt, btrId)
                Dim brR As BlockReference = New BlockReference(ptOffPas, btrId)

                ' The "ISSObjekt" application must be registered before xdata naming it is
                ' assigned. It is therefore added once per drawing if it is missing, and the table
                ' is upgraded to write only in that case.
                Dim rat1 As RegAppTable = CType(tr.GetObject(db.RegAppTableId,
                               OpenMode.ForRead), RegAppTable)
                If rat1.Has("ISSObjekt") = False Then
                    rat1.UpgradeOpen()
                    Dim ratr As RegAppTableRecord = New RegAppTableRecord()
                    ratr.Name = "ISSObjekt"
                    rat1.Add(ratr)
                    tr.AddNewlyCreatedDBObject(ratr, True)
                End If
                ' strdn75 is the size written into xdata slot 7. It starts as strdn and is
                ' replaced only for the listed pairs of size and Mat_kan, e.g. "DN 110" with "SML"
                ' becomes "DN 100"; any other combination stays unchanged.
                Dim strdn75 As String = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    strdn75 = "DN 80"
                End If
                If strdn = "DN 110" And Mat_kan = "SML" Then
                    strdn75 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "SML" Then
                    strdn75 = "DN 150"
                End If
                If strdn = "DN 50" And Mat_kan = "As" Then
                    strdn75 = "DN 56"
                End If
                If strdn = "DN 75" And Mat_kan = "As" Then
                    strdn75 = "DN 70"
                End If
                If strdn = "DN 110" And Mat_kan = "As" Then
                    strdn75 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "As" Then
                    strdn75 = "DN 150"
                End If
                ' The result is split on '/' below and fields 0 to 6 are read, so it must contain
                ' at least seven fields or the indexing throws.
                Dim str145 As String = ISSdllv17.racunanje_elbow45_S(CDbl(decRad), kf, sirinaDN)

                ' The second character of kf.ToString is taken as the decimal separator, and
                ' str145 is converted to match: kf printed as "1.5" turns commas into dots. If kf
                ' has two integer digits, as in 12.5, or no fraction, as in 1, neither test
                ' matches and str145 stays as returned.
                If Mid(kf.ToString, 2, 1) = "." Then
                    str145 = str145.Replace(",", ".")
                End If
                If Mid(kf.ToString, 2, 1) = "," Then
                    str145 = str145.Replace(".", ",")
                End If

                Dim s As String() = str145.Split("/"c)
                ' values(15) declares 16 slots, indexes 0 to 15, and all of them are filled below.
                Dim values(15) As TypedValue
                ' The first field goes in as the xdata application name, so it must match a
                ' registered application such as "ISSObjekt". The remaining items are plain
                ' strings.
                values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, s(0)), 0)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(1)), 1)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(2)), 2)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(3)), 3)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(4)), 4)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(5)), 5)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(6)), 6)
                ' Slots 7 to 15 hold the mapped size, the module-level Tip_kan, Mat_kan and
                ' Pro_kan, and fixed marker strings.
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdn75), 7)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L45"), 11)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe45_"), 12)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                Dim rb As ResultBuffer
                rb = New ResultBuffer(values)
                ' One ResultBuffer supplies the xdata for both references before it is disposed.
                br.XData = rb
                brR.XData = rb
                rb.Dispose()

                ' Setting Z to zero puts both references on the XY plane even when centralna_tocka
                ' has a nonzero elevation.
                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                brR.Position = New Point3d(brR.Position.X, brR.Position.Y, 0)
                Dim btsp As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace),
                         OpenMode.ForWrite), BlockTableRecord)
                ' Only this branch resets the model space origin to (0,0,0).
                btsp.Origin = ptNull
                btsp.AppendEntity(br)
                br.Rotation = dbRot
                btsp.AppendEntity(brR)
                ' brR is turned π/4 (0.78539816) clockwise from br; for example, dbRot 0 gives
                ' rotations of 0 and -π/4.
                brR.Rotation = dbRot - 0.78539816
                tr.AddNewlyCreatedDBObject(br, True)
                tr.AddNewlyCreatedDBObject(brR, True)
                rat1.Dispose()


                ' Committing makes the definition, the registered application and both references
                ' permanent together. An exception before this point leaves none of them in the
                ' drawing.
                tr.Commit()
                tr.Dispose()
            Else 'dodavanje zavojnice
                ' The name is built the same way as in the check above, so bt(blkname) finds the
                ' existing definition.
                Dim blkname As String = "MELREMEXOe45_REAL" & imeLejera & "_" & dn
                Dim btrId As ObjectId = bt(blkname)
                ' Only two new references are created here, and the definition's lines are not
                ' redrawn. The xdata below is still computed from the current decRad, kf and
                ' sirinaDN.
                Dim br As BlockReference = New BlockReference(ptOffAkt, btrId)
                Dim brR As BlockReference = New BlockReference(ptOffPas, btrId)

                Dim rat1 As RegAppTable = CType(tr.GetObject(db.RegAppTableId,
                               OpenMode.ForRead), RegAppTable)
                If rat1.Has("ISSObjekt") = False Then
                    rat1.UpgradeOpen()
                    Dim ratr As RegAppTableRecord = New RegAppTableRecord()
                    ratr.Name = "ISSObjekt"
                    rat1.Add(ratr)
                    tr.AddNewlyCreatedDBObject(ratr, True)
                End If
                ' This is the same size remapping as in the first branch. A change to these pairs
                ' must be made in both places, or the stored sizes will differ depending on which
                ' branch ran.
                Dim strdn75 As String = strdn
                If strdn = "DN 75" And Mat_kan = "SML" Then
                    strdn75 = "DN 80"
                End If
                If strdn = "DN 110" And Mat_kan = "SML" Then
                    strdn75 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "SML" Then
                    strdn75 = "DN 150"
                End If
                If strdn = "DN 50" And Mat_kan = "As" Then
                    strdn75 = "DN 56"
                End If
                If strdn = "DN 75" And Mat_kan = "As" Then
                    strdn75 = "DN 70"
                End If
                If strdn = "DN 110" And Mat_kan = "As" Then
                    strdn75 = "DN 100"
                End If
                If strdn = "DN 160" And Mat_kan = "As" Then
                    strdn75 = "DN 150"
                End If
                ' This is the same '/'-separated calculation and separator adjustment as in the
                ' first branch.
                Dim str145 As String = ISSdllv17.racunanje_elbow45_S(CDbl(decRad), kf, sirinaDN)

                If Mid(kf.ToString, 2, 1) = "." Then
                    str145 = str145.Replace(",", ".")
                End If
                If Mid(kf.ToString, 2, 1) = "," Then
                    str145 = str145.Replace(".", ",")
                End If

                ' The slot layout matches the first branch item for item.
                Dim s As String() = str145.Split("/"c)
                Dim values(15) As TypedValue
                values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, s(0)), 0)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(1)), 1)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(2)), 2)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(3)), 3)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(4)), 4)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(5)), 5)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, s(6)), 6)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strdn75), 7)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L45"), 11)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe45_"), 12)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                values.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                Dim rb As ResultBuffer
                rb = New ResultBuffer(values)
                br.XData = rb
                brR.XData = rb
                rb.Dispose()
                br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                brR.Position = New Point3d(brR.Position.X, brR.Position.Y, 0)
                Dim btsp As BlockTableRecord = CType(tr.GetObject(bt(BlockTableRecord.ModelSpace),
                         OpenMode.ForWrite), BlockTableRecord)
                ' Unlike the first branch, this branch leaves the model space origin as it is.
                ' Each reference is added to the transaction right after its rotation is set.
                btsp.AppendEntity(br)
                br.Rotation = dbRot
                tr.AddNewlyCreatedDBObject(br, True)
                btsp.AppendEntity(brR)
                brR.Rotation = dbRot - 0.78539816
                tr.AddNewlyCreatedDBObject(brR, True)
                rat1.Dispose()
                ' Committing makes both references, and the registered application if it was
                ' added, permanent in one step.
                tr.Commit()
                tr.Dispose()
            End If
        End Using
    End Sub
End Module
