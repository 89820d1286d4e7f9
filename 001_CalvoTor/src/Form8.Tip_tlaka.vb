Partial Public Class Form8
    Inherits Form

    ''' <summary>
    ''' Runs on every change of the pressure-type combo text. It sets the default maker and material
    ''' for that pressure type, then rewrites the size in the grid and in every list row to the form
    ''' the current material uses. It also runs when the material stays the same; because each
    ''' conversion maps a size to a member of its own group, a second pass leaves the sizes as they
    ''' were.
    ''' </summary>
    Private Sub ComboBox3_TextChanged(sender As Object, e As EventArgs) Handles ComboBox3.TextChanged

        ' Button6, Button4 and Button5 hold the pressure type, maker and material as text. Every
        ' check below reads these button texts, not the combo boxes.
        Button6.Text = ComboBox3.Text

        ' Pressure type sets PEHD whatever material was chosen before.
        If Button6.Text = "Tlacna" Then
            ' Tlacna writes the maker first and the material second. Both writes go only to the
            ' button texts, and the combo boxes receive them when they are copied further down.
            Button4.Text = "Heplast-Pipe"
            ' This overrides whatever material was set before. Switching back to Tlacna after
            ' working in SML therefore sends the grid and list through the five-material branch
            ' below, where a DN 100 becomes DN 110.
            Button5.Text = "PEHD"
        End If

        ' This type sets PP whatever material was chosen before.
        If Button6.Text = "Podtlacna" Then
            ' Button6 holds exactly one text, so this block and the Tlacna block above cannot both
            ' run in one call.
            Button4.Text = "Geberit"
            ' PP also goes to the five-material branch. A switch from As to this pressure type
            ' therefore turns DN 56 back into DN 50 and DN 70 into DN 75.
            Button5.Text = "PP"
        End If

        ' Unlike the other two types, this one only replaces PEHD, the pressure default, and keeps
        ' any other material. For example, Tlacna then Netlacna gives Vargon and PP, while
        ' Podtlacna then Netlacna keeps Geberit and PP. Any other pressure text leaves maker and
        ' material as they are, and the sizes are still converted for the current material.
        If Button6.Text = "Netlacna" And Button5.Text = "PEHD" Then
            ' The PEHD tested here is the material from before this call. The Tlacna block, the
            ' only one that sets PEHD, needs a different Button6 text, so it cannot have run in
            ' this call.
            Button4.Text = "Vargon"
            ' From PEHD, the grid and list now pass through the five-material branch, which PEHD
            ' and PP share. Both use the same targets, so this change of material leaves every
            ' size as it was.
            Button5.Text = "PP"
        End If

        ' This copy must come after the defaults above so the combo boxes show the final maker and
        ' material. Assigning a different Text raises their TextChanged events, so any handler
        ' attached to them runs at this point, before the sizes are converted.
        ComboBox1.Text = Button4.Text
        ' The branches below read Button5.Text again. The material that picks the conversion is
        ' therefore whatever Button5 holds once these two assignments, and any handlers they
        ' trigger, have finished.
        ComboBox2.Text = Button5.Text

        ' Button5.Text holds one value, so at most one of the three material branches runs. A
        ' material named in none of them leaves the grid and list untouched. All branches use the
        ' same groups of sizes, and each group collects the spellings of every material, so a size
        ' written for any material converts. For example, As DN 70 becomes DN 80 here.
        If Button5.Text = "SML" Then

            ' Only column 1 of row 5 is converted, so the grid needs at least six rows and two
            ' columns or the indexing throws. The cell Value is an Object compared late-bound with
            ' a string, which compiles only with Option Strict Off. A value in no group, such as
            ' an empty cell, stays unchanged. These are separate Ifs, not ElseIf. Each target is a
            ' member of its own group, and no size belongs to two groups with different targets.
            ' So once a value is converted it matches nothing with another target, and the order
            ' of the checks does not change the result.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56" Then
                ' DN 50 is written back as itself, and only DN 56 actually changes. A cell already
                ' in SML form is therefore left as it was.
                DataGridView1.Rows(5).Cells(1).Value = "DN 50"
            End If
            ' DN 70, DN 75 and DN 80 all become DN 80 for SML.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80" Then
                ' After this write the cell holds DN 80. No later group in this branch lists DN
                ' 80, so the remaining checks leave it alone.
                DataGridView1.Rows(5).Cells(1).Value = "DN 80"
            End If
            ' DN 110 from the plastic materials becomes DN 100.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110" Then
                ' Writing DN 100 back over DN 100 changes nothing visible. After any matching
                ' write in this handler, the grid cell holds a String, whatever type it held
                ' before.
                DataGridView1.Rows(5).Cells(1).Value = "DN 100"
            End If
            ' Or does not short-circuit, so every comparison in a condition is evaluated, each one
            ' a separate late-bound read of the cell. SML and As share DN 150; only the
            ' five-material branch writes DN 160.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150"
            End If
            ' Two-number sizes are matched and replaced as one string, so both numbers change
            ' together. For example, DN 56/56 becomes DN 50/50.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/50"
            End If
            ' DN 75/75 from the five-material table and DN 70/70 from As both end as DN 80/80.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 80/80"
            End If
            ' Plastic DN 110/110 becomes DN 100/100, the form As also uses. A later switch to As
            ' therefore leaves this size as it is.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/100"
            End If

            ' DN 160/160 becomes DN 150/150. SML and As agree on this size too, so moving between
            ' those two keeps it.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/150"
            End If
            ' The second number is the same for every material here, so only the first changes: DN
            ' 56/32 becomes DN 50/32.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/32"
            End If
            ' DN 70/56 is the form the As branch writes. Here it becomes DN 80/50, so both numbers
            ' change.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 80/50"
            End If
            ' DN 110/50 and DN 100/56 both become DN 100/50.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/50"
            End If
            ' DN 110/75 in the five-material form and DN 100/70 in the As form both become DN
            ' 100/80. The first number becomes 100 and the second becomes 80.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/80"
            End If
            ' The first number, 125, is the same for all materials, so only the second changes. DN
            ' 125/75 and DN 125/70 both become DN 125/80.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/80"
            End If
            ' DN 160/110 is the plastic form; SML uses DN 150/100.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/100"
            End If
            ' DN 160/125 becomes DN 150/125. The 125 end is kept for every material.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If

            ' DN 200/160 from the five-material table becomes DN 200/150, the same target the As
            ' branch writes.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If

            ' DN 56/40 becomes DN 50/40; the 40 end is the same for every material.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/40"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 80/50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/80"
            End If
            ' DN 125/110 is the plastic form; SML and As both use DN 125/100.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If
            ' Applies the same table to column 1 of every list row, so each row needs at least two
            ' subitems or the indexing throws. An empty list makes no passes.
            For i As Integer = 0 To ListView1.Items.Count - 1
                ' Each condition reads the subitem text afresh. A row rewritten by an earlier
                ' check in the same pass is therefore tested in its new form by the later ones.
                ' The item text in column 0 is never read or written.
                If ListView1.Items(i).SubItems(1).Text = "DN 50" Or ListView1.Items(i).SubItems(1).Text = "DN 56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50"
                End If
                ' The list compares plain String values, so these checks need no late binding.
                ' Matching is exact under the project's Option Compare setting, so a leading or
                ' trailing space keeps a row out of every group.
                If ListView1.Items(i).SubItems(1).Text = "DN 70" Or ListView1.Items(i).SubItems(1).Text = "DN 75" Or ListView1.Items(i).SubItems(1).Text = "DN 80" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 80"
                End If
                ' Only subitem 1 is read. A size stored in any other column of the row is not
                ' converted.
                If ListView1.Items(i).SubItems(1).Text = "DN 100" Or ListView1.Items(i).SubItems(1).Text = "DN 110" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100"
                End If
                ' Each row is converted on its own. A list mixing DN 150 and DN 160 ends with both
                ' rows reading DN 150.
                If ListView1.Items(i).SubItems(1).Text = "DN 150" Or ListView1.Items(i).SubItems(1).Text = "DN 160" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150"
                End If
                ' DN 56/56 rows become DN 50/50, the same value the grid cell receives for that
                ' input.
                If ListView1.Items(i).SubItems(1).Text = "DN 50/50" Or ListView1.Items(i).SubItems(1).Text = "DN 56/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50/50"
                End If
                ' Three spellings fold into one here. A row holding DN 70/70, DN 75/75 or DN 80/80
                ' ends as DN 80/80, so the list can no longer tell which one it started as.
                If ListView1.Items(i).SubItems(1).Text = "DN 70/70" Or ListView1.Items(i).SubItems(1).Text = "DN 75/75" Or ListView1.Items(i).SubItems(1).Text = "DN 80/80" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 80/80"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 100/100" Or ListView1.Items(i).SubItems(1).Text = "DN 110/110" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/100"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 150/150" Or ListView1.Items(i).SubItems(1).Text = "DN 160/160" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/150"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 50/32" Or ListView1.Items(i).SubItems(1).Text = "DN 56/32" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50/32"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 75/50" Or ListView1.Items(i).SubItems(1).Text = "DN 80/50" Or ListView1.Items(i).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 80/50"
                End If
                ' DN 100/56 from As and DN 110/50 from the five-material table both become DN
                ' 100/50 in each row.
                If ListView1.Items(i).SubItems(1).Text = "DN 110/50" Or ListView1.Items(i).SubItems(1).Text = "DN 100/50" Or ListView1.Items(i).SubItems(1).Text = "DN 100/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/50"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 110/75" Or ListView1.Items(i).SubItems(1).Text = "DN 100/80" Or ListView1.Items(i).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/80"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 125/75" Or ListView1.Items(i).SubItems(1).Text = "DN 125/80" Or ListView1.Items(i).SubItems(1).Text = "DN 125/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 125/80"
                End If
                ' DN 160/110 rows become DN 150/100. That value then appears only in groups whose
                ' target is DN 150/100, so later checks in the pass leave the row as it is.
                If ListView1.Items(i).SubItems(1).Text = "DN 160/110" Or ListView1.Items(i).SubItems(1).Text = "DN 150/100" Or ListView1.Items(i).SubItems(1).Text = "DN 150/100" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/100"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 160/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/125"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 200/160" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 200/150"
                End If
                ' A row at DN 56/40 becomes DN 50/40. No branch ever changes the 40 end.
                If ListView1.Items(i).SubItems(1).Text = "DN 50/40" Or ListView1.Items(i).SubItems(1).Text = "DN 56/40" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50/40"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 75/50" Or ListView1.Items(i).SubItems(1).Text = "DN 80/50" Or ListView1.Items(i).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 80/50"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 110/75" Or ListView1.Items(i).SubItems(1).Text = "DN 100/80" Or ListView1.Items(i).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/80"
                End If
                ' DN 125/110 rows become DN 125/100. Every group's target in this loop is an SML
                ' spelling, so a row that matched any group ends in SML form.
                If ListView1.Items(i).SubItems(1).Text = "DN 125/110" Or ListView1.Items(i).SubItems(1).Text = "DN 125/100" Or ListView1.Items(i).SubItems(1).Text = "DN 125/100" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 125/100"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 160/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/125"
                End If
                ' The upper bound is read once, when the loop starts. Rows are neither added nor
                ' removed inside the loop, so that bound stays valid for the whole pass.
                If ListView1.Items(i).SubItems(1).Text = "DN 200/160" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 200/150"
                End If
            Next
        End If

        ' As uses DN 56 and DN 70 where the other materials use 50 and 75 or 80. It shares DN 100
        ' and DN 150 with SML.
        If Button5.Text = "As" Then

            ' DN 50 becomes DN 56.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56" Then
                ' This group matches the DN 50 of the other tables as well as DN 56 itself. For a
                ' cell already in As form, the write leaves the value unchanged.
                DataGridView1.Rows(5).Cells(1).Value = "DN 56"
            End If
            ' DN 75 and DN 80 both become DN 70.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 70"
            End If
            ' As keeps DN 100 and pulls plastic DN 110 down to it, the same result the SML branch
            ' gives.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160" Then
                ' Round trip: under PP a DN 150 cell reads DN 160, and it returns to DN 150 here.
                DataGridView1.Rows(5).Cells(1).Value = "DN 150"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56" Then
                ' DN 50/50 becomes DN 56/56, with both ends moving to 56 in the same write.
                DataGridView1.Rows(5).Cells(1).Value = "DN 56/56"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80" Then
                ' DN 75/75 and DN 80/80 both become DN 70/70. An As cell already at DN 70/70
                ' matches and is written back as itself.
                DataGridView1.Rows(5).Cells(1).Value = "DN 70/70"
            End If
            ' DN 110/110 becomes DN 100/100. SML writes the same value, so coming from SML this
            ' size does not change.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/150"
            End If
            ' DN 50/32 becomes DN 56/32. Only the first number takes the As form; the 32 end
            ' stays.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 56/32"
            End If
            ' DN 75/50 and DN 80/50 both become DN 70/56, with both numbers changing.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 70/56"
            End If
            ' DN 110/50 and DN 100/50 both become DN 100/56.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/56"
            End If
            ' DN 110/75 and DN 100/80 both become DN 100/70.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/70"
            End If
            ' DN 125/75 and DN 125/80 both become DN 125/70. The 125 end is the same for every
            ' material.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/70"
            End If
            ' DN 160/110 becomes DN 150/100, the same value the SML branch writes for this group.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/100"
            End If
            ' DN 160/125 becomes DN 150/125. As and SML agree on this size.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If

            ' DN 200/160 from the five-material table becomes DN 200/150.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If

            ' DN 50/40 becomes DN 56/40. The first number takes the As form and the 40 end is
            ' kept.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 56/40"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 70/56"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 100/70"
            End If
            ' DN 125/110 from the five-material table becomes DN 125/100.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/100"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 150/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                ' After this last grid check, a cell that held any known spelling now holds the As
                ' one. The list is processed only after that.
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/150"
            End If
            ' Same list loop as in the SML branch, with the As targets. Each row needs a second
            ' subitem.
            For i As Integer = 0 To ListView1.Items.Count - 1
                ' Worked list: rows DN 50, DN 110 and DN 56/32 end as DN 56, DN 100 and DN 56/32,
                ' the last one already in As form.
                If ListView1.Items(i).SubItems(1).Text = "DN 50" Or ListView1.Items(i).SubItems(1).Text = "DN 56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 56"
                End If
                ' DN 75 and DN 80 rows both become DN 70. A list that came from SML and one that
                ' came from the five-material table therefore end the same.
                If ListView1.Items(i).SubItems(1).Text = "DN 70" Or ListView1.Items(i).SubItems(1).Text = "DN 75" Or ListView1.Items(i).SubItems(1).Text = "DN 80" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 70"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 100" Or ListView1.Items(i).SubItems(1).Text = "DN 110" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 150" Or ListView1.Items(i).SubItems(1).Text = "DN 160" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 50/50" Or ListView1.Items(i).SubItems(1).Text = "DN 56/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 56/56"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 70/70" Or ListView1.Items(i).SubItems(1).Text = "DN 75/75" Or ListView1.Items(i).SubItems(1).Text = "DN 80/80" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 70/70"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 100/100" Or ListView1.Items(i).SubItems(1).Text = "DN 110/110" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/100"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 150/150" Or ListView1.Items(i).SubItems(1).Text = "DN 160/160" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/150"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 50/32" Or ListView1.Items(i).SubItems(1).Text = "DN 56/32" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 56/32"
                End If
                ' A row at DN 80/50 becomes DN 70/56, with both numbers changing in one string
                ' write.
                If ListView1.Items(i).SubItems(1).Text = "DN 75/50" Or ListView1.Items(i).SubItems(1).Text = "DN 80/50" Or ListView1.Items(i).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 70/56"
                End If
                ' DN 110/50 and DN 100/50 rows both become DN 100/56.
                If ListView1.Items(i).SubItems(1).Text = "DN 110/50" Or ListView1.Items(i).SubItems(1).Text = "DN 100/50" Or ListView1.Items(i).SubItems(1).Text = "DN 100/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/56"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 110/75" Or ListView1.Items(i).SubItems(1).Text = "DN 100/80" Or ListView1.Items(i).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/70"
                End If
                ' Rows at DN 125/75 or DN 125/80 become DN 125/70.
                If ListView1.Items(i).SubItems(1).Text = "DN 125/75" Or ListView1.Items(i).SubItems(1).Text = "DN 125/80" Or ListView1.Items(i).SubItems(1).Text = "DN 125/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 125/70"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 160/110" Or ListView1.Items(i).SubItems(1).Text = "DN 150/100" Or ListView1.Items(i).SubItems(1).Text = "DN 150/100" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/100"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 160/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/125"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 200/160" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 200/150"
                End If
                ' DN 50/40 rows become DN 56/40.
                If ListView1.Items(i).SubItems(1).Text = "DN 50/40" Or ListView1.Items(i).SubItems(1).Text = "DN 56/40" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 56/40"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 75/50" Or ListView1.Items(i).SubItems(1).Text = "DN 80/50" Or ListView1.Items(i).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 70/56"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 110/75" Or ListView1.Items(i).SubItems(1).Text = "DN 100/80" Or ListView1.Items(i).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 100/70"
                End If
                ' DN 125/110 rows become DN 125/100, the same result as in the SML loop.
                If ListView1.Items(i).SubItems(1).Text = "DN 125/110" Or ListView1.Items(i).SubItems(1).Text = "DN 125/100" Or ListView1.Items(i).SubItems(1).Text = "DN 125/100" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 125/100"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 160/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 150/125"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 200/160" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Then
                    ' After this last check, every row holding a known spelling is in As form.
                    ' Rows with any other text, including an empty subitem, keep that text.
                    ListView1.Items(i).SubItems(1).Text = "DN 200/150"
                End If
            Next
        End If

        ' The five materials share one size table, with 110 and 160 where SML and As use 100 and
        ' 150. Round trip example: DN 75 becomes DN 80 under SML and returns to DN 75 here. DN 56
        ' from As returns to DN 50.
        If Button5.Text = "PP" Or Button5.Text = "PVC" Or Button5.Text = "INOX" Or Button5.Text = "PEHD" Or Button5.Text = "Silent-PP" Then

            ' DN 50 is written back as itself, so only an As DN 56 changes here.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50"
            End If
            ' DN 70 and DN 80 both become DN 75.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 75"
            End If
            ' DN 100 becomes DN 110.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 110"
            End If
            ' DN 150 becomes DN 160.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160"
            End If
            ' DN 56/56 from As becomes DN 50/50. SML already writes DN 50/50, so coming from SML
            ' this size stays.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/50"
            End If
            ' DN 70/70 and DN 80/80 both become DN 75/75.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 70/70" Or DataGridView1.Rows(5).Cells(1).Value = "DN 75/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/80" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 75/75"
            End If
            ' DN 100/100 from SML or As becomes DN 110/110.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 100/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 110/110" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/110"
            End If
            ' DN 150/150 becomes DN 160/160.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 150/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 160/160" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/160"
            End If
            ' DN 56/32 becomes DN 50/32, the same target the SML branch writes.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/32" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/32" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/32"
            End If
            ' DN 80/50 from SML and DN 70/56 from As both become DN 75/50. Round trip: DN 75/50
            ' becomes DN 70/56 under As and returns to DN 75/50 here.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 75/50"
            End If
            ' DN 100/50 from SML and DN 100/56 from As both become DN 110/50.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/50"
            End If
            ' DN 100/80 and DN 100/70 both become DN 110/75.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/75"
            End If
            ' DN 125/80 and DN 125/70 both become DN 125/75.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/75"
            End If
            ' DN 150/100 becomes DN 160/110.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/110"
            End If
            ' DN 150/125 becomes DN 160/125, and the 125 end is kept.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/125"
            End If

            ' DN 200/150 becomes DN 200/160; the 200 end is the same for every material.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/160"
            End If

            ' DN 56/40 from As becomes DN 50/40.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 50/40" Or DataGridView1.Rows(5).Cells(1).Value = "DN 56/40" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 50/40"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 75/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 80/50" Or DataGridView1.Rows(5).Cells(1).Value = "DN 70/56" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 75/50"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 110/75" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/80" Or DataGridView1.Rows(5).Cells(1).Value = "DN 100/70" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 110/75"
            End If
            ' DN 125/100 from SML or As becomes DN 125/110.
            If DataGridView1.Rows(5).Cells(1).Value = "DN 125/110" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Or DataGridView1.Rows(5).Cells(1).Value = "DN 125/100" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 125/110"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 160/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Or DataGridView1.Rows(5).Cells(1).Value = "DN 150/125" Then
                DataGridView1.Rows(5).Cells(1).Value = "DN 160/125"
            End If
            If DataGridView1.Rows(5).Cells(1).Value = "DN 200/160" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Or DataGridView1.Rows(5).Cells(1).Value = "DN 200/150" Then
                ' After this last grid check, the cell holds the five-material spelling for any
                ' known size. The result is the same for all five materials named in the branch
                ' condition, since they share this code.
                DataGridView1.Rows(5).Cells(1).Value = "DN 200/160"
            End If
            ' Same list loop with the plastic targets. Each row needs a second subitem.
            For i As Integer = 0 To ListView1.Items.Count - 1
                ' Worked list: rows DN 56, DN 100 and DN 70/56 end as DN 50, DN 110 and DN 75/50.
                If ListView1.Items(i).SubItems(1).Text = "DN 50" Or ListView1.Items(i).SubItems(1).Text = "DN 56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50"
                End If
                ' DN 70 and DN 80 rows both become DN 75.
                If ListView1.Items(i).SubItems(1).Text = "DN 70" Or ListView1.Items(i).SubItems(1).Text = "DN 75" Or ListView1.Items(i).SubItems(1).Text = "DN 80" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 75"
                End If
                ' DN 100 rows become DN 110.
                If ListView1.Items(i).SubItems(1).Text = "DN 100" Or ListView1.Items(i).SubItems(1).Text = "DN 110" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 110"
                End If
                ' DN 150 rows become DN 160. A row reading DN 160 is then in no group with a
                ' different target.
                If ListView1.Items(i).SubItems(1).Text = "DN 150" Or ListView1.Items(i).SubItems(1).Text = "DN 160" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 160"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 50/50" Or ListView1.Items(i).SubItems(1).Text = "DN 56/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50/50"
                End If
                ' DN 70/70 and DN 80/80 rows become DN 75/75.
                If ListView1.Items(i).SubItems(1).Text = "DN 70/70" Or ListView1.Items(i).SubItems(1).Text = "DN 75/75" Or ListView1.Items(i).SubItems(1).Text = "DN 80/80" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 75/75"
                End If
                ' DN 100/100 rows become DN 110/110.
                If ListView1.Items(i).SubItems(1).Text = "DN 100/100" Or ListView1.Items(i).SubItems(1).Text = "DN 110/110" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 110/110"
                End If
                ' DN 150/150 rows become DN 160/160.
                If ListView1.Items(i).SubItems(1).Text = "DN 150/150" Or ListView1.Items(i).SubItems(1).Text = "DN 160/160" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 160/160"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 50/32" Or ListView1.Items(i).SubItems(1).Text = "DN 56/32" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50/32"
                End If
                ' Rows at DN 80/50 or DN 70/56 become DN 75/50.
                If ListView1.Items(i).SubItems(1).Text = "DN 75/50" Or ListView1.Items(i).SubItems(1).Text = "DN 80/50" Or ListView1.Items(i).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 75/50"
                End If
                ' Rows at DN 100/50 or DN 100/56 become DN 110/50.
                If ListView1.Items(i).SubItems(1).Text = "DN 110/50" Or ListView1.Items(i).SubItems(1).Text = "DN 100/50" Or ListView1.Items(i).SubItems(1).Text = "DN 100/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 110/50"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 110/75" Or ListView1.Items(i).SubItems(1).Text = "DN 100/80" Or ListView1.Items(i).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 110/75"
                End If
                ' Rows at DN 125/80 or DN 125/70 become DN 125/75.
                If ListView1.Items(i).SubItems(1).Text = "DN 125/75" Or ListView1.Items(i).SubItems(1).Text = "DN 125/80" Or ListView1.Items(i).SubItems(1).Text = "DN 125/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 125/75"
                End If
                ' Rows at DN 150/100 become DN 160/110.
                If ListView1.Items(i).SubItems(1).Text = "DN 160/110" Or ListView1.Items(i).SubItems(1).Text = "DN 150/100" Or ListView1.Items(i).SubItems(1).Text = "DN 150/100" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 160/110"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 160/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 160/125"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 200/160" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 200/160"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 50/40" Or ListView1.Items(i).SubItems(1).Text = "DN 56/40" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 50/40"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 75/50" Or ListView1.Items(i).SubItems(1).Text = "DN 80/50" Or ListView1.Items(i).SubItems(1).Text = "DN 70/56" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 75/50"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 110/75" Or ListView1.Items(i).SubItems(1).Text = "DN 100/80" Or ListView1.Items(i).SubItems(1).Text = "DN 100/70" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 110/75"
                End If
                ' Rows at DN 125/100 become DN 125/110.
                If ListView1.Items(i).SubItems(1).Text = "DN 125/110" Or ListView1.Items(i).SubItems(1).Text = "DN 125/100" Or ListView1.Items(i).SubItems(1).Text = "DN 125/100" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 125/110"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 160/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Or ListView1.Items(i).SubItems(1).Text = "DN 150/125" Then
                    ListView1.Items(i).SubItems(1).Text = "DN 160/125"
                End If
                If ListView1.Items(i).SubItems(1).Text = "DN 200/160" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Or ListView1.Items(i).SubItems(1).Text = "DN 200/150" Then
                    ' This is the handler's last write. It returns with Button4 and Button5 as set
                    ' above, and with grid row 5 and each matching list row in the five-material
                    ' form.
                    ListView1.Items(i).SubItems(1).Text = "DN 200/160"
                End If
            Next
        End If

    End Sub
End Class
