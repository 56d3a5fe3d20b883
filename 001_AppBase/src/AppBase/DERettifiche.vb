' Two AppDbTable subclasses are defined here. DERettifiche reads StruttureRighe rows left-joined
' to their description (StruttureRigheTrad), formula (StruttureRigheForm) and parameter category
' (ParametriVociConto). Its Update writes every edited, deleted or added row back through three
' helper table objects, using direct commands on the same connection. The joined ThereIsTrad and
' ThereIsFor columns tell Update whether a description or formula row already exists, and that
' decides between insert, update and delete. DERettificheIntercompany reads the lines of one
' balance whose enabled header has Tipo 100 or 101.
Imports AppDb
Imports AppDBBaseClass
Imports System

Namespace AppBase
  Public Class DERettifiche
    Inherits AppDbTable

    ''' <summary>
    ''' The three helper tables share the constructor's connection. They receive values only through
    ''' their Param slots, which Update fills before each ExecDirectCommand.
    ''' </summary>
    Private wStruttureRighe As AppDBBaseClass.StruttureRighe
    Private wStruttureRigheTrad As AppDBBaseClass.StruttureRigheTrad
    Private wStruttureRigheForm As StruttureRigheForm
    Private wUpdSR As AppDbCommand
    ''' <summary>
    ''' Stays 0 when the two-argument constructor is used. Update writes it as CodTraduzione into
    ''' every description row it inserts or updates.
    ''' </summary>
    Private prvCodTraduzione As Integer = 0

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
      MyBase.New(DataAdapterConn, Name)
      ' Left outer joins keep each StruttureRighe row even when it has no description or formula.
      ' ParametriVociConto is matched only for Tipo=1.
      MyBase.FromString = "((StruttureRighe SR LEFT OUTER JOIN StruttureRigheTrad SRT ON (SR.Codice=SRT.Codice AND SR.Conto=SRT.Conto AND SR.SottoConto=SRT.SottoConto)) LEFT OUTER JOIN StruttureRigheForm SRF ON (SR.Codice=SRF.Codice AND SR.Conto=SRF.Conto AND SR.SottoConto=SRF.SottoConto)) LEFT OUTER JOIN ParametriVociConto PVC ON (PVC.Tipo=1 AND SR.Parametro=PVC.CodiceDb)"
      MyBase.KeyFieldsList = "Codice,Conto,Sottoconto,CodTraduzione"
      ' ThereIsTrad and ThereIsFor expose the joined tables' Codice, so they are DBNull exactly
      ' when no description or formula row matched. Update relies on this.
      MyBase.FieldsNameList = "SR.Codice AS Codice,SR.Conto AS Conto,SR.Sottoconto AS Sottoconto,CodTraduzione,TipoConto,Parametro,Escludi,Rettifiche,Somma,ColonnaStampa,CodStile,ContoEsterno,Decimali,SRT.Descrizione AS Descrizione,Formula,GruppoStampa,PVC.Categoria AS Categoria,SRT.Codice AS ThereIsTrad,SRF.Codice AS ThereIsFor"
      wStruttureRighe = New AppDBBaseClass.StruttureRighe(DataAdapterConn, "Conti_Int")
      wStruttureRigheTrad = New AppDBBaseClass.StruttureRigheTrad(DataAdapterConn, "Conti_Trad")
      wStruttureRigheForm = New StruttureRigheForm(DataAdapterConn, "Conti_For")
    End Sub


    ''' <summary>
    ''' Runs the first constructor, then narrows the description join to one translation code
    ''' through a subquery with a ? placeholder.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal CodTraduzione As Integer)
      Me.New(DataAdapterConn, Name)
      MyBase.FromString = "((StruttureRighe SR LEFT OUTER JOIN (SELECT * FROM StruttureRigheTrad WHERE CodTraduzione=?) SRT ON (SR.Codice=SRT.Codice AND SR.Conto=SRT.Conto AND SR.SottoConto=SRT.SottoConto)) LEFT OUTER JOIN StruttureRigheForm SRF ON (SR.Codice=SRF.Codice AND SR.Conto=SRF.Conto AND SR.SottoConto=SRF.SottoConto)) LEFT OUTER JOIN ParametriVociConto PVC ON (PVC.Tipo=1 AND SR.Parametro=PVC.CodiceDb)"
      MyBase.FieldsNameList = "SR.Codice AS Codice,SR.Conto AS Conto,SR.Sottoconto AS Sottoconto,CodTraduzione,TipoConto,Parametro,Escludi,Rettifiche,Somma,ColonnaStampa,CodStile,ContoEsterno,Decimali,SRT.Descrizione AS Descrizione,Formula,GruppoStampa,PVC.Categoria AS Categoria,SRT.Codice AS ThereIsTrad,SRF.Codice AS ThereIsFor"
      ' Binds the single ? in the subquery above. The same code is kept in prvCodTraduzione for
      ' writes.
      Param(0) = CodTraduzione
      prvCodTraduzione = CodTraduzione
    End Sub

    Public ReadOnly Property FromString() As String
      Get
        Return MyBase.FromString
      End Get
    End Property

    ''' <summary>
    ''' Saves pending changes in a fixed order: Modified rows, then Deleted, then Added. Each row
    ''' gets AcceptChanges after its writes, so the next SelectRowChanged call no longer returns it.
    ''' No value is assigned, so the function returns Nothing.
    ''' </summary>
    Public Overrides Function Update() As Object
      Dim Row() As DataRow, i As Integer

      ' Set on all three helpers before any of the loops below fill their Param slots and run
      ' ExecDirectCommand.
      wStruttureRighe.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
      wStruttureRigheTrad.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
      wStruttureRigheForm.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
      Row = MyBase.SelectRowChanged(DataRowState.Modified)
      For i = 0 To Row.GetUpperBound(0)
        wStruttureRighe.Param(0) = Row(i)("Codice")
        wStruttureRighe.Param(1) = Row(i)("Conto")
        wStruttureRighe.Param(2) = Row(i)("SottoConto")
        wStruttureRighe.Param(3) = Row(i)("TipoConto")
        wStruttureRighe.Param(4) = Row(i)("Parametro")
        wStruttureRighe.Param(5) = Row(i)("Escludi")
        wStruttureRighe.Param(6) = Row(i)("Rettifiche")
        wStruttureRighe.Param(7) = Row(i)("Somma")
        wStruttureRighe.Param(8) = Row(i)("CodStile")
        wStruttureRighe.Param(9) = Row(i)("ContoEsterno")
        wStruttureRighe.Param(10) = Row(i)("Decimali")
        wStruttureRighe.Param(11) = Row(i)("ColonnaStampa")
        wStruttureRighe.Param(12) = Row(i)("GruppoStampa")
        ' Slots 13–15 carry the original key so the UPDATE still finds a row whose key was edited.
        ' For example, if Conto changed from 10 to 12, the new values are written where Conto is
        ' 10.
        wStruttureRighe.Param(13) = Row(i)("Codice", DataRowVersion.Original)
        wStruttureRighe.Param(14) = Row(i)("Conto", DataRowVersion.Original)
        wStruttureRighe.Param(15) = Row(i)("SottoConto", DataRowVersion.Original)
        wStruttureRighe.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_UPDATE)

        wStruttureRigheTrad.Param(0) = Row(i)("Codice")
        wStruttureRigheTrad.Param(1) = Row(i)("Conto")
        wStruttureRigheTrad.Param(2) = Row(i)("SottoConto")
        wStruttureRigheTrad.Param(3) = prvCodTraduzione
        wStruttureRigheTrad.Param(4) = Row(i)("Descrizione")
        wStruttureRigheTrad.Param(5) = Row(i)("Codice", DataRowVersion.Original)
        wStruttureRigheTrad.Param(6) = Row(i)("Conto", DataRowVersion.Original)
        wStruttureRigheTrad.Param(7) = Row(i)("SottoConto", DataRowVersion.Original)
        ' The original CodTraduzione comes from the joined description row. With the two-argument
        ' constructor it can be a code other than prvCodTraduzione.
        wStruttureRigheTrad.Param(8) = Row(i)("CodTraduzione", DataRowVersion.Original)
        ' Four cases. With no description row, a non-blank text inserts one. With an existing row,
        ' blank text deletes it and non-blank text updates it. With no row and blank text, nothing
        ' is written. Only spaces count as blank here.
        If Row(i)("ThereIsTrad") Is DBNull.Value Then
          If Row(i)("Descrizione").ToString.Trim(" "c) <> "" Then
            wStruttureRigheTrad.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_INSERT)
            ' Filling the flag makes a later Update on the same row take the update or delete path
            ' instead of inserting again. Only its null-ness is ever read.
            Row(i)("ThereIsTrad") = prvCodTraduzione
            Row(i)("CodTraduzione") = prvCodTraduzione
          End If
        Else
          If Row(i)("Descrizione").ToString.Trim(" "c) = "" Then
            wStruttureRigheTrad.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            ' Clearing the flag lets a new description typed later be inserted rather than
            ' updated.
            Row(i)("ThereIsTrad") = DBNull.Value
          Else
            wStruttureRigheTrad.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_UPDATE)
          End If
        End If

        wStruttureRigheForm.Param(0) = Row(i)("Codice")
        wStruttureRigheForm.Param(1) = Row(i)("Conto")
        wStruttureRigheForm.Param(2) = Row(i)("SottoConto")
        wStruttureRigheForm.Param(3) = Row(i)("Formula")
        wStruttureRigheForm.Param(4) = Row(i)("Codice", DataRowVersion.Original)
        wStruttureRigheForm.Param(5) = Row(i)("Conto", DataRowVersion.Original)
        wStruttureRigheForm.Param(6) = Row(i)("SottoConto", DataRowVersion.Original)
        ' Formula rows follow the same four-way rule as descriptions, keyed only by Codice, Conto
        ' and SottoConto.
        If Row(i)("ThereIsFor") Is DBNull.Value Then
          If Row(i)("Formula").ToString.Trim(" "c) <> "" Then
            wStruttureRigheForm.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_INSERT)
            Row(i)("ThereIsFor") = Row(i)("Codice")
          End If
        Else
          If Row(i)("Formula").ToString.Trim(" "c) = "" Then
            wStruttureRigheForm.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)
            Row(i)("ThereIsFor") = DBNull.Value
          Else
            wStruttureRigheForm.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_UPDATE)
          End If
        End If
        ' Accepting here also commits the flag changes made above, so they persist in the
        ' in-memory row.
        Row(i).AcceptChanges()
      Next

      ' A deleted DataRow only exposes its Original version, so every parameter reads Original.
      ' The description and formula rows are removed before the base StruttureRighe row.
      Row = MyBase.SelectRowChanged(DataRowState.Deleted)
      For i = 0 To Row.GetUpperBound(0)
        wStruttureRigheTrad.Param(0) = Row(i)("Codice", DataRowVersion.Original)
        wStruttureRigheTrad.Param(1) = Row(i)("Conto", DataRowVersion.Original)
        wStruttureRigheTrad.Param(2) = Row(i)("SottoConto", DataRowVersion.Original)
        wStruttureRigheTrad.Param(3) = Row(i)("CodTraduzione", DataRowVersion.Original)
        wStruttureRigheTrad.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)

        wStruttureRigheForm.Param(0) = Row(i)("Codice", DataRowVersion.Original)
        wStruttureRigheForm.Param(1) = Row(i)("Conto", DataRowVersion.Original)
        wStruttureRigheForm.Param(2) = Row(i)("SottoConto", DataRowVersion.Original)
        wStruttureRigheForm.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)

        wStruttureRighe.Param(0) = Row(i)("Codice", DataRowVersion.Original)
        wStruttureRighe.Param(1) = Row(i)("Conto", DataRowVersion.Original)
        wStruttureRighe.Param(2) = Row(i)("SottoConto", DataRowVersion.Original)
        wStruttureRighe.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_DELETE)

        ' AcceptChanges on a deleted row removes it from the DataTable.
        Row(i).AcceptChanges()
      Next

      ' Added rows have no Original version, so only current values are used. The base row is
      ' always inserted; description and formula rows are inserted only when their text is
      ' non-blank.
      Row = MyBase.SelectRowChanged(DataRowState.Added)
      For i = 0 To Row.GetUpperBound(0)
        wStruttureRighe.Param(0) = Row(i)("Codice")
        wStruttureRighe.Param(1) = Row(i)("Conto")
        wStruttureRighe.Param(2) = Row(i)("SottoConto")
        wStruttureRighe.Param(3) = Row(i)("TipoConto")
        wStruttureRighe.Param(4) = Row(i)("Parametro")
        wStruttureRighe.Param(5) = Row(i)("Escludi")
        wStruttureRighe.Param(6) = Row(i)("Rettifiche")
        wStruttureRighe.Param(7) = Row(i)("Somma")
        wStruttureRighe.Param(8) = Row(i)("CodStile")
        wStruttureRighe.Param(9) = Row(i)("ContoEsterno")
        wStruttureRighe.Param(10) = Row(i)("Decimali")
        wStruttureRighe.Param(11) = Row(i)("ColonnaStampa")
        wStruttureRighe.Param(12) = Row(i)("GruppoStampa")
        wStruttureRighe.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_INSERT)

        If Row(i)("Descrizione").ToString.Trim(" "c) <> "" Then
          wStruttureRigheTrad.Param(0) = Row(i)("Codice")
          wStruttureRigheTrad.Param(1) = Row(i)("Conto")
          wStruttureRigheTrad.Param(2) = Row(i)("SottoConto")
          wStruttureRigheTrad.Param(3) = prvCodTraduzione
          wStruttureRigheTrad.Param(4) = Row(i)("Descrizione")
          wStruttureRigheTrad.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_INSERT)
          ' Here the flag gets Codice instead of the translation code. Either value is just
          ' non-null, which is all the Modified path checks.
          Row(i)("ThereIsTrad") = Row(i)("Codice")
          Row(i)("CodTraduzione") = prvCodTraduzione
        End If

        If Row(i)("Formula").ToString.Trim(" "c) <> "" Then
          wStruttureRigheForm.Param(0) = Row(i)("Codice")
          wStruttureRigheForm.Param(1) = Row(i)("Conto")
          wStruttureRigheForm.Param(2) = Row(i)("SottoConto")
          wStruttureRigheForm.Param(3) = Row(i)("Formula")
          wStruttureRigheForm.ExecDirectCommand(AppDbTable.AvaiableOperationType.DB_INSERT)
          Row(i)("ThereIsFor") = Row(i)("Codice")
        End If
        Row(i).AcceptChanges()
      Next

    End Function

  End Class
