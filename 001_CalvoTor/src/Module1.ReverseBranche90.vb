' ReverseBranche90 builds a block of lines from two nominal sizes, lets the user drag a reference
' to it into place, and on acceptance stores that reference in model space with an XData record
' describing it. The size string such as "110/75" supplies the block name and the XData label,
' while the integer sizes decDNveci and decDNmanji, divided by 32, give the length units dblR and
' dblRmanji that all geometry is measured in, stretched by the module-level factors kf1, kf2 and
' kfb1. The definition is built only when no block of that name exists; otherwise the existing one
' is reused, and both paths then run the same drag, registration, XData and append steps. All of
' it happens in one transaction that commits only when the shared identifikator field is 1 after
' the drag, so a rejected drag also discards a definition built in the same call.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Partial Public Module Module1
    ''' <summary>
    ''' strdn must contain a "/" because its two parts are read by index; dbRot is applied as
    ''' BlockReference.Rotation, which AutoCAD takes in radians; imeLejera only becomes part of the
    ''' block name here.
    ''' </summary>
    Public Sub ReverseBranche90(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        ' Works on whichever drawing is active when the method runs; every object below belongs to
        ' that document's database.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' For "110/75" the split gives "110" and "75", so strDN_blok becomes "11075"; a string
        ' without "/" leaves lstDN with one element and the index 1 throws.
        Dim lstDN() As String = strdn.Split("/")
        Dim strDN_blok As String = lstDN(0) & lstDN(1)
        ' Dividing by 32 makes 3.2 units equal to one tenth of the size: for decDNveci = 110, dblR
        ' = 3.4375 and 3.2 * dblR = 11. For decDNmanji = 75, dblRmanji = 2.34375 and 3.2 *
        ' dblRmanji = 7.5.
        Dim dblR As Double = decDNveci / 32
        Dim dblKN As Double = decDNveci / decDNmanji
        Dim dblRmanji As Double = decDNmanji / 32
        ' The origin serves as the block's base point and as the reference's starting position
        ' before the drag moves it.
        Dim objPtStart As New Point3d(0, 0, 0)
        ' Leaving this Using block without Commit aborts the transaction, which undoes every
        ' change made inside it, including a newly added block definition.
        Using objTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim objBlkTbl As BlockTable
            Dim objBlkTblRec As BlockTableRecord
            Dim objLine As Line
            ' pt1 to pt14 trace the part along +Y sized by dblRmanji, pt15 to pt27 the part left
            ' of the origin and pt28 to pt38 the part right of it, both sized by dblR.
            Dim pt1 As Point3d
            Dim pt2 As Point3d
            Dim pt3 As Point3d
            Dim pt4 As Point3d
            Dim pt5 As Point3d
            Dim pt6 As Point3d
            Dim pt7 As Point3d
            Dim pt8 As Point3d
            Dim pt9 As Point3d
            Dim pt10 As Point3d
            Dim pt11 As Point3d
            Dim pt12 As Point3d
            Dim pt13 As Point3d
            Dim pt14 As Point3d
            Dim pt15 As Point3d
            Dim pt16 As Point3d
            Dim pt17 As Point3d
            Dim pt18 As Point3d
            Dim pt19 As Point3d
            Dim pt20 As Point3d
            Dim pt21 As Point3d
            Dim pt22 As Point3d
            Dim pt23 As Point3d
            Dim pt24 As Point3d
            Dim pt25 As Point3d
            Dim pt26 As Point3d
            Dim pt27 As Point3d
            Dim pt28 As Point3d
            Dim pt29 As Point3d
            Dim pt30 As Point3d
            Dim pt31 As Point3d
            Dim pt32 As Point3d
            Dim pt33 As Point3d
            Dim pt34 As Point3d
            Dim pt35 As Point3d
            Dim pt36 As Point3d
            Dim pt37 As Point3d
            Dim pt38 As Point3d

            ' The table is opened for read so a lookup costs no write lock; it is upgraded only
            ' when a new definition has to be added.
            objBlkTbl = objTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            'PROVERA DODATA ZBOG PREKLAPANJA U VISE CRTANJA DOK IMA ISTIH BROJEVA!!!!
            If objBlkTbl.Has("ISSOb901_REAL" & imeLejera & strDN_blok) = False Then
                ' Add on the block table requires write access, hence the upgrade before the new
                ' record is attached.
                objBlkTbl.UpgradeOpen()
                objBlkTblRec = New BlockTableRecord
                With objBlkTblRec
                    .Name = "ISSOb901_REAL" & imeLejera & strDN_blok

                    ' Angle arguments are radian multiples of pi/4: 0, 1.57079633 (pi/2),
                    ' 3.14159265 (pi) and 4.71238898 (3pi/2) go right, up, left and down from +X,
                    ' and the other four values are the diagonals. pt1 lies 1.6 * dblR above the
                    ' origin, half the width of the run along X.
                    pt1 = PolarPoint(objPtStart, 1.57079633, 1.6 * dblR)
                    ' pt2 is the outer end of the upward part; with 110/75 its distance from the
                    ' origin is 5.5 + 10.3125 * kf2 + 0.9375, the same value that x3 stores in the
                    ' XData below.
                    pt2 = PolarPoint(pt1, 1.57079633, 4.4 * dblRmanji * kf2 + 0.4 * dblRmanji)
                    ' pt3 sits 2.3 * dblRmanji right of pt2 and pt4 is 4.6 * dblRmanji left of
                    ' pt3, so the outer edge is centred on the Y axis; for size 75 it is 10.78125
                    ' units wide.
                    pt3 = PolarPoint(pt2, 0, 2.3 * dblRmanji)
                    pt4 = PolarPoint(pt3, 3.14159265, 4.6 * dblRmanji)
                    ' pt5 drops 0.4 * dblRmanji * kf2, pt6 steps 0.3 * dblRmanji inward, and pt7
                    ' drops a further 2 * dblRmanji * kf2, leaving an inner width of 4.0 *
                    ' dblRmanji.
                    pt5 = PolarPoint(pt3, 4.71238898, 0.4 * dblRmanji * kf2)
                    pt6 = PolarPoint(pt5, 3.14159265, 0.3 * dblRmanji)
                    pt7 = PolarPoint(pt6, 4.71238898, 2 * dblRmanji * kf2)
                    ' 0.5657 is about 0.4 * sqrt(2), so this 45 degree step moves 0.4 * dblRmanji
                    ' both inward and down. pt8 ends at x = 1.6 * dblRmanji and its mirror pt13 at
                    ' -1.6 * dblRmanji, a width of 3.2 * dblRmanji, which is 7.5 for size 75.
                    pt8 = PolarPoint(pt7, 3.92699082, 0.5657 * dblRmanji)
                    pt9 = PolarPoint(pt8, 4.71238898, 2 * dblRmanji * kf2)
                    ' pt10 to pt14 repeat pt5 to pt9 on the left side with the horizontal
                    ' directions reversed, so the upward part is symmetric about the Y axis.
                    pt10 = PolarPoint(pt4, 4.71238898, 0.4 * dblRmanji * kf2)
                    pt11 = PolarPoint(pt10, 0, 0.3 * dblRmanji)
                    pt12 = PolarPoint(pt11, 4.71238898, 2 * dblRmanji * kf2)
                    pt13 = PolarPoint(pt12, 5.49778714, 0.5657 * dblRmanji)
                    pt14 = PolarPoint(pt13, 4.71238898, 2 * dblRmanji * kf2)
                    '------------------- Linije levi deo slova Y -----------------
                    objLine = New Line(pt3, pt4)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt3, pt5)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)

                    objLine = New Line(pt4, pt10)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt5, pt10)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    '------------------- Linije stub slova Y -----------------
                    objLine = New Line(pt6, pt7)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt11, pt12)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    '------------------- Linije desni deo slova Y -----------------

                    objLine = New Line(pt7, pt8)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt12, pt13)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)

                    objLine = New Line(pt7, pt12)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt8, pt13)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)

                    ' These two lines and the three joining lines at the end get no ColorIndex, so
                    ' they keep the colour that SetDatabaseDefaults takes from the database, while
                    ' the others use index 50.
                    objLine = New Line(pt8, pt9)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt13, pt14)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    'CRTA SE DONJI LEVI DEO SLOVA R------------------------
                    pt15 = PolarPoint(objPtStart, 3.14159265, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * dblR)
                    ' pt16 is 1.6 * dblR below pt15 and pt17 is 3.2 * dblR above pt16, so this
                    ' outer edge is centred on the X axis and is 11 units long for size 110.
                    pt16 = PolarPoint(pt15, 4.71238898, 1.6 * dblR)
                    pt17 = PolarPoint(pt16, 1.57079633, 3.2 * dblR)
                    objLine = New Line(pt16, pt17)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' The chamfer to pt18 goes right and down, widening the outline from 3.2 to
                    ' 4.0 times dblR.
                    pt18 = PolarPoint(pt16, 5.49778714, 0.5657 * dblR)
                    objLine = New Line(pt16, pt18)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' pt19, pt20 and pt21 continue along the lower side: 2 * dblR * kf1 right, 0.3
                    ' * dblR down, then 0.4 * dblR * kf1 right, reaching y = -2.3 * dblR.
                    pt19 = PolarPoint(pt18, 0, 2 * dblR * kf1)
                    objLine = New Line(pt18, pt19)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt20 = PolarPoint(pt19, 4.71238898, 0.3 * dblR)
                    objLine = New Line(pt19, pt20)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt21 = PolarPoint(pt20, 0, 0.4 * dblR * kf1)
                    objLine = New Line(pt20, pt21)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' pt22 to pt25 mirror pt18 to pt21 across the X axis, ending at y = +2.3 *
                    ' dblR.
                    pt22 = PolarPoint(pt17, 0.78539816, 0.5657 * dblR)
                    objLine = New Line(pt17, pt22)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt23 = PolarPoint(pt22, 0, 2 * dblR * kf1)
                    objLine = New Line(pt22, pt23)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt24 = PolarPoint(pt23, 1.57079633, 0.3 * dblR)
                    objLine = New Line(pt23, pt24)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt25 = PolarPoint(pt24, 0, 0.4 * dblR * kf1)
                    objLine = New Line(pt24, pt25)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' Vertical lines pt20 to pt24, pt18 to pt22 and pt21 to pt25 close each band
                    ' of the left part.
                    objLine = New Line(pt20, pt24)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt18, pt22)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt21, pt25)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    'LINIJA STUB-----------
                    pt26 = PolarPoint(pt25, 4.71238898, 0.7 * dblR)
                    pt27 = PolarPoint(pt21, 1.57079633, 0.7 * dblR)
                    'CRTA SE DONJI VEČI DEO SLOVA R------------------------
                    pt28 = PolarPoint(objPtStart, 0, 1.6 * kDNmanji + (4.4 - kfb1) * kDNveci * kf1 + 0.4 * dblR)
                    pt29 = PolarPoint(pt28, 4.71238898, 2.3 * dblR)
                    pt30 = PolarPoint(pt29, 1.57079633, 4.6 * dblR)
                    objLine = New Line(pt29, pt30)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' From pt29 the outline steps inward: 0.4 * dblR * kf1 left, 0.3 * dblR up,
                    ' then 2 * dblR * kf1 left.
                    pt31 = PolarPoint(pt29, 3.14159265, 0.4 * dblR * kf1)
                    objLine = New Line(pt29, pt31)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt32 = PolarPoint(pt31, 1.57079633, 0.3 * dblR)
                    objLine = New Line(pt31, pt32)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt33 = PolarPoint(pt32, 3.14159265, 2 * dblR * kf1)
                    objLine = New Line(pt32, pt33)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' The up-left chamfer brings pt34 to y = -1.6 * dblR, matching pt27 on the
                    ' left part.
                    pt34 = PolarPoint(pt33, 2.35619449, 0.5657 * dblR)
                    objLine = New Line(pt33, pt34)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' pt35 to pt38 mirror the lower side across the X axis; pt38 ends at y = +1.6
                    ' * dblR.
                    pt35 = PolarPoint(pt30, 3.14159265, 0.4 * dblR * kf1)
                    objLine = New Line(pt30, pt35)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt36 = PolarPoint(pt35, 4.71238898, 0.3 * dblR)
                    objLine = New Line(pt35, pt31)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt37 = PolarPoint(pt36, 3.14159265, 2 * dblR * kf1)
                    objLine = New Line(pt36, pt37)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    pt38 = PolarPoint(pt37, 3.92699082, 0.5657 * dblR)
                    objLine = New Line(pt37, pt38)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' Vertical lines pt33 to pt37 and pt34 to pt38 close the inner bands of the
                    ' right part.
                    objLine = New Line(pt33, pt37)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt34, pt38)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                        .ColorIndex = 50
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    ' The three joining lines bind the parts: pt27 to pt34 is the lower edge at y
                    ' = -1.6 * dblR across the origin, and pt14 to pt26 and pt9 to pt38 link the
                    ' upward part's walls to the left and right parts.
                    objLine = New Line(pt27, pt34)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt14, pt26)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                    End With
                    objBlkTblRec.AppendEntity(objLine)
                    objLine = New Line(pt9, pt38)
                    With objLine
                        .SetDatabaseDefaults(acCurDb)
                    End With
                    objBlkTblRec.AppendEntity(objLine)

                    ' References to this definition cannot be exploded, so the lines stay bound to
                    ' the reference that carries the XData.
                    .Explodable = False ' OBAVEZNO
                End With
                ' The record joins the block table first and is then registered with the
                ' transaction, so an abort also removes it.
                objBlkTbl.Add(objBlkTblRec)
                objTrans.AddNewlyCreatedDBObject(objBlkTblRec, True)
                ' EVO POČETKA KOPIRANJA------------------------------------------
                Dim blkObjId As ObjectId
                ' Looks up the id of the record just added, by the name set above.
                blkObjId = objBlkTbl(objBlkTblRec.Name)  ' dobijem njen Object Id
                Dim blkObjRef As New BlockReference(objPtStart, blkObjId)
                ' Reset before the drag so that a value of 1 left over from an earlier call cannot
                ' trigger insertion.
                identifikator = 0
                ' The rotation is set before the drag so the preview already shows the final
                ' orientation.
                blkObjRef.Rotation = dbRot
                Dim ent As New insertBlock(blkObjRef)
                ' Editor.Drag runs the interactive placement through the insertBlock wrapper; the
                ' code then reads the result only from identifikator.
                acDoc.Editor.Drag(ent)
                ' Only the value 1 leads to insertion; any other value disposes the reference, and
                ' the transaction, left uncommitted, aborts when the Using block ends.
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    ' XData naming an application that is not in the RegApp table cannot be
                    ' assigned, so "ISSObjekt" is registered here when missing.
                    acRegAppTbl = objTrans.GetObject(acCurDb.RegAppTableId,
                                        OpenMode.ForRead)
                    ' Provera da li postoji registarska aplikacija - ako ne postoji onda se kreira
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        objTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' OVO JE XADATA BLOKA NA KOJI CE OVAJ BITI PRIKACEN
                    Dim dn As String
                    ' dn defaults to strdn and is relabelled only for the listed sizes when
                    ' Mat_kan is "SML" or "As"; for example "110/75" becomes "100/80" with "SML"
                    ' and "100/70" with "As", and any other size or material keeps the input
                    ' unchanged.
                    dn = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        dn = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        dn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        dn = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        dn = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        dn = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        dn = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        dn = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        dn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        dn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        dn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        dn = "200/150"
                    End If
                    '///////////////////////////
                    If strdn = "50/50" And Mat_kan = "As" Then
                        dn = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        dn = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        dn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        dn = "150/150"
                    End If
                    If strdn = "50/32" And Mat_kan = "As" Then
                        dn = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        dn = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        dn = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        dn = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        dn = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        dn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        dn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        dn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        dn = "200/150"
                    End If
                    ' With 110/75, x1 = 3.75 + (4.4 - kfb1) * 3.4375 * kf1 + 1.375, and y1 = 8.25
                    ' * kf1 + 1.375. x2 and y2 repeat x1 and y1. x3 = 6.4375 + 10.3125 * kf2 and
                    ' y3 = 5.625 * kf2 + 0.9375.
                    Dim x1 As Double = 1.6 * dblRmanji + (4.4 - kfb1) * dblR * kf1 + 0.4 * dblR
                    Dim y1 As Double = 2.4 * dblR * kf1 + 0.4 * dblR
                    Dim x2 As Double = 1.6 * dblRmanji + (4.4 - kfb1) * dblR * kf1 + 0.4 * dblR
                    Dim y2 As Double = 2.4 * dblR * kf1 + 0.4 * dblR
                    Dim x3 As Double = 1.6 * dblR + 4.4 * dblRmanji * kf2 + 0.4 * dblRmanji
                    Dim y3 As Double = 2.4 * dblRmanji * kf2 + 0.4 * dblRmanji

                    ' The buffer holds 16 entries at indices 0 to 15; the application name must
                    ' come first so the entries that follow belong to "ISSObjekt".
                    Dim eb(15) As TypedValue ' Definisanje bafera z erezultva
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)  ' ime aplikacije ako se definise podatak u nizu
                    ' Double.ToString uses the current culture, so the decimal separator in these
                    ' "x;y" strings follows the system settings.
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x1.ToString + ";" + y1.ToString), 1)  ' tipa 1000 dužina do 255 karakterva 'X, Y, Z. kao jedan string ako postoji
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 2)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 3)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x2.ToString + ";" + y2.ToString), 4)  ' tipa 1000 dužina do 255 karakterva 'X, Y, Z. kao jedan string ako postoji
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 5)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x3.ToString + ";" + y3.ToString), 6)
                    ' The size label is stored with a "DN " prefix, for example "DN 100/80".
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " + dn), 7)
                    ' Tip_kan, Mat_kan and Pro_kan are module-level values copied as text at the
                    ' moment of insertion.
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), 11) ' U SLUSAJU PROTOKOLA RADI
                    ' Each entry's meaning is fixed only by its index, so inserting or removing
                    ' one shifts every later entry.
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb901_"), 12)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(eb)
                    ' The XData is attached before the reference joins the database.
                    blkObjRef.XData = rb
                    ' Keeps the X and Y reached in the drag and forces Z to 0, so the reference
                    ' lies in the XY plane.
                    blkObjRef.Position = New Point3d(blkObjRef.Position.X, blkObjRef.Position.Y, 0)
                    Dim acBlkTblRec As BlockTableRecord
                    ' Model space is opened for write to receive the reference; its Origin is set
                    ' to the zero point only on this path.
                    acBlkTblRec = objTrans.GetObject(objBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acBlkTblRec.Origin = objPtStart
                    acBlkTblRec.AppendEntity(blkObjRef)
                    ' Registering the reference with the transaction makes Commit keep it and an
                    ' abort remove it.
                    objTrans.AddNewlyCreatedDBObject(blkObjRef, True)
                    acRegAppTbl.Dispose()
                    ' Commit keeps the registered application, the new definition and the placed
                    ' reference together.
                    objTrans.Commit()
                    objTrans.Dispose()
                Else
                    ' The reference was never added to the database, so disposing it is the only
                    ' cleanup; the uncommitted transaction then aborts and also drops the
                    ' definition built above.
                    blkObjRef.Dispose()
                End If

            Else
                ' OVO JE POČETAK LEPLJENJA BLOKA--------------------------
                Dim blockName As String
                ' The name is rebuilt from the same parts as the existence check, so the lookup
                ' below finds the definition built in an earlier call.
                blockName = "ISSOb901_REAL" & imeLejera & strDN_blok
                Dim blkObjId As ObjectId
                blkObjId = objBlkTbl(blockName)  ' dobijem njen Object Id
                Dim blkObjRef As New BlockReference(objPtStart, blkObjId)

                ' From here the steps match the creation path: reset, rotate, drag, and on
                ' acceptance register, label and append.
                identifikator = 0
                blkObjRef.Rotation = dbRot
                Dim ent As New insertBlock(blkObjRef)
                acDoc.Editor.Drag(ent)
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = objTrans.GetObject(acCurDb.RegAppTableId,
                                    OpenMode.ForRead)
                    ' Provera da li postoji registarska aplikacija - ako ne postoji onda se kreira
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        objTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' OVO JE XADATA BLOKA NA KOJI CE OVAJ BITI PRIKACEN
                    Dim dn As String
                    ' Same relabelling as in the creation path: only "SML" and "As" with the
                    ' listed sizes change dn.
                    dn = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        dn = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        dn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        dn = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        dn = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        dn = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        dn = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        dn = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        dn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        dn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        dn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        dn = "200/150"
                    End If
                    '///////////////////////////////////////
                    If strdn = "50/50" And Mat_kan = "As" Then
                        dn = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        dn = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        dn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        dn = "150/150"
                    End If
                    If strdn = "50/32" And Mat_kan = "As" Then
                        dn = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        dn = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        dn = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        dn = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        dn = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        dn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        dn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        dn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        dn = "200/150"
                    End If

                    ' These values come from the current dblR, dblRmanji, kf1, kf2 and kfb1, not
                    ' from the reused definition, so they can differ from the geometry if the
                    ' factors changed since it was built.
                    Dim x1 As Double = 1.6 * dblRmanji + (4.4 - kfb1) * dblR * kf1 + 0.4 * dblR
                    Dim y1 As Double = 2.4 * dblR * kf1 + 0.4 * dblR
                    Dim x2 As Double = 1.6 * dblRmanji + (4.4 - kfb1) * dblR * kf1 + 0.4 * dblR
                    Dim y2 As Double = 2.4 * dblR * kf1 + 0.4 * dblR
                    Dim x3 As Double = 1.6 * dblR + 4.4 * dblRmanji * kf2 + 0.4 * dblRmanji
                    Dim y3 As Double = 2.4 * dblRmanji * kf2 + 0.4 * dblRmanji

                    ' Same 16-entry layout as in the creation path, so both paths produce XData
                    ' with identical positions.
                    Dim eb(15) As TypedValue ' Definisanje bafera z erezultva
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)  ' ime aplikacije ako se definise podatak u nizu
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x1.ToString + ";" + y1.ToString), 1)  ' tipa 1000 dužina do 255 karakterva 'X, Y, Z. kao jedan string ako postoji
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 2)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 3)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x2.ToString + ";" + y2.ToString), 4)  ' tipa 1000 dužina do 255 karakterva 'X, Y, Z. kao jedan string ako postoji
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 5)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x3.ToString + ";" + y3.ToString), 6)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " + dn), 7)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), 11) ' U SLUSAJU PROTOKOLA RADI
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb901_"), 12)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    eb.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(eb)
                    blkObjRef.XData = rb
                    ' Z is forced to 0 as in the creation path.
                    blkObjRef.Position = New Point3d(blkObjRef.Position.X, blkObjRef.Position.Y, 0)

                    Dim acBlkTblRec As BlockTableRecord
                    ' Unlike the creation path, the model space Origin is left unchanged here.
                    acBlkTblRec = objTrans.GetObject(objBlkTbl(BlockTableRecord.ModelSpace),
                                                        OpenMode.ForWrite)
                    acBlkTblRec.AppendEntity(blkObjRef)
                    objTrans.AddNewlyCreatedDBObject(blkObjRef, True)
                    acRegAppTbl.Dispose()
                    ' Commit keeps the registered application and the new reference; the reused
                    ' definition itself is not modified.
                    objTrans.Commit()
                    objTrans.Dispose()
                Else
                    ' Disposing the unused reference and leaving the transaction uncommitted leave
                    ' the drawing as it was before the call.
                    blkObjRef.Dispose()
                End If
            End If
        End Using
    End Sub
End Module
