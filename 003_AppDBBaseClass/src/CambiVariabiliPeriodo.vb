' Reads variable exchange rates joined to their per-period values. The left outer join keeps a
' variable listed even when it has no matching CambioVariabiliTasso row, and those columns are
' then null.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb
Public Class CambiVariabiliPeriodo
    Inherits AppDbTable

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "CambioVariabili CV LEFT OUTER JOIN CambioVariabiliTasso CVP ON CV.Codice=CVP.Codice"
        ' Codice is qualified because it appears in both joined tables and is the join column.
        FieldsNameList = "PeriodoID,CV.Codice,CodEsterno,DivisaID1,DivisaID2,Descrizione,Operatore,CambioDefault,Cambio,CV.TabellaGlobale"
        KeyFieldsList = "PeriodoID,Codice"
        LoadDefaultValue = True

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Function GetDataTable() As DataTable
        Return GetIntDataTable()

    End Function
End Class