End Namespace


Namespace AppBase
''' <summary>
''' Read-only view of adjustment lines (RettificheRighe) filtered by a balance id given at
''' construction.
''' </summary>
Public Class DERettificheIntercompany
    Inherits AppDbTable

    Private prvCmdSQL As AppDbCommand

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
      MyBase.New(DataAdapterConn, Name)

      ' The inner join drops any line whose BilancioID and Numero have no matching header.
      MyBase.FromString = "RettificheRighe INNER JOIN RettificheTeste ON RettificheRighe.BilancioID = RettificheTeste.BilancioID AND RettificheRighe.Numero = RettificheTeste.Numero"

      MyBase.KeyFieldsList = "RettificheRighe.Codice"
      MyBase.FieldsNameList = "RettificheRighe.Conto,RettificheRighe.Sottoconto,RettificheRighe.TipoConto,RettificheRighe.Dare,RettificheRighe.Avere,RettificheRighe.CodAziendaA"

      ' Keeps only enabled headers (Abilita = 'T') of Tipo 100 or 101 in the chosen balance. The ?
      ' is bound by Param(0) below.
      MyBase.WhereString = "RettificheTeste.BilancioID = ? AND (RettificheTeste.Tipo = 100 OR RettificheTeste.Tipo = 101) AND RettificheTeste.Abilita = 'T'"

      Param(0) = BilancioID

      prvCmdSQL = New AppDbCommand(DataAdapterConn.ProviderType)
      prvCmdSQL.Connection = DataAdapterConn

    End Sub


    ''' <summary>
    ''' Returns the base class's internal DataTable, loaded with the FROM, WHERE and field lists set
    ''' in the constructor.
    ''' </summary>
    Public Function GetDataTable() As DataTable
      GetDataTable = MyBase.GetIntDataTable
    End Function


  End Class
End Namespace
