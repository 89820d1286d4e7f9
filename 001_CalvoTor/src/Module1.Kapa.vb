' Builds and places a cap-shaped block for a pipe of a given nominal size in the active AutoCAD
' drawing. Kapa looks up a block definition named after the size and, if it is absent, creates it
' from five lines. It then lets the user drag a reference of it into place through the insertBlock
' jig. The placement is kept only when the module-level identifikator reads 1 after the drag. In
' that case the reference gets ISSObjekt extended data built from the size and the module-level
' material, type and profile fields, and it is added to model space; all of this runs in one
' transaction that is committed only on that path.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Math
Imports Autodesk.AutoCAD.Windows
Imports System.Attribute
Imports Newtonsoft.Json
Partial Public Module Module1
    ''' <summary>
    ''' strdn is expected in the form "DN nn", and decRad sets the height of the cap. Besides its
    ''' arguments, the method reads the module-level sirinaDN, kf, Mat_kan, Tip_kan and Pro_kan, and
    ''' it writes and reads identifikator.
    ''' </summary>
    Public Sub Kapa(ByVal strdn As String, decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The rotation passed in is overwritten here, so every reference starts at zero rotation
        ' before the drag.
        dbRot = 0.0

        Dim blkRecId As ObjectId
        Dim ptIns As New Point3d(0, 0, 0)

        Dim strImeDN As String
        ' Drops the first three characters, so "DN 110" gives "110" (start 4, length 6-3=3). If
        ' strdn is shorter than three characters, the length is negative and Mid rejects it with
        ' an exception.
        strImeDN = Mid(strdn, 4, Len(strdn) - 3)
        'Ime DN je "55" za razliku od onoga u tablici koja je "DN 55"

        Using myT As Transaction = db.TransactionManager.StartTransaction()

            ' Prvo otvorite tablicu bloka za čitanje
            Dim bt As BlockTable = myT.GetObject(
            db.BlockTableId, OpenMode.ForRead)

            ' Provjerite ima li Vaš blok već u tablici blokova
            If bt.Has("sISSOk_REAL_" & strImeDN) = False Then
                'Ako ne postoji tada treba stvoriti definiciju bloka i ubaciti
                'Otvorite tablicu bloka za čitanje, kako bi dodali blok
                bt.UpgradeOpen()

                'Kreirajte novi blok tablicu i postavite njegovo ime
                Dim btr1 As BlockTableRecord = New BlockTableRecord
                ' The name carries the size, so each size gets its own definition, and a later
                ' call with the same size takes the Else branch and reuses it.
                btr1.Name = "sISSOk_REAL_" & strImeDN

                'Definirajte rubne točke
                Dim p2 As Point3d = PolarPoint(New Point3d(0.0, 0.0, 0.0), 0, 0.9 * sirinaDN) ' v kombinaciji s p3 stvara liniju
                Dim p3 As Point3d = PolarPoint(New Point3d(0.0, 0.0, 0.0), 3.141592653, 0.9 * sirinaDN) ' v kombinaciji s p2 stvara liniju

                ' p11 and p12 are offset from p2 and p3 at an angle approximating pi/2 by
                ' 0.4*decRad*kf. With decRad 5 and kf 1 that distance is 2.0, so the cap height
                ' follows decRad while its width follows sirinaDN alone.
                Dim p11 As Point3d = PolarPoint(p2, 1.57079633, 0.4 * System.Convert.ToDouble(decRad) * kf)
                Dim p12 As Point3d = PolarPoint(p3, 1.57079633, 0.4 * System.Convert.ToDouble(decRad) * kf)
                ' p13 and p14 continue outward from p2 and p3 by 0.7*sirinaDN. With sirinaDN 10,
                ' each of p2 and p3 sits 9 from the base point and each flange is 7 long.
                Dim p13 As Point3d = PolarPoint(p2, 0, 0.7 * sirinaDN)
                Dim p14 As Point3d = PolarPoint(p3, 3.14159265, 0.7 * sirinaDN)

                'Stvorite linije za definiciju bloka
                Dim l As Line = New Line(p2, p11)
                ' The five lines are the sides p2-p11 and p3-p12, the top p11-p12 and the two
                ' flanges. Each takes the database defaults first and then colour index 50, so the
                ' other properties come from the drawing.
                l.SetDatabaseDefaults(db)
                l.ColorIndex = 50
                btr1.AppendEntity(l)

                l = New Line(p3, p12)
                l.SetDatabaseDefaults(db)
                l.ColorIndex = 50
                btr1.AppendEntity(l)

                l = New Line(p11, p12)
                l.SetDatabaseDefaults(db)
                l.ColorIndex = 50
                btr1.AppendEntity(l)


                l = New Line(p2, p13)
                l.SetDatabaseDefaults(db)
                l.ColorIndex = 50
                btr1.AppendEntity(l)

                l = New Line(p3, p14)
                l.SetDatabaseDefaults(db)
                l.ColorIndex = 50
                btr1.AppendEntity(l)

                'Omogućite ili onemogućite eksploziju bloka
                'svojstvo je zadano na True, ovdje postavljeno na false
                'kako bi se napravio primjer
                'Ovo svojstvo kontrolira rasturanje bloka odjednom
                'rasturanje bloka inače rezultira object(non-block) ugrađeni unosi koji stvarno
                'prestaju biti referenca bloka. ovo se kontrolira na kraju objekta
                'pogonsko sučelje ExplodeOptions zapravo
                btr1.Explodable = False
                'Dodajte novi blok u tablicu blokova
                bt.Add(btr1)
                ' The definition must be registered with the transaction so it is committed with
                ' it. If the drag is not accepted, the transaction is never committed and this new
                ' definition is discarded too.
                myT.AddNewlyCreatedDBObject(btr1, True)

                'dobiti ID nove definicije bloka
                blkRecId = bt(btr1.Name)

                Dim ed As Editor = doc.Editor

                'Ubacite novi blok, ali prvo stvorite novu referencu bloka
                Dim br1 As BlockReference
                ' The reference starts at the origin; its final position comes from the drag.
                br1 = New BlockReference(ptIns, blkRecId)

                ' Reset before the drag so that a 1 left over from an earlier call cannot count as
                ' acceptance; only code run during Drag can make the check below pass.
                identifikator = 0

                'Izmjesti blok
                br1.Rotation = dbRot
                Dim m As New insertBlock(br1)
                ed.Drag(m)
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    ' The application name must be in the RegAppTable before XData naming it in
                    ' group 1001 can be attached, so it is added once per drawing when missing.
                    acRegAppTbl = myT.GetObject(db.RegAppTableId,
                                                OpenMode.ForRead)

                    ' Provjerite je li ISSObjekt registriran

                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord

                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        myT.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    ' For the SML and As materials the stored size can differ from the block size.
                    ' SML maps 75 to 80, 110 to 100 and 160 to 150; As maps 50 to 56, 75 to 70,
                    ' 110 to 100 and 160 to 150. Any other pair keeps strdn, and because the
                    ' checks exclude each other their order does not matter.
                    Dim dn As String = strdn
                    'PZI posebnost
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        dn = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        dn = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        dn = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dn = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        dn = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        dn = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        dn = "DN 150"
                    End If

                    ' x and y are always zero, so entries 1 and 3 hold "0;0" like entries 2, 4, 5
                    ' and 6.
                    Dim x As Double = 0.0
                    Dim y As Double = 0.0

                    Dim rb As ResultBuffer

                    ' Sixteen values: index 0 is the 1001 application name and indexes 1 to 15 are
                    ' 1000 strings read by position, so keep the order. Index 7 holds the mapped
                    ' size and indexes 8 to 10 hold the type, material and profile fields.
                    Dim args(15) As TypedValue
                    args.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    args.SetValue(New TypedValue(1000, (x.ToString & ";" & y.ToString)), 1)
                    args.SetValue(New TypedValue(1000, ("0;0")), 2)
                    args.SetValue(New TypedValue(1000, (x.ToString & ";" & y.ToString)), 3)
                    args.SetValue(New TypedValue(1000, ("0;0")), 4)
                    args.SetValue(New TypedValue(1000, ("0;0")), 5)
                    args.SetValue(New TypedValue(1000, ("0;0")), 6)
                    args.SetValue(New TypedValue(1000, dn), 7)
                    args.SetValue(New TypedValue(1000, Tip_kan), 8)
                    args.SetValue(New TypedValue(1000, Mat_kan), 9)
                    args.SetValue(New TypedValue(1000, Pro_kan), 10)
                    args.SetValue(New TypedValue(1000, "Z"), 11)
                    ' This branch writes "sISSOk_" at index 12, while the reuse branch writes
                    ' "sISSOk_REAL", so this entry depends on whether the definition was created
                    ' during this call.
                    args.SetValue(New TypedValue(1000, "sISSOk_"), 12)
                    args.SetValue(New TypedValue(1000, "0"), 13)
                    args.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    args.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    rb = New ResultBuffer(args)

                    br1.XData = rb

                    ' Flattens the dragged position onto Z = 0, keeping X and Y.
                    br1.Position = New Point3d(br1.Position.X, br1.Position.Y, 0)
                    ' Dodavanje geometrije u permanentni prostor modela
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = myT.GetObject(bt(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite)


                    ' Sets the model space Origin to the zero point; the reuse branch does not do
                    ' this.
                    acBlkTblRec.Origin = ptIns
                    acBlkTblRec.AppendEntity(br1)
                    myT.AddNewlyCreatedDBObject(br1, True)


                    acRegAppTbl.Dispose()

                    ' Zatvaranje transakcije
                    ' Promjene u bazi se nepovratno prihvaćaju
                    myT.Commit()
                    ' Za naknadnu obradu odbacujemo objekt trenzacije
                    myT.Dispose()
                Else
                    ' The reference was never added to the database, so it is disposed here. The
                    ' transaction ends uncommitted when the Using block closes.
                    br1.Dispose()
                End If
            Else
                'Ako već postoji definicija bloka, koristite ga
                Dim blk As String = "sISSOk_REAL_" & strImeDN
                ' The existing definition is reused as it is, and its geometry is not rebuilt.
                ' Changes to sirinaDN, kf or decRad therefore do not affect later insertions of
                ' the same size.
                blkRecId = bt(blk)

                'Ubacite novi blok, ali prvo stvorite novu referencu bloka
                Dim br1 As BlockReference
                br1 = New BlockReference(ptIns, blkRecId)

                ' Reset so that only code run during this drag can make the acceptance check pass.
                identifikator = 0

                'Izmjesti blok
                br1.Rotation = dbRot
                Dim m As New insertBlock(br1)
                doc.Editor.Drag(m)
                ' Uses the same acceptance check, registration and XData layout as the creation
                ' branch, apart from index 12.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = myT.GetObject(db.RegAppTableId,
                                                OpenMode.ForRead)

                    ' Provjerite je li ISSObjekt registriran
                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord

                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        myT.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    ' Uses the same size mapping as the creation branch; both copies must be
                    ' changed together.
                    Dim dn As String = strdn
                    'PZI posebnost
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        dn = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        dn = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        dn = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dn = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        dn = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        dn = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        dn = "DN 150"
                    End If


                    Dim x As Double = 0.0
                    Dim y As Double = 0.0

                    Dim rb As ResultBuffer

                    Dim args(15) As TypedValue
                    args.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    args.SetValue(New TypedValue(1000, (x.ToString & ";" & y.ToString)), 1)
                    args.SetValue(New TypedValue(1000, ("0;0")), 2)
                    args.SetValue(New TypedValue(1000, (x.ToString & ";" & y.ToString)), 3)
                    args.SetValue(New TypedValue(1000, ("0;0")), 4)
                    args.SetValue(New TypedValue(1000, ("0;0")), 5)
                    args.SetValue(New TypedValue(1000, ("0;0")), 6)
                    args.SetValue(New TypedValue(1000, dn), 7)
                    args.SetValue(New TypedValue(1000, Tip_kan), 8)
                    args.SetValue(New TypedValue(1000, Mat_kan), 9)
                    args.SetValue(New TypedValue(1000, Pro_kan), 10)
                    args.SetValue(New TypedValue(1000, "Z"), 11)
                    args.SetValue(New TypedValue(1000, "sISSOk_REAL"), 12)
                    args.SetValue(New TypedValue(1000, "0"), 13)
                    args.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    args.SetValue(New TypedValue(1000, "IssObjekt"), 15)


                    rb = New ResultBuffer(args)

                    br1.XData = rb
                    ' Flattens the dragged position onto Z = 0.
                    br1.Position = New Point3d(br1.Position.X, br1.Position.Y, 0)
                    ' Dodavanje geometrije u permanentni prostor modela
                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = myT.GetObject(bt(BlockTableRecord.ModelSpace),
                                                OpenMode.ForWrite)


                    ' Model space is opened for write only on this accepted path, so a declined
                    ' drag leaves it untouched.
                    acBlkTblRec.AppendEntity(br1)
                    myT.AddNewlyCreatedDBObject(br1, True)


                    acRegAppTbl.Dispose()

                    ' Zatvaranje transakcije
                    ' Promjene u bazi se nepovratno prihvaćaju
                    myT.Commit()
                    ' Za naknadnu obradu odbacujemo objekt trenzacije
                    myT.Dispose()
                Else
                    ' The unused reference is disposed, and the uncommitted transaction leaves the
                    ' drawing unchanged.
                    br1.Dispose()
                End If

            End If

        End Using

    End Sub

End Module
