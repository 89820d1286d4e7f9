' Builds, once per name, a non-explodable block of line segments sized from a larger and a smaller
' DN value, then lets the user drag a rotated reference of it into model space with the
' insertBlock jig. Both paths run in one transaction. The definition is created or looked up, and
' the reference is dragged. Only when the module-level identifikator reads 1 after the drag is the
' reference tagged with ISSObjekt extended data, put on layer strLejer and committed. Geometry and
' stored dimensions depend on module-level factors (kf1, kf2, kfb1, kDNveci, kDNmanji) and on
' Mat_kan, so those must be set before the call. A cancelled drag leaves the transaction
' uncommitted, which rolls back everything it added.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' strdn must hold two sizes separated by "/", e.g. "110/75". decDNveci and decDNmanji are the
    ''' matching numbers that drive all lengths. dbRot becomes the reference's rotation, which the
    ''' platform reads in radians. imeLejera only takes part in the block name, while the layer
    ''' comes from the module-level strLejer.
    ''' </summary>
    Sub ReverseBranche90(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, strTocka As String, imeLejera As String)
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' A string without "/" yields a one-element array, and the concatenation of the two parts
        ' below then throws IndexOutOfRangeException.
        Dim strDn_dve() As String = strdn.Split("/"c)
        Dim Nazivdn1 As String
        Dim dblkDN_veci As Double
        Dim dblckDN_manji As Double
        Dim dblVeliki As Double
        Const nazivbloka As String = "ISSOb901_"
        Dim strIme As String
        Dim objID As ObjectId
        Dim Blokk As BlockReference
        Dim insertJig As insertBlock
        Dim dbl1, dbl2, dbl3, dbl4, dbl5, dbl6 As Double
        Dim tacka As Point3d

        ' VB's "/" is floating-point division even on Integers, so 110 gives 3.4375 and 75 gives
        ' 2.34375, not truncated values. Every segment length in the definition is a multiple of
        ' one of these two scales.
        dblkDN_veci = (decDNveci) / 32
        dblVeliki = decDNveci / decDNmanji
        dblckDN_manji = (decDNmanji) / 32
        ' The slash is dropped for the block name, so "110/75" becomes "11075".
        Nazivdn1 = strDn_dve(0) & strDn_dve(1)
        ' The origin serves as the base point of the block definition and as the reference's
        ' starting position before the jig moves it.
        tacka = New Point3d(0, 0, 0)

        Using trans1 = db.TransactionManager.StartTransaction
            Dim btrecord As BlockTableRecord


            Dim tablicach As BlockTable = trans1.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim pt1, pt2, pt3, pt4, pt5, pt6, pt7, pt8, pt9, pt10 As Point3d, Line1 As Line
            Dim pt11, pt12, pt13, pt14, pt15, pt16, pt17, pt18, pt19, pt20 As Point3d
            Dim pt21, pt22, pt23, pt24, pt25, pt26, pt27, pt28, pt29, pt30 As Point3d
            Dim pt31, pt32, pt33, pt34, pt35, pt36, pt37, pt38, pt39, pt40 As Point3d
            Dim pt41, pt42, pt43 As Point3d

            ' The definition name combines prefix, "REAL", imeLejera and the joined sizes, e.g.
            ' "ISSOb901_REAL" & imeLejera & "11075". If the name exists, the stored geometry is
            ' reused as-is, so later changes to the kf factors affect only the extended data, not
            ' the drawing.
            If tablicach.Has(nazivbloka & "REAL" & imeLejera & Nazivdn1) = False Then
                ' The table was opened ForRead above, and Add needs it open for write.
                tablicach.UpgradeOpen()
                btrecord = New BlockTableRecord()
                btrecord.Name = nazivbloka & "REAL" & imeLejera & Nazivdn1
                btrecord.Explodable = False
                tablicach.Add(btrecord)
                ' Registering the new record with the transaction lets the commit keep it and an
                ' uncommitted end discard it.
                trans1.AddNewlyCreatedDBObject(btrecord, True)

                ' Each point is PolarPoint of a base point, an angle and a distance. The angles
                ' are multiples of π/4 written as decimals: 1.57079633 is π/2, 3.14159265 is π,
                ' 4.71238898 is 3π/2, 3.92699082 is 5π/4 and 5.49778714 is 7π/4. This first group
                ' starts from 1.6 times the larger scale along π/2.
                pt1 = PolarPoint(tacka, 1.57079633, 1.6 * dblkDN_veci)
                ' With 110/75, kf2 = 1, pt1 lies 5.5 from the origin and pt2 a further 4.4·2.34375
                ' + 0.4·2.34375 = 11.25, i.e. 16.75 in total, the same value stored later as dbl5.
                pt2 = PolarPoint(pt1, 1.57079633, (4.4 * dblckDN_manji * kf2) + (0.4 * dblckDN_manji))
                ' pt3 goes 2.3 scale units one way and pt4 4.6 back, so the pt3–pt4 segment is
                ' centred on pt2.
                pt3 = PolarPoint(pt2, 0, 2.3 * dblckDN_manji)
                pt4 = PolarPoint(pt3, 3.14159265, 4.6 * dblckDN_manji)
                ' Two mirrored side profiles hang from the ends of that segment. pt5 to pt9 step
                ' 0.4·kf2 along 3π/2, 0.3 across, 2·kf2, then diagonally, then 2·kf2. pt10 to pt14
                ' repeat this with angle 0 instead of π and 7π/4 instead of 5π/4.
                pt5 = PolarPoint(pt3, 4.71238898, 0.4 * dblckDN_manji * kf2)
                pt6 = PolarPoint(pt5, 3.14159265, 0.3 * dblckDN_manji)
                pt7 = PolarPoint(pt6, 4.71238898, 2 * dblckDN_manji * kf2)
                pt8 = PolarPoint(pt7, 3.92699082, 0.5657 * dblckDN_manji)
                pt9 = PolarPoint(pt8, 4.71238898, 2 * dblckDN_manji * kf2)
                pt10 = PolarPoint(pt4, 4.71238898, 0.4 * dblckDN_manji * kf2)
                pt11 = PolarPoint(pt10, 0, 0.3 * dblckDN_manji)
                pt12 = PolarPoint(pt11, 4.71238898, 2 * dblckDN_manji * kf2)
                pt13 = PolarPoint(pt12, 5.49778714, 0.5657 * dblckDN_manji)
                pt14 = PolarPoint(pt13, 4.71238898, 2 * dblckDN_manji * kf2)

                ' Every segment follows the same four steps: create the line, apply database
                ' defaults, append it to the new definition and register it with the transaction
                ' so it is committed or rolled back with the definition.
                Line1 = New Line(pt3, pt4)
                ' Defaults are applied before ColorIndex so the explicit color 50 is not
                ' overwritten by the current color.
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt3, pt5)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)


                Line1 = New Line(pt4, pt10)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt5, pt10)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt6, pt7)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt11, pt12)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt7, pt8)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt12, pt13)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' These cross segments (pt7–pt12, pt8–pt13) join the two mirrored profiles of this
                ' group.
                Line1 = New Line(pt7, pt12)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt8, pt13)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' This segment and pt13–pt14 get no ColorIndex, so they keep the color
                ' SetDatabaseDefaults gave them, unlike the color-50 segments around them.
                Line1 = New Line(pt8, pt9)
                Line1.SetDatabaseDefaults(db)
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt13, pt14)
                Line1.SetDatabaseDefaults(db)
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' The left end lies at distance D along π, where D = 1.6·kDNmanji + (4.4 −
                ' kfb1)·kDNveci·kf1 + 0.4 times the larger scale. It uses the module-level
                ' kDNmanji and kDNveci rather than the local scales. pt21 and pt22 span 3.2
                ' larger-scale units centred on pt20.
                pt20 = PolarPoint(tacka, 3.14159265, (1.6 * kDNmanji) + ((4.4 - kfb1) * kDNveci * kf1) + (0.4 * dblkDN_veci))
                pt21 = PolarPoint(pt20, 4.71238898, 1.6 * dblkDN_veci)
                pt22 = PolarPoint(pt21, 1.57079633, 3.2 * dblkDN_veci)

                Line1 = New Line(pt21, pt22)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' The lower profile of the left end steps back toward the origin: diagonal along
                ' 7π/4, 2·kf1 along 0, 0.3 along 3π/2, then 0.4·kf1 along 0. Its lengths all use
                ' the larger scale.
                pt23 = PolarPoint(pt21, 5.49778714, 0.5657 * dblkDN_veci)

                Line1 = New Line(pt21, pt23)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt24 = PolarPoint(pt23, 0, 2 * dblkDN_veci * kf1)

                Line1 = New Line(pt23, pt24)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt25 = PolarPoint(pt24, 4.71238898, 0.3 * dblkDN_veci)

                Line1 = New Line(pt24, pt25)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt26 = PolarPoint(pt25, 0, 0.4 * dblkDN_veci * kf1)

                Line1 = New Line(pt25, pt26)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' The upper profile mirrors the lower one from pt22, using π/4 for the diagonal
                ' and π/2 for the 0.3 step.
                pt27 = PolarPoint(pt22, 0.78539816, 0.5657 * dblkDN_veci)

                Line1 = New Line(pt22, pt27)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt28 = PolarPoint(pt27, 0, 2 * dblkDN_veci * kf1)

                Line1 = New Line(pt27, pt28)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt29 = PolarPoint(pt28, 1.57079633, 0.3 * dblkDN_veci)

                Line1 = New Line(pt28, pt29)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt30 = PolarPoint(pt29, 0, 0.4 * dblkDN_veci * kf1)

                Line1 = New Line(pt29, pt30)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' The three vertical segments pt25–pt29, pt23–pt27 and pt26–pt30 close the bands
                ' between the lower and upper profiles.
                Line1 = New Line(pt25, pt29)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt23, pt27)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt26, pt30)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' pt31 sits 0.7 scale units inward from the upper profile's end and pt32 0.7
                ' inward from the lower one. The connecting lines at the end of the definition
                ' start from these points.
                pt31 = PolarPoint(pt30, 4.71238898, 0.7 * dblkDN_veci)
                pt32 = PolarPoint(pt26, 1.57079633, 0.7 * dblkDN_veci)

                ' The right end mirrors the left at the same distance D along angle 0. Its end
                ' segment is 4.6 larger-scale units long (2.3 each side of pt33) instead of 3.2,
                ' and its profiles run back along π.
                pt33 = PolarPoint(tacka, 0, (1.6 * kDNmanji) + ((4.4 - kfb1) * kDNveci * kf1) + (0.4 * dblkDN_veci))
                pt34 = PolarPoint(pt33, 4.71238898, 2.3 * dblkDN_veci)
                pt35 = PolarPoint(pt34, 1.57079633, 4.6 * dblkDN_veci)

                Line1 = New Line(pt34, pt35)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' Lower profile of the right end: 0.4·kf1 along π, 0.3 along π/2, 2·kf1 along π,
                ' then a diagonal along 3π/4 ending at pt39.
                pt36 = PolarPoint(pt34, 3.14159265, 0.4 * dblkDN_veci * kf1)

                Line1 = New Line(pt34, pt36)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt37 = PolarPoint(pt36, 1.57079633, 0.3 * dblkDN_veci)

                Line1 = New Line(pt36, pt37)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt38 = PolarPoint(pt37, 3.14159265, 2 * dblkDN_veci * kf1)

                Line1 = New Line(pt37, pt38)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt39 = PolarPoint(pt38, 2.35619449, 0.5657 * dblkDN_veci)

                Line1 = New Line(pt38, pt39)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' Upper profile of the right end from pt35: 0.4·kf1 along π, 0.3 along 3π/2, 2·kf1
                ' along π, then a diagonal along 5π/4 ending at pt43.
                pt40 = PolarPoint(pt35, 3.14159265, 0.4 * dblkDN_veci * kf1)

                Line1 = New Line(pt35, pt40)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt41 = PolarPoint(pt40, 4.71238898, 0.3 * dblkDN_veci)

                ' Joins the two profiles of the right end across, the counterpart of pt25–pt29 on
                ' the left.
                Line1 = New Line(pt40, pt36)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt42 = PolarPoint(pt41, 3.14159265, 2 * dblkDN_veci * kf1)

                Line1 = New Line(pt41, pt42)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                pt43 = PolarPoint(pt42, 3.92699082, 0.5657 * dblkDN_veci)

                Line1 = New Line(pt42, pt43)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt38, pt42)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt39, pt43)
                Line1.SetDatabaseDefaults(db)
                Line1.ColorIndex = 50
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' The last three segments connect the three groups: pt32–pt39 runs from left to
                ' right, and pt14–pt31 and pt9–pt43 link the first group to the left and right
                ' ends. They keep the default color.
                Line1 = New Line(pt32, pt39)
                Line1.SetDatabaseDefaults(db)
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt14, pt31)
                Line1.SetDatabaseDefaults(db)
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                Line1 = New Line(pt9, pt43)
                Line1.SetDatabaseDefaults(db)
                btrecord.AppendEntity(Line1)
                trans1.AddNewlyCreatedDBObject(Line1, True)

                ' Looking the new record up by name yields its ObjectId, since it was added to the
                ' table above.
                objID = tablicach(btrecord.Name)
                Blokk = New BlockReference(tacka, objID)

                ' identifikator is reset before the drag, so only a value set during this drag
                ' decides below whether the reference is kept. 1 means it is kept; anything else
                ' discards it.
                identifikator = 0
                Blokk.Rotation = dbRot

                ' Drag hands the reference to the insertBlock jig and returns once the user
                ' finishes or cancels.
                insertJig = New insertBlock(Blokk)
                doc.Editor.Drag(insertJig)
                If identifikator = 1 Then
                    ' Extended data may only carry an application name that exists in the
                    ' RegAppTable, so "ISSObjekt" is added on first use, with UpgradeOpen because
                    ' the table was opened ForRead.
                    Dim RegAppTable1 As RegAppTable = trans1.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    Dim strNaz As String
                    Dim xData As ResultBuffer
                    If Not RegAppTable1.Has("ISSObjekt") Then
                        RegAppTable1.UpgradeOpen()
                        Dim RagAppTableRecord1 As New RegAppTableRecord()
                        RagAppTableRecord1.Name = "ISSObjekt"
                        RegAppTable1.Add(RagAppTableRecord1)
                        trans1.AddNewlyCreatedDBObject(RagAppTableRecord1, True)
                    End If

                    ' The label defaults to strdn and is remapped only for the listed sizes with
                    ' Mat_kan exactly "SML" or "As" (case-sensitive). Each If compares with a
                    ' different literal, so at most one fires. E.g. "110/75" gives "100/80" for
                    ' SML, "100/70" for As and stays "110/75" for any other material.
                    strNaz = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then strNaz = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strNaz = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strNaz = "150/150"

                    If strdn = "75/50" And Mat_kan = "SML" Then strNaz = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strNaz = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strNaz = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strNaz = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strNaz = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strNaz = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strNaz = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strNaz = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then strNaz = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strNaz = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strNaz = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strNaz = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then strNaz = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strNaz = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strNaz = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strNaz = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strNaz = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strNaz = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strNaz = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strNaz = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strNaz = "200/150"


                    '_____________________________________________________________

                    dbl1 = (1.6 * dblckDN_manji) + ((4.4 - kfb1) * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    ' dbl1 (above) and dbl3 are the same value, as are dbl2 and dbl4. dbl1 equals
                    ' the end distance D when kDNmanji and kDNveci match the local scales. With
                    ' 110/75, kf1 = 1 and kfb1 = 0: dbl1 = 3.75 + 15.125 + 1.375 = 20.25 and dbl2
                    ' = 2.8·3.4375 = 9.625.
                    dbl2 = (2.4 * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    dbl3 = (1.6 * dblckDN_manji) + ((4.4 - kfb1) * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    dbl4 = (2.4 * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    ' dbl5 is the pt2 distance from the origin (16.75 in the 110/75 example with
                    ' kf2 = 1). dbl6 = 2.8·2.34375 = 6.5625 there.
                    dbl5 = 1.6 * dblkDN_veci + 4.4 * dblckDN_manji * kf2 + (0.4 * dblckDN_manji)
                    dbl6 = 2.4 * dblckDN_manji * kf2 + (0.4 * dblckDN_manji)

                    ' Sixteen entries in fixed positions: the application name, then fifteen
                    ' strings. These are the "a;b" pairs in slots 1, 4 and 6 with "0;0" in 2, 3
                    ' and 5, the "DN" label, Tip_kan, Mat_kan, Pro_kan, "R90", the name prefix,
                    ' "0" and two "IssObjekt" values. Reordering changes what each slot holds.
                    ' Double.ToString follows the current culture, so the decimal separator inside
                    ' each pair depends on system settings.
                    Dim typedValues() As TypedValue = _
                    New TypedValue(15) { _
                       New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, (dbl1.ToString + ";" + dbl2.ToString)), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, (dbl3.ToString + ";" + dbl4.ToString)), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, (dbl5.ToString + ";" + dbl6.ToString)), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & strNaz), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb901_"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt")}
                    xData = New ResultBuffer(typedValues)
                    Blokk.XData = xData

                    ' The jig may leave a nonzero Z, and this flattens the insertion point onto Z
                    ' = 0 while keeping the chosen X and Y.
                    Blokk.Position = New Point3d(Blokk.Position.X, Blokk.Position.Y, 0)
                    ' SetDatabaseDefaults resets layer, color and similar properties to the
                    ' current settings, so the layer must be assigned after it or strLejer would
                    ' be lost.
                    Blokk.SetDatabaseDefaults(db)
                    Blokk.Layer = strLejer

                    ' Model space is opened for write only now, once the drag has been accepted.
                    Dim spaceRecord As BlockTableRecord = trans1.GetObject(tablicach(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    spaceRecord.Origin = tacka
                    spaceRecord.AppendEntity(Blokk)
                    trans1.AddNewlyCreatedDBObject(Blokk, True)
                    RegAppTable1.Dispose()

                    ' One commit makes the new definition, any new application record and the
                    ' placed reference permanent together.
                    trans1.Commit()
                    trans1.Dispose()
                Else
                    ' The reference was never added to the database, so it is disposed here.
                    ' Because the transaction then ends uncommitted, the newly built definition is
                    ' rolled back as well and will be rebuilt on the next call.
                    Blokk.Dispose()
                End If
            Else
                ' The same name formula as above finds the existing definition, whose geometry is
                ' reused without redrawing.
                strIme = nazivbloka & "REAL" & imeLejera & Nazivdn1
                objID = tablicach(strIme)

                Blokk = New BlockReference(tacka, objID)
                ' Same reset-then-drag protocol as the first path: only a 1 set during this drag
                ' keeps the reference.
                identifikator = 0
                Blokk.Rotation = dbRot

                insertJig = New insertBlock(Blokk)
                doc.Editor.Drag(insertJig)
                If identifikator = 1 Then
                    ' Registration of "ISSObjekt" is repeated here because a file may contain the
                    ' block definition without the application record.
                    Dim RegAppTable1 As RegAppTable = trans1.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    Dim strNaz As String
                    Dim xData As ResultBuffer
                    If Not RegAppTable1.Has("ISSObjekt") Then
                        RegAppTable1.UpgradeOpen()
                        Dim RagAppTableRecord1 As New RegAppTableRecord()
                        RagAppTableRecord1.Name = "ISSObjekt"
                        RegAppTable1.Add(RagAppTableRecord1)
                        trans1.AddNewlyCreatedDBObject(RagAppTableRecord1, True)
                    End If

                    ' This mapping duplicates the one in the first path, so any size or material
                    ' added there must be added here too.
                    strNaz = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then strNaz = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then strNaz = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then strNaz = "150/150"

                    If strdn = "75/50" And Mat_kan = "SML" Then strNaz = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then strNaz = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then strNaz = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then strNaz = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then strNaz = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then strNaz = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then strNaz = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then strNaz = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then strNaz = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then strNaz = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then strNaz = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then strNaz = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then strNaz = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then strNaz = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then strNaz = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then strNaz = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then strNaz = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then strNaz = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then strNaz = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then strNaz = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then strNaz = "200/150"


                    '_____________________________________________________________

                    dbl1 = (1.6 * dblckDN_manji) + ((4.4 - kfb1) * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    ' Same values as in the first path, computed from the current kf factors even
                    ' though the reused geometry may have been drawn with other ones.
                    dbl2 = (2.4 * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    dbl3 = (1.6 * dblckDN_manji) + ((4.4 - kfb1) * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    dbl4 = (2.4 * dblkDN_veci * kf1) + (0.4 * dblkDN_veci)
                    dbl5 = 1.6 * dblkDN_veci + 4.4 * dblckDN_manji * kf2 + (0.4 * dblckDN_manji)
                    dbl6 = 2.4 * dblckDN_manji * kf2 + (0.4 * dblckDN_manji)

                    Dim typedValues() As TypedValue = _
                    New TypedValue(15) { _
                       New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, (dbl1.ToString + ";" + dbl2.ToString)), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, (dbl3.ToString + ";" + dbl4.ToString)), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, (dbl5.ToString + ";" + dbl6.ToString)), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & strNaz), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb901_"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), _
                       New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt")}
                    xData = New ResultBuffer(typedValues)
                    Blokk.XData = xData


                    ' Same order as before: flatten Z, apply defaults, then set strLejer so the
                    ' defaults cannot override it.
                    Blokk.Position = New Point3d(Blokk.Position.X, Blokk.Position.Y, 0)
                    Blokk.SetDatabaseDefaults(db)
                    Blokk.Layer = strLejer

                    Dim spaceRecord As BlockTableRecord = trans1.GetObject(tablicach(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    spaceRecord.AppendEntity(Blokk)
                    trans1.AddNewlyCreatedDBObject(Blokk, True)
                    RegAppTable1.Dispose()

                    ' Committing here adds only the reference and, on first use, the application
                    ' record, since the definition already existed.
                    trans1.Commit()
                    trans1.Dispose()
                Else
                    ' A cancelled drag here leaves the drawing unchanged: the unused reference is
                    ' disposed and the transaction ends without a commit.
                    Blokk.Dispose()
                End If
            End If

        End Using


    End Sub

End Module
