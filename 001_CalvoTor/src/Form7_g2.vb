' Edits the vertical group of an AutoCAD object in a dialog and writes the result back into that
' object's extended data. When the form loads, ListView2 gets a catalogue of optional fittings
' sized from podatak9_form6_c. Then either ListView1 gets the single mandatory object chosen by
' podatak12_form6_c, or, when podatak15_form6_c holds a saved group, ListView3 is rebuilt from its
' semicolon-separated triples. The click handlers store in id_vg2 which list was clicked last, so
' Button3 moves the selection from ListView2 or ListView1 to the top of ListView3, and Button4
' takes it out of ListView3, returning mandatory objects to ListView1. Button1 checks the
' positions in ListView3, serialises it into one string and stores it, after podatak1_form6_c to
' podatak14_form6_c, as the ISSObjekt xdata of grupa1_id.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32

''' <summary>
''' The form's state lives in its three list views and in values shared with the rest of the
''' program: the podatak*_form6_c strings it reads, grupa1_id whose xdata it replaces, and id_vg2,
''' which its click handlers set.
''' </summary>
Public Class Form7_g2

    ''' <summary>
    ''' Rebuilds all three lists each time the form loads, so nothing from an earlier display of the
    ''' form carries over. The number passed with each item picks its icon in ImageList1, and the
    ''' same name-to-index pairs (Cijev 0, Racva 90 2, R45+L45 3, Redukcija 4, Revizija 5, Spustanje
    ''' 6, Z_kapa 7, Luk 90 8, Ravna racva 9) are repeated in every handler below and must be
    ''' changed together.
    ''' </summary>
    Private Sub Form7_g2_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' Labels for the four sizes that depend on the pipe system in podatak9_form6_c; DN 32, 40,
        ' 125, 200 and 250 are fixed. Any value other than SML or As keeps the defaults 50, 75,
        ' 110 and 160.
        Dim dn50, dn75, dn110, dn160 As String

        dn50 = "50"
        dn75 = "75"
        dn110 = "110"
        dn160 = "160"

        ' With SML the labels become 50, 80, 100 and 150, so for example the reduction built from
        ' dn110 and dn75 reads DN 100/80.
        If podatak9_form6_c = "SML" Then

            dn50 = "50"
            dn75 = "80"
            dn110 = "100"
            dn160 = "150"
        End If
        ' With As the labels become 56, 70, 100 and 150, so the reduction built from dn110 and
        ' dn50 reads DN 100/56.
        If podatak9_form6_c = "As" Then

            dn50 = "56"
            dn75 = "70"
            dn110 = "100"
            dn160 = "150"
        End If

        ' Removes the first item once per item present; the loop bound is fixed when the loop
        ' starts, so every item goes even though the collection shrinks on each pass.
        For n = 0 To ListView3.Items.Count - 1

            ListView3.Items(0).Remove()
        Next n
        For n = 0 To ListView2.Items.Count - 1

            ListView2.Items(0).Remove()
        Next n

        For n = 0 To ListView1.Items.Count - 1

            ListView1.Items(0).Remove()
        Next n

        ' All three lists share ImageList1, which is why a row keeps the right icon when it is
        ' re-added to another list with the same index.
        ListView1.SmallImageList = ImageList1
        ListView2.SmallImageList = ImageList1
        ListView3.SmallImageList = ImageList1
        Dim item As New ListViewItem

        ' ListView2 is a fixed catalogue: eight Cijev sizes, nine Redukcija pairs, eight Revizija
        ' and eight Z_kapa sizes, each row holding the name as text and the DN label in column 1.
        ' Button3 copies a row from here without removing it, so the same entry can be added any
        ' number of times.
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN 32")
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN " + dn50)
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN " + dn75)
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN " + dn110)
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN 125")
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN " + dn160)
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN 200")
        item = ListView2.Items.Add("Cijev", 0)

        item.SubItems.Add("DN 250")

        ' With the default sizes this row reads DN 40/32 and the next one DN 50/40.
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN 40/32")
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN " + dn50 + "/" + "40")
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN " + dn75 + "/" + dn50)
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN " + dn110 + "/" + dn50)
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN " + dn110 + "/" + dn75)
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN 125" + "/" + dn110)
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN " + dn160 + "/" + dn110)

        item = ListView2.Items.Add("Redukcija", 4)
        item.SubItems.Add("DN " + dn160 + "/" + "125")
        item = ListView2.Items.Add("Redukcija", 4)

        item.SubItems.Add("DN " + "200" + "/" + dn160)

        ' Revizija and Z_kapa rows repeat the pipe sizes, including the four that depend on the
        ' pipe system.
        item = ListView2.Items.Add("Revizija", 5)

        item.SubItems.Add("DN 32")
        item = ListView2.Items.Add("Revizija", 5)

        item.SubItems.Add("DN " + dn50)
        item = ListView2.Items.Add("Revizija", 5)

        item.SubItems.Add("DN " + dn75)
        item = ListView2.Items.Add("Revizija", 5)

        item.SubItems.Add("DN " + dn110)

        item = ListView2.Items.Add("Revizija", 5)
        item.SubItems.Add("DN " + "125")

        item = ListView2.Items.Add("Revizija", 5)
        item.SubItems.Add("DN " + dn160)
        item = ListView2.Items.Add("Revizija", 5)

        item.SubItems.Add("DN " + "200")

        item = ListView2.Items.Add("Revizija", 5)

        item.SubItems.Add("DN " + "250")

        item = ListView2.Items.Add("Z_kapa", 7)

        item.SubItems.Add("DN 32")
        item = ListView2.Items.Add("Z_kapa", 7)

        item.SubItems.Add("DN " + dn50)
        item = ListView2.Items.Add("Z_kapa", 7)

        item.SubItems.Add("DN " + dn75)
        item = ListView2.Items.Add("Z_kapa", 7)

        item.SubItems.Add("DN " + dn110)

        item = ListView2.Items.Add("Z_kapa", 7)
        item.SubItems.Add("DN " + "125")

        item = ListView2.Items.Add("Z_kapa", 7)
        item.SubItems.Add("DN " + dn160)
        item = ListView2.Items.Add("Z_kapa", 7)

        item.SubItems.Add("DN " + "200")

        item = ListView2.Items.Add("Z_kapa", 7)

        item.SubItems.Add("DN " + "250")


        ' The literal IssObjekt marks an object with no saved group, which is exactly what Button1
        ' writes when ListView3 is left empty. In that case ListView3 stays empty and ListView1
        ' gets the mandatory object.
        If podatak15_form6_c = "IssObjekt" Then


            ' At most one of these five checks can match because the names differ; the size label
            ' always comes from podatak7_form6_c. Any other value leaves ListView1 empty, and
            ' Button3 then has nothing to add from it.
            If podatak12_form6_c = "ISSOdiz_" Then
                Dim item2 As New ListViewItem
                item2 = ListView1.Items.Add("Luk 90", 8)
                item2.SubItems.Add(podatak7_form6_c)

            End If

            If podatak12_form6_c = "ISSOrc1_" Then
                Dim item2 As New ListViewItem
                item2 = ListView1.Items.Add("Spustanje", 6)
                item2.SubItems.Add(podatak7_form6_c)

            End If

            If podatak12_form6_c = "ISSOrt_" Then
                Dim item2 As New ListViewItem
                item2 = ListView1.Items.Add("Racva 90", 2)
                item2.SubItems.Add(podatak7_form6_c)
            End If

            If podatak12_form6_c = "ISSOrg_" Then
                Dim item2 As New ListViewItem
                item2 = ListView1.Items.Add("R45+L45", 3)
                item2.SubItems.Add(podatak7_form6_c)
            End If

            If podatak12_form6_c = "ISSOb902_" Then
                Dim item2 As New ListViewItem
                item2 = ListView1.Items.Add("Ravna racva", 9)
                item2.SubItems.Add(podatak7_form6_c)
            End If

        Else
            ' A saved group is a flat list of name;size;length triples that Button1 writes from
            ' the bottom row of ListView3 upwards. Reading the triples from the end puts the last
            ' one on top, so the top-to-bottom order is restored. In this branch ListView1 stays
            ' empty, because the mandatory object is already part of the saved group.
            Dim split_sadrzaj() As String
            split_sadrzaj = podatak15_form6_c.Split(New Char() {";"c})
            Dim br_count, br_count2 As Integer
            br_count = UBound(split_sadrzaj) + 1
            ' Three fields per row: for example, a string of six fields has UBound 5, br_count 6
            ' and two rows.
            br_count2 = br_count / 3

            For n = 1 To br_count2 'upisivanje elemenata vertikalne grupe


                Dim item2 As New ListViewItem
                Dim rb_obj As Integer = 0

                ' For row n the triple starts at UBound - (n-1)*3 - 2. With six fields, n = 1
                ' reads fields 3, 4 and 5, and n = 2 reads fields 0, 1 and 2. A name matching none
                ' of the nine checks keeps icon 0.
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Cijev" Then rb_obj = 0
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Redukcija" Then rb_obj = 4
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Revizija" Then rb_obj = 5
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Z_kapa" Then rb_obj = 7
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Luk 90" Then rb_obj = 8
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Spustanje" Then rb_obj = 6
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Racva 90" Then rb_obj = 2
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "Ravna racva" Then rb_obj = 9
                If split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2) = "R45+L45" Then rb_obj = 3

                Dim item3 As ListViewItem
                ' Column 0 is the name, column 1 the DN label and column 2 the length, which
                ' Button3 fills with a number for a pipe and a single space for every other
                ' element.
                item3 = ListView3.Items.Add(split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 2), rb_obj)
                item3.SubItems.Add(split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3 - 1))
                item3.SubItems.Add(split_sadrzaj(UBound(split_sadrzaj) - (n - 1) * 3))
            Next n
        End If

    End Sub

    'button2 Odustani
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Cancelling passes the AutoCAD main window handle to SetFocus and disposes the form
        ' without touching the drawing.
        SetFocus(Application.MainWindow.Handle)
        Me.Dispose()

    End Sub

    ''' <summary>
    ''' id_vg2 records which list was clicked last: 1 for the catalogue in ListView2, 0 for
    ''' ListView1 and 2 for ListView3. Button3 and Button4 act only on the selection of that list,
    ''' so a selection left in another list is ignored.
    ''' </summary>
    Private Sub ListView2_Click(sender As Object, e As EventArgs) Handles ListView2.Click
        id_vg2 = 1

    End Sub

    'button3 >>>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Adds the selected row of the list clicked last to the top of ListView3 by appending it
        ' and then rebuilding the whole list with the new row first.
        Dim indeks, indeks2 As Integer
        ' The catalogue branch needs id_vg2 to be 1 and the mandatory branch below needs 0, so one
        ' click adds from at most one list.
        If id_vg2 = 1 Then 'dodavanje objekta

            ' With no selected row, SelectedItems.Item(0) raises an error. Under On Error Resume
            ' Next the statement is skipped and Err.Number becomes non-zero, which is how an empty
            ' selection is detected and nothing is added. The handler stays active for the rest of
            ' the method, so any later failing statement is also skipped instead of raising.
            On Error Resume Next
            Err.Number = 0
            indeks = ListView2.SelectedItems.Item(0).Index
            If Err.Number <> 0 Then
                Err.Number = 0

            Else

                ' rbslike is the icon index. promjena becomes the third column and stays a single
                ' space for everything but a pipe.
                Dim rbslike As Integer = 0
                Dim promjena As String = " "
                If ListView2.SelectedItems.Item(0).Text = "Cijev" Then

                    ' Only a pipe asks for a length. An empty answer, which is also what pressing
                    ' Cancel in InputBox returns, leaves without adding anything.
                    promjena = InputBox("Upišite duljinu cijevi", "Duljina cijevi")

                    If promjena = "" Then Exit Sub
                    ' The second character of 0.6 formatted with the current culture is its
                    ' decimal separator, so the typed length is switched to that separator before
                    ' IsNumeric runs. On a dot culture 2,5 becomes 2.5; on a comma culture 2.5
                    ' becomes 2,5. The converted text is what gets stored.
                    Dim pom As Double = 0.6
                    If Mid(pom.ToString, 2, 1) = "." Then
                        promjena = promjena.Replace(",", ".")
                    End If
                    If Mid(pom.ToString, 2, 1) = "," Then
                        promjena = promjena.Replace(".", ",")
                    End If

                    ' A length that is still not numeric after the separator swap shows a warning
                    ' and adds nothing.
                    If Not IsNumeric(promjena) Then
                        MsgBox("Krivo ste upisali duljinu!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                        Exit Sub
                    End If
                End If
                If ListView2.SelectedItems.Item(0).Text = "Cijev" Then rbslike = 0
                If ListView2.SelectedItems.Item(0).Text = "Redukcija" Then rbslike = 4
                If ListView2.SelectedItems.Item(0).Text = "Revizija" Then rbslike = 5
                If ListView2.SelectedItems.Item(0).Text = "Z_kapa" Then rbslike = 7
                Dim item2 As New ListViewItem
                ' The new row keeps the catalogue's name and DN label, and the catalogue row
                ' itself stays in ListView2.
                item2 = ListView3.Items.Add(ListView2.SelectedItems.Item(0).Text, rbslike)
                item2.SubItems.Add(ListView2.SelectedItems.Item(0).SubItems(1).Text)
                item2.SubItems.Add(promjena)
                ' indeks is reused to hold the new row count, which is one more than the index of
                ' the row just appended.
                indeks = ListView3.Items.Count 'novi broj objekata u vertikalnoj grupi

                If ListView3.Items.Count > 1 Then
                    ' Each array gets Count + 1 slots, one more than the rows copied into it. Icon
                    ' indexes are recomputed from the names rather than read from the rows.
                    Dim vektor_nazivi(ListView3.Items.Count), vektor_tocka_ubacivanja(ListView3.Items.Count) As String, vektor_rb_objekt(ListView3.Items.Count) As Integer
                    Dim vektor_tocka_ubacivanja2(ListView3.Items.Count) As String
                    For n = 0 To ListView3.Items.Count - 1
                        vektor_nazivi(n) = ListView3.Items.Item(n).Text

                        If ListView3.Items.Item(n).Text = "Cijev" Then vektor_rb_objekt(n) = 0
                        If ListView3.Items.Item(n).Text = "Redukcija" Then vektor_rb_objekt(n) = 4
                        If ListView3.Items.Item(n).Text = "Revizija" Then vektor_rb_objekt(n) = 5
                        If ListView3.Items.Item(n).Text = "Z_kapa" Then vektor_rb_objekt(n) = 7
                        If ListView3.Items.Item(n).Text = "Luk 90" Then vektor_rb_objekt(n) = 8
                        If ListView3.Items.Item(n).Text = "Spustanje" Then vektor_rb_objekt(n) = 6
                        If ListView3.Items.Item(n).Text = "Racva 90" Then vektor_rb_objekt(n) = 2
                        If ListView3.Items.Item(n).Text = "R45+L45" Then vektor_rb_objekt(n) = 3
                        If ListView3.Items.Item(n).Text = "Ravna racva" Then vektor_rb_objekt(n) = 9

                        vektor_tocka_ubacivanja(n) = ListView3.Items.Item(n).SubItems(1).Text
                        vektor_tocka_ubacivanja2(n) = ListView3.Items.Item(n).SubItems(2).Text
                    Next n
                    ' Every row is removed once its data is held in the arrays, because emptying
                    ' the list and re-adding is how the order changes.
                    For n = 0 To ListView3.Items.Count - 1 + 0 'brisanje svih

                        ListView3.Items(0).Remove()
                    Next n
                    ' The appended row goes first. For example, rows A and B plus a new C at the
                    ' bottom give indeks 3, so C from slot 2 is added first, then A and B, leaving
                    ' C, A, B.
                    item2 = ListView3.Items.Add(vektor_nazivi(indeks - 1), vektor_rb_objekt(indeks - 1))
                    item2.SubItems.Add(vektor_tocka_ubacivanja(indeks - 1))
                    item2.SubItems.Add(vektor_tocka_ubacivanja2(indeks - 1))
                    ' The older rows follow in their previous order, slots 0 to indeks - 2.
                    For n = 0 To indeks - 2
                        Dim item3 As New ListViewItem
                        item3 = ListView3.Items.Add(vektor_nazivi(n), vektor_rb_objekt(n))
                        item3.SubItems.Add(vektor_tocka_ubacivanja(n))
                        item3.SubItems.Add(vektor_tocka_ubacivanja2(n))
                    Next n
                End If
            End If
        End If

        ' Adds the mandatory object from ListView1 the same way, but only when that list was
        ' clicked last and still holds a row.
        If id_vg2 = 0 And ListView1.Items.Count > 0 Then 'dodavanje obaveznog objekta

            On Error Resume Next
            Err.Number = 0
            indeks2 = ListView1.SelectedItems.Item(0).Index
            If Err.Number <> 0 Then
                Err.Number = 0


            Else

                Dim rbslike As Integer = 0
                If ListView1.SelectedItems.Item(0).Text = "Luk 90" Then rbslike = 8
                If ListView1.SelectedItems.Item(0).Text = "Spustanje" Then rbslike = 6
                If ListView1.SelectedItems.Item(0).Text = "Racva 90" Then rbslike = 2
                If ListView1.SelectedItems.Item(0).Text = "R45+L45" Then rbslike = 3
                If ListView1.SelectedItems.Item(0).Text = "Ravna racva" Then rbslike = 9

                Dim item2 As New ListViewItem
                ' The mandatory object carries its DN label and a single space in place of a
                ' length.
                item2 = ListView3.Items.Add(ListView1.SelectedItems.Item(0).Text, rbslike)
                item2.SubItems.Add(ListView1.SelectedItems.Item(0).SubItems(1).Text)
                item2.SubItems.Add(" ")
                ' Removing it from ListView1 means it can be placed in ListView3 only once.
                ' Button4 and the failure paths of Button1 are what bring it back.
                ListView1.SelectedItems.Item(0).Remove()

                ' Same rebuild as for catalogue rows, so the new row ends up on top.
                indeks2 = ListView3.Items.Count


                If ListView3.Items.Count > 1 Then
                    Dim vektor_nazivi(ListView3.Items.Count), vektor_tocka_ubacivanja(ListView3.Items.Count) As String, vektor_rb_objekt(ListView3.Items.Count) As Integer
                    Dim vektor_tocka_ubacivanja2(ListView3.Items.Count) As String
                    For n = 0 To ListView3.Items.Count - 1
                        vektor_nazivi(n) = ListView3.Items.Item(n).Text

                        If ListView3.Items.Item(n).Text = "Cijev" Then vektor_rb_objekt(n) = 0
                        If ListView3.Items.Item(n).Text = "Redukcija" Then vektor_rb_objekt(n) = 4
                        If ListView3.Items.Item(n).Text = "Revizija" Then vektor_rb_objekt(n) = 5
                        If ListView3.Items.Item(n).Text = "Z_kapa" Then vektor_rb_objekt(n) = 7
                        If ListView3.Items.Item(n).Text = "Luk 90" Then vektor_rb_objekt(n) = 8
                        If ListView3.Items.Item(n).Text = "Spustanje" Then vektor_rb_objekt(n) = 6
                        If ListView3.Items.Item(n).Text = "Racva 90" Then vektor_rb_objekt(n) = 2
                        If ListView3.Items.Item(n).Text = "R45+L45" Then vektor_rb_objekt(n) = 3
                        If ListView3.Items.Item(n).Text = "Ravna racva" Then vektor_rb_objekt(n) = 9

                        vektor_tocka_ubacivanja(n) = ListView3.Items.Item(n).SubItems(1).Text
                        vektor_tocka_ubacivanja2(n) = ListView3.Items.Item(n).SubItems(2).Text
                    Next n
                    For n = 0 To ListView3.Items.Count - 1 + 0 'brisanje svih

                        ListView3.Items(0).Remove()
                    Next n
                    ' The new top row gets a single space as its third column, the same value it
                    ' was appended with.
                    item2 = ListView3.Items.Add(vektor_nazivi(indeks2 - 1), vektor_rb_objekt(indeks2 - 1))
                    item2.SubItems.Add(vektor_tocka_ubacivanja(indeks2 - 1))
                    item2.SubItems.Add(" ")
                    For n = 0 To indeks2 - 2
                        Dim item3 As New ListViewItem
                        item3 = ListView3.Items.Add(vektor_nazivi(n), vektor_rb_objekt(n))
                        item3.SubItems.Add(vektor_tocka_ubacivanja(n))

                        item3.SubItems.Add(vektor_tocka_ubacivanja2(n))
                    Next n
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Marks ListView1 as the source for Button3.
    ''' </summary>
    Private Sub ListView1_Click(sender As Object, e As EventArgs) Handles ListView1.Click
        id_vg2 = 0
    End Sub

    ''' <summary>
    ''' Marks ListView3 as the list Button4 removes from.
    ''' </summary>
    Private Sub ListView3_Click(sender As Object, e As EventArgs) Handles ListView3.Click
        id_vg2 = 2

    End Sub

    'button 4 brisanje elementa vertikalne grupe u tablici
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim indeks As Integer

        ' Works only when ListView3 was clicked last; the same On Error check as in Button3 turns
        ' an empty selection into no action.
        If id_vg2 = 2 Then

            On Error Resume Next
            Err.Number = 0
            indeks = ListView3.SelectedItems.Item(0).Index
            If Err.Number <> 0 Then
                Err.Number = 0

            Else

                ' Catalogue elements are simply dropped, since ListView2 still lists them.
                If ListView3.SelectedItems.Item(0).Text = "Cijev" Or ListView3.SelectedItems.Item(0).Text = "Redukcija" Or ListView3.SelectedItems.Item(0).Text = "Revizija" Or ListView3.SelectedItems.Item(0).Text = "Z_kapa" Then
                    ListView3.SelectedItems.Item(0).Remove()
                Else

                    ' Any other name is treated as a mandatory object and goes back to ListView1
                    ' with its icon and DN label, so it can be added again. A name matching none
                    ' of the five checks gets icon 0.
                    Dim item As New ListViewItem
                    Dim rbslike As Integer

                    If ListView3.SelectedItems.Item(0).Text = "Luk 90" Then rbslike = 8
                    If ListView3.SelectedItems.Item(0).Text = "Spustanje" Then rbslike = 6
                    If ListView3.SelectedItems.Item(0).Text = "Racva 90" Then rbslike = 2
                    If ListView3.SelectedItems.Item(0).Text = "Ravna racva" Then rbslike = 9
                    If ListView3.SelectedItems.Item(0).Text = "R45+L45" Then rbslike = 3
                    item = ListView1.Items.Add(ListView3.SelectedItems.Item(0).Text, rbslike)
                    item.SubItems.Add(ListView3.SelectedItems.Item(0).SubItems(1).Text)

                    ' The row leaves ListView3 only after its name and size have been copied into
                    ' ListView1.
                    ListView3.SelectedItems.Item(0).Remove()

                End If

            End If
        End If
    End Sub
    'button 1 potvrdi dodavanje stupca Sadrzaj u IssObjekt
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Confirming checks the layout of ListView3 and builds the group string. On success it
        ' writes xdata to grupa1_id and closes the form. If a check fails, it resets the lists and
        ' leaves the form open with nothing written.
        SetFocus(Application.MainWindow.Handle)

        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim sadrzaj As String = ""

        ' An empty group is stored as the literal IssObjekt, which Form7_g2_Load reads back as no
        ' saved group.
        If ListView3.Items.Count = 0 Then
            sadrzaj = "IssObjekt"
        Else
            ' A group of two or more rows is checked for placement: Ravna racva and Luk 90 must be
            ' the bottom row, Spustanje and Z_kapa the top row, and Racva 90 and R45+L45 may sit
            ' anywhere. A group of exactly one row is rejected in the Else branch.
            If ListView3.Items.Count > 1 Then 'provjera jeli na ispravnom mjestu obavezan objekt - pozivanje u naredbi IssVertikalnaGrupa


                ' Set to 1 once a mandatory object passes its placement check; Z_kapa is checked
                ' for placement but never counts.
                Dim objekt_obavezan As Integer = 0
                For n = 0 To ListView3.Items.Count - 1

                    ' Cijev, Redukcija and Revizija rows skip this block entirely and are never
                    ' position-checked.
                    If ListView3.Items(n).SubItems(0).Text = "Ravna racva" Or ListView3.Items(n).SubItems(0).Text = "Racva 90" Or
                       ListView3.Items(n).SubItems(0).Text = "Z_kapa" Or ListView3.Items(n).SubItems(0).Text = "Luk 90" Or ListView3.Items(n).SubItems(0).Text = "R45+L45" Or ListView3.Items(n).SubItems(0).Text = "Spustanje" Then


                        If ListView3.Items(n).SubItems(0).Text = "Ravna racva" Or ListView3.Items(n).SubItems(0).Text = "Luk 90" Then

                            ' The bottom row is index Count - 1, for example 3 in a four-row list;
                            ' any other index fails.
                            If n <> ListView3.Items.Count - 1 Then

                                MsgBox("Obavezan objekt se nalazi na neispravnom mjestu u vertikalnoj grupi!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")

                                ' Each failure path clears ListView3 and ListView1 and puts the
                                ' mandatory object back into ListView1 from podatak12_form6_c and
                                ' podatak7_form6_c, just as Form7_g2_Load does, so the user
                                ' restarts the group from an empty list. Nothing is written to the
                                ' drawing before Exit Sub.
                                For n_ = 0 To ListView3.Items.Count - 1
                                    ListView3.Items(0).Remove()
                                Next n_


                                For n_ = 0 To ListView1.Items.Count - 1

                                    ListView1.Items(0).Remove()

                                Next n_


                                If podatak12_form6_c = "ISSOdiz_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Luk 90", 8)
                                    item.SubItems.Add(podatak7_form6_c)

                                End If

                                If podatak12_form6_c = "ISSOrc1_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Spustanje", 6)
                                    item.SubItems.Add(podatak7_form6_c)

                                End If

                                If podatak12_form6_c = "ISSOrt_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Racva 90", 2)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                If podatak12_form6_c = "ISSOrg_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("R45+L45", 3)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                If podatak12_form6_c = "ISSOb902_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Ravna racva", 9)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                Exit Sub

                            End If


                        End If

                        ' The top row is index 0; Spustanje at index 2, for example, rejects the
                        ' group.
                        If ListView3.Items(n).SubItems(0).Text = "Spustanje" Then
                            If n <> 0 Then

                                MsgBox("Obavezan objekt se nalazi na neispravnom mjestu u vertikalnoj grupi!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")

                                For n_ = 0 To ListView3.Items.Count - 1
                                    ListView3.Items(0).Remove()
                                Next n_


                                For n_ = 0 To ListView1.Items.Count - 1

                                    ListView1.Items(0).Remove()

                                Next n_


                                If podatak12_form6_c = "ISSOdiz_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Luk 90", 8)
                                    item.SubItems.Add(podatak7_form6_c)

                                End If

                                If podatak12_form6_c = "ISSOrc1_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Spustanje", 6)
                                    item.SubItems.Add(podatak7_form6_c)

                                End If

                                If podatak12_form6_c = "ISSOrt_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Racva 90", 2)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                If podatak12_form6_c = "ISSOrg_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("R45+L45", 3)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                If podatak12_form6_c = "ISSOb902_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Ravna racva", 9)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                Exit Sub
                            End If
                        End If
                        ' Z_kapa follows the same top-row rule as Spustanje but shows its own
                        ' message.
                        If ListView3.Items(n).SubItems(0).Text = "Z_kapa" Then
                            If n <> 0 Then

                                MsgBox("Z. kapa se nalazi na neispravnom mjestu u vertikalnoj grupi!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")

                                For n_ = 0 To ListView3.Items.Count - 1
                                    ListView3.Items(0).Remove()
                                Next n_


                                For n_ = 0 To ListView1.Items.Count - 1

                                    ListView1.Items(0).Remove()

                                Next n_


                                If podatak12_form6_c = "ISSOdiz_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Luk 90", 8)
                                    item.SubItems.Add(podatak7_form6_c)

                                End If

                                If podatak12_form6_c = "ISSOrc1_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Spustanje", 6)
                                    item.SubItems.Add(podatak7_form6_c)

                                End If

                                If podatak12_form6_c = "ISSOrt_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Racva 90", 2)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                If podatak12_form6_c = "ISSOrg_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("R45+L45", 3)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                If podatak12_form6_c = "ISSOb902_" Then
                                    Dim item As New ListViewItem
                                    item = ListView1.Items.Add("Ravna racva", 9)
                                    item.SubItems.Add(podatak7_form6_c)
                                End If

                                Exit Sub
                            End If
                        End If
                        ' Any of the six names in the condition above except Z_kapa sets the flag
                        ' once its position check passes.
                        If ListView3.Items(n).SubItems(0).Text <> "Z_kapa" Then objekt_obavezan = 1


                    End If

                Next n
                ' A group whose rows all pass their placement checks but contain no mandatory
                ' object, for example only Cijev and Z_kapa, is rejected and reset the same way.
                If objekt_obavezan <> 1 Then

                    MsgBox("Vertikalna grupa mora sadržavati obavezan objekt!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")

                    For n_ = 0 To ListView3.Items.Count - 1
                        ListView3.Items(0).Remove()
                    Next n_


                    For n_ = 0 To ListView1.Items.Count - 1

                        ListView1.Items(0).Remove()

                    Next n_


                    If podatak12_form6_c = "ISSOdiz_" Then
                        Dim item As New ListViewItem
                        item = ListView1.Items.Add("Luk 90", 8)
                        item.SubItems.Add(podatak7_form6_c)

                    End If

                    If podatak12_form6_c = "ISSOrc1_" Then
                        Dim item As New ListViewItem
                        item = ListView1.Items.Add("Spustanje", 6)
                        item.SubItems.Add(podatak7_form6_c)

                    End If

                    If podatak12_form6_c = "ISSOrt_" Then
                        Dim item As New ListViewItem
                        item = ListView1.Items.Add("Racva 90", 2)
                        item.SubItems.Add(podatak7_form6_c)
                    End If

                    If podatak12_form6_c = "ISSOrg_" Then
                        Dim item As New ListViewItem
                        item = ListView1.Items.Add("R45+L45", 3)
                        item.SubItems.Add(podatak7_form6_c)
                    End If

                    If podatak12_form6_c = "ISSOb902_" Then
                        Dim item As New ListViewItem
                        item = ListView1.Items.Add("Ravna racva", 9)
                        item.SubItems.Add(podatak7_form6_c)
                    End If

                    Exit Sub
                End If
            Else
                ' A single row cannot hold both a mandatory and an optional element, so it is
                ' rejected and both lists are reset.
                MsgBox("Vertikalna grupa mora sadržavati najmanje jedan obavezan i neobavezan objekt ili ostati prazna!", MsgBoxStyle.OkOnly, "ISS - Upozorenje")
                'brisanje objekata iz vertikalne grupe
                For n = 0 To ListView3.Items.Count - 1
                    ListView3.Items(0).Remove()


                Next n
                For n = 0 To ListView1.Items.Count - 1

                    ListView1.Items(0).Remove()

                Next n


                If podatak12_form6_c = "ISSOdiz_" Then
                    Dim item As New ListViewItem
                    item = ListView1.Items.Add("Luk 90", 8)
                    item.SubItems.Add(podatak7_form6_c)

                End If

                If podatak12_form6_c = "ISSOrc1_" Then
                    Dim item As New ListViewItem
                    item = ListView1.Items.Add("Spustanje", 6)
                    item.SubItems.Add(podatak7_form6_c)

                End If

                If podatak12_form6_c = "ISSOrt_" Then
                    Dim item As New ListViewItem
                    item = ListView1.Items.Add("Racva 90", 2)
                    item.SubItems.Add(podatak7_form6_c)
                End If

                If podatak12_form6_c = "ISSOrg_" Then
                    Dim item As New ListViewItem
                    item = ListView1.Items.Add("R45+L45", 3)
                    item.SubItems.Add(podatak7_form6_c)
                End If

                If podatak12_form6_c = "ISSOb902_" Then
                    Dim item As New ListViewItem
                    item = ListView1.Items.Add("Ravna racva", 9)
                    item.SubItems.Add(podatak7_form6_c)
                End If

                Exit Sub
            End If
            ' ind_ walks ListView3 from the bottom row up, so the bottom row's triple comes first
            ' in the string and Form7_g2_Load reverses it when reading back.
            Dim ind_ As Integer

            'zapis u vektor "byte memory" varijable
            For n = 0 To ListView3.Items.Count - 1

                ind_ = ListView3.Items.Count - 1 - n
                ' The separator is left off after the last triple. For example, a top row Cijev,
                ' DN 110, 3 above a bottom row Luk 90, DN 110 and a space gives Luk 90;DN 110;
                ' ;Cijev;DN 110;3.
                If n = ListView3.Items.Count - 1 Then
                    sadrzaj = sadrzaj + ListView3.Items(ind_).SubItems(0).Text + ";" + ListView3.Items(ind_).SubItems(1).Text + ";" + ListView3.Items(ind_).SubItems(2).Text
                Else

                    sadrzaj = sadrzaj + ListView3.Items(ind_).SubItems(0).Text + ";" + ListView3.Items(ind_).SubItems(1).Text + ";" + ListView3.Items(ind_).SubItems(2).Text + ";"
                End If

            Next n
        End If

        ' All changes go through one transaction; if any step throws before Commit, disposing the
        ' transaction at the end of the Using block discards them.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acEntblock As DBObject
            ' grupa1_id must identify an object in the active document's database; it is opened
            ' for write because its XData is replaced below.
            acEntblock = acTrans.GetObject(grupa1_id, OpenMode.ForWrite)
            ' App Name to be added to database
            Dim acRegAppTbl As RegAppTable
            acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
            ' appname "ISSObjekt" to acRegAppTbl
            If acRegAppTbl.Has("ISSObjekt") = False Then ' if already exist then skip will skip
                acRegAppTbl.UpgradeOpen()
                Dim acRegAppTblRec As New RegAppTableRecord
                acRegAppTblRec.Name = "ISSObjekt"
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If
            ' Define and initialize new xdata
            Dim data(15) As TypedValue
            data.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
            data.SetValue(New TypedValue(1000, podatak1_form6_c), 1)
            data.SetValue(New TypedValue(1000, podatak2_form6_c), 2)
            data.SetValue(New TypedValue(1000, podatak3_form6_c), 3)
            data.SetValue(New TypedValue(1000, podatak4_form6_c), 4)
            data.SetValue(New TypedValue(1000, podatak5_form6_c), 5)
            data.SetValue(New TypedValue(1000, podatak6_form6_c), 6)
            data.SetValue(New TypedValue(1000, podatak7_form6_c), 7)
            data.SetValue(New TypedValue(1000, podatak8_form6_c), 8)
            data.SetValue(New TypedValue(1000, podatak9_form6_c), 9)
            data.SetValue(New TypedValue(1000, podatak10_form6_c), 10)
            data.SetValue(New TypedValue(1000, podatak11_form6_c), 11)
            data.SetValue(New TypedValue(1000, podatak12_form6_c), 12)
            data.SetValue(New TypedValue(1000, podatak13_form6_c), 13)
            data.SetValue(New TypedValue(1000, podatak14_form6_c), 14)
            data.SetValue(New TypedValue(1000, sadrzaj), 15)

            ' Assigning XData under the ISSObjekt name replaces that application's earlier xdata
            ' on the object, so each confirmation overwrites the previous group instead of adding
            ' to it.
            Dim acRb As New ResultBuffer(data)
            acEntblock.XData = acRb
            acRegAppTbl.Dispose()
            ' Commit makes the new xdata part of the drawing.
            acTrans.Commit()
            acTrans.Dispose()
        End Using


        ' The form is disposed only after a successful write; focus was already handed back to the
        ' AutoCAD main window at the start of the handler.
        Me.Dispose()
    End Sub
    Private Sub Form7_g2_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The icons of the confirm and close buttons are scaled through ResizeImageForButton with
        ' 30 and shown before each button's text.
        Dim myImage As System.Drawing.Image = My.Resources.potvrdi
        Button1.Image = ResizeImageForButton(myImage, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText
        Dim myImage2 As System.Drawing.Image = My.Resources.zatvori
        Button2.Image = ResizeImageForButton(myImage2, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim myScreen As Screen
        ' The registry value under HKEY_CURRENT_USER\Software\ESSmonitor names the screen to use,
        ' and pozicija_glavni stays 0 when it is missing. When no screen's DeviceName equals the
        ' value, the start position set in the designer is kept.
        Dim pozicija_glavni As String = "0"
        If Not Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) Is Nothing Then
            pozicija_glavni = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If
        For Each myScreen In System.Windows.Forms.Screen.AllScreens
            ' The first screen whose device name matches is used, and Exit For stops the search.
            If myScreen.DeviceName.ToString = pozicija_glavni Then
                Me.StartPosition = FormStartPosition.Manual
                ' This centres the form in the working area, offset from the working area's
                ' origin. Example: a 1920×1040 working area and a 1160×590 form give (380, 225)
                ' from the working area's top left.
                Dim y_forme As Integer = myScreen.WorkingArea.Height / 2 - Me.Height / 2
                Dim x_forme As Integer = myScreen.WorkingArea.Width / 2 - Me.Width / 2
                ' Adding WorkingArea.Location keeps the form on the chosen screen even when that
                ' screen does not start at the desktop origin, for example a second monitor to the
                ' right of the first.
                Me.Location = myScreen.WorkingArea.Location + New Point(x_forme, y_forme)
                Exit For
            End If
        Next
    End Sub
End Class
