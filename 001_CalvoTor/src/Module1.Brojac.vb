' Builds a quantity table from entities in the active drawing that carry ISSObjekt or ISSObjekt3D
' extended data, and shows it in the grid on frm10_b. A single routine prompts for a filtered
' selection and reads up to fifteen xdata values per entity into h1..h15. It turns each entity
' into six-field strings joined by colons: the entity's own part row, extra fitting rows parsed
' from h15, and accessory rows chosen by h14. All strings are gathered in one array and sorted.
' Rows that share their first five fields are merged with their quantities summed, then given
' descriptive labels and shown modally.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Partial Public Module Module1
    ''' <summary>
    ''' Runs the whole count in one pass and needs an active document, since it reads
    ''' MdiActiveDocument and its Editor directly. Three counters shape the result: nBroj indexes
    ''' per-entity rows in list, brojPodaci indexes extra fitting rows in ozn, and brojPodaci2
    ''' indexes accessory rows in qop.
    ''' </summary>
    Sub brojac()
        ' These are declared once for the whole method and set back to "0" before each entity
        ' is read, so every entity sees "0" for a field it lacks.
        Dim h1 As String = "0"
        Dim h2 As String = "0"
        Dim h3 As String = "0"
        Dim h4 As String = "0"
        Dim h5 As String = "0"
        Dim h6 As String = "0"
        Dim h7 As String = "0"
        Dim h8 As String = "0"
        Dim h9 As String = "0"
        Dim h10 As String = "0"
        Dim h11 As String = "0"
        Dim h12 As String = "0"
        Dim h13 As String = "0"
        Dim h14 As String = "0"
        Dim h15 As String = "0"

        ' The grid is cleared before the prompt, so a cancelled selection leaves it empty and
        ' shows no dialog; the row index n used later relies on the grid starting empty.
        frm10_b.DataGridView1.Rows.Clear()

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        ' The OR group of two ExtendedDataRegAppName (DXF 1001) tests lets the prompt accept only
        ' entities carrying xdata under at least one of the two application names, so other
        ' entities are filtered out when picking.
        Dim aTypes(3) As TypedValue
        aTypes.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 0)
        aTypes.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt3D"), 1)
        aTypes.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 2)
        aTypes.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 3)

        Dim sFilter As New SelectionFilter(aTypes)
        Dim acSSPrompt As PromptSelectionResult
        acSSPrompt = acDoc.Editor.GetSelection(sFilter)

        If acSSPrompt.Status = PromptStatus.OK Then
            ' Entities are only opened for read; only the RegAppTable may be upgraded for write,
            ' and the commit at the end keeps any application names added there.
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                Dim acSSet As SelectionSet
                acSSet = acSSPrompt.Value

                ' Each buffer gets Count*15+1 slots. list must hold the per-entity rows plus every
                ' ozn and qop row copied behind them, and any slot left unfilled stays Nothing and
                ' is skipped when the grid is filled.
                Dim fi(acSSet.Count * 15) As String
                Dim materijal(acSSet.Count * 15) As String
                Dim ispravka(acSSet.Count * 15) As String
                Dim nadIspravka(acSSet.Count * 15) As String
                Dim Qs(acSSet.Count * 15) As String
                Dim list(acSSet.Count * 15) As String
                Dim iss(acSSet.Count * 15) As String
                Dim prikaz(acSSet.Count * 15) As String
                Dim ozn(acSSet.Count * 15) As String
                Dim qop(acSSet.Count * 15) As String

                Dim arrayPodaci As ObjectIdCollection = New ObjectIdCollection
                Dim id As ObjectId
                Dim nBroj As Integer = 0

                Dim brojPodaci As Integer = 0
                Dim brojPodaci2 As Integer = 0
                'stvaranje polje svih podataka
                arrayPodaci = New ObjectIdCollection(acSSet.GetObjectIds)

                ' nBroj only advances at the bottom of the loop body; paths that jump to label 2
                ' skip that increment, so the next entity reuses the same list slot.
                For Each id In arrayPodaci
                    Dim acEnt As Entity
                    acEnt = acTrans.GetObject(id, OpenMode.ForRead)

                    ' Entities of any other type fall straight through to the increment and leave
                    ' an unfilled slot in list, which the later empty check skips.
                    If TypeOf acEnt Is BlockReference Or TypeOf acEnt Is Solid3d Then
                        'Setting a RegAppId is done using the following form of code
                        Dim regAppTbl As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                        ' Both application names are registered if absent. UpgradeOpen is needed
                        ' because the table was opened for read, and each new record is added to
                        ' the transaction so the commit writes it.
                        If regAppTbl.Has("ISSObjekt") = False Then
                            regAppTbl.UpgradeOpen()
                            Dim regAppTblRcd As RegAppTableRecord = New RegAppTableRecord
                            regAppTblRcd.Name = "ISSObjekt"
                            regAppTbl.Add(regAppTblRcd)
                            acTrans.AddNewlyCreatedDBObject(regAppTblRcd, True)
                        End If
                        If regAppTbl.Has("ISSObjekt3D") = False Then
                            regAppTbl.UpgradeOpen()
                            Dim regAppTblRcd2 As RegAppTableRecord = New RegAppTableRecord
                            regAppTblRcd2.Name = "ISSObjekt3D"
                            regAppTbl.Add(regAppTblRcd2)
                            acTrans.AddNewlyCreatedDBObject(regAppTblRcd2, True)
                        End If

                        'reading
                        Dim podatak As Integer = 0
                        h1 = "0" : h2 = "0" : h3 = "0" : h4 = "0" : h5 = "0" : h6 = "0" : h7 = "0" : h8 = "0" : h9 = "0" : h10 = "0" : h11 = "0" : h12 = "0" : h13 = "0" : h14 = "0" : h15 = "0"

                        ' ISSObjekt data takes precedence; ISSObjekt3D is read only when the
                        ' entity has nothing under the first name.
                        Dim rb As ResultBuffer = acEnt.GetXDataForApplication("ISSObjekt")

                        If rb Is Nothing Then
                            rb = acEnt.GetXDataForApplication("ISSObjekt3D")
                        End If

                        ' The first TypedValue of an application's xdata is the application name
                        ' itself, so position 0 is passed over and values 1 to 15 land in h1..h15.
                        ' Values past the fifteenth are read but discarded, and fields the entity
                        ' lacks stay "0".
                        For Each tv As TypedValue In rb
                            If podatak = 1 Then
                                h1 = tv.Value.ToString
                            End If
                            If podatak = 2 Then
                                h2 = tv.Value.ToString
                            End If
                            If podatak = 3 Then
                                h3 = tv.Value.ToString
                            End If
                            If podatak = 4 Then
                                h4 = tv.Value.ToString
                            End If
                            If podatak = 5 Then
                                h5 = tv.Value.ToString
                            End If
                            If podatak = 6 Then
                                h6 = tv.Value.ToString
                            End If
                            If podatak = 7 Then
                                h7 = tv.Value.ToString
                            End If
                            If podatak = 8 Then
                                h8 = tv.Value.ToString
                            End If
                            If podatak = 9 Then
                                h9 = tv.Value.ToString
                            End If
                            If podatak = 10 Then
                                h10 = tv.Value.ToString
                            End If
                            If podatak = 11 Then
                                h11 = tv.Value.ToString
                            End If
                            If podatak = 12 Then
                                h12 = tv.Value.ToString
                            End If
                            If podatak = 13 Then
                                h13 = tv.Value.ToString
                            End If
                            If podatak = 14 Then
                                h14 = tv.Value.ToString
                            End If
                            If podatak = 15 Then
                                h15 = tv.Value.ToString
                            End If
                            podatak += 1
                        Next

                        ' broj0 is only a probe. 0.6 has a single integer digit, so its text in
                        ' the current culture has the decimal separator as its second character:
                        ' "0.6" or "0,6".
                        Dim broj0 = 0.6
                        'doljedobar hr system
                        If Mid(broj0.ToString, 2, 1) = "." Then
                            h1 = h1.Replace(",", ".")
                            h2 = h2.Replace(",", ".")
                            h3 = h3.Replace(",", ".")
                            h4 = h4.Replace(",", ".")
                            h5 = h5.Replace(",", ".")
                            h6 = h6.Replace(",", ".")
                            h7 = h7.Replace(",", ".")
                            h8 = h8.Replace(",", ".")
                            h9 = h9.Replace(",", ".")
                            h10 = h10.Replace(",", ".")
                            h11 = h11.Replace(",", ".")
                            h12 = h12.Replace(",", ".")
                            h13 = h13.Replace(",", ".")
                            h14 = h14.Replace(",", ".")
                            h15 = h15.Replace(",", ".")
                        End If
                        ' At most one of the two blocks applies; a culture whose separator is
                        ' neither character leaves the fields unchanged.
                        If Mid(broj0.ToString, 2, 1) = "," Then
                            h1 = h1.Replace(".", ",")
                            h2 = h2.Replace(".", ",")
                            h3 = h3.Replace(".", ",")
                            h4 = h4.Replace(".", ",")
                            h5 = h5.Replace(".", ",")
                            h6 = h6.Replace(".", ",")
                            h7 = h7.Replace(".", ",")
                            h8 = h8.Replace(".", ",")
                            h9 = h9.Replace(".", ",")
                            h10 = h10.Replace(".", ",")
                            h11 = h11.Replace(".", ",")
                            h12 = h12.Replace(".", ",")
                            h13 = h13.Replace(".", ",")
                            h14 = h14.Replace(".", ",")
                            h15 = h15.Replace(".", ",")
                        End If

                        ' Only entities whose h12 starts with "ISS" are counted; the rest jump
                        ' past the increment and add nothing.
                        If Microsoft.VisualBasic.Left(h12, 3) = "ISS" Then

                            ' A combined R45+L45 item writes no list row of its own. It adds two
                            ' fitting rows to ozn, then the h15 fittings and the h14 accessory,
                            ' and leaves through label 2 with nBroj unchanged.
                            If h11 = "R45+L45" Then
                                If h11 = "R45+L45" Then
                                    ozn(brojPodaci) = "R45:" + h7 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci = brojPodaci + 1
                                    ' The second row's dimension is "DN " plus the text after the
                                    ' first slash in h7. For h7 = "DN 110/75" the split gives "DN
                                    ' 110" and "75", so the row starts "L45:DN 75:". h7 must
                                    ' contain a slash for this index to exist.
                                    Dim razmak1 As String() = h7.Split("/")
                                    ozn(brojPodaci) = "L45:DN " + razmak1(1) + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci = brojPodaci + 1
                                End If

                                ' prikaz is only written on the plain-row path, which always
                                ' advances nBroj afterwards, so this slot still holds Nothing. VB
                                ' compares Nothing as an empty string, so the block runs.
                                If prikaz(nBroj) <> "IssObjekt" Then
                                    ' h15 is read as a ;-separated list of triples: fitting type,
                                    ' dimension and quantity.
                                    Dim merkepodkoljeno As String() = h15.Split(";")
                                    'paziti kod par/neparrrr
                                    For razinaMerke As Integer = 1 To (UBound(merkepodkoljeno) + 1) / 3
                                        ' Triples are taken from the end backwards: on pass r the
                                        ' type sits at UBound-3(r-1)-2, the dimension right after
                                        ' it, and the quantity at UBound-3(r-1). With h15 =
                                        ' "Cijev;DN 110;2.5;Revizija;DN 110;1", pass 1 reads
                                        ' "Revizija" and yields "R:DN 110:...:1", and pass 2 reads
                                        ' "Cijev" and yields "Cijev:DN 110:...:2.5". Only a Cijev
                                        ' triple passes its own quantity; the other three types
                                        ' count 1, and unknown types add nothing.
                                        If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Cijev" Then
                                            ozn(brojPodaci) = "Cijev:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3)
                                            brojPodaci = brojPodaci + 1
                                        End If
                                        If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Redukcija" Then
                                            ozn(brojPodaci) = "Red:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                            brojPodaci = brojPodaci + 1
                                        End If

                                        If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Revizija" Then
                                            ozn(brojPodaci) = "R:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                            brojPodaci = brojPodaci + 1
                                        End If
                                        If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Z_kapa" Then
                                            ozn(brojPodaci) = "Z:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                            brojPodaci = brojPodaci + 1
                                        End If
                                    Next razinaMerke
                                End If
                                ' An h14 of "IssObjekt" skips the accessory rows and goes through
                                ' label 1 straight to label 2.
                                If h14 = "IssObjekt" Then GoTo 1
                                'primarni materijal na sekundarnom glavnom vodu
                                Dim material1 As String = "DN 50"
                                If h9 = "SML" Then
                                    material1 = "DN 50"
                                End If
                                If h9 = "As" Then
                                    material1 = "DN 56"
                                End If
                                'sekundarni materijal sifon
                                Dim material2 As String = "DN 32"
                                ' Each recognised h14 value adds exactly one row to qop, with a
                                ' fixed part name and quantity: 3 for the L90 cases and 1
                                ' otherwise. Unlisted values add nothing.
                                If h14 = "Bide" Then
                                    qop(brojPodaci2) = "Sifonski luk" + ":" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Tus kada" Then
                                    qop(brojPodaci2) = "L90:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Lezeca kada" Then
                                    qop(brojPodaci2) = "L90:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Jacuzzi" Then
                                    qop(brojPodaci2) = "L90:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Umivaonik" Then
                                    qop(brojPodaci2) = "Sifonski luk:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Sudoper" Then
                                    qop(brojPodaci2) = "Sifonski luk:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If

                                If h14 = "Kondenzat" Then
                                    qop(brojPodaci2) = "L90:" + material2 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Podzbukni sifon" Then
                                    qop(brojPodaci2) = "Podzbukni sifon:" + material2 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Perilica rublja" Then
                                    qop(brojPodaci2) = "Zidni sifon:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If

                                ' Kanalica and Resetka rows carry blank middle fields, so all rows
                                ' of each kind merge into one regardless of material.
                                If h14 = "Kanalica" Then
                                    qop(brojPodaci2) = "Kanalica: : : : :1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If h14 = "Resetka" Then
                                    qop(brojPodaci2) = "Resetka: : : : :1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If

