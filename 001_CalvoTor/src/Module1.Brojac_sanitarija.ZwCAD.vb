' Counts selected block inserts by a fixed list of fixture names and shows the totals in the grid
' of frm11_b. It also provides a second selection command that only removes highlighting, and a
' helper that snaps near-zero rotation angles to zero. brojac_san and odabir both prompt with the
' same filter, which accepts inserts carrying extended data under ISSObjekt, and both read the
' picked entities inside a transaction. brojac_san reads each block's extended data into fifteen
' string slots and keeps blocks whose twelfth value starts with ISS. It turns recognized names
' from the fourteenth value into name:1 entries, then sorts and merges them into one grid row per
' name.
Imports System.Runtime.InteropServices
Imports ZwSoft.ZwCAD.Runtime

Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports System.Windows.Forms

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports ZwSoft.ZwCAD


Partial Public Module Module1

    ''' <summary>
    ''' The grid is filled first and the form is shown modally only at the end, after the
    ''' transaction is committed.
    ''' </summary>
    Public Sub brojac_san()
        Dim blok_1_1, blok_1_2, blok_1_3, blok_1_4, blok_1_5, blok_1_6, blok_1_7, blok_1_8, blok_1_9, blok_1_10, blok_1_11, blok_1_12, blok_1_13, blok_1_14, blok_1_15 As String
        blok_1_1 = "0" : blok_1_2 = "0" : blok_1_3 = "0" : blok_1_4 = "0" : blok_1_5 = "0" : blok_1_6 = "0" : blok_1_7 = "0" : blok_1_8 = "0" : blok_1_9 = "0" : blok_1_10 = "0"
        blok_1_11 = "0" : blok_1_12 = "0" : blok_1_13 = "0" : blok_1_14 = "0" : blok_1_15 = "0"
        ' Clearing the grid first lets broj_upisa, which starts at 0, serve directly as the row
        ' index of each added row.
        frm11_b.DataGridView1.Rows.Clear()

        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' Group code 0 matches the entity type and 1001 matches the extended data application
        ' name, so only inserts with ISSObjekt data can be picked.
        Dim filterlist(1) As TypedValue
        filterlist.SetValue(New TypedValue(0, "INSERT"), 0)
        filterlist.SetValue(New TypedValue(1001, "ISSObjekt"), 1)


        Dim filter As New SelectionFilter(filterlist)

        Dim selRezultat As PromptSelectionResult = doc.Editor.GetSelection(filter)

        ' On cancel or an empty pick the grid stays cleared and the form is not shown.
        If selRezultat.Status <> PromptStatus.OK Then Exit Sub


        Using myT As Transaction = db.TransactionManager.StartTransaction

            Dim selSkup As SelectionSet = selRezultat.Value

            ' A VB array bound is the upper index, so each array has Count + 1 slots, and slot iki
            ' belongs to the iki-th picked object.
            Dim listaKolicina(selSkup.Count) As String
            Dim listaDimenzija(selSkup.Count) As String
            Dim listaVrAButt(selSkup.Count) As String
            Dim listaVrAKol(selSkup.Count) As String
            Dim listaPribor(selSkup.Count) As String
            Dim sroXX(selSkup.Count) As String
            Dim naziv(selSkup.Count) As String
            Dim br_pozicija(selSkup.Count) As String
            Dim LayerBlok(selSkup.Count) As String
            Dim listaOpis(selSkup.Count) As String

            Dim ids As ObjectIdCollection = New ObjectIdCollection()
            Dim ID As ObjectId

            ' iki advances for every picked object except blocks rejected by the ISS check, whose
            ' Continue For skips the increment. The next object then reuses that slot, which holds
            ' nothing yet.
            Dim iki As Integer
            iki = 0
            ids = New ObjectIdCollection(selSkup.GetObjectIds())
            For Each ID In ids
                Dim ent As Entity = DirectCast(myT.GetObject(ID, OpenMode.ForRead), Entity)


                If TypeOf ent Is BlockReference Then
                    Dim blok_insert As BlockReference = DirectCast(ent, BlockReference)
                    Dim acRegAppTbl1 As RegAppTable
                    ' The ISSObjekt application is registered if it is missing. The table must be
                    ' upgraded from read to write before Add, and the new record is only kept by
                    ' the Commit at the end.
                    acRegAppTbl1 = myT.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    Dim em1 As Integer

                    If Not acRegAppTbl1.Has("ISSObjekt") Then

                        acRegAppTbl1.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl1.Add(acRegAppTblRec)
                        myT.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If


                    ' Element 0 is never read. Elements 1 to 15 fill blok_1_1 to blok_1_15, and
                    ' later ones are ignored. The values are reset per block, so a block with
                    ' fewer values gets "0" for the rest.
                    em1 = 0
                    blok_1_1 = "0" : blok_1_2 = "0" : blok_1_3 = "0" : blok_1_4 = "0" : blok_1_5 = "0" : blok_1_6 = "0" : blok_1_7 = "0" : blok_1_8 = "0" : blok_1_9 = "0" : blok_1_10 = "0"
                    blok_1_11 = "0" : blok_1_12 = "0" : blok_1_13 = "0" : blok_1_14 = "0" : blok_1_15 = "0"
                    For Each tv In blok_insert.GetXDataForApplication("ISSObjekt")

                        If em1 = 1 Then blok_1_1 = tv.Value.ToString()
                        If em1 = 2 Then blok_1_2 = tv.Value.ToString()
                        If em1 = 3 Then blok_1_3 = tv.Value.ToString()
                        If em1 = 4 Then blok_1_4 = tv.Value.ToString()
                        If em1 = 5 Then blok_1_5 = tv.Value.ToString()
                        If em1 = 6 Then blok_1_6 = tv.Value.ToString()
                        If em1 = 7 Then blok_1_7 = tv.Value.ToString()
                        If em1 = 8 Then blok_1_8 = tv.Value.ToString()
                        If em1 = 9 Then blok_1_9 = tv.Value.ToString()
                        If em1 = 10 Then blok_1_10 = tv.Value.ToString()
                        If em1 = 11 Then blok_1_11 = tv.Value.ToString()
                        If em1 = 12 Then blok_1_12 = tv.Value.ToString()
                        If em1 = 13 Then blok_1_13 = tv.Value.ToString()
                        If em1 = 14 Then blok_1_14 = tv.Value.ToString()
                        If em1 = 15 Then blok_1_15 = tv.Value.ToString()
                        em1 += 1
                    Next

                    ' 0.6 is formatted with the current culture, so its second character is that
                    ' culture's decimal separator. All fifteen values are then rewritten to use
                    ' that separator.
                    Dim decimalni As Double
                    decimalni = 0.6

                    If Mid(decimalni.ToString(), 2, 1) = "." Then
                        ' Culture uses a point: for example, "1,5" becomes "1.5".
                        blok_1_1 = blok_1_1.Replace(",", ".") : blok_1_2 = blok_1_2.Replace(",", ".") : blok_1_3 = blok_1_3.Replace(",", ".")
                        blok_1_4 = blok_1_4.Replace(",", ".") : blok_1_5 = blok_1_5.Replace(",", ".") : blok_1_6 = blok_1_6.Replace(",", ".")
                        blok_1_7 = blok_1_7.Replace(",", ".") : blok_1_8 = blok_1_8.Replace(",", ".") : blok_1_9 = blok_1_9.Replace(",", ".")
                        blok_1_10 = blok_1_10.Replace(",", ".") : blok_1_11 = blok_1_11.Replace(",", ".") : blok_1_12 = blok_1_12.Replace(",", ".")
                        blok_1_13 = blok_1_13.Replace(",", ".") : blok_1_14 = blok_1_14.Replace(",", ".") : blok_1_15 = blok_1_15.Replace(",", ".")

                    End If

                    ' Culture uses a comma: for example, "1.5" becomes "1,5".
                    If Mid(decimalni.ToString(), 2, 1) = "," Then
                        blok_1_1 = blok_1_1.Replace(".", ",") : blok_1_2 = blok_1_2.Replace(".", ",") : blok_1_3 = blok_1_3.Replace(".", ",")
                        blok_1_4 = blok_1_4.Replace(".", ",") : blok_1_5 = blok_1_5.Replace(".", ",") : blok_1_6 = blok_1_6.Replace(".", ",")
                        blok_1_7 = blok_1_7.Replace(".", ",") : blok_1_8 = blok_1_8.Replace(".", ",") : blok_1_9 = blok_1_9.Replace(".", ",")
                        blok_1_10 = blok_1_10.Replace(".", ",") : blok_1_11 = blok_1_11.Replace(".", ",") : blok_1_12 = blok_1_12.Replace(".", ",")
                        blok_1_13 = blok_1_13.Replace(".", ",") : blok_1_14 = blok_1_14.Replace(".", ",") : blok_1_15 = blok_1_15.Replace(".", ",")
                    End If

                    ' Blocks whose twelfth value does not start with ISS are left out of the count
                    ' entirely.
                    If Left(blok_1_12, 3) <> "ISS" Then Continue For   '<------------------- PROVJERA ISS ZA BROJANJE

                    ' The fourteenth value is the name that gets counted. The fifteenth is stored
                    ' per slot but not read again here.
                    naziv(iki) = blok_1_14
                    LayerBlok(iki) = blok_1_15

                    ' A name that is IssObjekt, or any name not listed below, leaves the slot
                    ' empty, so that block adds no row.
                    If naziv(iki) <> "IssObjekt" Then

                        'PDF
                        If naziv(iki) = "WC skoljka" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        ' Each recognized block adds one entry of the form name:1. The name comes
                        ' before the colon, so the merge step can split it back apart.
                        If naziv(iki) = "Pisoar" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Bide" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Tus kada" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Lezeca kada" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Jacuzzi" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Umivaonik" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Perilica rublja" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Perilica suda" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Sudoper" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                        If naziv(iki) = "Trocadero" Then listaKolicina(iki) = naziv(iki) + ":" & "1"
                    End If
                End If

                iki += 1
            Next
            ' Sorting groups equal names together. Empty slots compare equal to "" and are skipped
            ' by the loop below.
            Array.Sort(listaKolicina)
            Dim broj_upisa As Integer
            broj_upisa = 0

            ' Merge step: for example, Bide:1, Bide:1, Umivaonik:1 give a Bide row with 2 and a
            ' Umivaonik row with 1. Each entry is cleared once it is counted, so it never adds to
            ' a second row.
            For x As Integer = 0 To UBound(listaKolicina)
                If listaKolicina(x) <> "" Then
                    Dim zxy() As String = listaKolicina(x).Split(":"c)
                    frm11_b.DataGridView1.Rows.Add()
                    frm11_b.DataGridView1.Rows(broj_upisa).Cells(0).Value = zxy(0)
                    frm11_b.DataGridView1.Rows(broj_upisa).Cells(1).Value = zxy(1)
                    listaKolicina(x) = ""

                    For yy As Integer = 0 To UBound(listaKolicina)
                        If listaKolicina(yy) <> "" Then
                            Dim asd() As String = listaKolicina(yy).Split(":"c)
                            If zxy(0) = asd(0) Then
                                ' Counts are parsed with CDbl and written back as text, so the
                                ' cell holds "2" after the second match.
                                Dim s1 As Double = CDbl(frm11_b.DataGridView1.Rows(broj_upisa).Cells(1).Value) + CDbl(asd(1))
                                frm11_b.DataGridView1.Rows(broj_upisa).Cells(1).Value = s1.ToString()
                                listaKolicina(yy) = ""
                            End If
                        End If
                    Next
                    broj_upisa += 1
                End If
            Next
            ' Committing keeps a newly registered ISSObjekt application. The blocks themselves are
            ' only read.
            myT.Commit()

        End Using
        ' The form shows the rows built above. It opens even when no block matched, with an empty
        ' grid.
        ZwSoft.ZwCAD.ApplicationServices.Application.ShowModalDialog(frm11_b)
    End Sub

    ''' <summary>
    ''' Prompts with the same filter as brojac_san and calls Unhighlight on each picked block
    ''' reference. Nothing else is read or changed.
    ''' </summary>
    Public Sub odabir() ' odabira inserte
        Dim doc As Document = ZwSoft.ZwCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument

        Using myT As Transaction = doc.Database.TransactionManager.StartTransaction

            Dim filterlist(1) As TypedValue
            filterlist.SetValue(New TypedValue(0, "INSERT"), 0)
            filterlist.SetValue(New TypedValue(1001, "ISSObjekt"), 1)

            Dim filter As New SelectionFilter(filterlist)
            Dim selRezultat As PromptSelectionResult = doc.Editor.GetSelection(filter)
            If selRezultat.Status = PromptStatus.OK Then

                Dim selSkup As SelectionSet = selRezultat.Value

                Dim ids As ObjectIdCollection = New ObjectIdCollection()
                Dim ID As ObjectId
                ids = New ObjectIdCollection(selSkup.GetObjectIds())
                For Each ID In ids
                    Dim ent As Entity = DirectCast(myT.GetObject(ID, OpenMode.ForRead), Entity)
                    If TypeOf ent Is BlockReference Then
                        Dim blok_insert As BlockReference = DirectCast(ent, BlockReference)
                        ' Only the display state changes, so the commit has no drawing data to
                        ' save.
                        blok_insert.Unhighlight()
                    End If
                Next
            End If

            myT.Commit()
        End Using

    End Sub


    ''' <summary>
    ''' Returns the angle unchanged unless it lies near zero or near a full turn, where it returns
    ''' 0. For example, 0.02 and 6.27 give 0, while 0.05 and -0.04 are returned as they are.
    ''' </summary>
    Public Function kut_i_pravi_kut(kut1 As Double) As Double
        Dim rotacijaBloka As Double = kut1
        ' Angles strictly between -0.035 and 0.035 are treated as zero.
        If rotacijaBloka < 0.035 And rotacijaBloka > -0.035 Then rotacijaBloka = 0

        ' 6.25318531 is 0.03 below 2π (6.28318531), so angles just short of a full turn also snap
        ' to 0.
        If rotacijaBloka > 6.25318531 Then rotacijaBloka = 0

        Return rotacijaBloka
    End Function


End Module
