' Loads the cells of XBRL tables for one note and one internal code, joining each cell's position
' with its note row to get value type and period.
Imports AppDb
Namespace AppBase
    Public Class DETabelleCelleXBRL
        Inherits AppDbTable

        Public Sub New( _
         ByRef DataAdapterConn As AppDbConnection, _
         ByVal Name As String, ByVal NotaID As Integer, ByVal CodInterno As String)

            MyBase.New(DataAdapterConn, Name)
            MyBase.FromString = "XBRLTabelleCelle TC INNER JOIN XBRLNotaRighe NR ON TC.NotaID = NR.NotaID AND TC.CodTassonomia = NR.CodTassonomia AND TC.ID = NR.ID AND TC.TassonomiaID = NR.TassonomiaID"
            KeyFieldsList = "NotaID,CodTassonomia,ID,TassonomiaID"
            FieldsNameList = "TC.NotaID, TC.CodTassonomia, TC.ID, TC.TassonomiaID, TC.CodInterno, TC.PosRiga, TC.PosCol, NR.TipoValore, NR.PeriodoRiferimento"
            ' The two placeholders are bound in order to Param(0) and Param(1).
            WhereString = "TC.NotaID = ? AND TC.CodInterno = ?"
            Param(0) = NotaID
            Param(1) = CodInterno

        End Sub

        Public ReadOnly Property FromString() As String
            Get
                FromString = MyBase.FromString
            End Get
        End Property

        Public Function GetDataTable() As DataTable
            GetDataTable = MyBase.GetIntDataTable()
        End Function

    End Class
End Namespace
