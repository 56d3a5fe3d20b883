' Maps the Cambi exchange-rate table, keyed by period and currency pair, and fills in defaults for
' new rows. The two longer constructors first run the basic one. They then narrow reads either to
' one period or to one exact pair within a period. Validating rejects a row that is missing either
' currency.
Option Explicit On 

Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb

Public Class Cambi
    Inherits AppDbTable


    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "Cambi"
        KeyFieldsList = "PeriodoID,DivisaID1,DivisaID2"
        LoadDefaultValue = True

        ' New rows start with operator "*", TabellaGlobale "T" and all four Cambio columns set
        ' here at 1.
        DefaultValues("Operatore") = "*"
        DefaultValues("CambioAP") = 1
        DefaultValues("CambioN") = 1
        DefaultValues("CambioE") = 1
        DefaultValues("CambioO") = 1
        DefaultValues("TabellaGlobale") = "T"

    End Sub

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal PeriodoID As Integer)

        Me.New(DataAdapterConn, Name)

        WhereString = "PeriodoID = ?"
        Param(0) = PeriodoID


    End Sub
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal PeriodoID As Integer, ByVal DivisaID1 As String, ByVal DivisaID2 As String)

        Me.New(DataAdapterConn, Name)

        ' Param is filled by position, so indexes 0 to 2 must follow the order of the placeholders
        ' in this string.
        WhereString = "PeriodoID = ? AND DivisaID1 = ? AND DivisaID2 = ?"
        Param(0) = PeriodoID
        Param(1) = DivisaID1
        Param(2) = DivisaID2

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Returns a boxed Boolean and records the reason in ErrorCode: 1 when DivisaID1 or DivisaID2
    ''' is null, and 0 otherwise.
    ''' </summary>
    Public Overrides Function Validating() As Object
        If Item("DivisaID1") Is DBNull.Value Or Item("DivisaID2") Is DBNull.Value Then
            ErrorCode = 1
            Return False
        Else
            ErrorCode = 0
            Return True
        End If

    End Function
End Class
