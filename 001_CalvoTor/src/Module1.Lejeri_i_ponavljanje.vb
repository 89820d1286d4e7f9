' Layer helpers for the active AutoCAD drawing. Each function opens its own transaction on the
' layer table, finds one layer by the current-layer id or by name, then changes its visibility
' flags or makes it current, and commits only when that layer is found. lejer also copies the
' current layer's name into strLejer for other code to use. kreiraj_lejer adds a layer only when
' the name is absent, and the ponovo_ subs re-run other commands.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Module Module1

    Function lejer() As String
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim trenutni As Object
        ' Captures the current layer id before the transaction so the loop can match its record by
        ' id.
        trenutni = db.Clayer 'prebacivanje ove vrijednosti
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim lt As LayerTable = trans.GetObject(db.LayerTableId, OpenMode.ForRead)
            For Each lays As ObjectId In lt
                Dim ltr As LayerTableRecord = trans.GetObject(lays, OpenMode.ForWrite)
                If lays = trenutni Then
                    strLejer = ltr.Name
                    ltr.IsHidden = False
                    ltr.IsLocked = False
                    ltr.IsOff = False
                    ' Commit must come before Return, because leaving the Using block without it
                    ' aborts the transaction and discards the flag changes. True is returned as
                    ' the text "True" since the function is declared As String.
                    trans.Commit()
                    Return True
                End If
            Next
        End Using
        ' Reached only if no record matched, and then the transaction is disposed uncommitted, so
        ' nothing changes.
        Return False
    End Function
    Public Function provjera_SP_lejera(ByVal ime_l As String)
        'stigla naredba s koje se dio shemee smijesta
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim lt As LayerTable = trans.GetObject(db.LayerTableId, OpenMode.ForRead)
            For Each lays As ObjectId In lt
                Dim ltr As LayerTableRecord = trans.GetObject(lays, OpenMode.ForWrite)
                If lays = lt(ime_l) Then
                    ltr.IsHidden = False
                    ltr.IsLocked = False
                    ' The frozen flag is left alone when the named layer is the current one, while
                    ' the other flags are cleared in either case.
                    If lays <> db.Clayer Then ltr.IsFrozen = False
                    ltr.IsOff = False
                    trans.Commit()
                    trans.Dispose()
                    Return True
                End If
            Next
        End Using
        Return False
    End Function
    Public Function postavi_lejer(ByVal ime_l As String)
        'stigla naredba odaberi laye za unos
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim lt As LayerTable = trans.GetObject(db.LayerTableId, OpenMode.ForRead)
            For Each lays As ObjectId In lt
                Dim ltr As LayerTableRecord = trans.GetObject(lays, OpenMode.ForWrite)
                If lays = lt(ime_l) Then
                    ' Making the layer current only needs the database property, and the record
                    ' opened for write is committed unchanged.
                    db.Clayer = ltr.ObjectId
                    trans.Commit()
                    trans.Dispose()
                    Return True
                End If
            Next
        End Using
        Return False
    End Function

    Public Function kreiraj_lejer(ByVal ime_l As String, ByVal BOJA_IME_L As Integer)
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using trans As Transaction = db.TransactionManager.StartTransaction
            Dim lt As LayerTable = trans.GetObject(db.LayerTableId, OpenMode.ForRead)
            If lt.Has(ime_l) = False Then
                ' The table was opened for read, so it must be upgraded before Add, and the new
                ' record must also be registered with the transaction to be stored on commit.
                lt.UpgradeOpen()
                Dim ltr As New LayerTableRecord()
                ltr.Name = ime_l
                ' BOJA_IME_L is taken as an AutoCAD Color Index, for example 1 gives red.
                ltr.Color = Color.FromColorIndex(ColorMethod.ByAci, BOJA_IME_L)
                lt.Add(ltr)
                db.TransactionManager.AddNewlyCreatedDBObject(ltr, True)
                trans.Commit()
            End If
        End Using
        ' Returns True whether the layer was created or already existed.
        Return True
    End Function
    ''' <summary>
    ''' These wrappers only forward to the named routines, with no extra steps.
    ''' </summary>
    Sub ponovo_grupa1()
        grupa1()
    End Sub
    Sub ponovo_grupa2()
        grupa2()
    End Sub
    Sub ponovo_text()
        text()
    End Sub
    Sub ponovo_shema()
        ISshema()
    End Sub
    Sub ponovo_shema1()
        ISshema1()
    End Sub
End Module
