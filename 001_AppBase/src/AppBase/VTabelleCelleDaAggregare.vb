' Defines a view that joins table cells to their numeric contents on Codice, PosRiga and PosCol.
' It keeps a scale factor and a company number given at construction for callers to read back.
Imports AppDb
Imports AppObject
Imports AppDBBaseClass
Namespace AppBase
Public Class VTabelleCelleDaAggregare
    Inherits AppDbTable
    Private wTabelleCelleContNum As TabelleCelleContNum

    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal Fattore As Decimal, ByVal Societa As Integer)
        MyBase.New(DataAdapterConn, Name)
        ' The join matches only cells whose TipoContenuto is 2 or 3. Because the key fields come
        ' from TCN, other cells appear with null Codice, PosRiga and PosCol.
        MyBase.FromString = "TabelleCelle TC LEFT OUTER JOIN TabelleCelleContNum TCN " & _
                     "ON TC.Codice=TCN.Codice AND TC.PosRiga=TCN.PosRiga AND TC.PosCol=TCN.PosCol AND (TC.TipoContenuto=2 OR TC.TipoContenuto=3)"
        FieldsNameList = "TCN.Codice AS Codice,TCN.PosRiga AS PosRiga,TCN.PosCol AS PosCol,TipoContenuto,Valore1,Valore2"

        KeyFieldsList = "Codice,PosRiga,PosCol"
        wTabelleCelleContNum = New TabelleCelleContNum(DataAdapterConn, "TabelleCelleContenutoNumerico")
        prvFattore = Fattore
        prvSocieta = Societa
    End Sub

    ''' <summary>
    ''' Shadows the base property with a getter only, so code holding this type cannot replace the
    ''' join set in the constructor.
    ''' </summary>
    Public Shadows ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property


    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    Public ReadOnly Property Fattore() As Decimal
        Get
            Return prvFattore
        End Get
    End Property

    Public ReadOnly Property Societa() As Integer
        Get
            Return prvSocieta
        End Get
    End Property

    Private prvFattore As Decimal
    Private prvSocieta As Integer
End Class

End Namespace
