' Manages layers of the active drawing's database, each time inside its own transaction on the
' layer table. One helper makes the current layer usable and stores its name in strLejer, one does
' the same for a named layer, one switches the current layer, and one creates a layer with a
' colour. Changes persist only on the path that commits; returning without a commit ends the
' transaction and discards any changes. The ponovo_ routines forward to other module routines.
Imports System.Runtime.InteropServices
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Colors

Partial Public Module Module1
#Region "Postavka CALVOTOR"
    Public Function lejer() As String
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' Holds the current layer's ObjectId, which the loop compares against each layer record.
        Dim s As Object = acCurDb.Clayer

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable
            acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
            For Each acObjId As ObjectId In acLyrTbl
                Dim acLyrTblRec As LayerTableRecord
                ' Every record is opened for write before the comparison, so the matching record
                ' can be edited without reopening it.
                acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForWrite)

                If acObjId = s Then
                    strLejer = (acLyrTblRec.Name)
                    acLyrTblRec.IsHidden = False
                    acLyrTblRec.IsLocked = False
                    acLyrTblRec.IsOff = False
                    ' Commit comes before Return so that the name and visibility changes are kept.
                    ' The Boolean result is converted to the declared String return type.
                    acTrans.Commit()
                    Return True
                End If
            Next
            Return False
        End Using
    End Function
    Public Function provjera_SP_lejera(ime_l As String)
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As LayerTable
            acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
            For Each acObjId As ObjectId In acLyrTbl
                Dim acLyrTblRec As LayerTableRecord
                acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForWrite)

                ' The named layer's id is looked up again on every pass and compared with the
                ' record being visited.
                If acObjId = acLyrTbl.Item(ime_l) Then
                    acLyrTblRec.IsHidden = False
                    acLyrTblRec.IsLocked = False
                    ' The freeze flag is changed only for a layer that is not current. For the
                    ' current layer it is left unchanged.
                    If acObjId <> acCurDb.Clayer Then
                        acLyrTblRec.IsFrozen = False
                    End If
                    acLyrTblRec.IsOff = False
                    acTrans.Commit()
                    acTrans.Dispose()
                    Return True

                End If
            Next
            Return False
        End Using
    End Function
    Public Function postavi_lejer(ime_l As String)
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            Dim acLyrTbl As LayerTable
            acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
            For Each acObjId As ObjectId In acLyrTbl
                Dim acLyrTblRec As LayerTableRecord
                acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForWrite)

                If acObjId = acLyrTbl.Item(ime_l) Then
                    ' Making the layer current is the only change here, and it is kept by the
                    ' commit that follows.
                    acCurDb.Clayer = acLyrTblRec.ObjectId
                    acTrans.Commit()
                    acTrans.Dispose()
                    Return True

                End If
            Next
            Return False
        End Using
    End Function
    Public Function kreiraj_lejer(ime_l As String, BOJA_IME_L As Integer)
        Dim acCurDb1 As Database
        Dim acBlkTbl As LayerTable
        acCurDb1 = Application.DocumentManager.MdiActiveDocument.Database

        Using acTrans As Transaction = acCurDb1.TransactionManager.StartTransaction()

            ' Otvara tablicu lejera za čitanje
            acBlkTbl = acTrans.GetObject(acCurDb1.LayerTableId,
                                   OpenMode.[ForRead])

            ' Provjera da li lejer postoji
            If acBlkTbl.Has(ime_l) = False Then
                ' The table was opened for read, so it is upgraded to write before the new record
                ' is added.
                acBlkTbl.UpgradeOpen()
                Dim newLTR As New LayerTableRecord
                newLTR.Name = ime_l
                ' CShort throws an OverflowException for a colour index outside the Short range.
                newLTR.Color = ZwSoft.ZwCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, CShort(BOJA_IME_L))
                acBlkTbl.Add(newLTR)
                ' The new record must be registered with the transaction so that the commit saves
                ' it.
                acCurDb1.TransactionManager.AddNewlyCreatedDBObject(newLTR, True)
                acTrans.Commit()
            End If
        End Using


        ' True is returned whether the layer was created or already existed. In the existing case
        ' nothing is committed.
        Return True
    End Function
    Public Sub ponovo_grupa1()
        Call grupa1()
    End Sub
    Public Sub ponovo_grupa2()
        Call grupa2()
    End Sub
    Public Sub ponovo_text()
        Call text()
    End Sub
    Public Sub ponovo_shema()
        Call ISshema()
    End Sub
    Public Sub ponovo_shema1()
        Call ISshema1()
    End Sub
#End Region
End Module
