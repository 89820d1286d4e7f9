' Builds a block of Line entities whose size follows a pair of diameters, inserts one reference to
' it into model space, and tags that reference with a 16-entry XData list. The sizes come from the
' diameter pair passed in plus kf1, kf2, kfb1, kfb2 and Mat_kan, which are module fields. kf3 and
' kf4 are module fields that are assigned here before they are used. The block definition is built
' only when its name is missing from the block table; otherwise the existing definition is reused
' and only a new reference is added. Everything runs in one transaction, which each branch commits
' at its end.
Imports ZwSoft.ZwCAD
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' strdn must contain at least one '/' (for example "110/50") or strdnparts(1) throws.
    ''' decDNveci and decDNmanji are matched as a pair against the coefficient table below, dbRot
    ''' becomes the rotation of the reference, and imeLejera becomes part of the block name.
    ''' </summary>
    Public Sub Branche45forBrancheElbow(strdn As String, decDNveci As Integer, decDNmanji As Integer,
                                  dbRot As Double, strTocka As String,
                                  ByVal imeLejera As String)

        Dim currentdoc As Database
        currentdoc = Application.DocumentManager.MdiActiveDocument.Database

        Dim strdnparts() As String
        strdnparts = strdn.Split(CChar("/"))
        Dim strDNBlok As String
        ' The block-name suffix is the first two slash-separated fields joined without the slash,
        ' so "110/50" gives "11050"; any text after a second slash is dropped.
        strDNBlok = strdnparts(0) & strdnparts(1)
        ' kf3 and kf4 are reset on every call. A diameter pair that is not in the table therefore
        ' leaves both at 0 instead of keeping the values from a previous call.
        kf3 = 0.0#
        kf4 = 0.0#

        ' Only exact pairs match. Equal pairs set kf4 alone and leave kf3 at 0, while the reducing
        ' pairs further down set both. Every If is tested even after a match, but no pair appears
        ' twice, so at most one assignment takes effect.
        If decDNveci = 32 And decDNmanji = 32 Then kf4 = 9.0241
        If decDNveci = 50 And decDNmanji = 50 Then kf4 = 11.3171
        If decDNveci = 75 And decDNmanji = 75 Then kf4 = 16.0675
        If decDNveci = 110 And decDNmanji = 110 Then kf4 = 22.025
        If decDNveci = 125 And decDNmanji = 125 Then kf4 = 25.0284
        If decDNveci = 160 And decDNmanji = 160 Then kf4 = 32.0364
        If decDNveci = 200 And decDNmanji = 200 Then kf4 = 40.0455
        If decDNveci = 250 And decDNmanji = 250 Then kf4 = 50.0569
        ' In a single-line If, every statement after Then belongs to the condition, so kf3 changes
        ' only together with kf4. kf3 offsets point1 below, and it is passed with kf4 to
        ' racunanje_branche45_S; kf4 is used only in that call.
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

        Dim faktor_rasti As Double
        Dim faktor_smanji As Double
        Dim faktorsmanji As Double
        ' VB's / operator divides in floating point even for Integer operands. For 110/50 this
        ' gives faktor_rasti = 110/32 = 3.4375 and faktor_smanji = 50/32 = 1.5625. Both factors
        ' scale the geometry relative to size 32, where each of them is 1.
        faktor_rasti = decDNveci / 32
        faktorsmanji = decDNveci / decDNmanji
        faktor_smanji = decDNmanji / 32

        Dim centarLeptira As Geometry.Point3d
        Dim point1 As Geometry.Point3d
        Dim point2 As Geometry.Point3d
        Dim point3 As Geometry.Point3d
        Dim point5 As Geometry.Point3d
        Dim point6 As Geometry.Point3d
        Dim point7 As Geometry.Point3d
        Dim point8 As Geometry.Point3d
        Dim point9 As Geometry.Point3d
        Dim point10 As Geometry.Point3d
        Dim point11 As Geometry.Point3d
        Dim point12 As Geometry.Point3d
        Dim point13 As Geometry.Point3d
        Dim point14 As Geometry.Point3d
        Dim point15 As Geometry.Point3d
        Dim point16 As Geometry.Point3d
        Dim point17 As Geometry.Point3d
        Dim point18 As Geometry.Point3d
        Dim point19 As Geometry.Point3d
        Dim point20 As Geometry.Point3d
        Dim point21 As Geometry.Point3d
        Dim point22 As Geometry.Point3d
        Dim point23 As Geometry.Point3d
        Dim point24 As Geometry.Point3d
        Dim point25 As Geometry.Point3d
        Dim point26 As Geometry.Point3d
        Dim point27 As Geometry.Point3d
        Dim point28 As Geometry.Point3d
        ' All block geometry is laid out relative to this origin point, and the new-block branch
        ' also assigns it to model space's Origin.
        Dim pointTacka As New Geometry.Point3d(0, 0, 0)

        Dim point29 As Geometry.Point3d
        Dim point30 As Geometry.Point3d
        Dim point31 As Geometry.Point3d
        Dim point32 As Geometry.Point3d
        Dim point33 As Geometry.Point3d
        Dim point34 As Geometry.Point3d
        Dim point35 As Geometry.Point3d
        Dim point36 As Geometry.Point3d
        Dim point37 As Geometry.Point3d
        Dim point38 As Geometry.Point3d
        Dim point39 As Geometry.Point3d
        Dim point40 As Geometry.Point3d
        Dim point41 As Geometry.Point3d

        ' The insertion point is derived from the module fields centralna_tocka, rotacija (turned
        ' by π) and udaljenost5. It is computed before the transaction so that both branches use
        ' the same point.
        centarLeptira = PolarPoint(centralna_tocka, rotacija + 3.14159265, udaljenost5)

        ' If anything throws before Commit, disposing the uncommitted transaction at End Using
        ' discards everything either branch added.
        Using currentTransaction As Transaction = currentdoc.TransactionManager.StartTransaction

            Dim bt As BlockTable
            ' The block table is opened only for read; UpgradeOpen runs only when a new definition
            ' has to be added.
            bt = currentTransaction.GetObject(currentdoc.BlockTableId, OpenMode.ForRead)

            ' Definitions are cached by name, and the name depends only on imeLejera and strdn.
            ' The first call builds the geometry and later calls reuse it unchanged, even if kf1,
            ' kf2 or kfb values differ. Edits to the geometry below therefore do not reach
            ' drawings that already contain a definition with that name.
            If bt.Has("MELREMEXOb45_REAL" & imeLejera & strDNBlok) = False Then
                bt.UpgradeOpen()
                '**************************************************
                Dim btr As New BlockTableRecord
                btr.Name = "MELREMEXOb45_REAL" & imeLejera & strDNBlok
                ' With Explodable set to False, references to this block cannot be exploded into
                ' loose lines.
                btr.Explodable = False
                bt.Add(btr)
                ' The record is added to the table and registered before any entity is appended to
                ' it. The integer 1 converts to True here.
                currentTransaction.AddNewlyCreatedDBObject(btr, 1)
                Dim myLine As Line
                ' The angle arguments are decimal forms of multiples of π/4: 0.78539816 is π/4,
                ' 1.57079633 is π/2, 2.35619449 is 3π/4, 3.14159265 is π, 3.92699082 is 5π/4,
                ' 4.71238898 is 3π/2 and 5.49778714 is 7π/4. point1 is placed kf3 from the origin
                ' at angle 0. For 50/32 that distance is 0.9; for every equal pair it is 0.
                point1 = PolarPoint(pointTacka, 0, kf3) '***********ovo jeste potiskni za jedan kf3
                ' This first group mostly uses faktor_smanji and kf2, but point2's length uses
                ' faktor_rasti. For 50/32 that length is 1.6 × 1.5625 = 2.5.
                point2 = PolarPoint(point1, 4.71238898, 1.6 * faktor_rasti)
                point3 = PolarPoint(point2, 0, 1.6 * faktor_smanji)
                ' point5 is placed at angle π and point6 at angle 0 from point2. Both include the
                ' term 0.6627·faktor_smanji·kf2, and point6 adds 3.2·faktor_smanji. These two
                ' points are where the joining lines to the outer groups end.
                point5 = PolarPoint(point2, 3.14159265, 0.6627 * faktor_smanji * kf2)
                point6 = PolarPoint(point2, 0, (3.2 * faktor_smanji + 0.6627 * faktor_smanji * kf2))
                ' point7 is the only point that uses kfb2. The length (6.2409 −
                ' kfb2)·faktor_smanji·kf2 + 0.4·faktor_smanji at 7π/4 from point3 sets where
                ' points 8 to 17 are built.
                point7 = PolarPoint(point3, 5.49778714, (6.2409 - kfb2) * faktor_smanji * kf2 + 0.4 * faktor_smanji)
                point8 = PolarPoint(point7, 3.92699082, 2.3 * faktor_smanji)
                point9 = PolarPoint(point8, 0.78539816, 4.6 * faktor_smanji)
                point10 = PolarPoint(point8, 2.35619449, 0.4 * faktor_smanji * kf2)
                point11 = PolarPoint(point10, 0.78539816, 0.3 * faktor_smanji)
                point12 = PolarPoint(point11, 2.35619449, 2 * faktor_smanji * kf2)
                point13 = PolarPoint(point12, 1.57079633, 0.5657 * faktor_smanji)
                point14 = PolarPoint(point9, 2.35619449, 0.4 * faktor_smanji * kf2)
                point15 = PolarPoint(point14, 3.92699082, 0.3 * faktor_smanji)
                point16 = PolarPoint(point15, 2.35619449, 2 * faktor_smanji * kf2)
                point17 = PolarPoint(point16, 3.14159265, 0.5657 * faktor_smanji)

                ' Each line goes through the same steps: it is created, database defaults are
                ' applied, colour index 50 is set, it is appended to btr and it is registered with
                ' the transaction. The outline made from points 8 to 17 uses colour 50.
                myLine = New Line(point8, point9)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point8, point10)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point9, point14)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point10, point14)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point11, point12)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point15, point16)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point12, point13)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point16, point17)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point12, point16)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point13, point17)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                ' This line and the next receive no ColorIndex. Like the three joining lines at
                ' the end, they keep the colour applied by SetDatabaseDefaults.
                myLine = New Line(point13, point5)
                myLine.SetDatabaseDefaults(currentdoc)
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                ' From here on, each appended line is registered only at the start of the
                ' following step. Keep each pending AddNewlyCreatedDBObject ahead of the next New
                ' Line, because it registers whatever myLine holds at that moment.
                myLine = New Line(point17, point6)
                myLine.SetDatabaseDefaults(currentdoc)
                btr.AppendEntity(myLine)

                ' point18 starts the second group at angle π from point1. Its distance combines
                ' 0.6627·faktor_smanji·kf2, the kf1-scaled (4.4 − kfb1)·faktor_rasti and a margin
                ' of 0.4·faktor_rasti, so it moves with both diameters. Points 19 to 28 then
                ' follow from it using only faktor_rasti and kf1.
                point18 = PolarPoint(point1, 3.14159265, 0.6627 * faktor_smanji * kf2 + (4.4 - kfb1) * faktor_rasti * kf1 + 0.4 * faktor_rasti)
                point19 = PolarPoint(point18, 4.71238898, 1.6 * faktor_rasti)
                point20 = PolarPoint(point19, 1.57079633, 3.2 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point19, point20)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point21 = PolarPoint(point19, 5.49778714, 0.5657 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point19, point21)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                ' Steps along angle 0 include kf1 (2·faktor_rasti·kf1 and 0.4·faktor_rasti·kf1),
                ' while the 0.3 and 0.5657 steps do not. As a result, kf1 stretches this group
                ' only along that axis.
                point22 = PolarPoint(point21, 0, 2 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point21, point22)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point23 = PolarPoint(point22, 4.71238898, 0.3 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point22, point23)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point24 = PolarPoint(point23, 0, 0.4 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point23, point24)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point25 = PolarPoint(point20, 0.78539816, 0.5657 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point20, point25)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point26 = PolarPoint(point25, 0, 2 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point25, point26)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point27 = PolarPoint(point26, 1.57079633, 0.3 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point26, point27)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point28 = PolarPoint(point27, 0, 0.4 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point27, point28)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point23, point27)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point21, point25)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point24, point28)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                ' point29 and point30 are not part of the outline. They are the ends of the
                ' joining lines, placed 0.7·faktor_rasti from point28 and from point24.
                point29 = PolarPoint(point28, 4.71238898, 0.7 * faktor_rasti)
                point30 = PolarPoint(point24, 1.57079633, 0.7 * faktor_rasti)

                ' point31 starts the third group at angle 0 from point1. Its constant 3.8627 is
                ' 3.2 + 0.6627, the same terms that place point6, except that here 0.6627 is not
                ' multiplied by kf2. Example for 110/110 with kf1 = kf2 = 1 and kfb1 = 0: (3.8627
                ' + 4.4 + 0.4) × 3.4375 ≈ 29.78.
                point31 = PolarPoint(point1, 0, 3.8627 * faktor_smanji + (4.4 - kfb1) * faktor_rasti * kf1 + 0.4 * faktor_rasti)
                point32 = PolarPoint(point31, 4.71238898, 2.3 * faktor_rasti)
                point33 = PolarPoint(point32, 1.57079633, 4.6 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point32, point33)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                ' This group repeats the second group's structure with the angles mirrored, so kf1
                ' again stretches it only along the 0/π axis.
                point34 = PolarPoint(point32, 3.14159265, 0.4 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point32, point34)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point35 = PolarPoint(point34, 1.57079633, 0.3 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point34, point35)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point36 = PolarPoint(point35, 3.14159265, 2 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point35, point36)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point37 = PolarPoint(point36, 2.35619449, 0.5657 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point36, point37)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point38 = PolarPoint(point33, 3.14159265, 0.4 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point33, point38)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point39 = PolarPoint(point38, 4.71238898, 0.3 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point38, point34)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point40 = PolarPoint(point39, 3.14159265, 2 * faktor_rasti * kf1)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point39, point40)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                point41 = PolarPoint(point40, 3.92699082, 0.5657 * faktor_rasti)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point40, point41)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point36, point40)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point37, point41)
                myLine.SetDatabaseDefaults(currentdoc)
                myLine.ColorIndex = 50
                btr.AppendEntity(myLine)

                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                ' These three uncoloured lines join the groups: point30 to point5, point6 to
                ' point37, and point29 to point41 between the two outer groups.
                myLine = New Line(point30, point5)
                myLine.SetDatabaseDefaults(currentdoc)
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point6, point37)
                myLine.SetDatabaseDefaults(currentdoc)
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)
                myLine = New Line(point29, point41)
                myLine.SetDatabaseDefaults(currentdoc)
                btr.AppendEntity(myLine)
                currentTransaction.AddNewlyCreatedDBObject(myLine, True)

                Dim btAsocijativeReference As ObjectId
                ' The definition's ObjectId is looked up by name in the table that was just
                ' updated.
                btAsocijativeReference = bt(btr.Name)
                Dim brLejer As BlockReference
                ' The reference is created here, but it is appended to model space only after its
                ' XData and layer have been set.
                brLejer = New BlockReference(centarLeptira, btAsocijativeReference)
                Dim RegAppTable As RegAppTable = currentTransaction.GetObject(currentdoc.RegAppTableId, OpenMode.ForRead)
                ' The RegApp record is created once per database and reused by later calls. It is
                ' registered with the transaction like any other new object.
                If RegAppTable.Has("MELREMEXObjekt") = False Then
                    'Open the Registered Applications table for write 
                    RegAppTable.UpgradeOpen()
                    'Create the new table record 
                    Dim RegAppTblRcd As New RegAppTableRecord
                    RegAppTblRcd.Name = "MELREMEXObjekt"
                    'Add the new table record to the table 
                    RegAppTable.Add(RegAppTblRcd)
                    currentTransaction.AddNewlyCreatedDBObject(RegAppTblRcd, True)
                End If
                Dim strDN_Kot As String
                strDN_Kot = strdn
                ' strDN_Kot is the diameter label written into XData entry 7. It starts as strdn
                ' and changes only for the listed pairs when Mat_kan is "SML" or "As". For
                ' example, "110/50" becomes "100/50" with "SML", "100/56" with "As", and otherwise
                ' stays "110/50".
                If strdn = "75/75" And Mat_kan = "SML" Then strDN_Kot = "80/80"
                If strdn = "110/110" And Mat_kan = "SML" Then strDN_Kot = "100/100"
                If strdn = "160/160" And Mat_kan = "SML" Then strDN_Kot = "150/150"
                If strdn = "75/50" And Mat_kan = "SML" Then strDN_Kot = "80/50"
                If strdn = "110/50" And Mat_kan = "SML" Then strDN_Kot = "100/50"
                If strdn = "110/75" And Mat_kan = "SML" Then strDN_Kot = "100/80"
                If strdn = "125/75" And Mat_kan = "SML" Then strDN_Kot = "125/80"
                If strdn = "125/110" And Mat_kan = "SML" Then strDN_Kot = "125/100"
                If strdn = "160/110" And Mat_kan = "SML" Then strDN_Kot = "150/100"
                If strdn = "160/125" And Mat_kan = "SML" Then strDN_Kot = "150/125"
                If strdn = "200/160" And Mat_kan = "SML" Then strDN_Kot = "200/150"

                If (strdn = "50/50" And Mat_kan = "As") Then strDN_Kot = "56/56"
                If (strdn = "75/75" And Mat_kan = "As") Then strDN_Kot = "70/70"
                If (strdn = "110/110" And Mat_kan = "As") Then strDN_Kot = "100/100"
                If (strdn = "160/160" And Mat_kan = "As") Then strDN_Kot = "150/150"


                If (strdn = "50/32" And Mat_kan = "As") Then strDN_Kot = "56/32"
                If (strdn = "75/50" And Mat_kan = "As") Then strDN_Kot = "70/56"
                If (strdn = "110/50" And Mat_kan = "As") Then strDN_Kot = "100/56"
                If (strdn = "110/75" And Mat_kan = "As") Then strDN_Kot = "100/70"
                If (strdn = "125/75" And Mat_kan = "As") Then strDN_Kot = "125/70"
                If (strdn = "125/110" And Mat_kan = "As") Then strDN_Kot = "125/100"
                If (strdn = "160/110" And Mat_kan = "As") Then strDN_Kot = "150/100"
                If (strdn = "160/125" And Mat_kan = "As") Then strDN_Kot = "150/125"
                If (strdn = "200/160" And Mat_kan = "As") Then strDN_Kot = "200/150"

                Dim strBlokX As String
                ' The returned string must contain at least six '/' separators. Fields 0 to 6 are
                ' read below, so a shorter result throws IndexOutOfRangeException.
                strBlokX = ISSdllv17.racunanje_branche45_S(faktor_smanji, kf2, faktor_rasti, kf1, kf3, kf4, kfb1)

                'promjena / u . prilikom unosa kf2 ili zareza ili tocke
                If Mid(kf2.ToString, 2, 1) = "." Then
                    ' Mid takes the second character of kf2's text, which depends on the current
                    ' culture. When kf2 has one integer digit (for example 2.5), that character is
                    ' the decimal separator, and the returned string is rewritten to use the same
                    ' one. If kf2 is a whole number such as 1, Mid returns "" and neither
                    ' replacement runs. With two integer digits the character is a digit, and
                    ' again nothing changes.
                    strBlokX = strBlokX.Replace(",", ".")
                End If
                If Mid(kf2.ToString, 2, 1) = "," Then
                    strBlokX = strBlokX.Replace(".", ",")
                End If
                Dim strBlokXParts() As String
                ' Field 0 becomes the XData application name, and fields 1 to 6 become string
                ' entries.
                strBlokXParts = strBlokX.Split(CChar("/"))

                Dim filter(15) As TypedValue
                ' XData has to start with a 1001 entry naming a registered application. The only
                ' name registered here is "MELREMEXObjekt", while this entry takes its name from
                ' the first field of strBlokX.
                filter.SetValue(New TypedValue(1001, strBlokXParts(0)), 0)
                ' Entries 1 to 15 all use group code 1000 (string), in a fixed positional layout.
                ' Entries 1 to 6 come from strBlokX, entry 7 is the label with a "DN " prefix,
                ' entries 8 to 10 are Tip_kan, Mat_kan and Pro_kan, and the rest are constants.
                ' Any reader of this XData depends on that order.
                filter.SetValue(New TypedValue(1000, strBlokXParts(1)), 1)
                filter.SetValue(New TypedValue(1000, strBlokXParts(2)), 2)
                filter.SetValue(New TypedValue(1000, strBlokXParts(3)), 3)
                filter.SetValue(New TypedValue(1000, strBlokXParts(4)), 4)
                filter.SetValue(New TypedValue(1000, strBlokXParts(5)), 5)
                filter.SetValue(New TypedValue(1000, strBlokXParts(6)), 6)
                filter.SetValue(New TypedValue(1000, "DN " & strDN_Kot), 7)      '7
                filter.SetValue(New TypedValue(1000, Tip_kan), 8)     '8
                filter.SetValue(New TypedValue(1000, Mat_kan), 9)      '9
                filter.SetValue(New TypedValue(1000, Pro_kan), 10)      '10
                filter.SetValue(New TypedValue(1000, "R45"), 11)     '11
                filter.SetValue(New TypedValue(1000, "MELREMEXOb45_"), 12)     '12
                filter.SetValue(New TypedValue(1000, "0"), 13)     '13
                filter.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)     '14
                filter.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)     '15

                ' The 16 values are wrapped in a ResultBuffer and assigned as the reference's
                ' XData.
                Dim rb As New ResultBuffer(filter)

                brLejer.XData = rb

                ' X and Y stay as given by centarLeptira, and Z is forced to 0. An elevated
                ' centralna_tocka therefore still produces a reference on the XY plane.
                brLejer.Position = New Point3d(brLejer.Position.X, brLejer.Position.Y, 0)
                ' SetDatabaseDefaults applies the current layer, so it must run before strLejer is
                ' assigned; otherwise it would replace strLejer.
                brLejer.SetDatabaseDefaults(currentdoc)
                brLejer.Layer = strLejer
                Dim microsoft As BlockTableRecord
                ' Model space is opened for write so the reference can be appended. Its Origin is
                ' set to the origin point, which the reuse branch leaves unchanged.
                microsoft = currentTransaction.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                microsoft.Origin = pointTacka

                microsoft.AppendEntity(brLejer)
                ' Rotation is taken only from dbRot. rotacija affects the insertion point, not the
                ' angle of the reference.
                brLejer.Rotation = dbRot
                ' The reference is registered after AppendEntity and before Commit, which is the
                ' order new entities need in order to be kept.
                currentTransaction.AddNewlyCreatedDBObject(brLejer, True)

                RegAppTable.Dispose()
                ' Commit makes the definition, its lines, any new RegApp record and the reference
                ' permanent together.
                currentTransaction.Commit()
                currentTransaction.Dispose()

            Else

                ' In this branch the definition already exists, so no geometry is created and only
                ' a new reference with fresh XData is inserted. The steps repeat those of the
                ' first branch, so any change to the label table or the XData layout must be made
                ' in both.
                Dim strBlock As String = "MELREMEXOb45_REAL" & imeLejera & strDNBlok
                Dim btAsocijativeReference As ObjectId
                btAsocijativeReference = bt(strBlock)
                Dim brLejer As BlockReference
                brLejer = New BlockReference(centarLeptira, btAsocijativeReference)
                Dim RegAppTable As RegAppTable = currentTransaction.GetObject(currentdoc.RegAppTableId, OpenMode.ForRead)
                If RegAppTable.Has("MELREMEXObjekt") = False Then
                    'Open the Registered Applications table for write 
                    RegAppTable.UpgradeOpen()
                    'Create the new table record 
                    Dim RegAppTblRcd As New RegAppTableRecord
                    RegAppTblRcd.Name = "MELREMEXObjekt"
                    'Add the new table record to the table 
                    RegAppTable.Add(RegAppTblRcd)
                    currentTransaction.AddNewlyCreatedDBObject(RegAppTblRcd, True)
                End If

                Dim strDN_Kot As String
                strDN_Kot = strdn
                If strdn = "75/75" And Mat_kan = "SML" Then strDN_Kot = "80/80"
                If strdn = "110/110" And Mat_kan = "SML" Then strDN_Kot = "100/100"
                If strdn = "160/160" And Mat_kan = "SML" Then strDN_Kot = "150/150"
                If strdn = "75/50" And Mat_kan = "SML" Then strDN_Kot = "80/50"
                If strdn = "110/50" And Mat_kan = "SML" Then strDN_Kot = "100/50"
                If strdn = "110/75" And Mat_kan = "SML" Then strDN_Kot = "100/80"
                If strdn = "125/75" And Mat_kan = "SML" Then strDN_Kot = "125/80"
                If strdn = "125/110" And Mat_kan = "SML" Then strDN_Kot = "125/100"
                If strdn = "160/110" And Mat_kan = "SML" Then strDN_Kot = "150/100"
                If strdn = "160/125" And Mat_kan = "SML" Then strDN_Kot = "150/125"
                If strdn = "200/160" And Mat_kan = "SML" Then strDN_Kot = "200/150"

                If (strdn = "50/50" And Mat_kan = "As") Then strDN_Kot = "56/56"
                If (strdn = "75/75" And Mat_kan = "As") Then strDN_Kot = "70/70"
                If (strdn = "110/110" And Mat_kan = "As") Then strDN_Kot = "100/100"
                If (strdn = "160/160" And Mat_kan = "As") Then strDN_Kot = "150/150"

                If (strdn = "50/32" And Mat_kan = "As") Then strDN_Kot = "56/32"
                If (strdn = "75/50" And Mat_kan = "As") Then strDN_Kot = "70/56"
                If (strdn = "110/50" And Mat_kan = "As") Then strDN_Kot = "100/56"
                If (strdn = "110/75" And Mat_kan = "As") Then strDN_Kot = "100/70"
                If (strdn = "125/75" And Mat_kan = "As") Then strDN_Kot = "125/70"
                If (strdn = "125/110" And Mat_kan = "As") Then strDN_Kot = "125/100"
                If (strdn = "160/110" And Mat_kan = "As") Then strDN_Kot = "150/100"
                If (strdn = "160/125" And Mat_kan = "As") Then strDN_Kot = "150/125"
                If (strdn = "200/160" And Mat_kan = "As") Then strDN_Kot = "200/150"

                Dim strBlokX As String
                ' This is recomputed from the current factors. The XData therefore reflects this
                ' call's kf values even when the reused geometry was built with earlier ones.
                strBlokX = ISSdllv17.racunanje_branche45_S(faktor_smanji, kf2, faktor_rasti, kf1, kf3, kf4, kfb1)

                'promjena / u . prilikom unosa kf2 ili zareza ili tocke
                If Mid(kf2.ToString, 2, 1) = "." Then
                    strBlokX = strBlokX.Replace(",", ".")
                End If
                If Mid(kf2.ToString, 2, 1) = "," Then
                    strBlokX = strBlokX.Replace(".", ",")
                End If

                Dim strBlokXParts() As String
                strBlokXParts = strBlokX.Split(CChar("/"))

                Dim filter(15) As TypedValue
                filter.SetValue(New TypedValue(1001, strBlokXParts(0)), 0)
                filter.SetValue(New TypedValue(1000, strBlokXParts(1)), 1)
                filter.SetValue(New TypedValue(1000, strBlokXParts(2)), 2)
                filter.SetValue(New TypedValue(1000, strBlokXParts(3)), 3)
                filter.SetValue(New TypedValue(1000, strBlokXParts(4)), 4)
                filter.SetValue(New TypedValue(1000, strBlokXParts(5)), 5)
                filter.SetValue(New TypedValue(1000, strBlokXParts(6)), 6)
                filter.SetValue(New TypedValue(1000, "DN " & strDN_Kot), 7)      '7
                filter.SetValue(New TypedValue(1000, Tip_kan), 8)     '8
                filter.SetValue(New TypedValue(1000, Mat_kan), 9)      '9
                filter.SetValue(New TypedValue(1000, Pro_kan), 10)      '10
                filter.SetValue(New TypedValue(1000, "R45"), 11)     '11
                filter.SetValue(New TypedValue(1000, "MELREMEXOb45_"), 12)     '12
                filter.SetValue(New TypedValue(1000, "0"), 13)     '13
                filter.SetValue(New TypedValue(1000, "MelremexObjekt"), 14)     '14
                filter.SetValue(New TypedValue(1000, "MelremexObjekt"), 15)     '15

                Dim rb2 As New ResultBuffer(filter)
                brLejer.XData = rb2

                ' As in the first branch, Z is forced to 0 and the layer is assigned after
                ' SetDatabaseDefaults.
                brLejer.Position = New Point3d(brLejer.Position.X, brLejer.Position.Y, 0)
                brLejer.SetDatabaseDefaults(currentdoc)
                brLejer.Layer = strLejer
                Dim microsoft As BlockTableRecord
                microsoft = currentTransaction.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                microsoft.AppendEntity(brLejer)
                brLejer.Rotation = dbRot

                currentTransaction.AddNewlyCreatedDBObject(brLejer, True)

                RegAppTable.Dispose()
                ' This commits only the new reference and, if it was missing, the RegApp record.
                currentTransaction.Commit()
                currentTransaction.Dispose()

            End If

        End Using

    End Sub

End Module
