' Defines a pipe-reducer symbol as an AutoCAD block built from line entities, lets the user place
' a reference to it interactively, and tags the placed reference with extended data. Reduction
' derives a block name and two scale factors from the DN label and the two diameters. It builds
' the block definition once per name and otherwise reuses the existing one. Both branches then
' reset identifikator and run the insertBlock jig through Editor.Drag. Only when identifikator
' reads 1 afterwards do they register the ISSObjekt application, attach sixteen XData values and
' append the reference to model space. Everything runs inside one transaction, so a cancelled
' placement also discards a block definition created in the same call.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Module Module1

#Region "Crtanje blokova"
#Region "Insert blokovi"
    ''' <summary>
    ''' strdn must hold a label such as "DN 110/75": a "/" must be present or the Split index 1
    ''' throws, and the part before it needs a three-character prefix. imeLejera becomes part of the
    ''' block name, so each distinct value gets its own definition. kf1, kfb1, kf2, kfb2, Mat_kan,
    ''' Tip_kan and Pro_kan come from outside this method and are only read here.
    ''' </summary>
    Public Sub Reduction(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim strSplitDN() As String = strdn.Split("/")
        ' Drops the first three characters of the part before "/" and appends the part after it.
        ' For example, "DN 110/75" gives "110" & "75" = "11075", so the block name becomes
        ' "ISSOred_REAL" & imeLejera & "11075".
        Dim strNazivDN As String = Mid(strSplitDN(0), 4, Len(strSplitDN(0)) - 3) & strSplitDN(1)

        ' VB's / is floating division, so decDNveci = 110 gives dbDN = 3.4375 and the larger end's
        ' half-height 1.6 * dbDN = 5.5. Every dimension of the larger end is a multiple of dbDN.
        Dim dbDN As Double = decDNveci / 32
        Dim dbDN2 As Double = decDNveci / decDNmanji
        ' Scale for the smaller end: decDNmanji = 75 gives dbDN3 = 2.34375, so its end line
        ' half-height 2.3 * dbDN3 is about 5.39.
        Dim dbDN3 As Double = decDNmanji / 32


        ' The block geometry is built around this point, which also serves as the definition's
        ' base point; the reference starts here before the drag moves it.
        Dim ptOrig As New Point3d(0.0, 0.0, 0.0)

        Using tranzakcija1 As Transaction = db.TransactionManager.StartTransaction
            ' Opened for read and upgraded only when a new definition has to be added.
            Dim blokTabela1 As BlockTable = tranzakcija1.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim blokRec1 As BlockTableRecord
            Dim acLine As Line
            Dim ptTocka1, ptTocka2, ptTocka3, ptTocka4, ptTocka5, ptTocka6, ptTocka7, ptTocka8, ptTocka9, ptTocka10, ptTocka11, ptTocka12, ptTocka13, ptTocka14, ptTocka15, ptTocka16, ptTocka17, ptTocka18, ptTocka19, ptTocka20, ptTocka21 As Point3d
            ' The definition is built only once per name. When it already exists, the Else branch
            ' reuses it as stored, so later changes to the kf values do not alter geometry already
            ' saved under that name.
            If blokTabela1.Has("ISSOred_REAL" & imeLejera & strNazivDN) = False Then
                blokTabela1.UpgradeOpen()
                blokRec1 = New BlockTableRecord
                blokRec1.Name = "ISSOred_REAL" & imeLejera & strNazivDN

                'pocetak blok

                ptTocka1 = PolarPoint(ptOrig, 1.57079633, (1.6 * dbDN))
                ' Angles passed throughout are radians: 1.57079633 is π/2 (up), 4.71238898 is 3π/2
                ' (down), 3.14159265 is π (left), 0 is right, and the diagonals are π/4, 3π/4,
                ' 5π/4 and 7π/4. ptTocka1 and ptTocka2 sit above and below the origin and anchor
                ' the connecting lines drawn last.
                ptTocka2 = PolarPoint(ptOrig, 4.71238898, (1.6 * dbDN))

                ' The larger end is centred left of the origin. The same distance is stored later
                ' as Ctocke1 in the XData, so both formulas must stay in step.
                ptTocka3 = PolarPoint(ptOrig, 3.14159265, ((4.4 - kfb1) * dbDN * kf1) + (0.4 * dbDN))
                ptTocka4 = PolarPoint(ptTocka3, 4.71238898, 1.6 * dbDN)
                ' Vertical end line spanning 3.2 * dbDN, from ptTocka4 below the left centre to
                ' ptTocka5 above it.
                ptTocka5 = PolarPoint(ptTocka4, 1.57079633, 3.2 * dbDN)
                acLine = New Line(ptTocka4, ptTocka5)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' A 0.5657 step at 45 degrees moves about 0.4 both across and down (0.5657 ×
                ' 0.7071 ≈ 0.4). So ptTocka6 lies 0.4 * dbDN right of and below ptTocka4, and that
                ' 0.4 is the extra term in Cduzina1.
                ptTocka6 = PolarPoint(ptTocka4, 5.49778714, 0.5657 * dbDN)
                acLine = New Line(ptTocka4, ptTocka6)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' Lower outline of the larger end: a 2 * dbDN * kf1 run, a 0.3 * dbDN step down,
                ' then a further 0.4 * dbDN * kf1 run, totalling 2.4 * dbDN * kf1 horizontally
                ' after the diagonal.
                ptTocka7 = PolarPoint(ptTocka6, 0, 2 * dbDN * kf1)
                acLine = New Line(ptTocka6, ptTocka7)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)


                ptTocka8 = PolarPoint(ptTocka7, 4.71238898, 0.3 * dbDN)
                acLine = New Line(ptTocka7, ptTocka8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)


                ptTocka9 = PolarPoint(ptTocka8, 0, 0.4 * dbDN * kf1)
                acLine = New Line(ptTocka8, ptTocka9)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' The upper outline mirrors the lower one about the horizontal axis through the
                ' centre, using π/4 and an upward step instead of 7π/4 and a downward one.
                ptTocka10 = PolarPoint(ptTocka5, 0.78539816, 0.5657 * dbDN)
                acLine = New Line(ptTocka5, ptTocka10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ptTocka11 = PolarPoint(ptTocka10, 0, 2 * dbDN * kf1)
                acLine = New Line(ptTocka10, ptTocka11)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)


                ptTocka12 = PolarPoint(ptTocka11, 1.57079633, 0.3 * dbDN)
                acLine = New Line(ptTocka11, ptTocka12)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)


                ptTocka13 = PolarPoint(ptTocka12, 0, 0.4 * dbDN * kf1)
                acLine = New Line(ptTocka12, ptTocka13)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' Vertical lines join each matching pair of upper and lower outline points,
                ' closing the steps of the larger end.
                acLine = New Line(ptTocka8, ptTocka12)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                acLine = New Line(ptTocka6, ptTocka10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                acLine = New Line(ptTocka9, ptTocka13)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' ptTocka14 and ptTocka15 lie 0.7 * dbDN inward from the outer ends of the upper
                ' and lower outline. They are not drawn here but serve as endpoints of the
                ' connecting lines.
                ptTocka14 = PolarPoint(ptTocka13, 4.71238898, 0.7 * dbDN)
                ptTocka15 = PolarPoint(ptTocka9, 1.57079633, 0.7 * dbDN)

                'centar 2
                ptTocka16 = PolarPoint(ptOrig, 0, ((4.4 - kfb2) * dbDN3 * kf2) + (0.4 * dbDN3))
                ' The smaller end is centred right of the origin with its own scale dbDN3, and its
                ' centre distance is stored as Ctocke2. Its end line spans 4.6 * dbDN3, and its
                ' outline is built leftwards towards the origin.
                ptTocka17 = PolarPoint(ptTocka16, 4.71238898, 2.3 * dbDN3)
                ptTocka18 = PolarPoint(ptTocka17, 1.57079633, 4.6 * dbDN3)
                acLine = New Line(ptTocka17, ptTocka18)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' Lower outline runs left: 0.4 * dbDN3 * kf2, a 0.3 * dbDN3 step up, then 2 *
                ' dbDN3 * kf2, giving the same 2.4 × kf2 total used in Cduzina2.
                ptTocka19 = PolarPoint(ptTocka17, 3.14159265, 0.4 * dbDN3 * kf2)
                acLine = New Line(ptTocka17, ptTocka19)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ptTocka20 = PolarPoint(ptTocka19, 1.57079633, 0.3 * dbDN3)
                acLine = New Line(ptTocka19, ptTocka20)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ptTocka21 = PolarPoint(ptTocka20, 3.14159265, 2 * dbDN3 * kf2)
                acLine = New Line(ptTocka20, ptTocka21)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                'kosa duz strana
                Dim ptKosa1 As Point3d = PolarPoint(ptTocka21, 2.35619449, 0.5657 * dbDN3)
                ' The 3π/4 diagonal of length 0.5657 * dbDN3 adds 0.4 * dbDN3 leftwards, which is
                ' the extra term in Cduzina2.
                acLine = New Line(ptTocka21, ptKosa1)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' Upper outline of the smaller end, built leftwards from the top of its end line
                ' to mirror the lower outline.
                Dim ptLinija1 As Point3d = PolarPoint(ptTocka18, 3.14159265, 0.4 * dbDN3 * kf2)
                acLine = New Line(ptTocka18, ptLinija1)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                Dim ptLinija2 As Point3d = PolarPoint(ptLinija1, 4.71238898, 0.3 * dbDN3)
                acLine = New Line(ptLinija1, ptTocka19)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                Dim ptLinija3 As Point3d = PolarPoint(ptLinija2, 3.14159265, 2 * dbDN3 * kf2)
                acLine = New Line(ptLinija2, ptLinija3)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                ' ptKosa1 and ptKosa2 are the outer ends of the smaller end's two diagonals. The
                ' line between them and two of the connecting lines below all end there.
                Dim ptKosa2 As Point3d = PolarPoint(ptLinija3, 3.92699082, 0.5657 * dbDN3)
                acLine = New Line(ptLinija3, ptKosa2)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                acLine = New Line(ptTocka21, ptLinija3)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                acLine = New Line(ptKosa1, ptKosa2)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                blokRec1.AppendEntity(acLine)

                'spajanje
                acLine = New Line(ptTocka1, ptTocka14)
                ' These four lines form the reducer body, joining ptTocka1 and ptTocka2 to points
                ' on both ends. No ColorIndex is set, so they keep the database default colour,
                ' unlike the colour 50 end geometry.
                acLine.SetDatabaseDefaults(db)
                blokRec1.AppendEntity(acLine)

                acLine = New Line(ptTocka1, ptKosa2)
                acLine.SetDatabaseDefaults(db)
                blokRec1.AppendEntity(acLine)

                acLine = New Line(ptTocka2, ptTocka15)
                acLine.SetDatabaseDefaults(db)
                blokRec1.AppendEntity(acLine)

                acLine = New Line(ptTocka2, ptKosa1)
                acLine.SetDatabaseDefaults(db)
                blokRec1.AppendEntity(acLine)


                ' Explodable = False keeps references from being exploded into loose lines. The
                ' record must be added to the table and registered with the transaction before its
                ' ObjectId can be looked up by name.
                blokRec1.Explodable = False
                blokTabela1.Add(blokRec1)
                tranzakcija1.AddNewlyCreatedDBObject(blokRec1, True)

                Dim tockaId1 As ObjectId = blokTabela1.Item(blokRec1.Name)
                ' The reference is created at the origin with dbRot applied before dragging, so
                ' the preview already shows the final rotation.
                Dim blokRef1 As BlockReference = New BlockReference(ptOrig, tockaId1)
                ' identifikator is reset before the drag and checked after it returns. Only a
                ' value of 1 leads to storing the reference; any other value disposes it.
                identifikator = 0
                blokRef1.Rotation = dbRot
                Dim jig As insertBlock = New insertBlock(blokRef1)
                doc.Editor.Drag(jig)

                If identifikator = 1 Then

                    'registracija aplikacije
                    Dim acRegAppTbl2 As RegAppTable
                    ' XData under an application name can be stored only once that name exists in
                    ' the RegAppTable, so the record is added when missing.
                    acRegAppTbl2 = tranzakcija1.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    If acRegAppTbl2.Has("ISSObjekt") = False Then
                        acRegAppTbl2.UpgradeOpen()
                        Dim acRegAppTblRec2 = New RegAppTableRecord()
                        acRegAppTblRec2.Name = "ISSObjekt"
                        acRegAppTbl2.Add(acRegAppTblRec2)
                        tranzakcija1.AddNewlyCreatedDBObject(acRegAppTblRec2, True)
                    End If

                    ' strDN1 is the label written into XData. For Mat_kan "SML" or "As", some
                    ' labels are swapped for other sizes; for example, "DN 110/75" with "SML"
                    ' becomes "DN 100/80". Any other combination keeps strdn unchanged, and the
                    ' block name still comes from strdn.
                    Dim strDN1 As String = strdn
                    If strdn = "DN 75/50" And Mat_kan = "SML" Then
                        strDN1 = "DN 80/50"
                    End If

                    If strdn = "DN 110/75" And Mat_kan = "SML" Then
                        strDN1 = "DN 100/80"
                    End If

                    If strdn = "DN 125/110" And Mat_kan = "SML" Then
                        strDN1 = "DN 125/100"
                    End If

                    If strdn = "DN 160/125" And Mat_kan = "SML" Then
                        strDN1 = "DN 150/125"
                    End If

                    If strdn = "DN 200/160" And Mat_kan = "SML" Then
                        strDN1 = "DN 200/150"
                    End If

                    If strdn = "DN 50/40" And Mat_kan = "As" Then
                        strDN1 = "DN 56/40"
                    End If

                    If strdn = "DN 75/50" And Mat_kan = "As" Then
                        strDN1 = "DN 70/56"
                    End If
                    If strdn = "DN 110/75" And Mat_kan = "As" Then
                        strDN1 = "DN 100/70"
                    End If

                    If strdn = "DN 125/110" And Mat_kan = "As" Then
                        strDN1 = "DN 125/100"
                    End If

                    If strdn = "DN 160/125" And Mat_kan = "As" Then
                        strDN1 = "DN 150/125"
                    End If
                    If strdn = "DN 200/160" And Mat_kan = "As" Then
                        strDN1 = "DN 200/150"
                    End If

                    ' Ctocke values repeat the centre distances used for ptTocka3 and ptTocka16.
                    ' Cduzina values add the 2.4 × kf outline run to the 0.4 diagonal offset, so
                    ' with dbDN = 3.4375, Cduzina1 = 8.25 * kf1 + 1.375.
                    Dim Ctocke1 As Double = ((4.4 - kfb1) * dbDN * kf1) + (0.4 * dbDN)
                    Dim Cduzina1 As Double = 2.4 * dbDN * kf1 + (0.4 * dbDN)
                    Dim Ctocke2 As Double = ((4.4 - kfb2) * dbDN3 * kf2) + (0.4 * dbDN3)
                    Dim Cduzina2 As Double = (2.4 * dbDN3 * kf2) + (0.4 * dbDN3)

                    'xData
                    Dim xdt1 As TypedValue() = New TypedValue(15) {}
                    ' New TypedValue(15) declares 16 slots, indexes 0 to 15. Slot 0 is the
                    ' application name; slots 1 and 4 hold "centre;length" pairs for the two ends;
                    ' slots 2, 3, 5 and 6 hold "0;0"; slots 7 to 15 hold the label and type
                    ' strings. Double.ToString follows the current culture, so the decimal
                    ' separator in these pairs depends on system settings.
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ctocke1.ToString + ";" + Cduzina1.ToString), 1)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ctocke2.ToString + ";" + Cduzina2.ToString), 4)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN1), 7)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOred_"), 12)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rb1 As ResultBuffer = New ResultBuffer(xdt1)

                    blokRef1.XData = rb1
                    ' Z is set to 0 after the drag, so the stored reference lies in the XY plane
                    ' whatever elevation the jig left.
                    blokRef1.Position = New Point3d(blokRef1.Position.X, blokRef1.Position.Y, 0)

                    Dim modSpace As BlockTableRecord = tranzakcija1.GetObject(blokTabela1(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    modSpace.Origin = ptOrig
                    modSpace.AppendEntity(blokRef1)
                    tranzakcija1.AddNewlyCreatedDBObject(blokRef1, True)

                    acRegAppTbl2.Dispose()
                    ' Commit makes the new definition, the RegApp record and the reference
                    ' permanent together.
                    tranzakcija1.Commit()
                    tranzakcija1.Dispose()

                Else
                    ' Without a commit, the Using block ends the transaction unsaved. A block
                    ' definition created earlier in this call is discarded along with the
                    ' reference and will be built again on the next call.
                    blokRef1.Dispose()
                End If

            Else 'ako postoji blok u SymbolTable
                ' Existing definition: same placement, XData and model space steps as above, but
                ' the geometry is not rebuilt and model space's Origin is left unchanged.
                Dim strBlokNaziv As String = "ISSOred_REAL" & imeLejera & strNazivDN

                Dim tockaId As ObjectId = blokTabela1.Item(strBlokNaziv)
                Dim blokRef1 As BlockReference = New BlockReference(ptOrig, tockaId)
                ' Same reset-then-check protocol on identifikator as in the first branch.
                identifikator = 0
                blokRef1.Rotation = dbRot
                Dim jig As insertBlock = New insertBlock(blokRef1)
                doc.Editor.Drag(jig)

                If identifikator = 1 Then

                    'registracija aplikacije
                    Dim acRegAppTbl2 As RegAppTable
                    acRegAppTbl2 = tranzakcija1.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    If acRegAppTbl2.Has("ISSObjekt") = False Then
                        acRegAppTbl2.UpgradeOpen()
                        Dim acRegAppTblRec2 = New RegAppTableRecord()
                        acRegAppTblRec2.Name = "ISSObjekt"
                        acRegAppTbl2.Add(acRegAppTblRec2)
                        tranzakcija1.AddNewlyCreatedDBObject(acRegAppTblRec2, True)
                    End If

                    Dim strDN1 As String = strdn
                    ' This label mapping and the XData layout below must stay identical to the
                    ' first branch, since both produce references tagged the same way.
                    If strdn = "DN 75/50" And Mat_kan = "SML" Then
                        strDN1 = "DN 80/50"
                    End If

                    If strdn = "DN 110/75" And Mat_kan = "SML" Then
                        strDN1 = "DN 100/80"
                    End If

                    If strdn = "DN 125/110" And Mat_kan = "SML" Then
                        strDN1 = "DN 125/100"
                    End If

                    If strdn = "DN 160/125" And Mat_kan = "SML" Then
                        strDN1 = "DN 150/125"
                    End If

                    If strdn = "DN 200/160" And Mat_kan = "SML" Then
                        strDN1 = "DN 200/150"
                    End If

                    If strdn = "DN 50/40" And Mat_kan = "As" Then
                        strDN1 = "DN 56/40"
                    End If

                    If strdn = "DN 75/50" And Mat_kan = "As" Then
                        strDN1 = "DN 70/56"
                    End If
                    If strdn = "DN 110/75" And Mat_kan = "As" Then
                        strDN1 = "DN 100/70"
                    End If

                    If strdn = "DN 125/110" And Mat_kan = "As" Then
                        strDN1 = "DN 125/100"
                    End If

                    If strdn = "DN 160/125" And Mat_kan = "As" Then
                        strDN1 = "DN 150/125"
                    End If
                    If strdn = "DN 200/160" And Mat_kan = "As" Then
                        strDN1 = "DN 200/150"
                    End If

                    ' Scale values are recomputed from the current kf values rather than read from
                    ' the stored block, so the XData may differ from the geometry if those values
                    ' changed since the definition was built.
                    Dim Ctocke1 As Double = ((4.4 - kfb1) * dbDN * kf1) + (0.4 * dbDN)
                    Dim Cduzina1 As Double = 2.4 * dbDN * kf1 + (0.4 * dbDN)
                    Dim Ctocke2 As Double = ((4.4 - kfb2) * dbDN3 * kf2) + (0.4 * dbDN3)
                    Dim Cduzina2 As Double = (2.4 * dbDN3 * kf2) + (0.4 * dbDN3)

                    'xData
                    Dim xdt1 As TypedValue() = New TypedValue(15) {}
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ctocke1.ToString + ";" + Cduzina1.ToString), 1)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Ctocke2.ToString + ";" + Cduzina2.ToString), 4)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN1), 7)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOred_"), 12)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdt1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rb1 As ResultBuffer = New ResultBuffer(xdt1)

                    blokRef1.XData = rb1
                    blokRef1.Position = New Point3d(blokRef1.Position.X, blokRef1.Position.Y, 0)

                    Dim modSpace As BlockTableRecord = tranzakcija1.GetObject(blokTabela1(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    modSpace.AppendEntity(blokRef1)
                    tranzakcija1.AddNewlyCreatedDBObject(blokRef1, True)

                    acRegAppTbl2.Dispose()
                    ' The commit stores the RegApp record and the reference; the block table
                    ' itself is not changed in this branch.
                    tranzakcija1.Commit()
                    tranzakcija1.Dispose()

                Else
                    ' The reference was never appended to the database, so disposing it here
                    ' leaves nothing behind.
                    blokRef1.Dispose()
                End If
            End If
        End Using

    End Sub

#End Region
#End Region

End Module
