' Copies selected drawing entities from one rectangular region of model space into other regions
' ticked in the grid, keeping each copy at the same offset from its region's reference point.
' Button2 first finds the base region by testing a selected entity's reference point against the
' corner lists LIST_pt1_x_3 to LIST_pt2_y_6. A second transaction then clones every selected
' entity once per checked grid row and moves it by that row's LIST_pt_x_7/LIST_pt_y_8 point minus
' the base point. Grid rows and the LIST_ collections are read by the same index p, so they must
' share order and length.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Public Class Form_kopiraj_na_slojeve
    ''' <summary>
    ''' Closes the form without copying anything.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selects tagged entities, finds the region they sit in, places a moved clone in every other
    ''' checked region, then closes the form.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Hides the dialog so the user can pick entities in the drawing.
        Me.Hide()
        Timedate()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ptOpt As New PromptPointOptions("")

        Dim idx As ObjectId
        Dim trec As Entity
        Dim startpoint As Point3d
        Dim basepoint As Point3d

        ' The <or … or> pair makes the filter accept an entity whose extended data uses any one of
        ' the five application names.
        Dim StringFiltera(6) As TypedValue
        StringFiltera.SetValue(New TypedValue(DxfCode.Operator, "<or"), 0)
        StringFiltera.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad"), 1)
        StringFiltera.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 2)
        StringFiltera.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSproracun"), 3)
        StringFiltera.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISStekst"), 4)
        StringFiltera.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt3D"), 5)
        StringFiltera.SetValue(New TypedValue(DxfCode.Operator, "or>"), 6)
        Dim tvs As SelectionFilter = New SelectionFilter(StringFiltera)
        Dim res As PromptSelectionResult = doc.Editor.GetSelection(tvs)
        Dim baza_etaza As Integer
        If res.Status = PromptStatus.OK Then
            ' (1,1,1) marks "no base region found". A real base point is always built with Z = 0,
            ' so it can never equal this marker.
            basepoint = New Point3d(1, 1, 1)

            baza_etaza = 0
            Using tr = db.TransactionManager.StartTransaction
                Dim blockTable As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim blockTableRecord As BlockTableRecord = tr.GetObject(blockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim SelectionSet As SelectionSet = res.Value

                Dim idArray As New ObjectIdCollection(SelectionSet.GetObjectIds)
                For Each idx In idArray
                    ' Each entity gives one reference point. A type other than these four leaves
                    ' startpoint at the previous entity's value, or at the origin for the first
                    ' entity, and that point is tested instead.
                    trec = tr.GetObject(idx, OpenMode.ForWrite)
                    If TypeOf trec Is Line Then
                        startpoint = CType(trec, Line).StartPoint()
                    End If
                    If TypeOf trec Is DBText Then
                        startpoint = CType(trec, DBText).Position()
                    End If
                    If TypeOf trec Is BlockReference Then
                        startpoint = CType(trec, BlockReference).Position()
                    End If
                    If TypeOf trec Is Solid3d Then
                        startpoint = CType(trec, Solid3d).MassProperties.Centroid
                    End If

                    Dim pravokutnik_x_minmax As Integer = 0
                    Dim pravokutnik_y_minmax As Integer = 0

                    ' Each index p is one region, given by two opposite corners in either order.
                    ' The min/max swaps below normalise those corners.
                    For p = 0 To LIST_Naziv_1.Count - 1
                        pravokutnik_x_minmax = 0
                        pravokutnik_y_minmax = 0

                        Dim pt1_x_p As Double = LIST_pt1_x_3(p)
                        Dim pt1_y_p As Double = LIST_pt1_y_4(p)
                        Dim pt2_x_p As Double = LIST_pt2_x_5(p)
                        Dim pt2_y_p As Double = LIST_pt2_y_6(p)

                        Dim X_3d_točka As Double = startpoint.X
                        Dim Y_3d_točka As Double = startpoint.Y
                        Dim Z_3d_točka As Double = startpoint.Z


                        Dim x_max As Double = pt2_x_p
                        Dim x_min As Double = pt1_x_p

                        If pt2_x_p < pt1_x_p Then
                            x_max = pt1_x_p
                            x_min = pt2_x_p
                        Else
                            x_max = pt2_x_p
                            x_min = pt1_x_p
                        End If
                        ' The test is strict, so a point exactly on a region edge belongs to no
                        ' region. With corners at x 0 and 100, X 50 passes, but X 0 or X 100
                        ' fails.
                        If X_3d_točka > x_min And X_3d_točka < x_max Then
                            pravokutnik_x_minmax = 1
                        Else
                            pravokutnik_x_minmax = 0
                        End If

                        Dim y_max As Double = pt2_y_p
                        Dim y_min As Double = pt1_y_p

                        If pt2_y_p < pt1_y_p Then
                            y_max = pt1_y_p
                            y_min = pt2_y_p
                        Else
                            y_max = pt2_y_p
                            y_min = pt1_y_p
                        End If
                        If Y_3d_točka > y_min And Y_3d_točka < y_max Then
                            pravokutnik_y_minmax = 1
                        Else
                            pravokutnik_y_minmax = 0
                        End If


                        ' The first entity found inside a region decides the base for the whole
                        ' selection. No further entities or regions are examined.
                        If pravokutnik_x_minmax = 1 And pravokutnik_y_minmax = 1 Then
                            ' ovo je pravokutnik u kojeg je 3d objekt
                            baza_etaza = p
                            basepoint = New Point3d(LIST_pt_x_7(p), LIST_pt_y_8(p), 0)
                            ' Leaving the Using disposes the first transaction without a commit.
                            ' The jump also skips the not-found check.
                            GoTo nastavak
                        End If
                    Next
                Next
            End Using
            ' Reached only when the loops end without a match, meaning no selected entity lies
            ' inside any region.
            If basepoint.X = 1 And basepoint.Y = 1 And basepoint.Z = 1 Then
                MsgBox("Nije pronađena referentna etaža!", vbOKOnly, Naziv_aplikacije)
                Exit Sub
            End If
nastavak:
            Dim ucs_u_globalni_sistem As Matrix3d

            Using tr = db.TransactionManager.StartTransaction
                Dim blockTable As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim blockTableRecord As BlockTableRecord = tr.GetObject(blockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim SelectionSet As SelectionSet = res.Value

                Dim idArray As New ObjectIdCollection(SelectionSet.GetObjectIds)
                For Each idx In idArray

                    For p = 0 To LIST_Naziv_1.Count - 1
                        ' The base region gets no copy, since the originals already sit there.
                        If p = baza_etaza Then

                        Else
                            ' Grid row p must correspond to region p. A checked first cell means
                            ' that region receives copies.
                            If CBool(DataGridView1.Rows(p).Cells(0).Value) Then
                                Dim pt_x_3d As Double = LIST_pt_x_7(p)
                                Dim pt_y_3d As Double = LIST_pt_y_8(p)
                                Dim pt_z_3d As Double = 0

                                Dim targetpoint As Point3d = New Point3d(pt_x_3d, pt_y_3d, pt_z_3d)

                                ' Each clone is appended to model space and registered with the
                                ' transaction before it is transformed, so it is saved on commit.
                                Dim entityCopy As Entity = CType(tr.GetObject(idx, OpenMode.ForWrite).Clone(), Entity)
                                blockTableRecord.AppendEntity(entityCopy)
                                tr.AddNewlyCreatedDBObject(entityCopy, True)

                                Dim xAxis As Vector3d = New Vector3d(1, 0, 0)
                                Dim yAxis As Vector3d = New Vector3d(0, 1, 0)
                                Dim zAxis As Vector3d = New Vector3d(0, 0, 1)

                                ' Both sides use the same axes, so the matrix is a pure
                                ' translation by targetpoint minus basepoint. With base (0,0,0)
                                ' and target (5000,2000,0), a line starting at (120,40,0) moves to
                                ' (5120,2040,0). Both Z values are 0, so copies keep their
                                ' elevation.
                                ucs_u_globalni_sistem = Matrix3d.AlignCoordinateSystem(basepoint, yAxis, xAxis, zAxis, targetpoint, yAxis, xAxis, zAxis)
                                entityCopy.TransformBy(ucs_u_globalni_sistem)
                            End If
                        End If
                    Next

                Next
                ' Without this commit, every clone is discarded when the transaction is disposed.
                tr.Commit()
            End Using
        Else

        End If

        ' Also runs when the selection was cancelled, so the dialog ends after one attempt.
        Me.Close()

    End Sub

    Private Sub Form_kopiraj_na_slojeve_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub Form_kopiraj_na_slojeve_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Button1.Image = ResizeImageForButton(My.Resources.zatvori, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText
        Button2.Image = ResizeImageForButton(My.Resources.crtaj, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim mDesktopScreen As Screen = Screen.FromControl(mypalleteWD) 'entkoppelndes Formular als Argument
        Dim mDesktop As Screen

        For Each mDesktop In Screen.AllScreens 'Alle Bildschirme durchgehen
            ' Screens are compared by their string form to find the one showing mypalleteWD.
            If mDesktop.ToString = mDesktopScreen.ToString Then
                Me.StartPosition = FormStartPosition.Manual 'benötigt, sonst wird die Position überschrieben

                ' Half the working area minus half the form gives the centring offset. A 1920x1040
                ' working area and a 400x300 form give X 760 and Y 370.
                Dim _Y As Integer = (mDesktop.WorkingArea.Height / 2) - (Me.Height / 2)
                Dim _X As Integer = (mDesktop.WorkingArea.Width / 2) - (Me.Width / 2)

                ' Adding the working area's location moves the offset onto the matching monitor,
                ' whose area need not start at (0,0).
                Me.Location = mDesktop.WorkingArea.Location + New Drawing.Point(_X, _Y)

                Exit For
            End If
        Next
        ' Hides the title-bar control box, leaving Button1 and Button2 as the visible ways to
        ' close the form.
        Me.ControlBox = False

    End Sub
End Class
