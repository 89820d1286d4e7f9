Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Math
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports System.Windows.Forms.MessageBox
Imports System.Security.Permissions


Partial Public Module Module1

    ''' <summary>
    ''' Inserts the vertical-pipe symbol for strdn, creating its block definition on first use. The
    ''' module fields sirinaDN and Mat_kan must be set before the call.
    ''' </summary>
    Sub vc(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        'Variable 1 : sirina cevi
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim ptIns As New Point3d(0, 0, 0)
        ' Drops the first three characters, so "DN 110" gives "110". strdn needs at least three
        ' characters, or Mid throws.
        Dim strSirinaDN As String = Mid(strdn, 4, Len(strdn) - 3)

        'DN(titik)/////////////////////////////////////////////////////////////////////////
        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Open the block table for read
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acMSpaceRec As BlockTableRecord

            ' The definition is keyed by the size text alone. An existing block keeps its old
            ' radii even if sirinaDN has changed since.
            If acBlkTbl.Has("ISSOvc_REAL" & strSirinaDN) = False Then
                ' Switch the block table to write
                acBlkTbl.UpgradeOpen()
                ' Create a new block table record 
                Dim acBlkTblRec As New BlockTableRecord()
                'pravimo blok vc
                ' Add a circle to the block
                acBlkTblRec.Name = "ISSOvc_REAL" & strSirinaDN

                Dim acCirc1 As New Circle()
                acCirc1.SetDatabaseDefaults(acCurDb)
                acCirc1.Center = ptIns
                ' With sirinaDN = 100, the radii are 160 and 230.
                acCirc1.Radius = (1.6) * sirinaDN 'ovde 160mm
                acCirc1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acCirc1)
                Dim acCirc2 As New Circle()
                acCirc2.SetDatabaseDefaults(acCurDb)
                acCirc2.Center = ptIns
                acCirc2.Radius = (2.3) * sirinaDN
                acCirc2.ColorIndex = 50
                acBlkTblRec.AppendEntity(acCirc2)


                ' Make the block non-explodable
                acBlkTblRec.Explodable = False
                ' Add the block to the block table
                acBlkTbl.Add(acBlkTblRec)
                ' The transaction must be told of the new record, or it is not managed with the
                ' rest of the work.
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                ' Obtain block ID
                Dim blkId As ObjectId
                blkId = acBlkTbl(acBlkTblRec.Name)

                ' Create a block reference
                Dim acBlkRef As New BlockReference(ptIns, blkId)
                ' The reset keeps a 1 left by an earlier call from counting as a successful
                ' placement.
                identifikator = 0
                ' BlockReference.Rotation is in radians.
                acBlkRef.Rotation = dbRot

                ' Let the user place the block reference
                Dim myJig As New insertBlock(acBlkRef)
                Dim pPtRes As PromptResult = acDoc.Editor.Drag(myJig)
                ' Otherwise the Using block disposes the transaction without a commit. That
                ' discards the reference and any block definition created above.
                If (identifikator = 1) Then

                    If (strdn = "DN 75") And Mat_kan = "SML" Then
                    ElseIf (strdn = "DN 110") And Mat_kan = "SML" Then
                    ElseIf (strdn = "DN 160") And Mat_kan = "SML" Then
                    ElseIf (strdn = "DN 50") And Mat_kan = "As" Then
                    ElseIf (strdn = "DN 75") And Mat_kan = "As" Then
                    ElseIf (strdn = "DN 110") And Mat_kan = "As" Then
                    ElseIf (strdn = "DN 160") And Mat_kan = "As" Then
                    Else
                    End If

                    ' Forces the symbol onto Z = 0, whatever elevation the drag produced.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    Dim acBlkTblRec2 As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Add the new object to model space
                    acBlkTblRec2.Origin = ptIns
                    acBlkTblRec2.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    acTrans.Commit()
                    acTrans.Dispose()

                    Exit Sub
                End If


            Else 'ukoliko postoje blokovi na osnovu velicine dn ostalo je da se samo ubace referencirani blok crtanje stapa samo je aktivira	

                Dim blokSimDim As String = "ISSOvc_REAL" & strSirinaDN
                ' Obtain block ID
                Dim blkId As ObjectId
                blkId = acBlkTbl(blokSimDim)

                ' Create a block reference
                Dim acBlkRef As New BlockReference(ptIns, blkId)
                identifikator = 0
                acBlkRef.Rotation = dbRot

                ' Let the user place the block reference
                Dim myJig As New insertBlock(acBlkRef)
                Dim pPtRes As PromptResult = acDoc.Editor.Drag(myJig)
                If (identifikator = 1) Then
                    If (strdn = "DN 75") And Mat_kan = "SML" Then
                    ElseIf (strdn = "DN 110") And Mat_kan = "SML" Then
                    ElseIf (strdn = "DN 160") And Mat_kan = "SML" Then
                    ElseIf (strdn = "DN 50") And Mat_kan = "As" Then
                    ElseIf (strdn = "DN 75") And Mat_kan = "As" Then
                    ElseIf (strdn = "DN 110") And Mat_kan = "As" Then
                    ElseIf (strdn = "DN 160") And Mat_kan = "As" Then
                    Else
                    End If

                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    Dim acBlkTblRec2 As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Add the new object to model space
                    acBlkTblRec2.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    acTrans.Commit()
                    acTrans.Dispose()


                End If
            End If

        End Using

    End Sub


End Module
