' Reacts to a new material choice in ComboBox2 by relabelling three buttons and then rewriting
' pipe size strings so they fit the size series used for that material. The material text is
' copied to Button5, a fixed pair of texts is chosen for Button4 and Button6 (for PP the previous
' pair is either kept or replaced), and that pair is mirrored into ComboBox1 and ComboBox3.
' Button5.Text then selects one of three size tables. Each table is applied first to the single
' grid cell at row 5, column 1 of DataGridView1 and then to the second column of every ListView1
' row. The grid needs at least six rows and every list item at least two subitems, or the indexers
' throw.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.IO.File
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows.Data
Imports Autodesk.AutoCAD.Interop.Common


Partial Public Class Form8
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every change of ComboBox2's text, whether it comes from the user or from code. All
    ''' later decisions read Button5.Text, which is set once on the next line and not changed again.
    ''' So at most one of the three size tables runs, and none runs when the text is not a listed
    ''' material name. Running the handler twice for the same material leaves labels and sizes as
    ''' they were after the first run, because every target size belongs to its own group.
    ''' </summary>
    Private Sub ComboBox2_TextChanged(sender As Object, e As EventArgs) Handles ComboBox2.TextChanged


        ' From here on Button5 carries the material name; every test below reads it instead of
        ' ComboBox2.
        Button5.Text = ComboBox2.Text

        ' The material branches are separate Ifs, not ElseIf, but they compare the same unchanged
        ' Button5.Text with distinct strings, so at most one of them assigns the pair. "PP"
        ' matches none of them. Button4 and Button6 then keep whatever the previous material put
        ' there, and the two PP checks further down rely on that leftover state.
        If Button5.Text = "Silent-PP" Then
            Button4.Text = "Geberit"
            Button6.Text = "Netlacna"
        End If

        ' PEHD is the only branch here that sets Button6 to "Tlacna"; every other material branch
        ' sets "Netlacna".
        If Button5.Text = "PEHD" Then
            Button4.Text = "Heplast-Pipe"
            Button6.Text = "Tlacna"
        End If

        If Button5.Text = "PVC" Then
            Button4.Text = "Alpro-Att"
            Button6.Text = "Netlacna"
        End If

        If Button5.Text = "INOX" Then
            Button4.Text = "Aco"
            Button6.Text = "Netlacna"
        End If

        ' The Button4 texts set by this branch and by the first branch are not among the four
        ' values tested in the PP conditions below. A switch from either of these materials to PP
        ' therefore leaves Button4 and Button6 exactly as this branch set them.
        If Button5.Text = "As" Then
            Button4.Text = "Wavin"
            Button6.Text = "Netlacna"
        End If

        If Button5.Text = "SML" Then
            Button4.Text = "Ferro-Preis"
            Button6.Text = "Netlacna"
        End If

        ' Fires only for PP when Button4 still holds one of the four texts set by the SML, INOX,
        ' PVC or PEHD branches, and Button6 is "Netlacna" or "Tlacna". For example, switching from
        ' PEHD (Button6 "Tlacna") to PP gives a new Button4 text and sets Button6 to "Netlacna".
        ' Because Button6 ends as "Netlacna", the "Podtlacna" test below cannot also fire in the
        ' same call.
        If ((Button5.Text = "PP" And Button6.Text = "Netlacna") Or (Button5.Text = "PP" And Button6.Text = "Tlacna")) AndAlso (Button4.Text = "Ferro-Preis" Or Button4.Text = "Aco" Or Button4.Text = "Alpro-Att" Or Button4.Text = "Heplast-Pipe") Then

            ' The new Button4 text is outside the four-value list, so a second PP run finds no
            ' match and keeps this pair.
            Button4.Text = "Vargon"
            Button6.Text = "Netlacna"

            ComboBox1.Text = Button4.Text
            ComboBox3.Text = Button6.Text
        End If

        ' Can only fire when Button6 already reads "Podtlacna" before the call, because no
        ' assignment in this method introduces that value. Button6 keeps it, and Button4 gets the
        ' same text that the first material branch assigns.
        If (Button5.Text = "PP" And Button6.Text = "Podtlacna") AndAlso (Button4.Text = "Ferro-Preis" Or Button4.Text = "Aco" Or Button4.Text = "Alpro-Att" Or Button4.Text = "Heplast-Pipe") Then

            Button4.Text = "Geberit"
            Button6.Text = "Podtlacna"

            ComboBox1.Text = Button4.Text
            ComboBox3.Text = Button6.Text
        End If

        ' Mirrors the final pair into ComboBox1 and ComboBox3 on every call, including when no
        ' branch matched. In that case they simply receive the previous pair again.
        ComboBox1.Text = Button4.Text
        ComboBox3.Text = Button6.Text


        '---------------------------------Tabulka DGV na kontrolu spravnych velkosti-------------------------------------
        If Button5.Text = "SML" Then

            ' SML table for the grid's single size cell, Rows(5).Cells(1), which is the sixth row
            ' and second column. The cell Value is an Object compared late-bound with string
            ' literals. A value that matches no group falls through every test unchanged. Each
            ' group of equivalent spellings collapses to one SML size; for example, "DN 56"
            ' becomes "DN 50".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50")
            End If

            ' The tests run in sequence without ElseIf, so every later test sees an already
            ' rewritten value. Each target string belongs only to its own group, so a value is
            ' never moved into a different group. Example: "DN 70" and "DN 75" both end as "DN
            ' 80".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 80")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150")
            End If

            ' Equal-branch pairs follow the same rule as single sizes, with both halves mapped
            ' together. "DN 56/56" becomes "DN 50/50", and "DN 110/110" becomes "DN 100/100".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 80/80")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/150")
            End If

            ' From here on the pairs have a smaller second size, and the whole string is mapped as
            ' one unit rather than each number separately. For example, "DN 70/56" belongs to the
            ' 80/50 group and ends as "DN 80/50".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50/32")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 80/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/80")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 125/80")
            End If

            ' Example: "DN 160/110" becomes "DN 150/100", while a cell already reading "DN
            ' 150/100" is rewritten to the same string.
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/125")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 200/150")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50/40")
            End If

            ' A cell that started as "DN 75/50" already reads "DN 80/50" when it reaches this
            ' test, which then rewrites it to itself. The following groups behave the same way for
            ' values handled earlier.
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 80/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/80")
            End If

            ' The 125/110 group is tested only in this second half of the table. For SML, "DN
            ' 125/110" becomes "DN 125/100".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 125/100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/125")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 200/150")
            End If

            '----------------------------to iste pre ListView---------------------------------
            For ii As Integer = 0 To ListView1.Items.Count - 1

                ' Applies the same SML mapping to every ListView1 row, reading and writing
                ' SubItems(1), the column after the item text. An empty list skips the loop
                ' entirely. Unlike the grid, where only row 5 is touched, every list row is
                ' normalised. The list tests must stay identical to the grid tests above, or grid
                ' and list will show different sizes for the same input.
                If (ListView1.Items(ii).SubItems(1).Text = "DN 50" Or ListView1.Items(ii).SubItems(1).Text = "DN 56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 70" Or ListView1.Items(ii).SubItems(1).Text = "DN 75" Or ListView1.Items(ii).SubItems(1).Text = "DN 80") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 80")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 100" Or ListView1.Items(ii).SubItems(1).Text = "DN 110") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 150" Or ListView1.Items(ii).SubItems(1).Text = "DN 160") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 70/70" Or ListView1.Items(ii).SubItems(1).Text = "DN 75/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/80") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 80/80")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 100/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 110/110") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 150/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 160/160") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/150")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/32" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/32") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50/32")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 75/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 70/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 80/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/80")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 125/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 125/80")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/110" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/100") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/125")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 200/160" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 200/150")
                End If

                ' Trace for a row holding "DN 56/40": no earlier test matches, this test rewrites
                ' it to "DN 50/40", and no later test matches that string.
                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/40" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/40") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50/40")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 75/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 70/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 80/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/80")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 125/110" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/100") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 125/100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/125")
                End If

                ' This is the last SML test. A row whose text fits none of the groups, such as "DN
                ' 40", leaves the loop with its text unchanged.
                If (ListView1.Items(ii).SubItems(1).Text = "DN 200/160" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 200/150")
                End If

            Next

        End If

        ' The As table uses the same groups as the SML table, but many groups resolve to a
        ' different member. "DN 50" becomes "DN 56", "DN 80" becomes "DN 70", and "DN 110/75"
        ' becomes "DN 100/70". The 100/110 and 150/160 groups resolve as for SML, to "DN 100" and
        ' "DN 150".
        If Button5.Text = "As" Then 'iba pre As sa pouziva  
            ' Same Rows(5) requirement as the SML block. A cell already converted by the SML
            ' table, such as "DN 80", is converted again here to "DN 70" when the material changes
            ' to As. Each switch of material therefore re-maps the existing cell text.
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 56")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 70")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 56/56")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 70/70")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/150")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 56/32")
            End If

            ' Three spellings collapse to "DN 70/56". The SML table maps the same group to "DN
            ' 80/50", so switching between SML and As flips the cell between those two strings.
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 70/56")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/56")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/70")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 125/70")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/125")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 200/150")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 56/40")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 70/56")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 100/70")
            End If

            ' This group ends the same for As and SML: "DN 125/110" becomes "DN 125/100".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 125/100")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 150/125")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 200/150")
            End If

            '----------------------------to iste pre ListView---------------------------------
            For ii As Integer = 0 To ListView1.Items.Count - 1

                ' Repeats the As grid table over every list row's SubItems(1). Any group added to
                ' the grid table above has to be added here too, or list and grid disagree.
                If (ListView1.Items(ii).SubItems(1).Text = "DN 50" Or ListView1.Items(ii).SubItems(1).Text = "DN 56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 56")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 70" Or ListView1.Items(ii).SubItems(1).Text = "DN 75" Or ListView1.Items(ii).SubItems(1).Text = "DN 80") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 70")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 100" Or ListView1.Items(ii).SubItems(1).Text = "DN 110") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 150" Or ListView1.Items(ii).SubItems(1).Text = "DN 160") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 56/56")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 70/70" Or ListView1.Items(ii).SubItems(1).Text = "DN 75/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/80") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 70/70")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 100/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 110/110") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 150/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 160/160") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/150")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/32" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/32") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 56/32")
                End If

                ' Example: a row reading "DN 80/50", left there by an earlier SML pass, becomes
                ' "DN 70/56" here. None of the later tests changes it again.
                If (ListView1.Items(ii).SubItems(1).Text = "DN 75/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 70/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 70/56")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/56")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/70")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 125/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 125/70")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/110" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/100") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/125")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 200/160" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 200/150")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/40" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/40") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 56/40")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 75/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 70/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 70/56")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 100/70")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 125/110" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/100") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 125/100")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 150/125")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 200/160" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 200/150")
                End If

            Next
        End If

        ' The third table is shared by PP, PVC, INOX, PEHD and the first material of the label
        ' branches, so all five produce identical sizes. Any material name not listed in the three
        ' conditions gets no size normalisation at all.
        If Button5.Text = "PP" Or Button5.Text = "PVC" Or Button5.Text = "INOX" Or Button5.Text = "PEHD" Or Button5.Text = "Silent-PP" Then

            ' Unlike SML, several groups here resolve to the larger number: "DN 100" becomes "DN
            ' 110" and "DN 150" becomes "DN 160". "DN 80" becomes "DN 75", and "DN 56" becomes "DN
            ' 50".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 75")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 110")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 160")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 75/75")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 110/110")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 160/160")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50/32")
            End If

            ' Example: switching from SML to PVC turns a grid cell reading "DN 80/50" into "DN
            ' 75/50".
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 75/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 110/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 110/75")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 125/75")
            End If


            ' Example: a cell reading "DN 150/100", as left by the SML or As table, becomes "DN
            ' 160/110" for this group of materials.
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 160/110")
            End If


            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 160/125")
            End If


            ' "DN 200/150" becomes "DN 200/160" here, the reverse of the SML and As tables.
            ' Switching materials back and forth therefore keeps flipping the cell between the two
            ' forms.
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 200/160")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 50/40")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 75/50")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 110/75")
            End If

            ' "DN 125/100" becomes "DN 125/110", the reverse of the SML and As result for this
            ' group.
            If (DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 125/110")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 160/125")
            End If

            If (DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150") Then
                DataGridView1.Rows(5).Cells(1).Value = ("DN 200/160")
            End If


            '----------------------------to iste pre ListView------PP pre Butt5-------------------------------------------

            For ii As Integer = 0 To ListView1.Items.Count - 1

                ' Same table applied to every ListView1 row's SubItems(1). An empty list skips the
                ' loop, and each item needs at least two subitems.
                If (ListView1.Items(ii).SubItems(1).Text = "DN 50" Or ListView1.Items(ii).SubItems(1).Text = "DN 56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 70" Or ListView1.Items(ii).SubItems(1).Text = "DN 75" Or ListView1.Items(ii).SubItems(1).Text = "DN 80") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 75")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 100" Or ListView1.Items(ii).SubItems(1).Text = "DN 110") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 110")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 150" Or ListView1.Items(ii).SubItems(1).Text = "DN 160") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 160")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 70/70" Or ListView1.Items(ii).SubItems(1).Text = "DN 75/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/80") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 75/75")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 100/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 110/110") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 110/110")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 150/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 160/160") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 160/160")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/32" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/32") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50/32")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 75/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 70/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 75/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 110/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 110/75")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 125/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 125/75")
                End If


                ' Example: a row reading "DN 160/110" is rewritten to itself, and a row reading
                ' "DN 150/100" becomes "DN 160/110".
                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/110" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/100") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 160/110")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 160/125")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 200/160" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 200/160")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 50/40" Or ListView1.Items(ii).SubItems(1).Text = "DN 56/40") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 50/40")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 75/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 80/50" Or ListView1.Items(ii).SubItems(1).Text = "DN 70/56") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 75/50")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 110/75" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/80" Or ListView1.Items(ii).SubItems(1).Text = "DN 100/70") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 110/75")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 125/110" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/100" Or ListView1.Items(ii).SubItems(1).Text = "DN 125/100") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 125/110")
                End If

                If (ListView1.Items(ii).SubItems(1).Text = "DN 160/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125" Or ListView1.Items(ii).SubItems(1).Text = "DN 150/125") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 160/125")
                End If

                ' Last test of the handler. A row reading "DN 200/150" ends as "DN 200/160", and
                ' the earlier test for this group has already done the same.
                If (ListView1.Items(ii).SubItems(1).Text = "DN 200/160" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150" Or ListView1.Items(ii).SubItems(1).Text = "DN 200/150") Then
                    ListView1.Items(ii).SubItems(1).Text = ("DN 200/160")
                End If

            Next

        End If


    End Sub
End Class
