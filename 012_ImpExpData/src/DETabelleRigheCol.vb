Option Strict Off
Option Explicit On 

Imports System.Windows.Forms
Imports AppDBBaseClass

''' <summary>
''' Column-definition table that adds a computed DescCol holding each column's spreadsheet-style
''' label. Saving goes through a second TabelleRigheCol over the same connection and table.
''' </summary>
Public Class DETabelleRigheCol
    Inherits TabelleRigheCol

    Dim prvTabelleRigheCol As TabelleRigheCol
    Dim IsChanging As Boolean = False

    Enum TipoVisibilita As Integer
        Sempre = 1
        NonInStampa = 2
        NonInStampaSeZero = 3
    End Enum

    Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Tipo As Tipo)
        MyBase.New(DataAdapterConn, Name, Tipo)
        fieldsnameList = "Codice,Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento"
        prvTabelleRigheCol = New TabelleRigheCol(DataAdapterConn, Name, Tipo)
        prvTabelleRigheCol.FieldsNameList = "Codice,Tipo,Posizione,CodStile,Dimensione,NumeroDecimali,Sezione,TipoVisibilita,TipoContenuto,IndiceOrdinamento,AppCambioRidDec,Bordo,Allineamento"
        dt = MyBase.GetIntDataTable
    End Sub

    Public Overrides Function GetTable()
        ' DescCol is added before the base load so that loaded rows already get a label
        ' through RowChanged. Adding the column a second time throws, so call this once per
        ' instance.
        dt.Columns.Add("DescCol", GetType(String))
        MyBase.GetTable()
    End Function

    Public Overrides Function Update()
        ' Moved rows are sent first, highest position first, so that each lands on a key already
        ' freed; then the new rows; the last pass sends the deletions and accepts every change.
        prvTabelleRigheCol.UpdateDesc(GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_UPDATE)
        'se avessimo dat BindingSource allora ci basterebbe un solo Update di prvTR che Salverebbe le modifiche
        prvTabelleRigheCol.Update(GetIntDataTable, False, AppDb.AppDbTable.AvaiableOperationType.DB_INSERT)
        prvTabelleRigheCol.Update(GetIntDataTable, True, AppDb.AppDbTable.AvaiableOperationType.DB_DELETE)
    End Function

    Private WithEvents dt As System.Data.DataTable
    Private Sub dt_RowChanged(sender As Object, e As System.Data.DataRowChangeEventArgs) Handles dt.RowChanged
        'NB solo su tabella con drs qui non ci entra mai se rowstate = detached!
        If Not IsChanging And (e.Action = Data.DataRowAction.Add Or e.Action = Data.DataRowAction.Change Or e.Action = Data.DataRowAction.Rollback) Then
            ' Writing DescCol raises RowChanged again with Action Change. The flag stops that
            ' nested call from recursing.
            IsChanging = True
            Try
                e.Row("DescCol") = CalcColLabelFromNumber(CType(e.Row("Posizione"), Integer))
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            ' Reset outside the Try, because the Catch swallows the error and the flag must
            ' not stay set.
            IsChanging = False
        End If
    End Sub

    ''' <summary>
    ''' Turns a 1-based position into a letter label: 1 is A, 26 is Z, 27 is AA, 28 is AB, 702
    ''' is ZZ and 703 is AAA. An input of 0 gives "@".
    ''' </summary>
    Function CalcColLabelFromNumber(ByVal Number As Integer) As String
        Dim ColLabel As String
        Dim ModVal As Integer
        'alla quarta serie di 26 passo sopra a ZZZ
        Number -= 1
        Do
            ModVal = (Number Mod 26)
            ColLabel = Chr(ModVal + Asc("A")) & ColLabel
            ' Subtracting 1 after the division is what makes AA follow Z, since no digit
            ' stands for zero.
            Number = Fix(Number / 26) - 1
        Loop While Number >= 0
        Return ColLabel
    End Function


    ''' <summary>
    ''' The new row is detached and holds a copy of the current row's values. The caller must
    ''' add it to the table.
    ''' </summary>
    Function CloneRow() As DataRow
        Dim NewRow As DataRow
        NewRow = GetIntDataTable.NewRow
        NewRow.ItemArray = GetCurrentRow.ItemArray
        Return NewRow
    End Function
End Class
