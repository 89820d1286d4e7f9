' Builds a merged parts list from the drawing objects the user selects and shows it in the frm10_b
' grid. Each selected block reference or 3D solid supplies fifteen positional xdata values, which
' are brought to the current decimal separator and turned into colon-separated entries of the form
' name:prfl4:prmj:zklp:opis:quantity. Main items go into Lista2 at index Brojac, while add-ons
' from the nastavci list and the tipNas fixture type go into ListaO1 and ListaO2 and are appended
' after them. The combined list is sorted, entries whose first five fields match become one grid
' row with summed quantities, short codes are replaced by readable labels, and the form is shown
' modally. The transaction is committed because missing regapp records may be added along the way.
Imports System.Data.OleDb
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.ApplicationServices.Application
Imports acadApp = ZwSoft.ZwCAD.ApplicationServices.Application
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Runtime
Imports Microsoft.VisualBasic.CallType
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ZwSoft.ZwCAD.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports ZwSoft.ZwCAD.EditorInput

Partial Public Module Module1

    ''' <summary>
    ''' Every list entry built here has exactly six colon-separated fields, because the grid fill
    ''' and the duplicate merge below index parts(0) to parts(5); an added entry type must keep that
    ''' shape.
    ''' </summary>
    Public Sub brojac()

        ' Each of these holds one xdata slot as text, and "0" stands for a slot the entity's
        ' buffer did not supply.
        Dim factN As String = "0"
        Dim profil As String = "0"
        Dim prfl2 As String = "0"
        Dim prfl3 As String = "0"
        Dim prfl5 As String = "0"
        Dim prfl6 As String = "0"
        Dim prfl4 As String = "0"
        Dim zklp As String = "0"
        Dim prmj As String = "0"
        Dim opis As String = "0"
        Dim nazFit As String = "0"
        Dim sif As String = "0"
        Dim brJed2 As String = "0"
        Dim tipNas As String = "0"
        Dim nastavci As String = "0"

        ' The grid must start empty because rows are filled by the running index BrojacB from 0,
        ' so leftover rows would get overwritten instead of appended.
        frm10_b.DataGridView1.Rows.Clear()

        Dim doc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' A four-element array (upper bound 3) whose "<OR" and "OR>" pair admits an entity that
        ' has xdata under either application name.
        Dim filList(3) As TypedValue
        filList.SetValue(New TypedValue(DxfCode.Operator, "<OR"), 0)
        filList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt3D"), 1)
        filList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 2)
        filList.SetValue(New TypedValue(DxfCode.Operator, "OR>"), 3)
        Dim Filter As New SelectionFilter(filList)

        ' If the user cancels or selects nothing, Status is not OK and the method ends without
        ' touching the drawing or showing the form.
        Dim Pr2 As PromptSelectionResult = doc.Editor.GetSelection(Filter)

        If Pr2.Status = PromptStatus.OK Then
            Dim LLoop As Integer
            Dim LLoop1 As Integer
            Dim LLoop2 As Integer

            Using Tr As Transaction = db.TransactionManager.StartTransaction()

                Dim acSSet As SelectionSet = Pr2.Value
                ' VB array bounds are upper bounds, so each array has Count*15+1 slots; Lista2
                ' must later hold the main entries plus every ListaO1 and ListaO2 entry, so the
                ' combined number of entries has to fit in that size.
                Dim zastita(acSSet.Count * 15) As String
                Dim opisZast(acSSet.Count * 15) As String
                Dim dimZast(acSSet.Count * 15) As String
                Dim kvalZast(acSSet.Count * 15) As String
                Dim nazFitZast(acSSet.Count * 15) As String
                Dim Lista2(acSSet.Count * 15) As String
                Dim nastavak(acSSet.Count * 15) As String
                Dim nastavakFit(acSSet.Count * 15) As String
                Dim ListaO1(acSSet.Count * 15) As String
                Dim ListaO2(acSSet.Count * 15) As String

                Dim olist1 As New ObjectIdCollection
                Dim Brojac As Integer = 0
                Dim BrojacO1 As Integer = 0
                Dim BrojacO2 As Integer = 0
                ' The ids are copied from the selection so that each one can be opened in the
                ' transaction.
                olist1 = New ObjectIdCollection(acSSet.GetObjectIds())

                Dim IdList As ObjectId

                ' The fields declared above persist across iterations and are set back to "0"
                ' before each entity is read.
                For Each entId1 In olist1
                    IdList = entId1

                    ' Only block references and 3D solids are read; any other selected entity
                    ' takes the Else branch, which advances Brojac and leaves an empty Lista2
                    ' slot.
                    Dim Ent As Entity = Tr.GetObject(IdList, OpenMode.ForRead)
                    If TypeOf Ent Is BlockReference Or TypeOf Ent Is Solid3d Then
                        Dim Es As Entity = Ent

                        ' Both application names are registered in the regapp table if either is
                        ' missing; these new records are why the transaction is committed at the
                        ' end.
                        Dim regAppTbl As RegAppTable = Tr.GetObject(db.RegAppTableId, OpenMode.ForRead)

                        If Not regAppTbl.Has("MELREMEXObjekt") Then
                            regAppTbl.UpgradeOpen()
                            Dim regAppTblRec As RegAppTableRecord = New RegAppTableRecord()
                            regAppTblRec.Name = "MELREMEXObjekt"
                            regAppTbl.Add(regAppTblRec)
                            Tr.AddNewlyCreatedDBObject(regAppTblRec, True)
                        End If
                        If Not regAppTbl.Has("MELREMEXObjekt3D") Then
                            regAppTbl.UpgradeOpen()
                            Dim regAppTblRec As RegAppTableRecord = New RegAppTableRecord()
                            regAppTblRec.Name = "MELREMEXObjekt3D"
                            regAppTbl.Add(regAppTblRec)
                            Tr.AddNewlyCreatedDBObject(regAppTblRec, True)
                        End If

                        Dim cnt1 As Integer = 0
                        factN = "0" : profil = "0" : prfl2 = "0" : prfl3 = "0" : prfl5 = "0" : prfl6 = "0" : prfl4 = "0" : zklp = "0" : prmj = "0" : opis = "0" : nazFit = "0" : sif = "0" : brJed2 = "0" : tipNas = "0" : nastavci = "0"

                        Dim resBuf As ResultBuffer

                        ' The selection filter only admits entities with xdata under one of the
                        ' two names, so if the first lookup returns Nothing the second one
                        ' supplies the buffer.
                        resBuf = Es.GetXDataForApplication("MELREMEXObjekt")

                        If resBuf Is Nothing Then resBuf = Es.GetXDataForApplication("MELREMEXObjekt3D")

                        ' The xdata layout is positional. Slot 0 is the application name,
                        ' slots 1 to 15 map to the fields, and any later slots are ignored. A
                        ' shorter buffer leaves the remaining fields at "0".
                        For Each rb As TypedValue In resBuf
                            If cnt1 = 1 Then factN = rb.Value.ToString
                            If cnt1 = 2 Then profil = rb.Value.ToString
                            If cnt1 = 3 Then prfl2 = rb.Value.ToString
                            If cnt1 = 4 Then prfl3 = rb.Value.ToString
                            If cnt1 = 5 Then prfl5 = rb.Value.ToString
                            If cnt1 = 6 Then prfl6 = rb.Value.ToString
                            If cnt1 = 7 Then prfl4 = rb.Value.ToString
                            If cnt1 = 8 Then zklp = rb.Value.ToString
                            If cnt1 = 9 Then prmj = rb.Value.ToString
                            If cnt1 = 10 Then opis = rb.Value.ToString
                            If cnt1 = 11 Then nazFit = rb.Value.ToString
                            If cnt1 = 12 Then sif = rb.Value.ToString
                            If cnt1 = 13 Then brJed2 = rb.Value.ToString
                            If cnt1 = 14 Then tipNas = rb.Value.ToString
                            If cnt1 = 15 Then nastavci = rb.Value.ToString
                            cnt1 = cnt1 + 1
                        Next

                        ' The second character of 0.6 formatted in the current culture is the
                        ' decimal separator, either "." or ",", and every field is rewritten to
                        ' use it so that the later CDbl calls and ToString output agree, e.g. a
                        ' stored "2,5" becomes "2.5" under a dot culture.
                        Dim a As Double = 0.6

                        If Mid(a.ToString, 2, 1) = "." Then
                            factN = factN.Replace(",", ".")
                            profil = profil.Replace(",", ".")
                            prfl2 = prfl2.Replace(",", ".")
                            prfl3 = prfl3.Replace(",", ".")
                            prfl5 = prfl5.Replace(",", ".")
                            prfl6 = prfl6.Replace(",", ".")
                            prfl4 = prfl4.Replace(",", ".")
                            zklp = zklp.Replace(",", ".")
                            prmj = prmj.Replace(",", ".")
                            opis = opis.Replace(",", ".")
                            nazFit = nazFit.Replace(",", ".")
                            sif = sif.Replace(",", ".")
                            brJed2 = brJed2.Replace(",", ".")
                            tipNas = tipNas.Replace(",", ".")
                            nastavci = nastavci.Replace(",", ".")
                        End If

                        ' Under a comma culture, periods are turned into commas; this also changes
                        ' any period inside the text fields such as opis or sif.
                        If Mid(a.ToString, 2, 1) = "," Then
                            factN = factN.Replace(".", ",")
                            profil = profil.Replace(".", ",")
                            prfl2 = prfl2.Replace(".", ",")
                            prfl3 = prfl3.Replace(".", ",")
                            prfl5 = prfl5.Replace(".", ",")
                            prfl6 = prfl6.Replace(".", ",")
                            prfl4 = prfl4.Replace(".", ",")
                            zklp = zklp.Replace(".", ",")
                            prmj = prmj.Replace(".", ",")
                            opis = opis.Replace(".", ",")
                            nazFit = nazFit.Replace(".", ",")
                            sif = sif.Replace(".", ",")
                            brJed2 = brJed2.Replace(".", ",")
                            tipNas = tipNas.Replace(".", ",")
                            nastavci = nastavci.Replace(".", ",")
                        End If

                        ' Entities whose sif field does not begin with MELREMEX add nothing to any
                        ' list and do not advance Brojac.
                        If Left(sif, 8) = "MELREMEX" Then
                            ' A combined R45+L45 item is split into two ListaO1 entries and never
                            ' gets a Lista2 slot of its own.
                            If nazFit = "R45+L45" Then
                                If nazFit = "R45+L45" Then
                                    ListaO1(BrojacO1) = "R45:" & prfl4 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                    BrojacO1 = BrojacO1 + 1
                                    ' The L45 part uses the text after the first slash of prfl4,
                                    ' so prfl4 must contain a slash; e.g. "110/75" yields
                                    ' "R45:110/75:..." and "L45:DN 75:...".
                                    Dim parts() As String = prfl4.Split("/")
                                    ListaO1(BrojacO1) = "L45:DN " & parts(1) & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                    BrojacO1 = BrojacO1 + 1
                                End If

                                ' nastavakFit is never written at the current Brojac in this
                                ' branch, so the slot is Nothing, compares unequal, and the
                                ' nastavci field itself is expanded whenever this branch runs.
                                If nastavakFit(Brojac) <> "MelremexObjekt" Then
                                    Dim parts() As String = nastavci.Split(";")
                                    ' nastavci is read as type;value;quantity triplets, walked
                                    ' from the last triplet back to the first. For
                                    ' "Cijev;A;2;Revizija;B;1" UBound is 5, so pass 1 reads
                                    ' parts(3..5) and adds "R:B:...:1", and pass 2 reads
                                    ' parts(0..2) and adds "Cijev:A:...:2".
                                    For cnt6 As Integer = 1 To (UBound(parts) + 1) / 3

                                        If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Cijev" Then 'cijev
                                            ' Only a Cijev triplet carries its own quantity from
                                            ' the third element; Redukcija, Revizija and Z_kapa
                                            ' always count 1, and other type names add nothing.
                                            ListaO1(BrojacO1) = "Cijev:" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":" & parts(UBound(parts) - (cnt6 - 1) * 3)
                                            BrojacO1 = BrojacO1 + 1
                                        End If
                                        If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Redukcija" Then 'redukcija
                                            ListaO1(BrojacO1) = "Red:" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                            BrojacO1 = BrojacO1 + 1
                                        End If
                                        If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Revizija" Then 'revizija
                                            ListaO1(BrojacO1) = "R:" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                            BrojacO1 = BrojacO1 + 1
                                        End If
                                        If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Z_kapa" Then 'zavrsna kapa
                                            ListaO1(BrojacO1) = "Z:" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                            BrojacO1 = BrojacO1 + 1
                                        End If

                                    Next

                                End If

                                ' The fixture type is taken straight from tipNas here, because
                                ' this branch never stores it in nastavak.
                                If tipNas <> "MelremexObjekt" Then
                                    ' dim5 is DN 50 unless prmj is "As", which makes it DN 56 (SML
                                    ' keeps the default). DN1 is used only for Kondenzat and
                                    ' Podzbukni sifon.
                                    Dim dim5 As String = "DN 50"
                                    If prmj = "SML" Then dim5 = "DN 50"
                                    If prmj = "As" Then dim5 = "DN 56"
                                    Dim DN1 As String = "DN 32"

                                    If tipNas = "Bide" Then
                                        ListaO2(BrojacO2) = "Sifonski luk:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1" 'bide
                                        BrojacO2 = BrojacO2 + 1
                                    End If
                                    If tipNas = "Tus kada" Then
                                        ' Tus kada, Lezeca kada and Jacuzzi each add one L90 entry
                                        ' with quantity 3, while the other fixture types add a
                                        ' single fitting.
                                        ListaO2(BrojacO2) = "L90:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                        BrojacO2 = BrojacO2 + 1
                                    End If
                                    If tipNas = "Lezeca kada" Then
                                        ListaO2(BrojacO2) = "L90:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                        BrojacO2 = BrojacO2 + 1
                                    End If
                                    If tipNas = "Jacuzzi" Then
                                        ListaO2(BrojacO2) = "L90:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                        BrojacO2 = BrojacO2 + 1
                                    End If
                                    If tipNas = "Umivaonik" Then
                                        ListaO2(BrojacO2) = "Sifonski luk:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1" 'umivaonik
                                        BrojacO2 = BrojacO2 + 1
                                    End If
                                    If tipNas = "Sudoper" Then
                                        ListaO2(BrojacO2) = "Sifonski luk:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1" 'sudoper
                                        BrojacO2 = BrojacO2 + 1
                                    End If

                                    If tipNas = "Kondenzat" Then
                                        ListaO2(BrojacO2) = "L90:" & DN1 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                        BrojacO2 = BrojacO2 + 1
                                    End If

                                    If tipNas = "Podzbukni sifon" Then
                                        ListaO2(BrojacO2) = "Podzbukni sifon:" & DN1 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                        BrojacO2 = BrojacO2 + 1
                                    End If

                                    If tipNas = "Perilica rublja" Then
                                        ListaO2(BrojacO2) = "Zidni sifon:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                        BrojacO2 = BrojacO2 + 1
                                    End If

                                    If tipNas = "Kanalica" Then
                                        ' The spaces keep the entry at six fields so that the grid
                                        ' fill and the merge can index it; every Kanalica entry
                                        ' therefore merges into one row.
                                        ListaO2(BrojacO2) = "Kanalica: : : : :1" 'kanalica
                                        BrojacO2 = BrojacO2 + 1
                                    End If

                                    If tipNas = "Resetka" Then
                                        ListaO2(BrojacO2) = "Resetka: : : : :1" 'resetka
                                        BrojacO2 = BrojacO2 + 1
                                    End If

                                End If


                            Else

                                ' An L45+L45 item adds the same L45 entry twice, and the merge
                                ' step later folds the pair into one row with quantity 2 or more.
                                If nazFit = "L45+L45" Then
                                    If nazFit = "L45+L45" Then
                                        ListaO1(BrojacO1) = "L45:" & prfl4 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                        BrojacO1 = BrojacO1 + 1
                                        Dim parts() As String = prfl4.Split("/")
                                        ListaO1(BrojacO1) = "L45:" & prfl4 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                        BrojacO1 = BrojacO1 + 1
                                    End If

                                Else

                                    ' tipNas and nastavci are stored at the same index as this
                                    ' item's Lista2 entry and are read back right below.
                                    nastavak(Brojac) = tipNas
                                    nastavakFit(Brojac) = nastavci
                                    If nazFit = "Cijev" Then
                                        Dim ddim1 As String = factN
                                        Dim ddimn() As String = ddim1.Split(";")
                                        ' For Cijev the quantity is twice the first ;-separated
                                        ' value of factN divided by 100, rounded to two decimals;
                                        ' e.g. factN "125;40" gives 250 / 100 = 2.5, written with
                                        ' the current culture's separator.
                                        Dim ddim As Double = (CDbl(ddimn(0)) * 2) / 100
                                        ddim = Math.Round(ddim, 2)
                                        Lista2(Brojac) = nazFit & ":" & prfl4 & ":" & prmj & ":" & zklp & ":" & opis & ":" & ddim.ToString
                                    Else
                                        If nazFit = "Spojnica" Then
                                            Dim ddim1 As String = factN
                                            Dim ddimn() As String = ddim1.Split(";")
                                            ' Spojnica uses the same factN-based quantity as
                                            ' Cijev.
                                            Dim ddim As Double = (CDbl(ddimn(0)) * 2) / 100
                                            ddim = Math.Round(ddim, 2)
                                            Lista2(Brojac) = nazFit & ":" & prfl4 & ":" & prmj & ":" & zklp & ":" & opis & ":" & ddim.ToString
                                        Else
                                            ' Every other fitting name counts as a single piece.
                                            Lista2(Brojac) = nazFit & ":" & prfl4 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                        End If
                                    End If

                                    ' When nastavci equals "MelremexObjekt", no attached
                                    ' extras are added.
                                    If nastavakFit(Brojac) <> "MelremexObjekt" Then

                                        ' Same triplet expansion as in the R45+L45 branch, but it
                                        ' reads the nastavci value just stored for this item.
                                        Dim parts() As String = nastavakFit(Brojac).Split(";")
                                        For cnt6 As Integer = 1 To (UBound(parts) + 1) / 3

                                            If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Cijev" Then 'cijev
                                                ListaO1(BrojacO1) = "Cijev" & ":" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":" & parts(UBound(parts) - (cnt6 - 1) * 3)
                                                BrojacO1 = BrojacO1 + 1
                                            End If
                                            If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Redukcija" Then 'redukcija
                                                ListaO1(BrojacO1) = "Red:" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                                BrojacO1 = BrojacO1 + 1
                                            End If
                                            If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Revizija" Then 'revizija
                                                ListaO1(BrojacO1) = "R:" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                                BrojacO1 = BrojacO1 + 1
                                            End If
                                            If parts(UBound(parts) - (cnt6 - 1) * 3 - 2) = "Z_kapa" Then 'zavrsna kapa
                                                ListaO1(BrojacO1) = "Z:" & parts(UBound(parts) - (cnt6 - 1) * 3 - 1) & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                                BrojacO1 = BrojacO1 + 1
                                            End If

                                        Next

                                    End If

                                    ' When the fixture type equals "MelremexObjekt", no
                                    ' fixture fittings are added.
                                    If nastavak(Brojac) <> "MelremexObjekt" Then
                                        ' Same fixture-to-fitting mapping as in the R45+L45
                                        ' branch, read from the stored nastavak value.
                                        Dim dim5 As String = "DN 50"

                                        If prmj = "SML" Then dim5 = "DN 50"
                                        If prmj = "As" Then dim5 = "DN 56"
                                        Dim DN1 As String = "DN 32"

                                        If nastavak(Brojac) = "Bide" Then
                                            ListaO2(BrojacO2) = "Sifonski luk:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1" 'bide
                                            BrojacO2 = BrojacO2 + 1
                                        End If
                                        If nastavak(Brojac) = "Tus kada" Then
                                            ListaO2(BrojacO2) = "L90:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                            BrojacO2 = BrojacO2 + 1
                                        End If
                                        If nastavak(Brojac) = "Lezeca kada" Then
                                            ListaO2(BrojacO2) = "L90:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                            BrojacO2 = BrojacO2 + 1
                                        End If
                                        If nastavak(Brojac) = "Jacuzzi" Then
                                            ListaO2(BrojacO2) = "L90:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                            BrojacO2 = BrojacO2 + 1
                                        End If
                                        If nastavak(Brojac) = "Umivaonik" Then
                                            ListaO2(BrojacO2) = "Sifonski luk:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1" 'umivaonik
                                            BrojacO2 = BrojacO2 + 1
                                        End If
                                        If nastavak(Brojac) = "Sudoper" Then
                                            ListaO2(BrojacO2) = "Sifonski luk:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1" 'sudoper
                                            BrojacO2 = BrojacO2 + 1
                                        End If

                                        If nastavak(Brojac) = "Kondenzat" Then
                                            ListaO2(BrojacO2) = "L90:" & DN1 & ":" & prmj & ":" & zklp & ":" & opis & ":3"
                                            BrojacO2 = BrojacO2 + 1
                                        End If

                                        If nastavak(Brojac) = "Podzbukni sifon" Then
                                            ListaO2(BrojacO2) = "Podzbukni sifon:" & DN1 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                            BrojacO2 = BrojacO2 + 1
                                        End If

                                        If nastavak(Brojac) = "Perilica rublja" Then
                                            ListaO2(BrojacO2) = "Zidni sifon:" & dim5 & ":" & prmj & ":" & zklp & ":" & opis & ":1"
                                            BrojacO2 = BrojacO2 + 1
                                        End If

                                        If nastavak(Brojac) = "Kanalica" Then
                                            ListaO2(BrojacO2) = "Kanalica: : : : :1" 'kanalica
                                            BrojacO2 = BrojacO2 + 1
                                        End If

                                        If nastavak(Brojac) = "Resetka" Then
                                            ListaO2(BrojacO2) = "Resetka: : : : :1" 'resetka
                                            BrojacO2 = BrojacO2 + 1
                                        End If

                                    End If

                                    ' Brojac only advances here and for non-block entities, so
                                    ' main entries occupy Lista2(0) to Lista2(Brojac - 1), with
                                    ' Nothing gaps for skipped entities.
                                    Brojac = Brojac + 1

                                End If
                            End If
                        End If
                    Else
                        ' This slot of Lista2 stays Nothing and is skipped when the grid is
                        ' filled.
                        Brojac = Brojac + 1
                    End If
                Next

                ' ListaO1 entries are copied directly after the main entries, starting at
                ' Lista2(Brojac).
                If BrojacO1 > 0 Then
                    For LLoop2 = 0 To BrojacO1 - 1
                        Lista2(Brojac + LLoop2) = ListaO1(LLoop2)
                    Next LLoop2
                End If

                ' ListaO2 entries follow the ListaO1 block, so all three groups end up in one
                ' array for sorting and merging.
                If BrojacO2 > 0 Then
                    For LLoop2 = 0 To BrojacO2 - 1
                        Lista2(Brojac + BrojacO1 + LLoop2) = ListaO2(LLoop2)
                    Next LLoop2
                End If

                ' Sorting puts identical entries next to each other and orders rows by their first
                ' field; unused Nothing slots also stay in the array.
                Array.Sort(Lista2)
                Dim BrojacB As Integer = 0

                For LLoop = 0 To UBound(Lista2)
                    ' In VB a Nothing string equals "", so unused slots and entries already merged
                    ' into an earlier row are both skipped here.
                    If Lista2(LLoop) <> "" Then

                        Dim parts() As String
                        ' The six fields come from splitting on ":", so a colon inside prmj, zklp,
                        ' opis or any other field would shift the columns.
                        parts = Lista2(LLoop).Split(":")

                        ' BrojacB counts rows added so far and is the index of the row just added,
                        ' because the grid was cleared at the start.
                        frm10_b.DataGridView1.Rows.Add()

                        frm10_b.DataGridView1.Rows(BrojacB).Cells(0).Value = parts(0)
                        frm10_b.DataGridView1.Rows(BrojacB).Cells(1).Value = parts(1)
                        frm10_b.DataGridView1.Rows(BrojacB).Cells(2).Value = parts(2)
                        frm10_b.DataGridView1.Rows(BrojacB).Cells(3).Value = parts(3)
                        frm10_b.DataGridView1.Rows(BrojacB).Cells(4).Value = parts(4)
                        frm10_b.DataGridView1.Rows(BrojacB).Cells(5).Value = parts(5)

                        ' The current entry is blanked before the scan so that it is not matched
                        ' against itself.
                        Lista2(LLoop) = ""
                        For LLoop1 = 0 To UBound(Lista2)
                            If Lista2(LLoop1) <> "" Then
                                Dim parts1() As String
                                parts1 = Lista2(LLoop1).Split(":")
                                ' Entries match when name, prfl4, prmj, zklp and opis are all
                                ' equal; the quantity field is the only one allowed to differ.
                                If parts(0) = parts1(0) And parts(1) = parts1(1) And parts(2) = parts1(2) And parts(3) = parts1(3) And parts(4) = parts1(4) Then
                                    Dim KOL As Double
                                    ' Both quantities are parsed with the current culture, which
                                    ' is why the separators were normalized earlier; e.g. an
                                    ' existing row "2.5" plus a matching "1" gives "3.5" under a
                                    ' dot culture. Each merged entry is blanked so that it cannot
                                    ' start a row of its own.
                                    KOL = CDbl(frm10_b.DataGridView1.Rows(BrojacB).Cells(5).Value) + CDbl(parts1(5))
                                    frm10_b.DataGridView1.Rows(BrojacB).Cells(5).Value = KOL.ToString
                                    Lista2(LLoop1) = ""
                                End If
                            End If
                        Next LLoop1

                        BrojacB = BrojacB + 1
                    End If
                Next LLoop

                ' The commit keeps any regapp records added above; if it were omitted, the Using
                ' block would end the transaction without committing and those records would be
                ' lost.
                Tr.Commit()
                Tr.Dispose()

            End Using

            ' Labels are swapped in after sorting and merging, so row order follows the short
            ' codes, and only exact code matches are renamed.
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

            ' The form is shown modally through the CAD application, so the command waits until
            ' the user closes it.
            ShowModalDialog(frm10_b)

        End If
    End Sub


End Module
