' Shows the stored attributes of one selected drainage object in a two-column grid, filled from
' shared podatak…_form6_c values when the form loads. Load first clears both list views and the
' grid and resets the optional controls, then adds rows one by one in a fixed order, so each
' hard-coded row index matches the row just added. Three combo boxes get fixed option lists, and
' the three buttons beside them show the current values. A pipe ("Cijev") gets a computed length
' row and locked radio choices. A grouped object has its semicolon-separated triples split into
' the two list views.
Partial Public Class Form8
    Inherits System.Windows.Forms.Form

    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents Button6 As Button
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents GroupBox4 As GroupBox
    ''' <summary>
    ''' Gets one item per group triple: its kind, with an icon from ImageList1, plus a sub-item.
    ''' </summary>
    Friend WithEvents ListView1 As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents ImageList2 As ImageList
    Friend WithEvents NumericUpDown2 As NumericUpDown
    Friend WithEvents GroupBox3 As GroupBox
    ''' <summary>
    ''' Gets the third field of each group triple, in the same order as ListView1.
    ''' </summary>
    Friend WithEvents ListView2 As ListView
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ImageList3 As ImageList
    Friend WithEvents Atributi As DataGridViewTextBoxColumn
    Friend WithEvents Podaci As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn

    Private Sub Form8_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim i As Integer
        ' Always removing index 0 empties the list; removing Items(i) would fail once i passes the
        ' shrinking count.
        For i = 0 To ListView1.Items.Count - 1
            ListView1.Items(0).Remove()
        Next
        For i = 0 To ListView2.Items.Count - 1
            ListView2.Items(0).Remove()
        Next
        DataGridView1.Rows.Clear()
        ' Optional controls start hidden and unchecked; the pipe and group branches below reveal
        ' only the ones they need.
        NumericUpDown1.Visible = False
        Label1.Visible = False
        CheckBox1.Visible = False
        CheckBox1.Checked = False
        CheckBox2.Visible = False
        CheckBox2.Checked = False
        ' Re-enabled here because the pipe branch disables them.
        RadioButton2.Enabled = True
        RadioButton3.Enabled = True
        RadioButton4.Enabled = True

        ListView1.SmallImageList = ImageList1

        DataGridView1.Rows.Add()
        DataGridView1.Rows(0).Cells(0).Value = "Proizvođač"
        Button4.Text = podatak10_form6_c
        ' Each list is cleared before filling, so entries are not added twice.
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("Aco")
        ComboBox1.Items.Add("Alpro-Att")
        ComboBox1.Items.Add("Geberit")
        ComboBox1.Items.Add("Ferro-Preis")
        ComboBox1.Items.Add("Heplast-Pipe")
        ComboBox1.Items.Add("Vargon")
        ComboBox1.Items.Add("Wavin")
        DataGridView1.Rows.Add()
        DataGridView1.Rows(1).Cells(0).Value = "Materijal"
        Button5.Text = podatak9_form6_c
        ComboBox2.Items.Clear()
        ComboBox2.Items.Add("PVC")
        ComboBox2.Items.Add("PEHD")
        ComboBox2.Items.Add("SML")
        ComboBox2.Items.Add("PP")
        ComboBox2.Items.Add("INOX")
        ComboBox2.Items.Add("As")
        ComboBox2.Items.Add("Silent-PP")
        DataGridView1.Rows.Add()
        DataGridView1.Rows(2).Cells(0).Value = "Tip kanalizacije"
        Button6.Text = podatak8_form6_c
        ComboBox3.Items.Clear()
        ComboBox3.Items.Add("Netlacna")
        ComboBox3.Items.Add("Tlacna")
        ComboBox3.Items.Add("Podtlacna")


        DataGridView1.Rows.Add()
        DataGridView1.Rows(3).Cells(0).Value = "Naziv objekta"
        Dim tekst_objekt As String
        tekst_objekt = ""
        ' Maps the short object code to a display name; the checks compare exact strings, so at
        ' most one matches, and an unknown code leaves the name empty.
        If podatak11_form6_c = "L45" Then
            tekst_objekt = "Luk 45°"
        End If
        If podatak11_form6_c = "L90" Then
            tekst_objekt = "Luk 90°"
        End If
        If podatak11_form6_c = "R45" Then
            tekst_objekt = "Račva 45°"
        End If
        If podatak11_form6_c = "R90" Then
            tekst_objekt = "Račva 90°"
        End If
        If podatak11_form6_c = "DR90" Then
            tekst_objekt = "Dvostruka račva 90°"
        End If
        If podatak11_form6_c = "DR45" Then
            tekst_objekt = "Dvostruka račva 45°"
        End If
        If podatak11_form6_c = "Cijev" Then
            tekst_objekt = "Cijev"
        End If
        If podatak11_form6_c = "Red" Then
            tekst_objekt = "Redukcija"
        End If
        If podatak11_form6_c = "R" Then
            tekst_objekt = "Revizija"
        End If
        If podatak11_form6_c = "Z" Then
            tekst_objekt = "Zavrsna kapa"
        End If
        If podatak11_form6_c = "R45+L45" Then
            tekst_objekt = "Račva 45° + Luk45°"
        End If
        If podatak11_form6_c = "S" Then
            tekst_objekt = "Sifon"
        End If
        If podatak11_form6_c = "SS" Then
            tekst_objekt = "Suhi sifon°"
        End If

        DataGridView1.Rows(3).Cells(1).Value = tekst_objekt

        DataGridView1.Rows.Add()
        DataGridView1.Rows(4).Cells(0).Value = "Oznaka"
        DataGridView1.Rows(4).Cells(1).Value = podatak11_form6_c
        ' For a pipe, row 4 shows a length instead of the code. The first field of
        ' podatak1_form6_c is doubled and divided by 100, then rounded to two decimals: "150"
        ' gives 3, shown as "L = 3m".
        If podatak11_form6_c = "Cijev" Then
            DataGridView1.Rows(4).Cells(0).Value = "Duljina"
            Dim podatak1() As String = podatak1_form6_c.Split(";"c)
            Dim duljina_cijevi As Double
            duljina_cijevi = Math.Round(CDbl(podatak1(0)) * 2 / 100, 2)
            DataGridView1.Rows(4).Cells(1).Value = "L = " + duljina_cijevi.ToString + "m"

            ' A pipe forces RadioButton1 and RadioButton5 on and disables RadioButton2 to
            ' RadioButton4. NumericUpDown1 and its label are shown only here.
            RadioButton1.Checked = True
            RadioButton5.Checked = True
            RadioButton2.Enabled = False
            RadioButton3.Enabled = False
            RadioButton4.Enabled = False
            NumericUpDown1.Visible = True
            Label1.Visible = True
        End If

        DataGridView1.Rows.Add()
        DataGridView1.Rows(5).Cells(0).Value = "Profil"
        DataGridView1.Rows(5).Cells(1).Value = podatak7_form6_c

        ' "IssObjekt" marks that no value is stored. Both branches add row 6; only a stored value
        ' shows its text and reveals CheckBox1.
        If podatak14_form6_c <> "IssObjekt" Then
            DataGridView1.Rows.Add()
            DataGridView1.Rows(6).Cells(0).Value = "Kreirani odvod"
            DataGridView1.Rows(6).Cells(1).Value = podatak14_form6_c
            CheckBox1.Visible = True
        Else
            DataGridView1.Rows.Add()
            DataGridView1.Rows(6).Cells(0).Value = "Kreirani odvod"
            DataGridView1.Rows(6).Cells(1).Value = "Ne"
        End If

        ' A group is stored as flat triples. The loop count is (UBound + 1) / 3, converted with
        ' CInt.
        If podatak15_form6_c <> "IssObjekt" Then
            DataGridView1.Rows.Add()
            DataGridView1.Rows(7).Cells(0).Value = "Grupa objekata"
            DataGridView1.Rows(7).Cells(1).Value = "Da"
            CheckBox2.Visible = True
            Dim podatak() As String = podatak15_form6_c.Split(";"c)
            Dim i1 As Integer
            For i1 = 1 To CInt((UBound(podatak) + 1) / 3)
                Dim item As New ListViewItem
                Dim k As Integer = 0
                ' Triples are read from the end of the array backwards. For "Cijev;a;b;Luk
                ' 90;c;d", UBound is 5; pass 1 reads indices 3, 4 and 5 ("Luk 90", k = 8), and
                ' pass 2 reads indices 0, 1 and 2. If the count is not a multiple of three, the
                ' leading elements are skipped: with 7 elements, element 0 is never read.
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Cijev" Then
                    k = 0
                End If
                ' k is the icon index in ImageList1. Any name not matched below keeps 0, the same
                ' icon as "Cijev".
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Redukcija" Then
                    k = 4
                End If
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Revizija" Then
                    k = 5
                End If
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Z_kapa" Then
                    k = 7
                End If
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Luk 90" Then
                    k = 8
                End If
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Spustanje" Then
                    k = 6
                End If
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Racva 90" Then
                    k = 2
                End If
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "Ravna racva" Then
                    k = 9
                End If
                If podatak(UBound(podatak) - (i1 - 1) * 3 - 2) = "R45+L45" Then
                    k = 3
                End If
                ' The triple's first field becomes the item text with icon k, and its second field
                ' becomes the sub-item.
                ListView1.Items.Add(podatak(UBound(podatak) - (i1 - 1) * 3 - 2), k).SubItems.Add(podatak(UBound(podatak) - (i1 - 1) * 3 - 1))
                Dim item1 As New ListViewItem
                ' The third field goes to ListView2, so row n of both lists comes from the same
                ' triple.
                ListView2.Items.Add(podatak(UBound(podatak) - (i1 - 1) * 3))
            Next
        Else
            ' Without a group, row 7 still exists, reads "Ne", and CheckBox2 stays hidden.
            DataGridView1.Rows.Add()
            DataGridView1.Rows(7).Cells(0).Value = "Grupa objekata"
            DataGridView1.Rows(7).Cells(1).Value = "Ne"
        End If

    End Sub

End Class
