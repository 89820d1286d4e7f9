' Places a symbol made of two concentric circles into model space and lets the user position it by
' dragging. The block definition is named from the size part of strdn, built once, and reused on
' later calls. Each call creates a new reference at the origin, rotates it by dbRot, and passes it
' to the insertBlock drag. The module variable identifikator is cleared before the drag and must
' read 1 afterward for the reference to be committed. The module value sirinaDN scales the
' circles, and strLejer names the layer the reference goes on.
Imports Newtonsoft.Json

Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Windows
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports ZwSoft.ZwCAD.BoundaryRepresentation
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.EditorInput

Partial Public Module Module1
    Sub vc(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim tocka As New Point3d(0, 0, 0)
        ' Drops the first three characters, so "DN 110" gives "110". A string shorter than three
        ' characters makes the length argument negative, and Mid throws.
        Dim dn As String = Mid(strdn, 4, Len(strdn) - 3)
        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = trans.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' Definitions are keyed by the size suffix, so each distinct size is built once and
            ' later calls take the Else branch.
            If bt.Has("ISSOvc_REAL" & dn) = False Then
                bt.UpgradeOpen()
                Dim btr As New BlockTableRecord
                btr.Name = "ISSOvc_REAL" & dn
                ' The inserted block cannot be exploded back into its two circles.
                btr.Explodable = False
                bt.Add(btr)

                trans.AddNewlyCreatedDBObject(btr, True)
                Dim cir1 As New Circle
                cir1.SetDatabaseDefaults(db)
                cir1.Center = tocka
                ' Both radii scale with sirinaDN. With sirinaDN = 10, the circles get radii 16 and
                ' 23.
                cir1.Radius = 1.6 * sirinaDN
                cir1.ColorIndex = 50
                btr.AppendEntity(cir1)
                trans.AddNewlyCreatedDBObject(cir1, True)
                Dim cir2 As New Circle
                cir2.SetDatabaseDefaults(db)
                cir2.Center = tocka
                cir2.Radius = 2.3 * sirinaDN
                cir2.ColorIndex = 50
                btr.AppendEntity(cir2)
                trans.AddNewlyCreatedDBObject(cir2, True)
                ' Reads back the id of the definition just added to the table, so the reference
                ' points at it.
                Dim bld As ObjectId = bt(btr.Name)
                Dim blf As New BlockReference(tocka, bld)
                ' Reset before the drag so that only a value set during the drag lets the insert
                ' go ahead.
                identifikator = 0
                blf.Rotation = dbRot
                Dim br As New insertBlock(blf)
                doc.Editor.Drag(br)
                ' If identifikator is not 1 after the drag, nothing is committed. Disposing the
                ' transaction then discards both the reference and the definition created above
                ' it.
                If identifikator = 1 Then
                    Dim vc75 As Boolean = False
                    Dim vc110 As Boolean = False
                    Dim vc160 As Boolean = False
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        vc75 = True
                    ElseIf strdn = "DN 110" And Mat_kan = "SML" Then
                        vc110 = True
                    ElseIf strdn = "DN 160" And Mat_kan = "SML" Then
                        vc160 = True
                    End If

                    Dim vc50 As Boolean = False
                    Dim vcAs75 As Boolean = False
                    Dim vcAs110 As Boolean = False
                    Dim vcAs160 As Boolean = False
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        vc50 = True
                    ElseIf strdn = "DN 75" And Mat_kan = "As" Then
                        vcAs75 = True
                    ElseIf strdn = "DN 110" And Mat_kan = "As" Then
                        vcAs110 = True
                    ElseIf strdn = "DN 160" And Mat_kan = "As" Then
                        vcAs160 = True
                    End If
                    ' Keeps the dragged X and Y but puts the reference on the Z = 0 plane.
                    blf.Position = New Point3d(blf.Position.X, blf.Position.Y, 0)
                    ' Defaults are applied before Layer is assigned, because applying them
                    ' afterward would replace the layer with the database's current one.
                    blf.SetDatabaseDefaults(db)
                    blf.Layer = strLejer
                    Dim btrModelSpace As BlockTableRecord = CType(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ' Sets the model space origin to (0,0,0) before the reference is appended.
                    btrModelSpace.Origin = tocka
                    btrModelSpace.AppendEntity(blf)
                    trans.AddNewlyCreatedDBObject(blf, True)
                    ' Commits the new definition and its first reference together.
                    trans.Commit()
                    trans.Dispose()
                    Exit Sub
                End If
            Else
                ' The existing definition is reused, so only a reference is new in this branch.
                Dim bld As ObjectId
                Dim dbl As String
                dbl = "ISSOvc_REAL" & dn
                bld = bt.Item(dbl)
                Dim bltr As New BlockReference(tocka, bld)
                identifikator = 0
                bltr.Rotation = dbRot
                Dim br As New insertBlock(bltr)
                doc.Editor.Drag(br)
                ' Without identifikator = 1, the uncommitted reference is dropped and the drawing
                ' stays as it was.
                If identifikator = 1 Then
                    Dim vc75 As Boolean = False
                    Dim vc110 As Boolean = False
                    Dim vc160 As Boolean = False
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        vc75 = True
                    ElseIf strdn = "DN 110" And Mat_kan = "SML" Then
                        vc110 = True
                    ElseIf strdn = "DN 160" And Mat_kan = "SML" Then
                        vc160 = True
                    End If

                    Dim vc50 As Boolean = False
                    Dim vcAs75 As Boolean = False
                    Dim vcAs110 As Boolean = False
                    Dim vcAs160 As Boolean = False
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        vc50 = True
                    ElseIf strdn = "DN 75" And Mat_kan = "As" Then
                        vcAs75 = True
                    ElseIf strdn = "DN 110" And Mat_kan = "As" Then
                        vcAs110 = True
                    ElseIf strdn = "DN 160" And Mat_kan = "As" Then
                        vcAs160 = True
                    End If
                    ' Same steps as the first branch: flatten to Z = 0, apply defaults, then set
                    ' the layer from strLejer.
                    bltr.Position = New Point3d(bltr.Position.X, bltr.Position.Y, 0)
                    bltr.SetDatabaseDefaults(db)
                    bltr.Layer = strLejer
                    Dim ms As BlockTableRecord = DirectCast(trans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ms.AppendEntity(bltr)
                    trans.AddNewlyCreatedDBObject(bltr, True)
                    ' Commits the reference into model space.
                    trans.Commit()
                    trans.Dispose()
                End If
            End If
        End Using
    End Sub
End Module
