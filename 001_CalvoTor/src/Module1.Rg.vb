' Builds a block definition for a fitting sized from a larger and a smaller nominal diameter, then
' lets the user place one reference of it with the insertBlock jig. The definition holds two
' concentric circles and two copies of a stepped line outline, all scaled from modules derived
' from the two diameters and from kf1 and kf2. The block name combines imeLejera with the diameter
' string, so each combination is built once per drawing and reused on later calls. Rg saves only
' when identifikator reads 1 after the drag. In that case it registers the ISSObjekt application,
' attaches a 16-item XData record with coordinate strings, a relabelled DN text and the module's
' Tip_kan, Mat_kan and Pro_kan values, and adds the reference to model space in one committed
' transaction.
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode
Imports Autodesk.AutoCAD.DatabaseServices.TextVerticalMode
Imports System.Math
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.AutoCAD.Publishing
Imports System.Windows.Forms

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acWin = Autodesk.AutoCAD.Windows

Partial Public Module Module1

    '########  BLOK ISSORG-REALIZACIJA RG  ###############################################

    Sub Rg(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)

        ' Everything below works on the drawing that is active when Rg is called.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        'BLOK PRIPREME PREDEFINISANIH VARIJABLI PROSIRENE RG
        'deo koji sadrzi nabrajanje naziva novog bloka
        Dim strDn2() As String
        Dim strsDn As String
        ' strdn must contain at least one "/", otherwise strDn2(1) throws
        ' IndexOutOfRangeException. Only the first two parts are used, joined with no separator,
        ' so "110/75" gives "11075".
        strDn2 = strdn.Split("/"c)
        strsDn = strDn2(0) + strDn2(1) ' naziv bloka

        ' Integer divided with / yields a Double in VB, so DN 110 gives 3.4375 rather than 3. The
        ' circle radii and the horizontal placement of the outlines are multiples of this module.
        Dim dbOrg As Double = decDNveci / 32 'osnovni modul
        Dim dbODnOV As Double = decDNveci / decDNmanji
        ' DN 75 gives 2.34375. Heights, steps and diagonals of both stepped outlines are multiples
        ' of this smaller module.
        Dim dbOrgm As Double = decDNmanji / 32 'osnovni modul manji Precnik

        ' tacka za pocetak bloka i umetanja
        Dim insPt As New Point3d(0, 0, 0)

        'BLOK PRECNIK VEDJE/MANJE  

        Using Tr As Transaction = db.TransactionManager.StartTransaction()

            ' The block table is opened for read and upgraded to write only when a new definition
            ' actually has to be added.
            Dim bt As BlockTable = CType(Tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            If bt.Has("ISSOrg_REAL" + imeLejera + strsDn) = False Then
                ' The new record exists only in memory until bt.Add and AddNewlyCreatedDBObject
                ' further down.
                Dim cblr As BlockTableRecord = New BlockTableRecord
                bt.UpgradeOpen()
                cblr.Name = "ISSOrg_REAL" + imeLejera + strsDn ' naziv bloka

                Dim circle1 As New Autodesk.AutoCAD.DatabaseServices.Circle()
                circle1.SetDatabaseDefaults(db)
                circle1.Center = insPt
                ' Inner circle of 1.6 modules around the insertion point: 5.5 for DN 110.
                circle1.Radius = 1.6 * dbOrg
                circle1.ColorIndex = 50
                cblr.AppendEntity(circle1)

                Dim circle2 As New Autodesk.AutoCAD.DatabaseServices.Circle()
                circle2.SetDatabaseDefaults(db)
                circle2.Center = insPt
                ' Outer circle of 2.3 modules (7.90625 for DN 110). The two closing lines at the
                ' end of the definition end on this circle.
                circle2.Radius = 2.3 * dbOrg
                circle2.ColorIndex = 50
                cblr.AppendEntity(circle2)

                'MANJI PROFIL
                Dim strt4, ePT4, strt5, ePT5, strt6, ePT6, strt7, ePT7, strt8, ePT8 As Point3d
                Dim bLine As Autodesk.AutoCAD.DatabaseServices.Line

                ' X position of the first outline's face. For 110/75 with kf1 = kf2 = 1 this is
                ' 11.6875 + 1.375 + 10.3125 + 7.90625 + 0.9375 = 32.21875. The same sum reappears
                ' as the x part of the XData coordinate strings.
                strt4 = PolarPoint(insPt, 0, (3.4 * dbOrg * kf1) + (0.4 * dbOrg) + (4.4 * dbOrgm * kf2) + (2.3 * dbOrg) + (0.4 * dbOrgm)) 'manji desna tacka prvog cela
                ' Angles given to PolarPoint are in radians. Going down 2.3 small modules and then
                ' up 4.6 gives a face line symmetric about the x axis, from y = -5.390625 to
                ' +5.390625 for DN 75.
                ePT4 = PolarPoint(strt4, 4.71238898, 2.3 * dbOrgm) ' # za 3PI/2 (270 stepeni)
                strt5 = ePT4
                ePT5 = PolarPoint(strt5, 1.57079633, 4.6 * dbOrgm) ' # za PI/2 (90 stepeni)

                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt5, ePT5) 'PRVI CEO (VERTIKALAN)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ' The lower half of the outline steps leftwards from the face's bottom end. It
                ' goes 0.4*kf2 small modules left, 0.3 up, 2*kf2 left, then diagonally.
                ePT6 = PolarPoint(strt5, 3.14159265, 0.4 * dbOrgm * kf2)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt5, ePT6) 'PRVI CEO (HORIZONTALAN)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                strt7 = ePT6
                ePT7 = PolarPoint(ePT6, 1.57079633, 0.3 * dbOrgm)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt7, ePT7) 'PRVI CEO (VERTIKALAN)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                strt8 = ePT7
                ePT8 = PolarPoint(strt8, 3.14159265, 2 * dbOrgm * kf2)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt8, ePT8) 'PRVI CEO (HORIZONTALAN)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                Dim strt2, ePT2, strt3, ePT3 As Point3d
                strt2 = ePT8
                ' A length of 0.5657 small modules at 135 degrees moves about 0.4 small modules
                ' left and 0.4 up. The lower diagonal tip therefore ends 1.6 small modules below
                ' the axis (2.3 - 0.3 - 0.4).
                ePT2 = PolarPoint(strt2, 2.35619449, 0.5657 * dbOrgm) ' # za (3/4)PI (135 stepeni)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt2, ePT2)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine) 'PRIKLJUCAK STRELICE


                'veci profil
                strt6 = PolarPoint(ePT5, 3.14159265, 0.4 * dbOrgm * kf2)
                ' The upper half repeats the same steps, measured downwards from the face's top
                ' end ePT5, so the outline is mirrored across the x axis.
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT5, strt6)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ' ePT4 is reused as a scratch point here. Its earlier value, the face's bottom
                ' end, is still held in strt5.
                ePT4 = PolarPoint(strt6, 4.71238898, 0.3 * dbOrgm)
                ' strt6 and ePT6 sit 0.4*kf2 small modules inside the face at top and bottom, so
                ' this line spans the full outline height.
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt6, ePT6) 'Veci profil prvi ceo vertikalni
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine) 'Veci profil prvi cevni sadni nastavak

                ' Upper 2*kf2 run, mirroring the lower run that ends at ePT8.
                strt3 = PolarPoint(ePT4, 3.14159265, 2 * dbOrgm * kf2)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT4, strt3) 'Veci profil prvi ceo horizontalan za Pi(180 stepeni)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ePT3 = PolarPoint(strt3, 3.92699082, 0.5657 * dbOrgm) ' # za (5/4)PI (225 stepeni)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt3, ePT3)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ' ePT8 and strt3 both lie 2.4*kf2 small modules left of the face, mirrored about
                ' the axis, so this is a vertical line closing the two runs.
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT8, strt3) 'Veci profil prvi ceo horizontalan drugi deo
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ' Vertical line between the two diagonal tips, at y = ±1.6 small modules (±3.75
                ' for DN 75).
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT2, ePT3)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ' These two leftward runs from the diagonal tips get no ColorIndex. They keep
                ' whatever SetDatabaseDefaults assigned instead of colour 50.
                ePT4 = PolarPoint(ePT2, 3.14159265, 2 * dbOrgm * kf2)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT2, ePT4)
                bLine.SetDatabaseDefaults(db)

                cblr.AppendEntity(bLine)

                ePT4 = PolarPoint(ePT3, 3.14159265, 2 * dbOrgm * kf2)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT3, ePT4)
                bLine.SetDatabaseDefaults(db)

                cblr.AppendEntity(bLine)


                'BLOK MANJI PRECNIK
                'MANJI PROFIL

                strt4 = PolarPoint(insPt, 0, (3.4 * dbOrg * kf1) + (2.3 * dbOrg) + (0.4 * dbOrg))
                ' Second copy of the same outline. Its face lies at 3.4*dbOrg*kf1 + 2.3*dbOrg +
                ' 0.4*dbOrg, which is 20.96875 for DN 110 with kf1 = 1. That is left of the first
                ' copy by 4.4*dbOrgm*kf2 + 0.4*dbOrgm, or 11.25 for DN 75 with kf2 = 1.
                ePT4 = PolarPoint(strt4, 4.71238898, 2.3 * dbOrgm) 'MANJI PROFIL PRVI CEO VERTIKAL LEVA GORNJA TACKA 
                strt5 = ePT4
                ePT5 = PolarPoint(strt5, 1.57079633, 4.6 * dbOrgm) 'MANJI PROFIL PRVI CEO VERTIKAL DONJA TACKA 

                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt5, ePT5) 'PRVI CEO (VERTIKALAN)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ePT6 = PolarPoint(strt5, 3.14159265, 0.4 * dbOrgm * kf2) 'MANJI PROFIL PRVI CEO horizontal
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt5, ePT6)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                strt7 = ePT6
                ePT7 = PolarPoint(ePT6, 1.57079633, 0.3 * dbOrgm) 'MANJI PROFIL PRVI CEO VERTIKAL 
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt7, ePT7)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                strt8 = ePT7
                ePT8 = PolarPoint(strt8, 3.14159265, 2 * dbOrgm * kf2)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt8, ePT8) 'MANJI PROFIL PRVI CEO horizontal
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                strt2 = ePT8
                ePT2 = PolarPoint(strt2, 2.35619449, 0.5657 * dbOrgm) ' # za (3/4)PI (135 stepeni)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt2, ePT2)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                'manji profil drugi ceo vertical 

                strt6 = PolarPoint(ePT5, 3.14159265, 0.4 * dbOrgm * kf2)
                ' Upper half of the second outline, mirrored from ePT5 as in the first copy.
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT5, strt6)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ePT4 = PolarPoint(strt6, 4.71238898, 0.3 * dbOrgm) 'Manji Profil drugi ceo vertikal 
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt6, ePT6)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                strt3 = PolarPoint(ePT4, 3.14159265, 2 * dbOrgm * kf2)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT4, strt3) 'Manji profil drugi ceo horizontal za Pi(180stepeni)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ePT3 = PolarPoint(strt3, 3.92699082, 0.5657 * dbOrgm) ' # za (5/4)PI (225 stepeni)
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(strt3, ePT3) 'manji poslednji deo ugao
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ' Vertical closing line between the second outline's lower and upper 2*kf2 runs.
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT8, strt3)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)

                ' Vertical line between the second outline's diagonal tips.
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT2, ePT3)
                bLine.SetDatabaseDefaults(db)
                bLine.ColorIndex = 50
                cblr.AppendEntity(bLine)


                Dim strt9, ePTz2 As Point3d
                ' Both end points lie on the outer circle, because the distance equals its
                ' 2.3-module radius. The two angles add up to about 2π, so strt9 and ePTz2 mirror
                ' each other across the x axis.
                strt9 = PolarPoint(insPt, 5.51524044, 2.3 * dbOrg) 'zavrsna tacka manji 
                ' The lower diagonal tip is joined to the lower circle point and the upper tip to
                ' the upper one. Neither closing line gets ColorIndex 50.
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT2, strt9)
                bLine.SetDatabaseDefaults(db)

                cblr.AppendEntity(bLine)

                ePTz2 = PolarPoint(insPt, 0.767944871, 2.3 * dbOrg) 'zavrsna tacka veci
                bLine = New Autodesk.AutoCAD.DatabaseServices.Line(ePT3, ePTz2)
                bLine.SetDatabaseDefaults(db)

                cblr.AppendEntity(bLine)

                ' References of this block cannot be exploded by the user.
                cblr.Explodable = False

                ' Adding the record to the block table and the transaction stays provisional until
                ' Tr.Commit further down.
                bt.Add(cblr)
                Tr.AddNewlyCreatedDBObject(cblr, True)
                ' The name lookup returns the ObjectId of the record that was just added.
                Dim id As ObjectId = bt(cblr.Name)
                Dim acBlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference =
                    New Autodesk.AutoCAD.DatabaseServices.BlockReference(insPt, id)
                ' identifikator is cleared before the drag, so only a value set during this Drag
                ' call counts.
                identifikator = 0
                acBlkRef.Rotation = dbRot
                ' The jig receives the reference already rotated by dbRot. Its position after Drag
                ' is what gets stored.
                Dim insertjig As New insertBlock(acBlkRef)
                doc.Editor.Drag(insertjig) 'ili prikazKursor

                ' Only a value of 1 leads to saving. Otherwise there is no Commit and the Using
                ' block disposes the transaction, which aborts it. The block definition built
                ' above is then discarded as well, and the next call rebuilds it.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable

                    ' XData tagged with an application name requires that name in the RegAppTable.
                    ' It is registered once per drawing and later calls find it already present.
                    acRegAppTbl = Tr.GetObject(db.RegAppTableId,
                                   OpenMode.ForRead)

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As New RegAppTableRecord()

                        acRegAppTblRec.Name = "ISSObjekt"

                        acRegAppTbl.Add(acRegAppTblRec)

                        Tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim dnProba As String
                    ' dnProba starts as strdn and changes only for the exact pairs listed under
                    ' materials "SML" and "As". For example, "110/75" becomes "100/80" for SML and
                    ' "100/70" for As, and any other combination keeps strdn.
                    dnProba = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        dnProba = "80/80"
                    ElseIf strdn = "110/110" And Mat_kan = "SML" Then
                        dnProba = "100/100"
                    ElseIf strdn = "160/160" And Mat_kan = "SML" Then
                        dnProba = "150/150"
                    ElseIf strdn = "75/50" And Mat_kan = "SML" Then
                        dnProba = "80/50"
                    ElseIf strdn = "110/50" And Mat_kan = "SML" Then
                        dnProba = "100/50"
                    ElseIf strdn = "110/75" And Mat_kan = "SML" Then
                        dnProba = "100/80"
                    ElseIf strdn = "125/75" And Mat_kan = "SML" Then
                        dnProba = "125/80"
                    ElseIf strdn = "125/110" And Mat_kan = "SML" Then
                        dnProba = "125/100"
                    ElseIf strdn = "160/110" And Mat_kan = "SML" Then
                        dnProba = "150/100"
                    ElseIf strdn = "160/125" And Mat_kan = "SML" Then
                        dnProba = "150/125"
                    ElseIf strdn = "200/160" And Mat_kan = "SML" Then
                        dnProba = "200/150"

                    ElseIf strdn = "50/50" And Mat_kan = "As" Then
                        dnProba = "56/56"
                    ElseIf strdn = "75/75" And Mat_kan = "As" Then
                        dnProba = "70/70"
                    ElseIf strdn = "110/110" And Mat_kan = "As" Then
                        dnProba = "100/100"
                    ElseIf strdn = "160/160" And Mat_kan = "As" Then
                        dnProba = "150/150"
                    ElseIf strdn = "50/32" And Mat_kan = "As" Then
                        dnProba = "56/32"
                    ElseIf strdn = "75/50" And Mat_kan = "As" Then
                        dnProba = "70/56"
                    ElseIf strdn = "110/50" And Mat_kan = "As" Then
                        dnProba = "100/56"
                    ElseIf strdn = "110/75" And Mat_kan = "As" Then
                        dnProba = "100/70"
                    ElseIf strdn = "125/75" And Mat_kan = "As" Then
                        dnProba = "125/70"
                    ElseIf strdn = "125/110" And Mat_kan = "As" Then
                        dnProba = "125/100"
                    ElseIf strdn = "160/110" And Mat_kan = "As" Then
                        dnProba = "150/100"
                    ElseIf strdn = "160/125" And Mat_kan = "As" Then
                        dnProba = "150/125"
                    ElseIf strdn = "200/160" And Mat_kan = "As" Then
                        dnProba = "200/150"
                    End If

                    ' VB evaluates arithmetic before &, so the part after ";" is the sum
                    ' 2.4*dbOrg*kf1 + 0.4*dbOrg. For 110/75 with kf1 = kf2 = 1 this gives 32.21875
                    ' and 9.625. The numbers are formatted with the current culture, so the
                    ' decimal separator may be a comma.
                    Dim strInput As String = ((3.4 * dbOrg * kf1) + (0.4 * dbOrg) + (4.4 * dbOrgm * kf2) + (2.3 * dbOrg) + (0.4 * dbOrgm)) & ";" & (2.4 * dbOrg * kf1) + 0.4 * dbOrg
                    Dim string0 As String = "0;0"
                    ' Same x as strInput, but the y part uses the small module: 2.4*2.34375 +
                    ' 0.9375 = 6.5625 for DN 75 with kf2 = 1. strInput3 repeats strInput exactly.
                    Dim strInput2 As String = ((3.4 * dbOrg * kf1) + 0.4 * dbOrg + 4.4 * dbOrgm * kf2 + 2.3 * dbOrg + 0.4 * dbOrgm) & ";" & (2.4 * dbOrgm * kf2) + (0.4 * dbOrgm)
                    Dim strInput3 As String = ((3.4 * dbOrg * kf1) + (0.4 * dbOrg) + (4.4 * dbOrgm * kf2) + (2.3 * dbOrg) + (0.4 * dbOrgm)) & ";" & (2.4 * dbOrg * kf1) + 0.4 * dbOrg

                    ' xdataVal(15) declares 16 elements, indices 0 to 15. Index 0 must be the
                    ' application name and all the others are ASCII strings.
                    Dim xdataVal(15) As TypedValue
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strInput), 1) ' koordinate poslednje tacke od umetanja
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string0), 2) 'druga inicijalna tacka
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strInput2), 3) 'treca inicijalna tacka
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strInput3), 4)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string0), 5)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string0), 6)

                    ' Slot 7 gets the relabelled pair, for example "DN 100/80".
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & dnProba), 7) 'Dn veci/Dn manji nazivni precnik 
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R45+L45"), 11) 'Izvrsenje
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOrg_"), 12) 'blok
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13) 'za uvecanje tacaka za osiguranje
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim resbufVal As New ResultBuffer(xdataVal)

                    ' Attaching XData before the reference is added to the database is allowed,
                    ' and the application name is registered above.
                    acBlkRef.XData = resbufVal
                    ' The drag's X and Y are kept and Z is forced to 0.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    ' Model space is opened for write only at this point, after the user has
                    ' confirmed placement.
                    Dim btr As BlockTableRecord = CType(Tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ' The model-space record's Origin is set to (0,0,0) here, which the
                    ' existing-block branch does not do.
                    btr.Origin = insPt
                    btr.AppendEntity(acBlkRef)
                    Tr.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()
                    ' This is the only commit on this path. It persists the new definition, the
                    ' registered application and the placed reference together.
                    Tr.Commit()
                    Tr.Dispose()
                End If
            Else

                ' The definition already exists, so its geometry is reused exactly as it was
                ' built. The current kf1 and kf2 affect only the XData strings computed below.
                Dim s2 As String
                s2 = "ISSOrg_REAL" + imeLejera + strsDn
                Dim id As ObjectId = bt(s2)
                Dim acBlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference =
            New Autodesk.AutoCAD.DatabaseServices.BlockReference(insPt, id)
                ' Same confirmation protocol as the new-block branch: identifikator must be 1
                ' after Drag.
                identifikator = 0
                acBlkRef.Rotation = dbRot
                Dim insertjig As New insertBlock(acBlkRef)
                doc.Editor.Drag(insertjig) 'ili prikazKursor

                ' If placement is not confirmed, nothing is written and the existing definition
                ' stays untouched.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable

                    acRegAppTbl = Tr.GetObject(db.RegAppTableId,
                                   OpenMode.ForRead)

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()

                        Dim acRegAppTblRec As New RegAppTableRecord()

                        acRegAppTblRec.Name = "ISSObjekt"

                        acRegAppTbl.Add(acRegAppTblRec)

                        Tr.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' This mapping duplicates the one in the new-block branch, so both copies must
                    ' be changed together.
                    Dim dnProba As String
                    dnProba = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        dnProba = "80/80"
                    ElseIf strdn = "110/110" And Mat_kan = "SML" Then
                        dnProba = "100/100"
                    ElseIf strdn = "160/160" And Mat_kan = "SML" Then
                        dnProba = "150/150"
                    ElseIf strdn = "75/50" And Mat_kan = "SML" Then
                        dnProba = "80/50"
                    ElseIf strdn = "110/50" And Mat_kan = "SML" Then
                        dnProba = "100/50"
                    ElseIf strdn = "110/75" And Mat_kan = "SML" Then
                        dnProba = "100/80"
                    ElseIf strdn = "125/75" And Mat_kan = "SML" Then
                        dnProba = "125/80"
                    ElseIf strdn = "125/110" And Mat_kan = "SML" Then
                        dnProba = "125/100"
                    ElseIf strdn = "160/110" And Mat_kan = "SML" Then
                        dnProba = "150/100"
                    ElseIf strdn = "160/125" And Mat_kan = "SML" Then
                        dnProba = "150/125"
                    ElseIf strdn = "200/160" And Mat_kan = "SML" Then
                        dnProba = "200/150"

                    ElseIf strdn = "50/50" And Mat_kan = "As" Then
                        dnProba = "56/56"
                    ElseIf strdn = "75/75" And Mat_kan = "As" Then
                        dnProba = "70/70"
                    ElseIf strdn = "110/110" And Mat_kan = "As" Then
                        dnProba = "100/100"
                    ElseIf strdn = "160/160" And Mat_kan = "As" Then
                        dnProba = "150/150"
                    ElseIf strdn = "50/32" And Mat_kan = "As" Then
                        dnProba = "56/32"
                    ElseIf strdn = "75/50" And Mat_kan = "As" Then
                        dnProba = "70/56"
                    ElseIf strdn = "110/50" And Mat_kan = "As" Then
                        dnProba = "100/56"
                    ElseIf strdn = "110/75" And Mat_kan = "As" Then
                        dnProba = "100/70"
                    ElseIf strdn = "125/75" And Mat_kan = "As" Then
                        dnProba = "125/70"
                    ElseIf strdn = "125/110" And Mat_kan = "As" Then
                        dnProba = "125/100"
                    ElseIf strdn = "160/110" And Mat_kan = "As" Then
                        dnProba = "150/100"
                    ElseIf strdn = "160/125" And Mat_kan = "As" Then
                        dnProba = "150/125"
                    ElseIf strdn = "200/160" And Mat_kan = "As" Then
                        dnProba = "200/150"
                    End If

                    ' Same coordinate strings and same culture-dependent formatting as in the
                    ' new-block branch.
                    Dim strInput As String = ((3.4 * dbOrg * kf1) + (0.4 * dbOrg) + (4.4 * dbOrgm * kf2) + (2.3 * dbOrg) + (0.4 * dbOrgm)) & ";" & (2.4 * dbOrg * kf1) + 0.4 * dbOrg
                    Dim string0 As String = "0;0"
                    Dim strInput2 As String = ((3.4 * dbOrg * kf1) + 0.4 * dbOrg + 4.4 * dbOrgm * kf2 + 2.3 * dbOrg + 0.4 * dbOrgm) & ";" & (2.4 * dbOrgm * kf2) + (0.4 * dbOrgm)
                    Dim strInput3 As String = ((3.4 * dbOrg * kf1) + (0.4 * dbOrg) + (4.4 * dbOrgm * kf2) + (2.3 * dbOrg) + (0.4 * dbOrgm)) & ";" & (2.4 * dbOrg * kf1) + 0.4 * dbOrg

                    Dim xdataVal(15) As TypedValue
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strInput), 1) ' koordinate poslednje tacke od umetanja
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string0), 2) 'druga inicijalna tacka
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strInput2), 3) 'treca inicijalna tacka
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strInput3), 4)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string0), 5)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string0), 6)

                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & dnProba), 7) 'Dn veci/Dn manji nazivni precnik 
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R45+L45"), 11) 'Izvrsenje
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOrg_"), 12) 'blok
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13) 'za uvecanje tacaka za osiguranje
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdataVal.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim resbufVal As New ResultBuffer(xdataVal)

                    acBlkRef.XData = resbufVal
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    ' The reference is appended to model space without touching its Origin.
                    CType(Tr.GetObject(bt(BlockTableRecord.ModelSpace),
                                   OpenMode.ForWrite), BlockTableRecord).AppendEntity(acBlkRef)
                    Tr.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()
                    ' Commits the reference, plus the application registration if it was new.
                    Tr.Commit()
                    Tr.Dispose()
                End If

            End If
        End Using

    End Sub

End Module
