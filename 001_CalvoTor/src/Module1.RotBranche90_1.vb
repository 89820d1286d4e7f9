' Builds a 90-degree branch symbol and places it in the active drawing's model space.
' RotBranche90_1 derives scale lengths from the two sizes in strdn. If the block table has no
' definition named from imeLejera and that size, it first draws one from two centred circles, two
' stub outlines and joining lines. It then drags a reference, rotated by dbRot, through the
' insertBlock jig, and continues only if identifikator reads 1 afterwards: it registers the
' ISSObjekt application, attaches a 16-item XData record and appends the reference. Everything
' runs in one transaction that is committed only on that path, so otherwise disposing it discards
' all changes, including a definition just built.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Interaction
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json

Partial Public Module Module1

    ''' <summary>
    ''' strdn must contain at least one "/" (as in "110/50"), because element 1 of the split is read
    ''' unconditionally and a string without a slash throws there. decDNveci and decDNmanji are the
    ''' larger and smaller sizes, and dbRot is the rotation given to the reference before dragging.
    ''' The routine also reads kf1, Mat_kan, Tip_kan and Pro_kan and writes identifikator, none of
    ''' which are declared here.
    ''' </summary>
    Public Sub RotBranche90_1(strdn As String, decDNveci As Integer, decDNmanji As Integer, dbRot As Double, strTocka As String, imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim dnDijelovi As String() = strdn.Split(New [Char]() {"/"c})

        ' The two halves are joined without the slash, so "110/50" gives "11050". With imeLejera
        ' "K1", the definition name is then "ISSOb902_REALK111050", and each distinct pair gets
        ' its own cached definition.
        Dim tip_veze As String = dnDijelovi(0) & dnDijelovi(1)
        ' The "/" operator on two Integers gives a Double, so 110 yields moduo 3.4375 rather than
        ' 3. Every length drawn below is a multiple of moduo or moduo_manji (1.5625 for 50).
        Dim moduo As Double = decDNveci / 32
        Dim kt_rac As Double = decDNveci / decDNmanji
        Dim moduo_manji As Double = decDNmanji / 32
        ' The block geometry is drawn around this origin, and the reference is first created here
        ' before the jig moves it.
        Dim oTocka As New Point3d(0, 0, 0)

        '-------------------------------------
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord
            Dim t110, t1010, t120, t130, t140, t150, t1020, t1030, t1040, t1050, t1060, t160 As Point3d
            Dim t220, t230, t240, t250, t260, t270, t280, t290, t2100, t300, t510, t511, t411, t411_1 As Point3d

            ' The geometry is built only when no definition of this name exists. After that, later
            ' calls reuse the stored definition, so edits to the drawing code below do not change
            ' drawings that already hold one.
            If Not bt.Has("ISSOb902_REAL" & imeLejera & tip_veze) Then

                ' bt was opened ForRead, and the Add further down needs write access, so it is
                ' upgraded before anything is added.
                bt.UpgradeOpen()
                btr = New BlockTableRecord()
                btr.Name = "ISSOb902_REAL" & imeLejera & tip_veze
                Dim ln As Line
                Dim kr As Circle

                ' The two circles are centred on the origin with radii 1.6 and 2.3 times
                ' moduo_manji, which gives 2.5 and 3.59375 for a smaller size of 50. The outer
                ' length 2.3 * moduo_manji is the same one used for t510 to t411_1.
                kr = New Circle
                kr.SetDatabaseDefaults(db)
                kr.Center = oTocka
                kr.Radius = 1.6 * moduo_manji
                kr.ColorIndex = 50
                btr.AppendEntity(kr)
                kr = New Circle
                kr.SetDatabaseDefaults(db)
                kr.Center = oTocka
                kr.Radius = 2.3 * moduo_manji
                kr.ColorIndex = 50
                btr.AppendEntity(kr)

                ' The left stub's start is reached from the origin in two steps: first by 4.4 *
                ' moduo * kf1 + 2.3 * moduo_manji + 0.4 * moduo, then by 1.6 * moduo. For "110/50"
                ' with kf1 equal to 1, the first length is 15.125 + 3.59375 + 1.375 = 20.09375.
                ' The right stub and ISSt1 use this same expression.
                t110 = PolarPoint(PolarPoint(oTocka, 3.14159265, 4.4 * moduo * kf1 + 2.3 * moduo_manji + 0.4 * moduo), 4.71238898, 1.6 * moduo)
                ' The offset here is 3.2 * moduo, twice the 1.6 * moduo used to reach t110, so
                ' this edge is 11 long for a larger size of 110.
                t1010 = PolarPoint(t110, 1.57079633, 3.2 * moduo)
                ln = New Line(t110, t1010)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ' From here two parallel chains are traced: t110, t120, t130, t140, t150 on one
                ' side and t1010 through t1050 on the other. Each chain has a 0.5657 * moduo
                ' diagonal step, a 2 * moduo * kf1 step, a 0.3 * moduo step and a 0.4 * moduo *
                ' kf1 step. The lines after the chains join matching points across them.
                t120 = PolarPoint(t110, 5.49778714, 0.5657 * moduo)
                ln = New Line(t110, t120)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t130 = PolarPoint(t120, 0, 2 * moduo * kf1)
                ln = New Line(t120, t130)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t140 = PolarPoint(t130, 4.71238898, 0.3 * moduo)
                ln = New Line(t130, t140)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t150 = PolarPoint(t140, 0, 0.4 * moduo * kf1)
                ln = New Line(t140, t150)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t1020 = PolarPoint(t1010, 0.78539816, 0.5657 * moduo)
                ln = New Line(t1010, t1020)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t1030 = PolarPoint(t1020, 0, 2 * moduo * kf1)
                ln = New Line(t1020, t1030)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t1040 = PolarPoint(t1030, 1.57079633, 0.3 * moduo)
                ln = New Line(t1030, t1040)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t1050 = PolarPoint(t1040, 0, 0.4 * moduo * kf1)
                ln = New Line(t1040, t1050)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ln = New Line(t140, t1040)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ln = New Line(t120, t1020)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ln = New Line(t150, t1050)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ' t1060 and t160 are not drawn as part of the stub. They are the start points of
                ' the joining lines chosen by strdn further down, each 0.7 * moduo from the last
                ' point of its chain.
                t1060 = PolarPoint(t1050, 4.71238898, 0.7 * moduo)
                t160 = PolarPoint(t150, 1.57079633, 0.7 * moduo)

                ' The right stub starts at the same first length from the origin but on the other
                ' side, using angle 0. Its second offset is 2.3 * moduo instead of 1.6 * moduo, so
                ' its end edge is 4.6 * moduo long (15.8125 for 110) against 3.2 * moduo on the
                ' left.
                t220 = PolarPoint(PolarPoint(oTocka, 0, 4.4 * moduo * kf1 + 2.3 * moduo_manji + 0.4 * moduo), 4.71238898, 2.3 * moduo)
                t230 = PolarPoint(t220, 1.57079633, 4.6 * moduo)
                ln = New Line(t220, t230)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ' The right stub is traced back toward the origin with steps of 0.4 * moduo * kf1,
                ' 0.3 * moduo, 2 * moduo * kf1 and 0.5657 * moduo, ending at t270 and t300. Those
                ' two points are where its joining lines attach.
                t240 = PolarPoint(t220, 3.14159265, 0.4 * moduo * kf1)
                ln = New Line(t220, t240)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t250 = PolarPoint(t240, 1.57079633, 0.3 * moduo)
                ln = New Line(t240, t250)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t260 = PolarPoint(t250, 3.14159265, 2 * moduo * kf1)
                ln = New Line(t250, t260)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t270 = PolarPoint(t260, 2.35619449, 0.5657 * moduo)
                ln = New Line(t260, t270)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t280 = PolarPoint(t230, 3.14159265, 0.4 * moduo * kf1)
                ln = New Line(t230, t280)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t290 = PolarPoint(t280, 4.71238898, 0.3 * moduo)
                ln = New Line(t280, t240)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t2100 = PolarPoint(t290, 3.14159265, 2 * moduo * kf1)
                ln = New Line(t290, t2100)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                t300 = PolarPoint(t2100, 3.92699082, 0.5657 * moduo)
                ln = New Line(t2100, t300)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ' These two lines close the right stub's outline across its chains, mirroring the
                ' cross lines of the left stub.
                ln = New Line(t260, t2100)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)
                ln = New Line(t270, t300)
                ln.SetDatabaseDefaults(db)
                ln.ColorIndex = 50
                btr.AppendEntity(ln)

                ' These are the default attachment points for sizes that no block below overrides,
                ' all passed the outer circle's length. In each set the t510 and t511 angles add
                ' up to 6.28318531, as do the t411 and t411_1 angles, while t510 and t411 add up
                ' to 3.14159265.
                t510 = PolarPoint(oTocka, 0.767944871, 2.3 * moduo_manji)
                t511 = PolarPoint(oTocka, 5.51524044, 2.3 * moduo_manji)
                t411 = PolarPoint(oTocka, 2.37364778, 2.3 * moduo_manji)
                t411_1 = PolarPoint(oTocka, 3.90953752, 2.3 * moduo_manji)

                'koncni tockaove priklucnih cevi
                If strdn = "50/32" Or strdn = "75/50" Or strdn = "125/110" Then
                    ' The size sets tested in these blocks do not overlap, so at most one override
                    ' replaces the defaults. A size such as "50/50" keeps the default angles.
                    t510 = PolarPoint(oTocka, 0.907571211, 2.3 * moduo_manji)
                    t511 = PolarPoint(oTocka, 5.3756141, 2.3 * moduo_manji)
                    t411 = PolarPoint(oTocka, 2.23402144, 2.3 * moduo_manji)
                    t411_1 = PolarPoint(oTocka, 4.04916386, 2.3 * moduo_manji)

                End If
                If strdn = "110/50" Then
                    t510 = PolarPoint(oTocka, 1.01229097, 2.3 * moduo_manji)
                    t511 = PolarPoint(oTocka, 5.27089434, 2.3 * moduo_manji)
                    t411 = PolarPoint(oTocka, 2.12930169, 2.3 * moduo_manji)
                    t411_1 = PolarPoint(oTocka, 4.15388362, 2.3 * moduo_manji)

                End If
                If strdn = "160/110" Then
                    ' For "160/110", t510 equals t411 and t511 equals t411_1, so the joining lines
                    ' from both stubs meet at the same two points.
                    t510 = PolarPoint(oTocka, 1.57079633, 2.3 * moduo_manji)
                    t511 = PolarPoint(oTocka, 4.71238898, 2.3 * moduo_manji)
                    t411 = PolarPoint(oTocka, 1.57079633, 2.3 * moduo_manji)
                    t411_1 = PolarPoint(oTocka, 4.71238898, 2.3 * moduo_manji)

                End If
                If strdn = "160/125" Then
                    t510 = PolarPoint(oTocka, 1.09955743, 2.3 * moduo_manji)
                    t511 = PolarPoint(oTocka, 5.18362788, 2.3 * moduo_manji)
                    t411 = PolarPoint(oTocka, 2.04203522, 2.3 * moduo_manji)
                    t411_1 = PolarPoint(oTocka, 4.24115008, 2.3 * moduo_manji)
                End If
                If strdn = "200/160" Or strdn = "250/200" Or strdn = "125/75" Then
                    t510 = PolarPoint(oTocka, 1.04719755, 2.3 * moduo_manji)
                    t511 = PolarPoint(oTocka, 5.23598776, 2.3 * moduo_manji)
                    t411 = PolarPoint(oTocka, 2.0943951, 2.3 * moduo_manji)
                    t411_1 = PolarPoint(oTocka, 4.1887902, 2.3 * moduo_manji)
                End If
                If strdn = "110/75" Then
                    t510 = PolarPoint(oTocka, 0.872664626, 2.3 * moduo_manji)
                    t511 = PolarPoint(oTocka, 5.41052068, 2.3 * moduo_manji)
                    t411 = PolarPoint(oTocka, 2.26892803, 2.3 * moduo_manji)
                    t411_1 = PolarPoint(oTocka, 4.01425728, 2.3 * moduo_manji)
                End If

                '-----------------------------------------------------------------------------------------------
                If strdn = "50/32" Or strdn = "75/50" Or strdn = "110/50" Or strdn = "110/75" Or strdn = "125/75" Then
                    ' For these five sizes the stubs are joined directly, t1060 to t300 and t160
                    ' to t270, and the circle points chosen above are not used. Like the lines in
                    ' the other branch, these get no ColorIndex, so they keep the database default
                    ' colour instead of 50.
                    ln = New Line(t1060, t300)
                    ln.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln)
                    ln = New Line(t160, t270)
                    ln.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln)
                Else
                    ' All other sizes join each stub to the outer circle. t1060 and t160 from the
                    ' left stub run to t411 and t411_1, and t270 and t300 from the right stub meet
                    ' t511 and t510.
                    ln = New Line(t1060, t411)
                    ln.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln)
                    ln = New Line(t160, t411_1)
                    ln.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln)
                    ln = New Line(t510, t300)
                    ln.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln)
                    ln = New Line(t511, t270)
                    ln.SetDatabaseDefaults(db)
                    btr.AppendEntity(ln)
                End If

                ' With Explodable set to False, references to this definition cannot be exploded.
                ' The definition is then added to the table and registered with the transaction,
                ' which makes it part of the drawing only if the transaction commits.
                btr.Explodable = False
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                ' The new definition is looked up by its name, so the ObjectId comes from the
                ' block table just added to.
                Dim blkId As ObjectId = bt(btr.Name)
                Dim blkRef As New BlockReference(oTocka, blkId)
                ' identifikator is reset just before dragging, so a value left over from an
                ' earlier call cannot trigger the insertion. The rest of the routine runs only
                ' when it reads 1 after Drag returns; the value in res is not consulted.
                identifikator = 0
                ' The rotation is set before the jig starts, so the drag begins with the symbol
                ' already turned by dbRot.
                blkRef.Rotation = dbRot
                Dim jig As New insertBlock(blkRef)
                Dim res As PromptResult = doc.Editor.Drag(jig)
                If identifikator = 1 Then
                    ' XData whose first item (code 1001) names an application is accepted only
                    ' once that name is registered in the RegAppTable. For that reason ISSObjekt
                    ' is added the first time, inside the same transaction.
                    Dim racTable As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If racTable.Has("ISSObjekt") = False Then
                        racTable.UpgradeOpen() ' Need to upgrade to have write access'
                        Dim racTableRecord As New RegAppTableRecord() ' creating a new one'
                        racTableRecord.Name = "ISSObjekt" ' name it something meaningfull
                        racTable.Add(racTableRecord) ' add it to the table in the Database
                        tr.AddNewlyCreatedDBObject(racTableRecord, True) 'add it to the Transaction
                    End If

                    ' For materials "SML" and "As", the stored size label replaces listed plastic
                    ' sizes with other values; for example, "110/75" becomes "100/80" for SML and
                    ' "100/70" for As. Any other size or material keeps strdn unchanged. This
                    ' mapping is repeated in the other branch, so both copies must be changed
                    ' together.
                    Dim strDN6 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        strDN6 = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        strDN6 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        strDN6 = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        strDN6 = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        strDN6 = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        strDN6 = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        strDN6 = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        strDN6 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        strDN6 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        strDN6 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        strDN6 = "200/150"
                    End If
                    If strdn = "50/50" And Mat_kan = "As" Then
                        strDN6 = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        strDN6 = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        strDN6 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        strDN6 = "150/150"
                    End If
                    If strdn = "50/32" And Mat_kan = "As" Then
                        strDN6 = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        strDN6 = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        strDN6 = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        strDN6 = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        strDN6 = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        strDN6 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        strDN6 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        strDN6 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        strDN6 = "200/150"
                    End If
                    ' ISSt1 equals the stub's first distance from the origin, and ISSt1_ is 2.4 *
                    ' moduo * kf1 + 0.4 * moduo. For "110/50" with kf1 equal to 1, these are
                    ' 20.09375 and 9.625. ISSt2 and ISSt2_ repeat the same formulas.
                    Dim ISSt1 As Double = 4.4 * moduo * kf1 + 2.3 * moduo_manji + 0.4 * moduo
                    Dim ISSt1_ As Double = 2.4 * moduo * kf1 + 0.4 * moduo
                    Dim ISSt2 As Double = 4.4 * moduo * kf1 + 2.3 * moduo_manji + 0.4 * moduo
                    Dim ISSt2_ As Double = 2.4 * moduo * kf1 + 0.4 * moduo

                    ' The record has 16 items in fixed positions. Item 0 is the 1001 application
                    ' name, and items 1 and 4 hold "a;b" number pairs. Items 2, 3, 5 and 6 are
                    ' "0;0", and item 7 is "DN " plus the mapped size. Items 8 to 10 copy Tip_kan,
                    ' Mat_kan and Pro_kan, and items 11 to 15 are constant markers.
                    Dim xdataValues(0 To 15) As TypedValue
                    xdataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    ' Double.ToString follows the current culture, so the pair may read
                    ' "20.09375;9.625" or "20,09375;9,625" depending on the system's decimal
                    ' separator.
                    xdataValues.SetValue(New TypedValue(1000, ISSt1.ToString & ";" & ISSt1_.ToString), 1)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 2)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 3)
                    xdataValues.SetValue(New TypedValue(1000, ISSt2.ToString & ";" & ISSt2_.ToString), 4)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 5)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 6)
                    xdataValues.SetValue(New TypedValue(1000, "DN " & strDN6), 7)
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "R90"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOb902_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim xdataBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New ResultBuffer(xdataValues)

                    blkRef.XData = xdataBuffer
                    ' Whatever Z the jig left in the position is dropped, so the reference sits at
                    ' elevation 0.
                    blkRef.Position = New Point3d(blkRef.Position.X, blkRef.Position.Y, 0)
                    ' Model space is opened ForWrite because the reference is appended to it. Only
                    ' this branch also sets model space's Origin to the origin point.
                    Dim btr1 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr1.Origin = oTocka

                    btr1.AppendEntity(blkRef)
                    tr.AddNewlyCreatedDBObject(blkRef, True)

                    ' Commit makes the new definition, the application registration and the
                    ' reference permanent, and Exit Sub then leaves the routine.
                    racTable.Dispose()
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                End If
            Else
                ' An existing definition is reused unchanged, and the insertion steps that follow
                ' repeat those of the other branch.
                Dim blkId As ObjectId = bt("ISSOb902_REAL" & imeLejera & tip_veze)

                Dim blkRef As New BlockReference(oTocka, blkId)
                'ubaci blok
                identifikator = 0

                blkRef.Rotation = dbRot

                Dim jig As New insertBlock(blkRef)
                Dim res As PromptResult = doc.Editor.Drag(jig)

                If identifikator = 1 Then
                    Dim racTable As RegAppTable = DirectCast(tr.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If racTable.Has("ISSObjekt") = False Then
                        racTable.UpgradeOpen() ' Need to upgrade to have write access'
                        Dim racTableRecord As New RegAppTableRecord() ' creating a new one'
                        racTableRecord.Name = "ISSObjekt" ' name it something meaningfull
                        racTable.Add(racTableRecord) ' add it to the table in the Database
                        tr.AddNewlyCreatedDBObject(racTableRecord, True) 'add it to the Transaction
                    End If

                    ' This is a copy of the size mapping in the new-definition branch and must
                    ' stay identical to it.
                    Dim strDN6 As String = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        strDN6 = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        strDN6 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        strDN6 = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        strDN6 = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        strDN6 = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        strDN6 = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        strDN6 = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        strDN6 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        strDN6 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        strDN6 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        strDN6 = "200/150"
                    End If
                    If strdn = "50/50" And Mat_kan = "As" Then
                        strDN6 = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        strDN6 = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        strDN6 = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        strDN6 = "150/150"
                    End If
                    If strdn = "50/32" And Mat_kan = "As" Then
                        strDN6 = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        strDN6 = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        strDN6 = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        strDN6 = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        strDN6 = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        strDN6 = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        strDN6 = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        strDN6 = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        strDN6 = "200/150"
                    End If

                    ' These are the same XData distances as in the other branch, with identical
                    ' values for the same size and kf1.
                    Dim ISSt1 As Double = 4.4 * moduo * kf1 + 2.3 * moduo_manji + 0.4 * moduo
                    Dim ISSt1_ As Double = 2.4 * moduo * kf1 + 0.4 * moduo
                    Dim ISSt2 As Double = 4.4 * moduo * kf1 + 2.3 * moduo_manji + 0.4 * moduo
                    Dim ISSt2_ As Double = 2.4 * moduo * kf1 + 0.4 * moduo

                    Dim xdataValues(0 To 15) As TypedValue
                    xdataValues.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    xdataValues.SetValue(New TypedValue(1000, ISSt1.ToString & ";" & ISSt1_.ToString), 1)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 2)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 3)
                    xdataValues.SetValue(New TypedValue(1000, ISSt2.ToString & ";" & ISSt2_.ToString), 4)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 5)
                    xdataValues.SetValue(New TypedValue(1000, "0;0"), 6)
                    xdataValues.SetValue(New TypedValue(1000, "DN " & strDN6), 7)
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "R90"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOb902_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    Dim xdataBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New ResultBuffer(xdataValues)

                    blkRef.XData = xdataBuffer

                    ' As in the other branch, the jig's Z is dropped so the reference lies at
                    ' elevation 0.
                    blkRef.Position = New Point3d(blkRef.Position.X, blkRef.Position.Y, 0)

                    Dim btr1 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr1.AppendEntity(blkRef)
                    tr.AddNewlyCreatedDBObject(blkRef, True)
                    ' Committing here keeps the reference and any new application registration. If
                    ' identifikator is not 1, the Using block disposes the transaction without a
                    ' commit, which discards them.
                    racTable.Dispose()
                    tr.Commit()
                    tr.Dispose()
                End If

            End If
        End Using
    End Sub
End Module
