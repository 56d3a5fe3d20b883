' Wraps the Attributi table on the appdbtable base. The constructor sets the source table, the key
' columns and default-value loading. GetTable loads the rows and then adds a uniqueness rule on
' CodInterno. Validating checks the current row before it is saved, and GetDataTable hands the
' loaded rows to callers.
Imports AppDb
Imports System.Data.OleDb

Public Class Attributi
   Inherits appdbtable

   Public Sub New(ByRef DataAdapterConn As AppDBConnection, ByVal Name As String)
      Call MyBase.New(DataAdapterConn, Name)
      FromString = "Attributi"
      KeyFieldsList = "Codice,CodInterno,Descrizione"
      LoadDefaultValue = True
   End Sub

   Public Overrides Function GetTable()
      MyBase.GetTable()
      ' The constraint is added after MyBase.GetTable so the CodInterno column already exists;
      ' from then on, two rows with the same CodInterno are rejected in memory.
      GetIntDataTable.Constraints.Add(New UniqueConstraint("IX_CodInterno", GetIntDataTable.Columns("CodInterno")))
   End Function

   Public Overrides Function Validating()
      Dim Canc As Boolean
      With Me
         ' A missing or deleted current row skips every check and passes with ErrorCode 0.
         Canc = Not (GetCurrentRow() Is Nothing OrElse GetCurrentRow.RowState = DataRowState.Deleted)
         If Canc Then
            ' Checks stop at the first failure: empty or null Descrizione gives 1, null Tipo gives
            ' 2, and empty or null CodInterno gives 3.
            If IsDBNull(GetCurrentRow!Descrizione) OrElse GetCurrentRow!Descrizione = "" Then
               ErrorCode = 1
               Return False
            ElseIf IsDBNull(GetCurrentRow!Tipo) Then
               ErrorCode = 2
               Return False
            ElseIf IsDBNull(GetCurrentRow!CodInterno) OrElse GetCurrentRow!CodInterno = "" Then
               ErrorCode = 3
               Return False
            Else
               ErrorCode = 0
               Return True
            End If
         Else
            ErrorCode = 0
            Return True
         End If
      End With
   End Function

   Public Function GetDataTable() As DataTable
      Return MyBase.GetIntDataTable
   End Function
End Class
