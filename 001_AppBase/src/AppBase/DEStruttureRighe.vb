' Maps an account-structure grid onto several tables. Each grid row joins a StruttureRighe record
' with its translation, its two formulas (StruttureRigheForm Tipo 1 and Tipo 2) and a
' ParametriVociConto category. A constructor builds the read query, key and field lists; the
' three-argument one narrows translations to one CodTraduzione, bound as the query's only
' parameter. Update writes the grid back by hand through three helper tables, taking modified,
' deleted and added rows in that order, and uses the ThereIs* columns to choose insert, update or
' delete for each child record. Validating can reject a row whose Sottoconto is "000".
Option Strict Off
Option Explicit On 
Imports AppDb
Imports AppDBBaseClass

Namespace AppBase

Public Class DEStruttureRighe
    Inherits AppDbTable

    ''' <summary>
    ''' Helper tables used only by Update: each is loaded through Param and run with
    ''' ExecDirectCommand, one per base table a grid row spans.
    ''' </summary>
    Private wStruttureRighe As AppDBBaseClass.StruttureRighe
    Private wStruttureRigheTrad As AppDBBaseClass.StruttureRigheTrad
    Private wStruttureRigheForm As StruttureRigheForm

    Private wUpdSR As AppDbCommand
    ''' <summary>
    ''' Translation code given to newly written translations; it stays 0 unless the three-argument
    ''' constructor sets it.
    ''' </summary>
    Private prvCodTraduzione As Integer = 0

    ''' <summary>
    ''' Read by Validating; while it keeps this default of True, every row passes.
    ''' </summary>
    Public ContiDataTable As Boolean = True
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, True)

        ' With no CodTraduzione filter, the translation join can yield one grid row per
        ' translation, which is why CodTraduzione is in the key below. The two StruttureRigheForm
        ' subqueries let one row carry both formulas as separate columns, Formula and FormulaPer.
        MyBase.FromString = "(((StruttureRighe SR LEFT OUTER JOIN " & _
                     "StruttureRigheTrad SRT" & _
                     " ON (SR.Codice=SRT.Codice AND SR.Conto=SRT.Conto AND SR.SottoConto=SRT.SottoConto))" & _
                     " LEFT OUTER JOIN" & _
                     " (SELECT * FROM StruttureRigheForm WHERE Tipo=1) SRF" & _
                     " ON (SR.Codice=SRF.Codice AND SR.Conto=SRF.Conto AND SR.SottoConto=SRF.SottoConto))" & _
                     " LEFT OUTER JOIN" & _
                     " (SELECT * FROM StruttureRigheForm WHERE Tipo=2) SRFP" & _
                     " ON (SR.Codice=SRFP.Codice AND SR.Conto=SRFP.Conto AND SR.SottoConto=SRFP.SottoConto))" & _
                     " LEFT OUTER JOIN ParametriVociConto PVC ON (PVC.Tipo=1 AND SR.Parametro=PVC.CodiceDb)"
        KeyFieldsList = "Codice,Conto,Sottoconto,CodTraduzione"
        OrderFieldsList = "Codice,Conto,Sottoconto"
        ' ThereIsTrad, ThereIsFor and ThereIsForP take a child table's Codice, so each is DBNull
        ' exactly when no child row was joined; Update tests them to choose between insert and
        ' update or delete.
        FieldsNameList = "SR.Codice AS Codice,SR.Conto AS Conto,SR.Sottoconto AS Sottoconto,CodTraduzione,NaturaConto,TipoConto,Parametro,Escludi,Rettifiche,Somma,ColonnaStampa,CodStile,ContoEsterno,Decimali,DecimaliSD,SRT.Descrizione AS Descrizione,SRF.Formula AS Formula,SRFP.Formula AS FormulaPer,GruppoStampa,VediInConsolid,PVC.Categoria AS Categoria,SRT.Codice AS ThereIsTrad,SRF.Codice AS ThereIsFor,SRFP.Codice AS ThereIsForP"
        wStruttureRighe = New AppDBBaseClass.StruttureRighe(DataAdapterConn, "Conti_Int")
        wStruttureRigheTrad = New AppDBBaseClass.StruttureRigheTrad(DataAdapterConn, "Conti_Trad")
        wStruttureRigheForm = New StruttureRigheForm(DataAdapterConn, "Conti_For")

        ' The second constructor repeats these defaults after calling this one.
        LoadDefaultValue = True
        DefaultValues("Parametro") = 0
        DefaultValues("Decimali") = -1
        DefaultValues("DecimaliSD") = -1
        DefaultValues("Escludi") = "F"
        DefaultValues("Somma") = "+"
        DefaultValues("CodStile") = 0
        DefaultValues("Rettifiche") = "F"
        DefaultValues("VediInConsolid") = "F"
        DefaultValues("NaturaConto") = "C"

    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodTraduzione As Integer)
        ' Runs the first constructor for the helper tables and defaults, then replaces its query,
        ' key and field lists.
        Me.New(DataAdapterConn, Name)
        ' The ? placeholder is filled from Param(0) below. Because the filter sits inside the
        ' subquery, accounts with no translation in that code still appear, with Descrizione and
        ' ThereIsTrad coming back DBNull.
        MyBase.FromString = "(((StruttureRighe SR LEFT OUTER JOIN " &
                     "(SELECT * FROM StruttureRigheTrad WHERE CodTraduzione=?) SRT" &
                     " ON (SR.Codice=SRT.Codice AND SR.Conto=SRT.Conto AND SR.SottoConto=SRT.SottoConto))" &
                     " LEFT OUTER JOIN" &
                     " (SELECT * FROM StruttureRigheForm WHERE Tipo=1) SRF" &
                     " ON (SR.Codice=SRF.Codice AND SR.Conto=SRF.Conto AND SR.SottoConto=SRF.SottoConto))" &
                     " LEFT OUTER JOIN" &
                     " (SELECT * FROM StruttureRigheForm WHERE Tipo=2) SRFP" &
                     " ON (SR.Codice=SRFP.Codice AND SR.Conto=SRFP.Conto AND SR.SottoConto=SRFP.SottoConto))" &
                     " LEFT OUTER JOIN ParametriVociConto PVC ON (PVC.Tipo=1 AND SR.Parametro=PVC.CodiceDb)"
        ' With translations limited to one code, CodTraduzione is dropped from the key.
        KeyFieldsList = "Codice,Conto,Sottoconto"
        OrderFieldsList = "Codice,Conto,Sottoconto"
        FieldsNameList = "SR.Codice AS Codice,SR.Conto AS Conto,SR.Sottoconto AS Sottoconto,CodTraduzione,NaturaConto,TipoConto,Parametro,Escludi,Rettifiche,Somma,ColonnaStampa,CodStile,ContoEsterno,Decimali,DecimaliSD,SRT.Descrizione AS Descrizione,SRF.Formula AS Formula,SRFP.Formula AS FormulaPer,GruppoStampa,VediInConsolid,PVC.Categoria AS Categoria,SRT.Codice AS ThereIsTrad,SRF.Codice AS ThereIsFor,SRFP.Codice AS ThereIsForP"
        Param(0) = CodTraduzione
        ' Kept so that Update writes new translations under the same code the grid was read with.
        prvCodTraduzione = CodTraduzione
        LoadDefaultValue = True
        DefaultValues("Parametro") = 0
        DefaultValues("Decimali") = -1
        DefaultValues("DecimaliSD") = -1
        DefaultValues("Escludi") = "F"
        DefaultValues("Somma") = "+"
        DefaultValues("CodStile") = 0
        DefaultValues("Rettifiche") = "F"
        DefaultValues("VediInConsolid") = "F"
        DefaultValues("NaturaConto") = "C"

    End Sub

    ''' <summary>
    ''' Exposes the assembled join text read-only to callers of this class.
    ''' </summary>
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Writes pending grid changes back row by row rather than through an adapter, since one grid
    ''' row spans a StruttureRighe record, a translation and two formula records. Each processed row
    ''' gets AcceptChanges, so a second call finds nothing left to write for it.
    ''' </summary>
    Public Overrides Function Update()
        Dim wrkC As AppDbTable
        Dim i As Integer
        Dim wRows As DataRow()

        ' Set once, before any Param is assigned. From then on the helpers run only through
        ' ExecDirectCommand, with values copied from the grid.
        wStruttureRighe.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        wStruttureRigheTrad.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        wStruttureRigheForm.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        ' Modified rows come first. Params 0-15 carry the new values and 16-18 the original key,
        ' so a row whose Codice, Conto or Sottoconto was edited still updates the record it was
        ' read from.
        wRows = SelectRowChanged(DataRowState.Modified)
        For i = 0 To wRows.GetUpperBound(0)
            wStruttureRighe.Param(0) = wRows(i).Item("Codice")
            wStruttureRighe.Param(1) = wRows(i).Item("Conto")
            wStruttureRighe.Param(2) = wRows(i).Item("SottoConto")
            wStruttureRighe.Param(3) = wRows(i).Item("NaturaConto")
            wStruttureRighe.Param(4) = wRows(i).Item("TipoConto")
            wStruttureRighe.Param(5) = wRows(i).Item("Parametro")
            wStruttureRighe.Param(6) = wRows(i).Item("Escludi")
            wStruttureRighe.Param(7) = wRows(i).Item("Rettifiche")
            wStruttureRighe.Param(8) = wRows(i).Item("Somma")
            wStruttureRighe.Param(9) = wRows(i).Item("CodStile")
            wStruttureRighe.Param(10) = wRows(i).Item("ContoEsterno")
            wStruttureRighe.Param(11) = wRows(i).Item("Decimali")
            wStruttureRighe.Param(12) = wRows(i).Item("DecimaliSD")
            wStruttureRighe.Param(13) = wRows(i).Item("ColonnaStampa")
            wStruttureRighe.Param(14) = wRows(i).Item("GruppoStampa")
            wStruttureRighe.Param(15) = wRows(i).Item("VediInConsolid")
            wStruttureRighe.Param(16) = wRows(i).Item("Codice", DataRowVersion.Original)
            wStruttureRighe.Param(17) = wRows(i).Item("Conto", DataRowVersion.Original)
            wStruttureRighe.Param(18) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            wStruttureRighe.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)

            ' StruttureRigheTrad
            wStruttureRigheTrad.Param(0) = wRows(i).Item("Codice")
            wStruttureRigheTrad.Param(1) = wRows(i).Item("Conto")
            wStruttureRigheTrad.Param(2) = wRows(i).Item("SottoConto")
            wStruttureRigheTrad.Param(3) = IIf(wRows(i).Item("ThereIsTrad") Is DBNull.Value, prvCodTraduzione, wRows(i).Item("CodTraduzione", DataRowVersion.Original))
            wStruttureRigheTrad.Param(4) = wRows(i).Item("Descrizione")
            wStruttureRigheTrad.Param(5) = wRows(i).Item("Codice", DataRowVersion.Original)
            wStruttureRigheTrad.Param(6) = wRows(i).Item("Conto", DataRowVersion.Original)
            wStruttureRigheTrad.Param(7) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            ' A new translation is written with prvCodTraduzione; an existing one keeps the
            ' CodTraduzione the row was loaded with, which the match uses too.
            wStruttureRigheTrad.Param(8) = wRows(i).Item("CodTraduzione", DataRowVersion.Original)
            ' DBNull.ToString gives an empty string, so a null Descrizione counts as blank. No
            ' translation plus blank text writes nothing; no translation plus text inserts; an
            ' existing one plus blank text deletes; an existing one plus text updates.
            If wRows(i).Item("ThereIsTrad") Is DBNull.Value Then
                If wRows(i).Item("Descrizione").ToString.Trim(" ") <> "" Then
                    wStruttureRigheTrad.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    ' ATTENZIONE NON VIENE FATTA LA LETTURA A CAMPI DOPO!!!!
                    wRows(i).Item("ThereIsTrad") = prvCodTraduzione
                    ' These marker edits make a later Update treat the row as already having a
                    ' translation. Any non-null ThereIsTrad would do, since only DBNull is tested.
                    wRows(i).Item("CodTraduzione") = prvCodTraduzione
                End If
            Else
                If wRows(i).Item("Descrizione").ToString.Trim(" ") = "" Then
                    wStruttureRigheTrad.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                    ' ATTENZIONE NON VIENE FATTA LA LETTURA A CAMPI DOPO!!!!
                    wRows(i).Item("ThereIsTrad") = DBNull.Value
                Else
                    wStruttureRigheTrad.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                End If
            End If

            ' StruttureRigheForm
            wStruttureRigheForm.Param(0) = wRows(i).Item("Codice")
            wStruttureRigheForm.Param(1) = wRows(i).Item("Conto")
            wStruttureRigheForm.Param(2) = wRows(i).Item("SottoConto")
            ' Param 3 is the new Tipo and Param 8 the original one. Both are 1 here, so the Tipo=1
            ' formula record is found by its original key and type and keeps that type.
            wStruttureRigheForm.Param(3) = 1
            wStruttureRigheForm.Param(4) = wRows(i).Item("Formula")
            wStruttureRigheForm.Param(5) = wRows(i).Item("Codice", DataRowVersion.Original)
            wStruttureRigheForm.Param(6) = wRows(i).Item("Conto", DataRowVersion.Original)
            wStruttureRigheForm.Param(7) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            wStruttureRigheForm.Param(8) = 1

            ' Same choice as for the translation, driven by ThereIsFor and the Formula text. For
            ' example, a row read with a formula whose Formula is set to " " trims to "", so the
            ' record is deleted and ThereIsFor is reset to DBNull.
            If wRows(i).Item("ThereIsFor") Is DBNull.Value Then
                If wRows(i).Item("Formula").ToString.Trim(" ") <> "" Then
                    wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    ' ATTENZIONE NON VIENE FATTA LA LETTURA A CAMPI DOPO!!!!
                    wRows(i).Item("ThereIsFor") = wRows(i).Item("Codice")
                End If
            Else
                If wRows(i).Item("Formula").ToString.Trim(" ") = "" Then
                    wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                    ' ATTENZIONE NON VIENE FATTA LA LETTURA A CAMPI DOPO!!!!
                    wRows(i).Item("ThereIsFor") = DBNull.Value
                Else
                    wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                End If
            End If

            ' StruttureRigheForm
            wStruttureRigheForm.Param(0) = wRows(i).Item("Codice")
            wStruttureRigheForm.Param(1) = wRows(i).Item("Conto")
            wStruttureRigheForm.Param(2) = wRows(i).Item("SottoConto")
            wStruttureRigheForm.Param(3) = 2
            wStruttureRigheForm.Param(4) = wRows(i).Item("FormulaPer")
            wStruttureRigheForm.Param(5) = wRows(i).Item("Codice", DataRowVersion.Original)
            wStruttureRigheForm.Param(6) = wRows(i).Item("Conto", DataRowVersion.Original)
            wStruttureRigheForm.Param(7) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            wStruttureRigheForm.Param(8) = 2

            If wRows(i).Item("ThereIsForP") Is DBNull.Value Then
                If wRows(i).Item("FormulaPer").ToString.Trim(" ") <> "" Then
                    wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                    ' ATTENZIONE NON VIENE FATTA LA LETTURA A CAMPI DOPO!!!!
                    wRows(i).Item("ThereIsForP") = wRows(i).Item("Codice")
                End If
            Else
                If wRows(i).Item("FormulaPer").ToString.Trim(" ") = "" Then
                    wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
                    ' ATTENZIONE NON VIENE FATTA LA LETTURA A CAMPI DOPO!!!!
                    wRows(i).Item("ThereIsForP") = DBNull.Value
                Else
                    wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_UPDATE)
                End If
            End If
            ' Accepting here folds the marker edits into the row's original values and keeps the
            ' row out of the Deleted and Added selections below.
            wRows(i).AcceptChanges()
        Next

        ' Deleted rows expose only their Original version, so every value below is read with
        ' DataRowVersion.Original. Translations and formulas are removed before the StruttureRighe
        ' record they join to.
        wRows = SelectRowChanged(DataRowState.Deleted)
        For i = 0 To wRows.GetUpperBound(0)

            ' Cancello le traduzioni e le formule delle strutture
            wStruttureRigheTrad.Param(0) = wRows(i).Item("Codice", DataRowVersion.Original)
            wStruttureRigheTrad.Param(1) = wRows(i).Item("Conto", DataRowVersion.Original)
            wStruttureRigheTrad.Param(2) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            wStruttureRigheTrad.Param(3) = wRows(i).Item("CodTraduzione", DataRowVersion.Original)
            wStruttureRigheTrad.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            ' Besides deleting the translation under the code the row was read with, this passes
            ' only the key to DeleteTrad, with Codice converted to Integer and Conto and
            ' Sottoconto to String.
            wStruttureRigheTrad.DeleteTrad(CInt(wRows(i).Item("Codice", DataRowVersion.Original)),
                                           CStr(wRows(i).Item("Conto", DataRowVersion.Original)), CStr(wRows(i).Item("SottoConto", DataRowVersion.Original)))

            wStruttureRigheForm.Param(0) = wRows(i).Item("Codice", DataRowVersion.Original)
            wStruttureRigheForm.Param(1) = wRows(i).Item("Conto", DataRowVersion.Original)
            wStruttureRigheForm.Param(2) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            ' Both formula types are deleted without testing ThereIsFor or ThereIsForP, reusing
            ' the same helper with Tipo 1 and then Tipo 2.
            wStruttureRigheForm.Param(3) = 1
            wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)
            wStruttureRigheForm.Param(0) = wRows(i).Item("Codice", DataRowVersion.Original)
            wStruttureRigheForm.Param(1) = wRows(i).Item("Conto", DataRowVersion.Original)
            wStruttureRigheForm.Param(2) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            wStruttureRigheForm.Param(3) = 2
            wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_DELETE)

            ' The main record goes last, matched by its original key through the base table type.
            wrkC = wStruttureRighe
            wrkC.Param(0) = wRows(i).Item("Codice", DataRowVersion.Original)
            wrkC.Param(1) = wRows(i).Item("Conto", DataRowVersion.Original)
            wrkC.Param(2) = wRows(i).Item("SottoConto", DataRowVersion.Original)
            wrkC.ExecDirectCommand(AvaiableOperationType.DB_DELETE)

            wRows(i).AcceptChanges()
        Next

        ' For added rows, the StruttureRighe insert uses params 0-15 only, since there is no
        ' earlier key to match.
        wRows = SelectRowChanged(DataRowState.Added)
        For i = 0 To wRows.GetUpperBound(0)
            wStruttureRighe.Param(0) = wRows(i).Item("Codice")
            wStruttureRighe.Param(1) = wRows(i).Item("Conto")
            wStruttureRighe.Param(2) = wRows(i).Item("SottoConto")
            wStruttureRighe.Param(3) = wRows(i).Item("NaturaConto")
            wStruttureRighe.Param(4) = wRows(i).Item("TipoConto")
            wStruttureRighe.Param(5) = wRows(i).Item("Parametro")
            wStruttureRighe.Param(6) = wRows(i).Item("Escludi")
            wStruttureRighe.Param(7) = wRows(i).Item("Rettifiche")
            wStruttureRighe.Param(8) = wRows(i).Item("Somma")
            wStruttureRighe.Param(9) = wRows(i).Item("CodStile")
            wStruttureRighe.Param(10) = wRows(i).Item("ContoEsterno")
            wStruttureRighe.Param(11) = wRows(i).Item("Decimali")
            wStruttureRighe.Param(12) = wRows(i).Item("DecimaliSD")
            wStruttureRighe.Param(13) = wRows(i).Item("ColonnaStampa")
            wStruttureRighe.Param(14) = wRows(i).Item("GruppoStampa")
            wStruttureRighe.Param(15) = wRows(i).Item("VediInConsolid")
            wStruttureRighe.ExecDirectCommand(AvaiableOperationType.DB_INSERT)

            ' StruttureRigheTrad
            If wRows(i).Item("Descrizione").ToString.Trim(" ") <> "" Then
                wStruttureRigheTrad.Param(0) = wRows(i).Item("Codice")
                wStruttureRigheTrad.Param(1) = wRows(i).Item("Conto")
                wStruttureRigheTrad.Param(2) = wRows(i).Item("SottoConto")
                ' New translations always take prvCodTraduzione, which is 0 when the two-argument
                ' constructor built this table.
                wStruttureRigheTrad.Param(3) = prvCodTraduzione
                wStruttureRigheTrad.Param(4) = wRows(i).Item("Descrizione")
                wStruttureRigheTrad.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                wRows(i).Item("ThereIsTrad") = wRows(i).Item("Codice")
                wRows(i).Item("CodTraduzione") = prvCodTraduzione
            End If

            ' StruttureRigheForm
            If wRows(i).Item("Formula").ToString.Trim(" ") <> "" Then
                wStruttureRigheForm.Param(0) = wRows(i).Item("Codice")
                wStruttureRigheForm.Param(1) = wRows(i).Item("Conto")
                wStruttureRigheForm.Param(2) = wRows(i).Item("SottoConto")
                wStruttureRigheForm.Param(3) = 1
                wStruttureRigheForm.Param(4) = wRows(i).Item("Formula")
                wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                wRows(i).Item("ThereIsFor") = wRows(i).Item("Codice")
            End If

            ' Same rule for FormulaPer with Tipo 2. The ThereIsForP marker takes Codice, so later
            ' edits to this row update or delete that record.
            If wRows(i).Item("FormulaPer").ToString.Trim(" ") <> "" Then
                wStruttureRigheForm.Param(0) = wRows(i).Item("Codice")
                wStruttureRigheForm.Param(1) = wRows(i).Item("Conto")
                wStruttureRigheForm.Param(2) = wRows(i).Item("SottoConto")
                wStruttureRigheForm.Param(3) = 2
                wStruttureRigheForm.Param(4) = wRows(i).Item("FormulaPer")
                wStruttureRigheForm.ExecDirectCommand(AvaiableOperationType.DB_INSERT)
                wRows(i).Item("ThereIsForP") = wRows(i).Item("Codice")
            End If

            ' After acceptance the markers and CodTraduzione count as original values, which the
            ' modified-row pass reads on the next Update.
            wRows(i).AcceptChanges()
        Next
    End Function
    ''' <summary>
    ''' The result is set through the function name: True with ErrorCode 0 lets the row pass, False
    ''' with ErrorCode 1 rejects it.
    ''' </summary>
    Public Overrides Function Validating()
        ' OrElse stops before Item is read, so a missing, deleted or detached row never has its current
        ' Sottoconto read, which ADO.NET would refuse for a deleted row. With ContiDataTable
        ' False, a live row is rejected with ErrorCode 1 only when Sottoconto is exactly "000".
        If (ContiDataTable OrElse GetCurrentRow Is Nothing OrElse GetCurrentRow.RowState = DataRowState.Deleted OrElse GetCurrentRow.RowState = DataRowState.Detached) OrElse
           Item("Sottoconto") <> "000" Then
            Validating = True
            ErrorCode = 0
        Else
            Validating = False
            ErrorCode = 1
        End If
    End Function
End Class
End Namespace
