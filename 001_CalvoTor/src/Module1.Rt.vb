' Builds a block of two concentric circles and a set of connected lines scaled from two pipe
' sizes, lets the user place a reference to it, and tags the placed reference with extended data.
' Rt builds the definition only when no block named "ISSOrt_REAL" plus imeLejera plus the joined
' size string exists; otherwise it reuses that definition. Both branches then run the same drag,
' check and XData steps. The module-level flag identifikator is reset to 0 before the drag and
' must read 1 afterwards for the reference to be kept. Module-level kf2, Mat_kan, Tip_kan and
' Pro_kan feed the geometry and the XData. All work happens in one transaction, so nothing is
' saved unless the placement is accepted.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Partial Public Module Module1

    ''' <summary>
    ''' strdn must contain at least one "/", because the second part is read without a check and a
    ''' missing slash throws IndexOutOfRangeException. decDNveci and decDNmanji set the two scale
    ''' factors. dbRot is the starting rotation of the reference, in radians as
    ''' BlockReference.Rotation expects.
    ''' </summary>
    Public Sub Rt(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim dnDijelovi() As String = strdn.Split("/"c)
        Dim dn As String

        ' Only the first two parts are joined, with no separator: "110/75" gives "11075", and
        ' anything after a second slash is ignored.
        dn = dnDijelovi(0) & dnDijelovi(1)

        ' VB's "/" on two Integers yields a Double, so nothing is truncated: 110 and 75 give kVeci
        ' = 3.4375, kRoo ≈ 1.4667 and kManji = 2.34375. A zero divisor gives Infinity rather than
        ' an exception.
        Dim kVeci As Double = decDNveci / 32
        Dim kRoo As Double = decDNveci / decDNmanji
        Dim kManji As Double = decDNmanji / 32


        Dim O1 As New Point3d(0, 0, 0)


        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)

            Dim btr As BlockTableRecord
            Dim crLine As Line
            Dim Krug1, Krug2 As Circle
            Dim FL1, FL2, FL3, FL4, FL5, FL6, FL7, FL8, FL9, FL10, FL11, FL12, FL13, FL14, FL15, PofPt1, PofPt2 As Point3d
            Dim objIDR1 As ObjectId
            Dim blRef As BlockReference


            ' The block name joins imeLejera and dn, so each combination gets its own definition,
            ' built once and reused on later calls.
            If Not bt.Has("ISSOrt_REAL" & imeLejera & dn) Then
                ' The block table was opened for read and must be upgraded before bt.Add can
                ' insert the new record.
                bt.UpgradeOpen()
                btr = New BlockTableRecord()
                btr.Name = "ISSOrt_REAL" & imeLejera & dn

                Krug1 = New Circle
                Krug1.SetDatabaseDefaults(db)
                Krug1.Center = O1
                ' With the 110/75 example, the inner radius is 1.6 × 3.4375 = 5.5.
                Krug1.Radius = 1.6 * kVeci
                Krug1.ColorIndex = 50
                btr.AppendEntity(Krug1)

                Krug2 = New Circle
                Krug2.SetDatabaseDefaults(db)
                Krug2.Center = O1
                ' The outer radius is 2.3 × 3.4375 = 7.90625 in the example; the same 2.3*kVeci
                ' distance returns for PofPt1, PofPt2 and kInsR.
                Krug2.Radius = 2.3 * kVeci
                Krug2.ColorIndex = 50
                btr.AppendEntity(Krug2)

                'Smjer prema gore    
                FL1 = PolarPoint(O1, 0, 4.4 * kManji * kf2 + 2.3 * kVeci + 0.4 * kManji)
                'Točke od kojih se radi prva linija
                FL2 = PolarPoint(FL1, 4.71238898, 2.3 * kManji)
                ' FL1 is built with the distance 4.4*kManji*kf2 + 2.3*kVeci + 0.4*kManji, the same
                ' expression later stored in the XData as kInsR. FL2 is offset from FL1 by
                ' 2.3*kManji, and FL3 is offset from FL2 by 4.6*kManji.
                FL3 = PolarPoint(FL2, 1.57079633, 4.6 * kManji)

                'prva linija

                crLine = New Line(FL2, FL3)
                ' SetDatabaseDefaults runs before ColorIndex because it resets the color to the
                ' drawing default; in the reverse order, colour 50 would be lost.
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                ' The two kf2-scaled offsets, 0.4 here and 2 for FL6, add up to the 2.4*kManji*kf2
                ' term of kInsLM.
                FL4 = PolarPoint(FL2, 3.14159265, 0.4 * kManji * kf2)

                'druga linija

                crLine = New Line(FL2, FL4)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                FL5 = PolarPoint(FL4, 1.57079633, 0.3 * kManji)

                'treća 
                crLine = New Line(FL4, FL5)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                FL6 = PolarPoint(FL5, 3.14159265, 2 * kManji * kf2)

                'cetvrta
                crLine = New Line(FL5, FL6)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                FL7 = PolarPoint(FL6, 2.35619449, 0.5657 * kManji)
                'peta
                crLine = New Line(FL6, FL7)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                FL8 = PolarPoint(FL3, 3.14159265, 0.4 * kManji * kf2)

                'sesta
                crLine = New Line(FL3, FL8)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                FL9 = PolarPoint(FL8, 4.71238898, 0.3 * kManji)

                'sedma
                crLine = New Line(FL8, FL4)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                FL10 = PolarPoint(FL9, 3.14159265, 2 * kManji * kf2)

                'osma
                crLine = New Line(FL9, FL10)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                FL11 = PolarPoint(FL10, 3.92699082, 0.5657 * kManji)
                'deveta
                crLine = New Line(FL10, FL11)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                ' This line and the next join the chain built from FL2/FL4 with the one built from
                ' FL3/FL8 at their far ends, FL6 to FL10 and FL7 to FL11.
                crLine = New Line(FL6, FL10)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                crLine = New Line(FL7, FL11)
                crLine.SetDatabaseDefaults(db)
                crLine.ColorIndex = 50
                btr.AppendEntity(crLine)

                'Smjer prema real
                PofPt1 = PolarPoint(O1, 5.51524044, 2.3 * kVeci)
                ' These two lines get no ColorIndex, so they keep the colour from
                ' SetDatabaseDefaults. They run from FL7 and FL11 to points placed at the outer
                ' circle's radius from the origin.
                crLine = New Line(FL7, PofPt1)
                crLine.SetDatabaseDefaults(db)
                btr.AppendEntity(crLine)

                PofPt2 = PolarPoint(O1, 0.767944871, 2.3 * kVeci)
                crLine = New Line(FL11, PofPt2)
                crLine.SetDatabaseDefaults(db)
                btr.AppendEntity(crLine)

                ' References to this definition cannot be exploded into loose entities.
                btr.Explodable = False
                bt.Add(btr)
                ' Registering the record with the transaction means it is rolled back with
                ' everything else if the transaction is not committed.
                tr.AddNewlyCreatedDBObject(btr, True)
                ' The id is looked up by name after bt.Add, so the reference points at the record
                ' just added.
                objIDR1 = bt(btr.Name)
                blRef = New BlockReference(O1, objIDR1)
                ' The flag is cleared before the drag, so a value left from an earlier call cannot
                ' count as acceptance.
                identifikator = 0

                blRef.Rotation = dbRot

                Dim ibl As New insertBlock(blRef)
                ' Editor.Drag runs the insertBlock jig, which moves and rotates blRef
                ' interactively; acceptance is signalled through identifikator.
                doc.Editor.Drag(ibl)
                ' Any value other than 1 goes to the Else branch, which discards the reference.
                If identifikator = 1 Then
                    Dim regAppTable As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    'Check if the RegApp Table record we want exists:
                    ' RegApp Table record name has to be validated before adding so we should not catch errors
                    If (regAppTable.Has("ISSObjekt") = False) Then
                        regAppTable.UpgradeOpen()

                        Dim regAppTableRecord As New RegAppTableRecord
                        ' This part of code adds RegApp Table record if the record
                        ' does not exist RegApp table
                        regAppTableRecord.Name = "ISSObjekt"
                        regAppTable.Add(regAppTableRecord)
                        tr.AddNewlyCreatedDBObject(regAppTableRecord, True)
                    End If

                    Dim DNreal As String

                    ' DNreal defaults to strdn and is changed only for listed size and material
                    ' pairs. strdn is fixed, so at most one line per material can match, and any
                    ' other combination is stored unchanged.
                    DNreal = strdn

                    ' For example, with Mat_kan "SML", "110/75" becomes "100/80" through the line
                    ' for that pair.
                    If strdn = "75/75" And Mat_kan = "SML" Then DNreal = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then DNreal = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then DNreal = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then DNreal = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then DNreal = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then DNreal = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then DNreal = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then DNreal = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then DNreal = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then DNreal = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then DNreal = "200/150"

                    ' The "As" table maps some sizes differently from "SML", for example 75/75 to
                    ' 70/70 instead of 80/80.
                    If strdn = "50/50" And Mat_kan = "As" Then DNreal = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then DNreal = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then DNreal = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then DNreal = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then DNreal = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then DNreal = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then DNreal = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then DNreal = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then DNreal = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then DNreal = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then DNreal = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then DNreal = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then DNreal = "200/150"


                    ' kInsR repeats the distance used for FL1. kInsLM = 2.4*kManji*kf2 +
                    ' 0.4*kManji; with kManji = 2.34375 its second term is 0.9375.
                    Dim kInsR As Double = 4.4 * kManji * kf2 + 2.3 * kVeci + 0.4 * kManji
                    Dim kInsLM As Double = 2.4 * kManji * kf2 + 0.4 * kManji

                    ' An upper bound of 15 gives 16 slots. Slot 0 must be the application name and
                    ' the rest are strings, read back by position.
                    Dim acTypValAr(15) As TypedValue
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' Double.ToString uses the current culture, so the decimal separator in
                    ' "kInsR;kInsLM" depends on the machine's settings.
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, kInsR.ToString & ";" & kInsLM.ToString), 1)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    ' With the earlier example the stored text is "DN 100/80".
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & DNreal), 7)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), 11)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOrt_"), 12)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim acRb As ResultBuffer = New ResultBuffer(acTypValAr)

                    blRef.XData = acRb

                    ' After the drag the Z coordinate is forced to 0, keeping the reference in the
                    ' XY plane whatever point the jig produced.
                    blRef.Position = New Point3d(blRef.Position.X, blRef.Position.Y, 0)

                    ' Model space is opened for write because the reference is appended to it.
                    Dim ms As BlockTableRecord =
                 tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ms.Origin = O1
                    ms.AppendEntity(blRef)

                    ' The reference joins the transaction only here, after the user has accepted
                    ' it.
                    tr.AddNewlyCreatedDBObject(blRef, True)
                    regAppTable.Dispose()
                    ' Commit saves the new definition, the application name and the reference
                    ' together.
                    tr.Commit()
                    tr.Dispose()

                Else
                    ' blRef was never added to the database, so it is disposed directly. The
                    ' transaction is not committed, so End Using aborts it and also drops the
                    ' block definition created above.
                    blRef.Dispose()
                End If
            Else

                Dim btr1 As ObjectId

                ' Reuse branch: the existing definition is looked up by the same composed name,
                ' and no geometry is rebuilt.
                btr1 = bt("ISSOrt_REAL" & imeLejera & dn)

                blRef = New BlockReference(O1, btr1)
                ' Same reset-drag-check sequence as in the new-definition branch.
                identifikator = 0

                blRef.Rotation = dbRot

                Dim ibl As New insertBlock(blRef)
                doc.Editor.Drag(ibl)
                If identifikator = 1 Then
                    Dim regAppTable As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    'Check if the RegApp Table record we want exists:
                    ' RegApp Table record name has to be validated before adding so we should not catch errors
                    If (regAppTable.Has("ISSObjekt") = False) Then
                        regAppTable.UpgradeOpen()

                        Dim regAppTableRecord As New RegAppTableRecord
                        ' This part of code adds RegApp Table record if the record
                        ' does not exist RegApp table
                        regAppTableRecord.Name = "ISSObjekt"
                        regAppTable.Add(regAppTableRecord)
                        tr.AddNewlyCreatedDBObject(regAppTableRecord, True)
                    End If

                    Dim DNreal As String

                    ' Same size mapping as in the new-definition branch, so both branches write
                    ' the same DN text for the same input.
                    DNreal = strdn

                    If strdn = "75/75" And Mat_kan = "SML" Then DNreal = "80/80"
                    If strdn = "110/110" And Mat_kan = "SML" Then DNreal = "100/100"
                    If strdn = "160/160" And Mat_kan = "SML" Then DNreal = "150/150"
                    If strdn = "75/50" And Mat_kan = "SML" Then DNreal = "80/50"
                    If strdn = "110/50" And Mat_kan = "SML" Then DNreal = "100/50"
                    If strdn = "110/75" And Mat_kan = "SML" Then DNreal = "100/80"
                    If strdn = "125/75" And Mat_kan = "SML" Then DNreal = "125/80"
                    If strdn = "125/110" And Mat_kan = "SML" Then DNreal = "125/100"
                    If strdn = "160/110" And Mat_kan = "SML" Then DNreal = "150/100"
                    If strdn = "160/125" And Mat_kan = "SML" Then DNreal = "150/125"
                    If strdn = "200/160" And Mat_kan = "SML" Then DNreal = "200/150"

                    If strdn = "50/50" And Mat_kan = "As" Then DNreal = "56/56"
                    If strdn = "75/75" And Mat_kan = "As" Then DNreal = "70/70"
                    If strdn = "110/110" And Mat_kan = "As" Then DNreal = "100/100"
                    If strdn = "160/160" And Mat_kan = "As" Then DNreal = "150/150"
                    If strdn = "50/32" And Mat_kan = "As" Then DNreal = "56/32"
                    If strdn = "75/50" And Mat_kan = "As" Then DNreal = "70/56"
                    If strdn = "110/50" And Mat_kan = "As" Then DNreal = "100/56"
                    If strdn = "110/75" And Mat_kan = "As" Then DNreal = "100/70"
                    If strdn = "125/75" And Mat_kan = "As" Then DNreal = "125/70"
                    If strdn = "125/110" And Mat_kan = "As" Then DNreal = "125/100"
                    If strdn = "160/110" And Mat_kan = "As" Then DNreal = "150/100"
                    If strdn = "160/125" And Mat_kan = "As" Then DNreal = "150/125"
                    If strdn = "200/160" And Mat_kan = "As" Then DNreal = "200/150"
                    Dim kInsR As Double = 4.4 * kDNmanji * kf2 + 2.3 * kDNveci + 0.4 * kDNmanji
                    Dim kInsLM As Double = 2.4 * kManji * kf2 + 0.4 * kManji

                    ' The same 16-slot layout as above, so readers of the XData see one format
                    ' whichever branch placed the block.
                    Dim acTypValAr(15) As TypedValue
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, kInsR.ToString & ";" & kInsLM.ToString), 1)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & DNreal), 7)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R90"), 11)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOrt_"), 12)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)


                    Dim acRb As ResultBuffer = New ResultBuffer(acTypValAr)

                    blRef.XData = acRb

                    blRef.Position = New Point3d(blRef.Position.X, blRef.Position.Y, 0)

                    Dim ms As BlockTableRecord =
                tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' The reference is appended to model space and registered with the transaction
                    ' before the commit.
                    ms.AppendEntity(blRef)
                    tr.AddNewlyCreatedDBObject(blRef, True)

                    regAppTable.Dispose()
                    ' Only an accepted placement commits, which here saves the application name
                    ' and the new reference.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' Disposing the unadded reference and leaving without a commit leaves the
                    ' drawing unchanged.
                    blRef.Dispose()
                End If
            End If
        End Using
    End Sub

End Module