1:
                                ' Label 1 only lets the IssObjekt case leave the accessory block;
                                ' both routes end at label 2, past the nBroj increment.
                                GoTo 2
                            End If

                            ' An L45+L45 item adds two identical L45 rows for h7 and no h15
                            ' fittings or accessories, so the merge later sums them to a quantity
                            ' of 2.
                            If h11 = "L45+L45" Then
                                If h11 = "L45+L45" Then
                                    ozn(brojPodaci) = "L45:" + h7 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci = brojPodaci + 1
                                    Dim razmak1 As String() = h7.Split("/")
                                    ozn(brojPodaci) = "L45:" + h7 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci = brojPodaci + 1
                                End If
                                ' Like the R45+L45 case, this item writes no list row and leaves
                                ' nBroj unchanged.
                                GoTo 2
                            End If

                            ' Only this path fills list(nBroj) together with iss and prikaz at the
                            ' same index, so these three arrays stay aligned with the entity rows.
                            iss(nBroj) = h14
                            prikaz(nBroj) = h15
                            ' Cijev and Spojnica rows take their quantity from the first ;-part of
                            ' h1 as value*2/100, rounded to two places. "150" gives 3 and "137.5"
                            ' gives 2.75, written with the culture's separator. CDbl throws if
                            ' that part is not a number in the current culture.
                            If h11 = "Cijev" Then
                                'cijev duljina=broj
                                Dim razmak As String() = h1.Split(";")
                                Dim broj1 As Double
                                broj1 = CDbl(razmak(0)) * 2 / 100
                                broj1 = Math.Round(broj1, 2)
                                ' Every entry follows the layout name:h7:h9:h8:h10:quantity, and
                                ' the first five fields form the key used to merge rows.
                                list(nBroj) = h11 + ":" + h7 + ":" + h9 + ":" + h8 + ":" + h10 + ":" + broj1.ToString
                            ElseIf h11 = "Spojnica" Then
                                Dim razmak As String() = h1.Split(";")
                                Dim broj1 As Double
                                broj1 = CDbl(razmak(0)) * 2 / 100
                                broj1 = Math.Round(broj1, 2)
                                list(nBroj) = h11 + ":" + h7 + ":" + h9 + ":" + h8 + ":" + h10 + ":" + broj1.ToString
                            Else
                                ' Every other part type counts as 1 per entity.
                                list(nBroj) = h11 + ":" + h7 + ":" + h9 + ":" + h8 + ":" + h10 + ":" + "1"
                            End If

                            ' This is the same triple parsing as in the R45+L45 branch, here
                            ' reading h15 through prikaz(nBroj).
                            If prikaz(nBroj) <> "IssObjekt" Then
                                Dim merkepodkoljeno As String() = prikaz(nBroj).Split(";")
                                Dim razinaMerke As Integer
                                'paziti kod par/neparrrr
                                For razinaMerke = 1 To (UBound(merkepodkoljeno) + 1) / 3
                                    If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Cijev" Then
                                        ozn(brojPodaci) = "Cijev:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3)
                                        brojPodaci = brojPodaci + 1
                                    End If
                                    If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Redukcija" Then
                                        ozn(brojPodaci) = "Red:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                        brojPodaci = brojPodaci + 1
                                    End If

                                    If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Revizija" Then
                                        ozn(brojPodaci) = "R:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                        brojPodaci = brojPodaci + 1
                                    End If
                                    If merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 2) = "Z_kapa" Then
                                        ozn(brojPodaci) = "Z:" + merkepodkoljeno(UBound(merkepodkoljeno) - (razinaMerke - 1) * 3 - 1) + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                        brojPodaci = brojPodaci + 1
                                    End If
                                Next razinaMerke
                            End If

                            'primarni materijal na sekundarnom glavnom vodu
                            If iss(nBroj) <> "IssObjekt" Then
                                ' This is the same accessory mapping as in the R45+L45 branch,
                                ' keyed by iss(nBroj), which holds h14; it is skipped when h14 is
                                ' "IssObjekt".
                                Dim material1 As String = "DN 50"
                                If h9 = "SML" Then
                                    material1 = "DN 50"
                                End If
                                If h9 = "As" Then
                                    material1 = "DN 56"
                                End If
                                'sekundarni materijal sifon
                                Dim material2 As String = "DN 32"
                                If iss(nBroj) = "Bide" Then
                                    qop(brojPodaci2) = "Sifonski luk" + ":" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Tus kada" Then
                                    qop(brojPodaci2) = "L90:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Lezeca kada" Then
                                    qop(brojPodaci2) = "L90:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Jacuzzi" Then
                                    qop(brojPodaci2) = "L90:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Umivaonik" Then
                                    qop(brojPodaci2) = "Sifonski luk:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Sudoper" Then
                                    qop(brojPodaci2) = "Sifonski luk:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If

                                If iss(nBroj) = "Kondenzat" Then
                                    qop(brojPodaci2) = "L90:" + material2 + ":" + h9 + ":" + h8 + ":" + h10 + ":3"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Podzbukni sifon" Then
                                    qop(brojPodaci2) = "Podzbukni sifon:" + material2 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Perilica rublja" Then
                                    qop(brojPodaci2) = "Zidni sifon:" + material1 + ":" + h9 + ":" + h8 + ":" + h10 + ":1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If

                                If iss(nBroj) = "Kanalica" Then
                                    qop(brojPodaci2) = "Kanalica: : : : :1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                                If iss(nBroj) = "Resetka" Then
                                    qop(brojPodaci2) = "Resetka: : : : :1"
                                    brojPodaci2 = brojPodaci2 + 1
                                End If
                            End If
                        Else
                            ' Non-ISS entities jump past the increment, so they use up no list
                            ' slot.
                            GoTo 2
                        End If
                    End If
                    ' Reached by each entity that is not a BlockReference or Solid3d and by each
                    ' ISS item handled as a plain row. After the loop, nBroj is the first free
                    ' slot in list.
                    nBroj = nBroj + 1
