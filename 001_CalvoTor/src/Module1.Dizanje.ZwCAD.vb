Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' This builds the block the first time it is needed, lets the user drag a reference into
    ''' place, and stores it tagged in model space. sirinaDN, decRazlika and kf must be set
    ''' beforehand. strdn is expected in the form "DN nnn".
    ''' </summary>
    Public Sub Dizanje(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, strTocka As String, imeLejera As String)

        ' The editor of this active document runs the drag later, and the new reference is
        ' appended to this document's model space.
        Dim doc As ZwSoft.ZwCAD.ApplicationServices.Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As ZwSoft.ZwCAD.DatabaseServices.Database = doc.Database
        ' The origin serves three roles: the centre of both circles, the base point of the block
        ' definition, and the starting position of each new reference before the drag moves it.
        Dim ptZero As Point3d = New Point3d(0, 0, 0)
        ' Drops the first three characters, so "DN 110" gives "110". A strdn shorter than three
        ' characters makes the length negative, and Mid then throws.
        Dim dnBroj As String = Mid(strdn, 4, Len(strdn) - 3)
        ' One transaction covers the definition, the drag and the insert. When the Using block
        ' ends without a Commit, the transaction is aborted and every object registered with it is
        ' discarded.
        Using Tr As Transaction = db.TransactionManager.StartTransaction()
            ' Read access is enough for the Has check and the Item lookups. The table is upgraded
            ' to write only in the branch that adds a definition.
            Dim blockTbl As BlockTable = DirectCast(Tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

            ' The block name depends only on the layer name and the size. A definition built once
            ' is reused as it stands, even if sirinaDN, decRazlika or kf have changed since.
            If Not blockTbl.Has("MELREMEXOdiz_REAL" & imeLejera & "_" & dnBroj) Then

                ' The table was opened ForRead, and Add on a table open for read fails.
                blockTbl.UpgradeOpen()

                Dim blockTblRcd As New ZwSoft.ZwCAD.DatabaseServices.BlockTableRecord()
                ' This name must be built exactly as in the Has check above. A later call with the
                ' same layer and size then finds it and takes the second branch.
                blockTblRcd.Name = "MELREMEXOdiz_REAL" & imeLejera & "_" & dnBroj
                ' References to this block cannot be exploded in the editor, so the XData-tagged
                ' reference stays whole.
                blockTblRcd.Explodable = False
                ' The record is added to the table and registered with the transaction before any
                ' geometry is appended. That registration lets an abort remove it again.
                blockTbl.Add(blockTblRcd)
                Tr.AddNewlyCreatedDBObject(blockTblRcd, True)

                'crta krug spoljnji precnik
                Dim cirSpPrec As Circle
                cirSpPrec = New Circle()
                ' SetDatabaseDefaults runs before ColorIndex is set. In the other order, the
                ' defaults would overwrite colour 50.
                cirSpPrec.SetDatabaseDefaults(db)
                cirSpPrec.Center = ptZero
                ' The smaller circle has radius 1.6·sirinaDN, so sirinaDN = 10 gives 16. The
                ' vertical line drawn from Tacka3 to Tacka4 below spans the same 3.2·sirinaDN as
                ' this circle's diameter.
                cirSpPrec.Radius = 1.6 * sirinaDN
                cirSpPrec.ColorIndex = 50
                blockTblRcd.AppendEntity(cirSpPrec)
                Tr.AddNewlyCreatedDBObject(cirSpPrec, True)

                'crta krug unutrasnji precnik
                Dim cirUnPrec As Circle
                cirUnPrec = New Circle()
                cirUnPrec.SetDatabaseDefaults(db)
                cirUnPrec.Center = ptZero
                ' The larger circle has radius 2.3·sirinaDN, so sirinaDN = 10 gives 23. Tacka7 and
                ' Tacka11 end at y = ∓23, level with the bottom and top of this circle.
                cirUnPrec.Radius = 2.3 * sirinaDN
                cirUnPrec.ColorIndex = 50
                blockTblRcd.AppendEntity(cirUnPrec)
                Tr.AddNewlyCreatedDBObject(cirUnPrec, True)

                'tacka 1 sredina luka veceg kruga
                '*****************************************************************************************'
                Dim Tacka1 As Point3d = PolarPoint(ptZero, 2.37364778, 2.3 * sirinaDN)
                '*****************************************************************************************'


                'tacka 2 sredina luka veceg kruga
                '*****************************************************************************************'
                Dim Tacka2 As Point3d = PolarPoint(ptZero, 3.90953752, 2.3 * sirinaDN)
                '*****************************************************************************************'

                '*****************************************************************************************'
                Dim Tacka3Temp As Point3d = PolarPoint(ptZero, 3.14159265, 4.4 * decRazlika * kf + 2.7 * sirinaDN)
                ' Read as radians, 3.14159265 is 180°, 4.71238898 is 270°, 1.57079633 is 90° and
                ' 5.49778714 is 315°. Tacka3 sits sirinaOpt left of the centre and 1.6·sirinaDN
                ' below it.
                Dim Tacka3 As Point3d = PolarPoint(Tacka3Temp, 4.71238898, 1.6 * sirinaDN)
                '*****************************************************************************************'

                '*****************************************************************************************'
                Dim Tacka4 As Point3d = PolarPoint(Tacka3, 1.57079633, 3.2 * sirinaDN)
                '*****************************************************************************************'
                Dim line As Line
                ' This segment is the symbol's left edge. With sirinaDN = 10, decRazlika = 1 and
                ' kf = 1, Tacka3 is (−31.4, −16) and Tacka4 is (−31.4, 16). The one Line variable
                ' is reused for every segment. Each New creates a separate entity, and each is
                ' appended before the variable is reassigned.
                line = New Line(Tacka3, Tacka4)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'tacka 5 konektovanje na centar kullliko je polarna 315 deg
                '*****************************************************************************************'
                Dim Tacka5 As Point3d = PolarPoint(Tacka3, 5.49778714, 0.5657 * sirinaDN)
                '*****************************************************************************************'
                line = New Line(Tacka3, Tacka5)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'Tacka 6 0,5657
                '*****************************************************************************************'
                Dim Tacka6 As Point3d = PolarPoint(Tacka5, 0, 2 * decRazlika * kf)
                '*****************************************************************************************'
                line = New Line(Tacka5, Tacka6)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'Tacka 7 
                '*****************************************************************************************'
                Dim Tacka7 As Point3d = PolarPoint(Tacka6, 4.71238898, 0.3 * sirinaDN)
                '*****************************************************************************************'
                line = New Line(Tacka6, Tacka7)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'Tacka 8 
                '*****************************************************************************************'
                Dim Tacka8 As Point3d = PolarPoint(Tacka7, 0, 0.4 * decRazlika * kf)
                '*****************************************************************************************'
                line = New Line(Tacka7, Tacka8)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'Tacka 9        = 2 * 0,5657 * cos(45grada), tj = 0,8 si
                '*****************************************************************************************'
                Dim Tacka9 As Point3d = PolarPoint(Tacka4, 0.78539816, 0.5657 * sirinaDN)
                '*****************************************************************************************'
                line = New Line(Tacka4, Tacka9)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'Tacka 10
                '*****************************************************************************************'
                Dim Tacka10 As Point3d = PolarPoint(Tacka9, 0, 2 * decRazlika * kf)
                '*****************************************************************************************'
                line = New Line(Tacka9, Tacka10)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'Tacka 11
                '*****************************************************************************************'
                Dim Tacka11 As Point3d = PolarPoint(Tacka10, 1.57079633, 0.3 * sirinaDN)
                '*****************************************************************************************'
                line = New Line(Tacka10, Tacka11)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                'TACKA 12 - 0.4 "Z" koje je potrebno translirati  AKCENAT
                '*****************************************************************************************'
                Dim Tacka12 As Point3d = PolarPoint(Tacka11, 0, 0.4 * decRazlika * kf)
                '*****************************************************************************************'
                line = New Line(Tacka11, Tacka12)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                '*****************************************************************************************'
                line = New Line(Tacka7, Tacka11)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                '*****************************************************************************************'
                line = New Line(Tacka5, Tacka9)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                '*****************************************************************************************'
                line = New Line(Tacka8, Tacka12)
                line.SetDatabaseDefaults(db)
                line.ColorIndex = 50
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                '*****************************************************************************************
                Dim Tacka13 As Point3d = PolarPoint(Tacka12, 4.71238898, 0.7 * sirinaDN)
                Dim Tacka14 As Point3d = PolarPoint(Tacka8, 1.57079633, 0.7 * sirinaDN)
                '*****************************************************************************************
                line = New Line(Tacka13, Tacka1)
                line.SetDatabaseDefaults(db)
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                '*****************************************************************************************
                line = New Line(Tacka14, Tacka2)
                line.SetDatabaseDefaults(db)
                blockTblRcd.AppendEntity(line)
                Tr.AddNewlyCreatedDBObject(line, True)

                ' The name was added to the table a few steps earlier, so this lookup returns the
                ' ObjectId of the record just created.
                Dim blockId As ZwSoft.ZwCAD.DatabaseServices.ObjectId = blockTbl.Item(blockTblRcd.Name)
                ' The reference starts at the origin and is not yet in the database. Until it is
                ' appended to model space, it exists only in memory.
                Dim blockRe As ZwSoft.ZwCAD.DatabaseServices.BlockReference = New ZwSoft.ZwCAD.DatabaseServices.BlockReference(ptZero, blockId)

                ' This must be reset before every drag. Only a value of 1 afterwards stores the
                ' reference. Otherwise the Using block ends without Commit, and the new block
                ' definition is rolled back as well.
                identifikator = 0
                ' The rotation is set before the drag, so the preview already shows dbRot.
                blockRe.Rotation = dbRot
                ' The outcome of the drag is read only from identifikator after Drag returns. The
                ' return value of Drag is not examined.
                Dim insertBlk As insertBlock = New insertBlock(blockRe)

                doc.Editor.Drag(insertBlk)
                If (identifikator = 1) Then
                    ' The application name must be in the RegApp table before XData under that
                    ' name can be attached.
                    Dim rat As RegAppTable = Tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    ' In the usual case the application name already exists, and the table stays
                    ' open for read only.
                    If Not rat.Has("MELREMEXObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr1 As RegAppTableRecord = New RegAppTableRecord()
                        ratr1.Name = "MELREMEXObjekt"
                        rat.Add(ratr1)
                        Tr.AddNewlyCreatedDBObject(ratr1, True)
                    End If

                    ' The size written to the XData starts as the requested strdn. It differs only
                    ' in the material cases below. The block name still uses dnBroj taken from the
                    ' unrelabelled strdn.
                    Dim brdn As String = strdn
                    ' Only SML and As relabel the size, and only for these exact, case-sensitive
                    ' strings. Any other material or size keeps strdn.
                    If strdn = "DN 75" And Mat_kan = "SML" Then brdn = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then brdn = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then brdn = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then brdn = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then brdn = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then brdn = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then brdn = "DN 150"

                    ' This repeats the distance used for Tacka3Temp, so it is the symbol's full
                    ' width. With sirinaDN = 10, decRazlika = 1 and kf = 1 it is 4.4 + 27 = 31.4.
                    ' Change both formulas together.
                    Dim sirinaOpt As Double = 4.4 * decRazlika * kf + 2.7 * sirinaDN
                    ' This second value is stored in slot 1 after sirinaOpt. With sirinaDN = 10,
                    ' decRazlika = 1 and kf = 1 it is 2.4 + 4 = 6.4, so slot 1 holds "31.4;6.4" or
                    ' "31,4;6,4".
                    Dim visinamozOt As Double = 2.4 * decRazlika * kf + 0.4 * sirinaDN


                    ' This is 16 slots, indices 0 to 15. Slot 0 must be the application name. The
                    ' later slots keep a fixed order: 1 width;height, 2-6 "0;0", 7 size, 8 type, 9
                    ' material, 10 profile, 11 "L90", 12 block prefix, 13 rotation, 14-15 marker.
                    ' Listings read them by position.
                    Dim typedValueArray(15) As ZwSoft.ZwCAD.DatabaseServices.TypedValue
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                    ' Double.ToString follows the current culture, so the decimal separator may be
                    ' a comma. Only ";" separates the two numbers.
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, sirinaOpt.ToString & ";" & visinamozOt.ToString), 1)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 2)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 3)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 4)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 5)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 6)
                    ' Slots 8, 9 and 10 copy the globals Tip_kan, Mat_kan and Pro_kan as they
                    ' stand at insert time. Changing those globals later does not update
                    ' references already placed.
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, brdn), 7)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    ' Slot 12 holds only the prefix "MELREMEXOdiz_". It does not hold the full
                    ' definition name with "REAL", the layer and the size.
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "MELREMEXOdiz_"), 12)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0"), 13) 'set rotatiuon u izometriji-->
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)

                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                    'azutiranje potrebnih podes.... i update xData-->
                    Dim xDataObj As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = New ZwSoft.ZwCAD.DatabaseServices.ResultBuffer(typedValueArray)
                    ' The XData is attached before the reference is appended, so it enters the
                    ' database together with the reference.
                    blockRe.XData = xDataObj

                    ' Only X and Y from the drag are kept. Z is forced to 0.
                    blockRe.Position = New Point3d((blockRe.Position).X, (blockRe.Position).Y, 0) 'ZERO Z -->

                    ' SetDatabaseDefaults resets the layer, so Layer must be set after this call.
                    blockRe.SetDatabaseDefaults(db)
                    ' The layer comes from the global strLejer. The parameter imeLejera takes part
                    ' only in the block definition name, so the two can differ.
                    blockRe.Layer = strLejer

                    ' Model space is opened for write because appending an entity changes it.
                    Dim btrec As BlockTableRecord = Tr.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btrec.Origin = ptZero

                    ' Both steps are needed. AppendEntity gives the reference its owner, and
                    ' AddNewlyCreatedDBObject lets the transaction commit or roll it back.
                    btrec.AppendEntity(blockRe)
                    Tr.AddNewlyCreatedDBObject(blockRe, True)

                    rat.Dispose()

                    ' This is the only commit. It keeps both the reference and a block definition
                    ' created in this call.
                    Tr.Commit()
                    Tr.Dispose()


                Else
                    ' This reference was never appended to the database, so only this call
                    ' releases it. The Using block then ends without a Commit, and the transaction
                    ' drops the new definition.
                    blockRe.Dispose()
                End If
            Else
                ' The existing definition is inserted unchanged. The geometry globals are not used
                ' here.
                Dim imeBloka As String = "MELREMEXOdiz_REAL" & imeLejera & "_" & dnBroj
                Dim blockId As ZwSoft.ZwCAD.DatabaseServices.ObjectId = blockTbl.Item(imeBloka)
                ' This reference uses the stored definition, whose geometry reflects sirinaDN,
                ' decRazlika and kf from the call that created it.
                Dim blockRe As ZwSoft.ZwCAD.DatabaseServices.BlockReference = New ZwSoft.ZwCAD.DatabaseServices.BlockReference(ptZero, blockId)
                identifikator = 0
                blockRe.Rotation = dbRot
                Dim insertBlk As insertBlock = New insertBlock(blockRe)

                doc.Editor.Drag(insertBlk)
                ' The rest of this branch repeats the first branch, except that model space's
                ' Origin is not set here.
                If (identifikator = 1) Then
                    Dim rat As RegAppTable = Tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("MELREMEXObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr1 As RegAppTableRecord = New RegAppTableRecord()
                        ratr1.Name = "MELREMEXObjekt"
                        rat.Add(ratr1)
                        Tr.AddNewlyCreatedDBObject(ratr1, True)
                    End If

                    ' This must stay identical to the relabelling, sizes and XData layout of the
                    ' first branch.
                    Dim brdn As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then brdn = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then brdn = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then brdn = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then brdn = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then brdn = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then brdn = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then brdn = "DN 150"

                    Dim sirinaOpt As Double = 4.4 * decRazlika * kf + 2.7 * sirinaDN
                    Dim visinamozOt As Double = 2.4 * decRazlika * kf + 0.4 * sirinaDN


                    Dim typedValueArray(15) As ZwSoft.ZwCAD.DatabaseServices.TypedValue
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, sirinaOpt.ToString & ";" & visinamozOt.ToString), 1)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 2)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 3)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 4)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 5)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0" & ";" & "0"), 6)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, brdn), 7)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "MELREMEXOdiz_"), 12)
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "0"), 13) 'set rotatiuon u izometriji-->
                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)

                    typedValueArray.SetValue(New ZwSoft.ZwCAD.DatabaseServices.TypedValue(ZwSoft.ZwCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                    'azutiranje potrebnih podes.... i update xData-->
                    Dim xDataObj As ZwSoft.ZwCAD.DatabaseServices.ResultBuffer = New ZwSoft.ZwCAD.DatabaseServices.ResultBuffer(typedValueArray)
                    blockRe.XData = xDataObj

                    blockRe.Position = New Point3d((blockRe.Position).X, (blockRe.Position).Y, 0) 'ZERO Z -->

                    blockRe.SetDatabaseDefaults(db)
                    ' As in the first branch, the layer is assigned after SetDatabaseDefaults, so
                    ' it is not reset.
                    blockRe.Layer = strLejer

                    Dim btrec As BlockTableRecord = Tr.GetObject(blockTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btrec.AppendEntity(blockRe)
                    Tr.AddNewlyCreatedDBObject(blockRe, True)

                    rat.Dispose()

                    ' Only a drag that set identifikator to 1 reaches this commit. Here the commit
                    ' stores the reference alone, since the definition already existed.
                    Tr.Commit()
                    Tr.Dispose()


                Else
                    ' The unused reference is released here, and the Using block ends without a
                    ' Commit.
                    blockRe.Dispose()
                End If
            End If
        End Using


    End Sub


End Module
