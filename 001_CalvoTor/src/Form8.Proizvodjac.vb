Imports System.Windows.Forms

Partial Public Class Form8
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Maps the chosen manufacturer to a material (Button5) and a pressure type (Button6), and
    ''' mirrors both into ComboBox2 and ComboBox3. It then rewrites the nominal diameter in column 1
    ''' of grid row 5, and in column 1 of every parts-list row, to the size series of that material.
    ''' The grid needs at least six rows and each list item at least two subitems, or the indexing
    ''' throws. The handler runs on every text change, so typing a name runs it once per keystroke.
    ''' The rewrites must therefore give the same result when applied again to their own output.
    ''' </summary>
    Private Sub ComboBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.TextChanged
        ' Button4 takes whatever text the box holds, even a name not listed below. For such a name
        ' Button5 and Button6 keep their earlier values, and the diameter conversion below then
        ' uses the earlier material.
        Button4.Text = ComboBox1.Text

        ' Only these seven names set a material. Three makers share "PP" and so go through the
        ' same conversion branch. Only "Heplast-Pipe" is given "Tlacna"; the rest get "Netlacna".
        If Button4.Text = "Alpro-Att" Then
            ' Six of the seven names, this one included, end in the plastic branch at the bottom
            ' of this handler, because PVC, PEHD, INOX and PP are all listed there. Only the name
            ' that sets SML leads to a different size series.
            Button5.Text = "PVC"
            ' Each listed case sets both buttons together. Once a listed name is chosen, the
            ' material and the pressure type shown therefore always belong to that same name.
            Button6.Text = "Netlacna"
        End If

        If Button4.Text = "Heplast-Pipe" Then
            ' PEHD is in the plastic group, so this name converts diameters exactly as the PVC and
            ' PP names do. Its different pressure type plays no part in the size rewrite.
            Button5.Text = "PEHD"
            Button6.Text = "Tlacna"
        End If

        If Button4.Text = "Aco" Then
            ' INOX shares the plastic branch. Picking this name therefore turns an SML "DN 100"
            ' into "DN 110" and "DN 150" into "DN 160", as any plastic name would.
            Button5.Text = "INOX"
            Button6.Text = "Netlacna"
        End If

        If Button4.Text = "Vargon" Then
            ' Each test compares the whole text. A partly typed name, such as its first four
            ' letters, matches nothing and leaves both buttons as they were, so a name takes
            ' effect only on the keystroke that completes it.
            Button5.Text = "PP"
            Button6.Text = "Netlacna"
        End If

        If Button4.Text = "Ferro-Preis" Then
            ' This is the only listed name whose material selects the SML branch. Example: with
            ' the grid cell at "DN 110/50", choosing this name gives "DN 100/50". Choosing any PP
            ' name afterwards turns the cell back into "DN 110/50".
            Button5.Text = "SML"
            Button6.Text = "Netlacna"
        End If

        If Button4.Text = "Wavin" Then
            ' This pair is identical to the PP pair set two blocks earlier. Switching between
            ' those two names changes only Button4, and the plastic rewrite then meets sizes
            ' already in plastic spelling and leaves them as they are.
            Button5.Text = "PP"
            Button6.Text = "Netlacna"
        End If

        If Button4.Text = "Geberit" Then
            ' The seven names are distinct and each is tested by its own If. At most one of the
            ' blocks runs for a given text, so their order has no effect on the outcome.
            Button5.Text = "PP"
            Button6.Text = "Netlacna"
        End If

        ' Written after all the manufacturer checks so the combo boxes show the final pair. For an
        ' unlisted manufacturer they get the unchanged earlier values again.
        ComboBox2.Text = Button5.Text
        ' Button6 is not read again after this point, so the pressure type never decides which
        ' series the diameters take. Only Button5 picks one of the three branches below.
        ComboBox3.Text = Button6.Text

        ' SML series: single sizes 50, 80, 100, 150, and reductions built from those. Example: "DN
        ' 70" or "DN 75" becomes "DN 80", and "DN 110/75" becomes "DN 100/80". A cell that is
        ' empty or holds text not found in any group matches nothing and is left as it is.
        If Button5.Text = "SML" Then
            ' These are separate Ifs, not ElseIf, so each later test sees the value written by the
            ' earlier ones. This gives the same result in any order only because each group's
            ' result is itself a member of that group, and no value belongs to two groups with
            ' different results. If a new result belongs to a different group, it will be
            ' rewritten a second time.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56" Then
                ' This first group also catches the As spelling "DN 56", so a cell left at "DN 56"
                ' becomes "DN 50". Every later test then sees "DN 50", which belongs to no other
                ' group.
                DataGridView1.Rows(5).Cells(1).Value = "DN 50"
            End If
            ' Each group lists the spellings one size has in the three series, so a value
            ' converted to one series converts back. Example: plastic "DN 110" becomes SML "DN
            ' 100", and under PP it becomes "DN 110" again. A group added or changed here has to
            ' be matched in the list loop below and in the other two branches. Otherwise the grid
            ' and the list drift apart, or a size stops converting back.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80" Then
                ' The plastic "DN 75" and the As "DN 70" both land on "DN 80". A cell already at
                ' "DN 80" matches and is written again unchanged, which is why a repeat run for
                ' the same name leaves the grid as it is.
                DataGridView1.Rows(5).Cells(1).Value = "DN 80"
            End If
            ' The plastic "DN 110" meets "DN 100", the spelling SML and As share. Moving from As
            ' to SML therefore leaves this size untouched, since both series write "DN 100".
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100"
            End If
            ' Like 100, the size 150 is shared by SML and As, so only a plastic "DN 160" is
            ' changed by this test. A lone "DN 125" or "DN 200" belongs to no single-size group
            ' and passes every branch unchanged.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150"
            End If
            ' The equal reductions follow the single sizes on both sides of the slash. Example:
            ' "DN 56/56" becomes "DN 50/50", just as "DN 56" becomes "DN 50".
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/50"
            End If
            ' The plastic "DN 75/75" and the As "DN 70/70" both give "DN 80/80". The matching is
            ' on the whole text, so "DN 75/75" is never caught by the single "DN 75" test above.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 80/80"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/150"
            End If
            ' The 32 branch has only one spelling, so only the main size moves: "DN 56/32" from As
            ' becomes "DN 50/32". A reduction that appears in no group, such as "DN 40/32", keeps
            ' its text.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/32"
            End If
            ' One reduction has a different spelling in each series: "DN 75/50" in plastic, "DN
            ' 80/50" in SML and "DN 70/56" in As. All three collapse to the SML form here.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 80/50"
            End If
            ' Each side follows its own single-size rule. In the plastic "DN 110/50" the main size
            ' goes from 110 to 100, while in the As "DN 100/56" the branch goes from 56 to 50.
            ' Both end as "DN 100/50".
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/50"
            End If
            ' Example: the plastic "DN 110/75" and the As "DN 100/70" both become "DN 100/80".
            ' Because equality is tested on the whole string, the "DN 110" inside "DN 110/75"
            ' never triggered the single-size test earlier.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/80"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70" Then
                ' The 125 outlet keeps its size; only the branch becomes 80.
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/80"
            End If
            ' Only two spellings take part here, because SML and As both write "DN 150/100". The
            ' plastic "DN 160/110" is the only one this test changes.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/100"
            End If
            ' As with 150/100, SML and As share "DN 150/125", so only the plastic "DN 160/125"
            ' moves. The 125 branch keeps its size in all three series.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If
            ' The 200 outlet keeps its size in every series. Here only the plastic branch, "160",
            ' becomes "150".
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If
            ' The 40 branch, like 32, has one spelling, so only the outlet changes: "DN 56/40"
            ' becomes "DN 50/40".
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/40"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 80/50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/80"
            End If
            ' The plastic "DN 125/110" becomes "DN 125/100". As writes the same "DN 125/100", so
            ' SML and As differ on the 125 reductions only where the branch is 70 or 80.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If
            ' The same groups applied to every parts-list row, so the list stays in step with the
            ' grid. An empty list skips the loop.
            For I As Integer = 0 To ListView1.Items.Count - 1
                ' Each row's text passes through all the groups in turn, under the same ordering
                ' rule as the grid tests above.
                If ListView1.Items(I).SubItems(1).Text = "DN 50" Or ListView1.Items(I).SubItems(1).Text = "DN 56" Then
                    ' The grid tests compare the cell's Object Value with text, which compiles
                    ' only with Option Strict Off. Here SubItems(1).Text is already a string, so
                    ' each test is a plain string equality.
                    ListView1.Items(I).SubItems(1).Text = "DN 50"
                End If
                ' The loop bound is read once when the loop starts. The body only rewrites text
                ' and never adds or removes items, so every index stays valid for the whole pass.
                If ListView1.Items(I).SubItems(1).Text = "DN 70" Or ListView1.Items(I).SubItems(1).Text = "DN 75" Or ListView1.Items(I).SubItems(1).Text = "DN 80" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 80"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 100" Or ListView1.Items(I).SubItems(1).Text = "DN 110" Then
                    ' A row at "DN 110" becomes "DN 100", just as the grid cell would. A list
                    ' built under a plastic name and then switched to the SML name shows SML sizes
                    ' in every row that matches a group.
                    ListView1.Items(I).SubItems(1).Text = "DN 100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 150" Or ListView1.Items(I).SubItems(1).Text = "DN 160" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/50" Or ListView1.Items(I).SubItems(1).Text = "DN 56/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 50/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 70/70" Or ListView1.Items(I).SubItems(1).Text = "DN 75/75" Or ListView1.Items(I).SubItems(1).Text = "DN 80/80" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 80/80"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 100/100" Or ListView1.Items(I).SubItems(1).Text = "DN 110/110" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 150/150" Or ListView1.Items(I).SubItems(1).Text = "DN 160/160" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/150"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/32" Or ListView1.Items(I).SubItems(1).Text = "DN 56/32" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 50/32"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 75/50" Or ListView1.Items(I).SubItems(1).Text = "DN 80/50" Or ListView1.Items(I).SubItems(1).Text = "DN 70/56" Then
                    ' Rows follow the same path as the grid. A row at "DN 75/50" becomes "DN
                    ' 80/50" here, and that text matches no later group with a different result.
                    ListView1.Items(I).SubItems(1).Text = "DN 80/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/50" Or ListView1.Items(I).SubItems(1).Text = "DN 100/50" Or ListView1.Items(I).SubItems(1).Text = "DN 100/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/75" Or ListView1.Items(I).SubItems(1).Text = "DN 100/80" Or ListView1.Items(I).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/80"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 125/75" Or ListView1.Items(I).SubItems(1).Text = "DN 125/80" Or ListView1.Items(I).SubItems(1).Text = "DN 125/70" Then
                    ' A row at "DN 125/70" left by As becomes "DN 125/80". A later switch to a
                    ' plastic name then gives "DN 125/75", so the branch cycles through 70, 80 and
                    ' 75 with the series while the 125 stays.
                    ListView1.Items(I).SubItems(1).Text = "DN 125/80"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/110" Or ListView1.Items(I).SubItems(1).Text = "DN 150/100" Or ListView1.Items(I).SubItems(1).Text = "DN 150/100" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/125"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 200/160" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 200/150"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/40" Or ListView1.Items(I).SubItems(1).Text = "DN 56/40" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 50/40"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 75/50" Or ListView1.Items(I).SubItems(1).Text = "DN 80/50" Or ListView1.Items(I).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 80/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/75" Or ListView1.Items(I).SubItems(1).Text = "DN 100/80" Or ListView1.Items(I).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/80"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 125/110" Or ListView1.Items(I).SubItems(1).Text = "DN 125/100" Or ListView1.Items(I).SubItems(1).Text = "DN 125/100" Then
                    ' A row at the plastic "DN 125/110" becomes "DN 125/100", the same as the grid
                    ' cell.
                    ListView1.Items(I).SubItems(1).Text = "DN 125/100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/125"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 200/160" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 200/150"
                End If
            Next
        End If

        ' "As" series: single sizes 56, 70, 100, 150, and reductions built from those. No
        ' manufacturer in this handler sets "As". This branch therefore runs only when Button5
        ' already held that text and the current name is not one of the seven above. Example: "DN
        ' 80/80" becomes "DN 70/70" and "DN 110/50" becomes "DN 100/56".
        If Button5.Text = "As" Then
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56" Then
                ' As writes "DN 56" for the smallest size, where both other series write "DN 50".
                ' Choosing SML or a plastic name afterwards turns it back into "DN 50".
                DataGridView1.Rows(5).Cells(1).Value = "DN 56"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80" Then
                ' Every 70 to 80 spelling collapses to the smaller "DN 70" here. Example: the
                ' plastic "DN 75" becomes "DN 70". Choosing a plastic name again gives "DN 75", so
                ' the round trip returns the starting text.
                DataGridView1.Rows(5).Cells(1).Value = "DN 70"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110" Then
                ' As shares "DN 100" and "DN 150" with SML. For a cell coming from SML these tests
                ' write back the same value, so only the 50 and 80 sizes and the reductions built
                ' on them change.
                DataGridView1.Rows(5).Cells(1).Value = "DN 100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 56/56"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80" Then
                ' "DN 80/80" from SML and "DN 75/75" from plastic both settle on "DN 70/70", the
                ' As form.
                DataGridView1.Rows(5).Cells(1).Value = "DN 70/70"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/150"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32" Then
                ' Only the outlet moves here: "DN 50/32" becomes "DN 56/32", and the 32 branch
                ' stays.
                DataGridView1.Rows(5).Cells(1).Value = "DN 56/32"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                ' Here both sides move. The plastic "DN 75/50" and the SML "DN 80/50" become "DN
                ' 70/56", with the outlet going to 70 and the branch to 56.
                DataGridView1.Rows(5).Cells(1).Value = "DN 70/56"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/56"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                ' The plastic "DN 110/75" and the SML "DN 100/80" both become "DN 100/70". The
                ' outlet follows the 100 rule and the branch follows the 70 rule.
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/70"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70" Then
                ' The 125 outlet keeps its size here too; only the branch becomes 70.
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/70"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Then
                ' The larger outlets take the SML spellings in As as well, so "DN 160/110" gives
                ' "DN 150/100". A cell coming from SML is left as it is.
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40" Then
                ' "DN 50/40" becomes "DN 56/40". Only the outlet changes, as with the 32 branch.
                DataGridView1.Rows(5).Cells(1).Value = "DN 56/40"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 70/56"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/70"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Then
                ' The plastic "DN 125/110" becomes "DN 125/100", the same text SML writes. This
                ' group changes nothing when moving between As and SML.
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If
            ' The list loop for the As series uses the same groups and results as the grid tests
            ' above.
            For I As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(I).SubItems(1).Text = "DN 50" Or ListView1.Items(I).SubItems(1).Text = "DN 56" Then
                    ' Each row passes every test in turn, as the grid cell does. A row at "DN
                    ' 80/50" becomes "DN 70/56" at its group and keeps that text through all the
                    ' later tests.
                    ListView1.Items(I).SubItems(1).Text = "DN 56"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 70" Or ListView1.Items(I).SubItems(1).Text = "DN 75" Or ListView1.Items(I).SubItems(1).Text = "DN 80" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 70"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 100" Or ListView1.Items(I).SubItems(1).Text = "DN 110" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 150" Or ListView1.Items(I).SubItems(1).Text = "DN 160" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/50" Or ListView1.Items(I).SubItems(1).Text = "DN 56/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 56/56"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 70/70" Or ListView1.Items(I).SubItems(1).Text = "DN 75/75" Or ListView1.Items(I).SubItems(1).Text = "DN 80/80" Then
                    ' A row at "DN 80/80" becomes "DN 70/70", matching the grid rule for this
                    ' group.
                    ListView1.Items(I).SubItems(1).Text = "DN 70/70"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 100/100" Or ListView1.Items(I).SubItems(1).Text = "DN 110/110" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 150/150" Or ListView1.Items(I).SubItems(1).Text = "DN 160/160" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/150"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/32" Or ListView1.Items(I).SubItems(1).Text = "DN 56/32" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 56/32"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 75/50" Or ListView1.Items(I).SubItems(1).Text = "DN 80/50" Or ListView1.Items(I).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 70/56"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/50" Or ListView1.Items(I).SubItems(1).Text = "DN 100/50" Or ListView1.Items(I).SubItems(1).Text = "DN 100/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/56"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/75" Or ListView1.Items(I).SubItems(1).Text = "DN 100/80" Or ListView1.Items(I).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/70"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 125/75" Or ListView1.Items(I).SubItems(1).Text = "DN 125/80" Or ListView1.Items(I).SubItems(1).Text = "DN 125/70" Then
                    ' A row at "DN 125/80" from SML becomes "DN 125/70". The 125 outlet stays and
                    ' only the branch follows the As rule.
                    ListView1.Items(I).SubItems(1).Text = "DN 125/70"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/110" Or ListView1.Items(I).SubItems(1).Text = "DN 150/100" Or ListView1.Items(I).SubItems(1).Text = "DN 150/100" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/125"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 200/160" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 200/150"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/40" Or ListView1.Items(I).SubItems(1).Text = "DN 56/40" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 56/40"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 75/50" Or ListView1.Items(I).SubItems(1).Text = "DN 80/50" Or ListView1.Items(I).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 70/56"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/75" Or ListView1.Items(I).SubItems(1).Text = "DN 100/80" Or ListView1.Items(I).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 100/70"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 125/110" Or ListView1.Items(I).SubItems(1).Text = "DN 125/100" Or ListView1.Items(I).SubItems(1).Text = "DN 125/100" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 125/100"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 150/125"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 200/160" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 200/150"
                End If
            Next
        End If

        ' Plastic and stainless series: single sizes 50, 75, 110, 160, and reductions built from
        ' those. Example: "DN 100/80" becomes "DN 110/75" and "DN 150/100" becomes "DN 160/110".
        ' "Silent-PP" is not set by any manufacturer above, so like "As" it reaches this branch
        ' only as a value Button5 already held. Any other material, or an empty Button5, leaves
        ' every diameter unchanged.
        If Button5.Text = "PP" Or Button5.Text = "PVC" Or Button5.Text = "INOX" Or Button5.Text = "PEHD" Or Button5.Text = "Silent-PP" Then
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56" Then
                ' A cell at "DN 56" from As becomes "DN 50". A cell already at "DN 50" is written
                ' again unchanged.
                DataGridView1.Rows(5).Cells(1).Value = "DN 50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80" Then
                ' The 70 to 80 group settles on "DN 75". Trace for "DN 80": the 50/56 test fails,
                ' this test matches and writes "DN 75", and the 100 and 150 tests then compare "DN
                ' 75" and do not match.
                DataGridView1.Rows(5).Cells(1).Value = "DN 75"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110" Then
                ' Both 100 spellings become "DN 110". SML and As both write "DN 100", so leaving
                ' either series for a plastic name gives the same "DN 110".
                DataGridView1.Rows(5).Cells(1).Value = "DN 110"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160" Then
                ' "DN 150" from SML or As becomes "DN 160". As with the other single sizes, a lone
                ' "DN 125" or "DN 200" is not touched.
                DataGridView1.Rows(5).Cells(1).Value = "DN 160"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80" Then
                ' "DN 80/80" from SML and "DN 70/70" from As both become "DN 75/75".
                DataGridView1.Rows(5).Cells(1).Value = "DN 75/75"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/110"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/160"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/32"
            End If
            ' An As or SML reduction such as "DN 80/50" becomes the plastic "DN 75/50" here.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 75/50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56" Then
                ' The SML "DN 100/50" and the As "DN 100/56" both become "DN 110/50". The outlet
                ' goes to 110 and the branch to 50.
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                ' The SML "DN 100/80" and the As "DN 100/70" both become "DN 110/75".
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/75"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70" Then
                ' The 125 outlet keeps its size in every series; only the branch size changes, to
                ' 75 here, 80 for SML and 70 for As.
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/75"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Then
                ' SML and As share "DN 150/100", so here that shared spelling becomes "DN
                ' 160/110".
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/110"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                ' The 200 outlet keeps its size and only the branch moves, so "DN 200/150" becomes
                ' "DN 200/160".
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/160"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/40"
            End If
            ' By this point an As value "DN 70/56" has already become "DN 75/50" in the earlier
            ' test of the same group. Matching again writes the same text, which is what keeps the
            ' result independent of the order of the groups.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 75/50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/75"
            End If
            ' "DN 125/100" from the SML or As series becomes "DN 125/110".
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/110"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/160"
            End If
            ' The list loop for the plastic series uses the same groups and results as the grid
            ' tests above.
            For I As Integer = 0 To ListView1.Items.Count - 1
                If ListView1.Items(I).SubItems(1).Text = "DN 50" Or ListView1.Items(I).SubItems(1).Text = "DN 56" Then
                    ' Rows are rewritten after the grid cell by the same groups. A row and the
                    ' grid that start from the same text therefore end with the same text.
                    ListView1.Items(I).SubItems(1).Text = "DN 50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 70" Or ListView1.Items(I).SubItems(1).Text = "DN 75" Or ListView1.Items(I).SubItems(1).Text = "DN 80" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 75"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 100" Or ListView1.Items(I).SubItems(1).Text = "DN 110" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 110"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 150" Or ListView1.Items(I).SubItems(1).Text = "DN 160" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 160"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/50" Or ListView1.Items(I).SubItems(1).Text = "DN 56/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 50/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 70/70" Or ListView1.Items(I).SubItems(1).Text = "DN 75/75" Or ListView1.Items(I).SubItems(1).Text = "DN 80/80" Then
                    ' A row at "DN 70/70" from As becomes "DN 75/75", matching the grid rule for
                    ' this group.
                    ListView1.Items(I).SubItems(1).Text = "DN 75/75"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 100/100" Or ListView1.Items(I).SubItems(1).Text = "DN 110/110" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 110/110"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 150/150" Or ListView1.Items(I).SubItems(1).Text = "DN 160/160" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 160/160"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/32" Or ListView1.Items(I).SubItems(1).Text = "DN 56/32" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 50/32"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 75/50" Or ListView1.Items(I).SubItems(1).Text = "DN 80/50" Or ListView1.Items(I).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 75/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/50" Or ListView1.Items(I).SubItems(1).Text = "DN 100/50" Or ListView1.Items(I).SubItems(1).Text = "DN 100/56" Then
                    ' A row at "DN 100/56" left by As becomes "DN 110/50". Both the outlet and the
                    ' branch follow the plastic single-size rules.
                    ListView1.Items(I).SubItems(1).Text = "DN 110/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/75" Or ListView1.Items(I).SubItems(1).Text = "DN 100/80" Or ListView1.Items(I).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 110/75"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 125/75" Or ListView1.Items(I).SubItems(1).Text = "DN 125/80" Or ListView1.Items(I).SubItems(1).Text = "DN 125/70" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 125/75"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/110" Or ListView1.Items(I).SubItems(1).Text = "DN 150/100" Or ListView1.Items(I).SubItems(1).Text = "DN 150/100" Then
                    ' A row at "DN 150/100" from SML or As becomes "DN 160/110".
                    ListView1.Items(I).SubItems(1).Text = "DN 160/110"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 160/125"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 200/160" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 200/160"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 50/40" Or ListView1.Items(I).SubItems(1).Text = "DN 56/40" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 50/40"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 75/50" Or ListView1.Items(I).SubItems(1).Text = "DN 80/50" Or ListView1.Items(I).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 75/50"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 110/75" Or ListView1.Items(I).SubItems(1).Text = "DN 100/80" Or ListView1.Items(I).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 110/75"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 125/110" Or ListView1.Items(I).SubItems(1).Text = "DN 125/100" Or ListView1.Items(I).SubItems(1).Text = "DN 125/100" Then
                    ' A row at "DN 125/100" from SML or As becomes "DN 125/110". The outlet stays
                    ' at 125 and only the branch changes.
                    ListView1.Items(I).SubItems(1).Text = "DN 125/110"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 160/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Or ListView1.Items(I).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 160/125"
                End If
                If ListView1.Items(I).SubItems(1).Text = "DN 200/160" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Or ListView1.Items(I).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(I).SubItems(1).Text = "DN 200/160"
                End If
            Next
        End If

    End Sub

End Class