2:
                Next

                ' ozn rows go directly after the entity rows, and qop rows after those, so the
                ' three groups never overlap inside list.
                If brojPodaci > 0 Then
                    For i As Integer = 0 To brojPodaci - 1
                        list(nBroj + i) = ozn(i)
                    Next
                End If

                If brojPodaci2 > 0 Then
                    For i As Integer = 0 To brojPodaci2 - 1
                        list(nBroj + brojPodaci + i) = qop(i)
                    Next
                End If

                ' Sorting orders the grid alphabetically by the full string. Unfilled slots are
                ' Nothing, which sort first and are skipped below.
                Array.Sort(list)
                Dim n As Integer = 0
                ' Each outer pass emits one grid row per distinct key. Given "Cijev:DN
                ' 110:SML:a:b:3" and "Cijev:DN 110:SML:a:b:2.75", the first becomes row n with 3;
                ' the inner scan finds the second, adds it to give 5.75, and blanks it. The inner
                ' scan covers the whole list, so matches need not be neighbours.
                For i As Integer = 0 To UBound(list)
                    If list(i) <> "" Then
                        ' The colon is the field separator, so an entry splits into exactly six
                        ' parts only while none of its fields contains a colon of its own.
                        Dim razmakmat2 As String() = list(i).Split(":")

                        ' Row n is the row just added, because the grid was cleared at the start
                        ' and rows are appended in order.
                        frm10_b.DataGridView1.Rows.Add()
                        frm10_b.DataGridView1.Rows(n).Cells(0).Value = razmakmat2(0)
                        frm10_b.DataGridView1.Rows(n).Cells(1).Value = razmakmat2(1)
                        frm10_b.DataGridView1.Rows(n).Cells(2).Value = razmakmat2(2)
                        frm10_b.DataGridView1.Rows(n).Cells(3).Value = razmakmat2(3)
                        frm10_b.DataGridView1.Rows(n).Cells(4).Value = razmakmat2(4)

                        frm10_b.DataGridView1.Rows(n).Cells(5).Value = razmakmat2(5)

                        ' The current entry is blanked first so the inner scan does not add it to
                        ' itself.
                        list(i) = ""
                        For ii As Integer = 0 To UBound(list)
                            If list(ii) <> "" Then
                                Dim razmakmat1 As String() = list(ii).Split(":")
                                ' All five key fields must match exactly as text, so the same size
                                ' written with a different separator or spacing stays on a
                                ' separate row.
                                If razmakmat2(0) = razmakmat1(0) And razmakmat2(1) = razmakmat1(1) And razmakmat2(2) = razmakmat1(2) And razmakmat2(3) = razmakmat1(3) And razmakmat2(4) = razmakmat1(4) Then

                                    Dim broj1 As Double
                                    ' Quantities are summed as Double through CDbl, so both must
                                    ' be numbers in the current culture; the sum is stored back as
                                    ' text.
                                    broj1 = CDbl(frm10_b.DataGridView1.Rows(n).Cells(5).Value) + CDbl(razmakmat1(5))
                                    frm10_b.DataGridView1.Rows(n).Cells(5).Value = broj1.ToString
                                    list(ii) = ""
                                End If
                            End If
                        Next
                        n = n + 1
                    End If
                Next

                ' Committing keeps any application names registered above; the entities themselves
                ' were only read.
                acTrans.Commit()

            End Using
            ' Short codes in the first column are replaced by descriptive labels after sorting, so
            ' rows keep their order by short code. Only exact matches change, and other names such
            ' as Cijev stay as they are.
            For i As Integer = 0 To frm10_b.DataGridView1.RowCount - 1
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "DR45" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(DR45) Dupla racva 45°"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "DR90" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(DR90) Dupla racva 90°"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "L45" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(L45) Luk 45°"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "L90" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(L90) Luk 90°"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "R" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(R) Revizija"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "R45" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(R45) Racva 45°"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "R90" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(R90) Racva 90°"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "Red" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(Red) Redukcija"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "S" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(S) Sifon"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "SS" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(SS) Suhi sifon"
                End If
                If frm10_b.DataGridView1.Rows(i).Cells(0).Value = "Z" Then
                    frm10_b.DataGridView1.Rows(i).Cells(0).Value = "(Z) Zavrsna kapa"
                End If
            Next
            ' The form is shown modally, so the command waits until the user closes it.
            Application.ShowModalDialog(frm10_b)

        End If
    End Sub
End Module
