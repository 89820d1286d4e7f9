' Rebuilds the size list on the palette's second list view for the fitting kind given in opcija,
' and keeps the user's highlighted size across the rebuild. It first remembers which item is
' marked orange, then refreshes the module-level Mat_kan, Pro_kan and Tip_kan from ISSdllv17,
' falling back to defaults when a read fails. Next it clears the list, adds the base sizes for
' that fitting, and relabels some of them when the material is "SML" or "As". Finally it re-marks
' the item whose label matches the remembered one, or else the first item.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Base
Imports Autodesk.AutoCAD.Colors
Imports CalvoTor

Imports WelnoNo.Crtanje


Partial Module Module1_n

    ''' <summary>
    ''' opcija is matched exactly against "SIFON", "REDUKCIJA", "LUK" and "RACVA"; any other value
    ''' leaves the current items as they are, and only the re-highlighting at the end runs on them.
    ''' </summary>
    Sub ISPUNI_LISTVIEW_SA_PROFILIMA(ByVal opcija As String)


        ' The highlighted label must be read before any branch clears the list. "DN 0" matches
        ' none of the labels added below, so when nothing is orange the fallback at the end marks
        ' the first item.
        Dim sel_profil As String = "DN 0"
        ' Selection is shown only by an orange back colour; if several items are orange, the last
        ' one in the list wins.
        For icl = 0 To mypalleteWD.ListView2.Items.Count - 1
            If mypalleteWD.ListView2.Items(icl).SubItems(0).BackColor = System.Drawing.Color.Orange Then sel_profil = mypalleteWD.ListView2.Items(icl).SubItems(0).Text
        Next

        ' "PVC" is kept whenever the material cannot be read, and any value other than "SML" or
        ' "As" leaves the base labels unchanged.
        Mat_kan = "PVC"
        ' On Error Resume Next stays in force until the end of the procedure, so it also covers
        ' every list operation below, not only this call.
        On Error Resume Next
        Dim provera_mat_kan As String = ISSdllv17.ocitaj_materijal()
        If Err.Number <> 0 Then
            ' Resetting Err is required because the next read tests Err.Number too; a leftover
            ' error would make it throw away a good value.
            Err.Number = 0
        Else
            Mat_kan = provera_mat_kan
        End If


        ' Producer is refreshed in the same way, keeping "Vargon" when the read raises an error.
        Pro_kan = "Vargon"
        On Error Resume Next
        Dim provera_pro_kan As String = ISSdllv17.ocitaj_pro_kan()
        If Err.Number <> 0 Then
            Err.Number = 0
        Else
            Pro_kan = provera_pro_kan
        End If


        ' Type is refreshed in the same way, keeping "Netlacna" when the read raises an error.
        Tip_kan = "Netlacna"
        On Error Resume Next
        Dim provera_tip_kan As String = ISSdllv17.ocitaj_tip_kan()
        If Err.Number <> 0 Then
            Err.Number = 0
        Else
            Tip_kan = provera_tip_kan
        End If


        ' The siphon list has one size and no material relabelling.
        If opcija = "SIFON" Then

            mypalleteWD.ListView2.Items.Clear()
            mypalleteWD.ListView2.Items.Add("DN 50")

        End If

        ' Reducer labels are written as larger size/smaller size.
        If opcija = "REDUKCIJA" Then

            mypalleteWD.ListView2.Items.Clear()
            mypalleteWD.ListView2.Items.Add("DN 40/32")
            mypalleteWD.ListView2.Items.Add("DN 50/40")
            mypalleteWD.ListView2.Items.Add("DN 75/50")
            mypalleteWD.ListView2.Items.Add("DN 110/50")
            mypalleteWD.ListView2.Items.Add("DN 110/75")
            mypalleteWD.ListView2.Items.Add("DN 125/110")
            mypalleteWD.ListView2.Items.Add("DN 160/110")
            mypalleteWD.ListView2.Items.Add("DN 160/125")
            mypalleteWD.ListView2.Items.Add("DN 200/160")

            ' Each label is tested against every rule in turn, but no replacement equals a later
            ' rule's source label, so a label changes at most once. Labels with no rule for the
            ' material, such as "DN 40/32", keep their base text.
            For t = 0 To mypalleteWD.ListView2.Items.Count - 1
                mypalleteWD.ListView2.Items(t).SubItems(0).Text = mypalleteWD.ListView2.Items(t).SubItems(0).Text


                'SML
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 75/50" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 80/50"
                ' Example with Mat_kan "SML": "DN 110/75" becomes "DN 100/80", while "DN 110/50"
                ' has no SML rule here and stays as it is.
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 110/75" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 100/80"
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 125/110" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 125/100"
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 160/125" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 150/125"
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 200/160" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 200/150"


                'As
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 50/40" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 56/40"
                ' The "As" rules here also rewrite the smaller size, for example "DN 75/50"
                ' becomes "DN 70/56". The "DN 110/50" reducer has no As rule and stays unchanged.
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 75/50" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 70/56"
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 110/75" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 100/70"
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 125/110" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 125/100"
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 160/125" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 150/125"
                If mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 200/160" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(t).SubItems(0).Text = "DN 200/150"

            Next

        End If


        ' The bend list holds single sizes from DN 32 to DN 250.
        If opcija = "LUK" Then
            mypalleteWD.ListView2.Items.Clear()
            mypalleteWD.ListView2.Items.Add("DN 32")
            mypalleteWD.ListView2.Items.Add("DN 50")
            mypalleteWD.ListView2.Items.Add("DN 75")
            mypalleteWD.ListView2.Items.Add("DN 110")
            mypalleteWD.ListView2.Items.Add("DN 125")
            mypalleteWD.ListView2.Items.Add("DN 160")
            mypalleteWD.ListView2.Items.Add("DN 200")
            mypalleteWD.ListView2.Items.Add("DN 250")

            ' With Mat_kan "As" the list reads DN 32, 56, 70, 100, 125, 150, 200, 250. With "SML"
            ' only 75, 110 and 160 change, to 80, 100 and 150.
            For j = 0 To mypalleteWD.ListView2.Items.Count - 1

                'SML
                If mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 75" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 80"
                If mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 110" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 100"
                If mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 160" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 150"

                'As
                If mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 50" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 56"
                If mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 75" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 70"
                If mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 110" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 100"
                If mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 160" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(j).SubItems(0).Text = "DN 150"

            Next


        End If


        ' Branch labels give the main size first and the branch size second. Both parts are
        ' relabelled independently by the rules below.
        If opcija = "RACVA" Then

            mypalleteWD.ListView2.Items.Clear()
            mypalleteWD.ListView2.Items.Add("DN 32/32")
            mypalleteWD.ListView2.Items.Add("DN 50/32")
            mypalleteWD.ListView2.Items.Add("DN 50/50")
            mypalleteWD.ListView2.Items.Add("DN 75/50")
            mypalleteWD.ListView2.Items.Add("DN 75/75")
            mypalleteWD.ListView2.Items.Add("DN 110/50")
            mypalleteWD.ListView2.Items.Add("DN 110/75")
            mypalleteWD.ListView2.Items.Add("DN 110/110")
            mypalleteWD.ListView2.Items.Add("DN 125/75")
            mypalleteWD.ListView2.Items.Add("DN 125/110")
            mypalleteWD.ListView2.Items.Add("DN 125/125")
            mypalleteWD.ListView2.Items.Add("DN 160/110")
            mypalleteWD.ListView2.Items.Add("DN 160/125")
            mypalleteWD.ListView2.Items.Add("DN 160/160")
            mypalleteWD.ListView2.Items.Add("DN 200/160")
            mypalleteWD.ListView2.Items.Add("DN 200/200")
            mypalleteWD.ListView2.Items.Add("DN 250/200")
            mypalleteWD.ListView2.Items.Add("DN 250/250")

            ' As in the reducer loop, no replacement equals a later source label, so each item is
            ' rewritten at most once.
            For n = 0 To mypalleteWD.ListView2.Items.Count - 1

                'SML
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 75/75" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 80/80"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 110/110" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 100/100"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 160/160" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 150/150"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 75/50" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 80/50"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 110/50" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 100/50"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 110/75" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 100/80"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/75" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/80"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/110" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/100"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 160/110" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 150/100"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 160/125" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 150/125"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 200/160" And Mat_kan = "SML" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 200/150"


                'As
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 50/50" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 56/56"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 75/75" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 70/70"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 110/110" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 100/100"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 160/160" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 150/150"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 50/32" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 56/32"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 75/50" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 70/56"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 110/50" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 100/56"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 110/75" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 100/70"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/75" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/70"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/110" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 125/100"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 160/110" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 150/100"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 160/125" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 150/125"
                If mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 200/160" And Mat_kan = "As" Then mypalleteWD.ListView2.Items(n).SubItems(0).Text = "DN 200/150"


            Next


        End If

        ' The flag records whether the remembered label was found among the rebuilt items.
        Dim sel_profilprov As Integer = 0
        For ip = 0 To mypalleteWD.ListView2.Items.Count - 1
            ' The comparison uses the relabelled text. If the material changed since the last
            ' call, a previously marked "DN 75" is now shown as "DN 80" or "DN 70", so it will not
            ' match and the first item is marked instead. The rebuilt items start with the default
            ' colour, so only the matches become orange.
            If mypalleteWD.ListView2.Items(ip).SubItems(0).Text = sel_profil Then
                mypalleteWD.ListView2.Items(ip).SubItems(0).BackColor = System.Drawing.Color.Orange
                sel_profilprov = 1
            End If
        Next
        ' When the list is empty, Items(0) raises an error. Because On Error Resume Next is still
        ' active, that error is skipped and nothing is highlighted.
        If sel_profilprov = 0 Then mypalleteWD.ListView2.Items(0).SubItems(0).BackColor = System.Drawing.Color.Orange

    End Sub

End Module
