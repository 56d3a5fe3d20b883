' Points the AppDbLGTable base at XBRLTassonomieTeste keyed on Codice, adds a version check on one
' header row, and defines the TipoDati codes used by other classes' SQL.
Imports AppDb
Public Class XBRLTassonomieTeste
    Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLTassonomieTeste"
        KeyFieldsList = "Codice"

    End Sub
    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property
    Public Function GetDataTable() As DataTable
        GetDataTable = MyBase.GetIntDataTable
    End Function

    ''' <summary>
    ''' True only when a header with this Codice exists and its Versione is at or above the fixed
    ''' literal, compared by the database; no row yields Nothing, which compares as not greater than
    ''' 0, so the result is False, as it is for a Codice of 0 or less.
    ''' </summary>
    Public Function ChkVersione(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Codice As Integer) As Boolean

        Dim mySqlCommand As New AppDbCommand(DataAdapterConn.ProviderType)
        mySqlCommand.Connection = DataAdapterConn

        With mySqlCommand
            .CommandText = "SELECT Codice FROM XBRLTassonomieTeste WHERE Codice = " & Codice & " AND Versione >= 'itcc-ci-2015-12-14'"
        End With

        Dim Ris As Object = mySqlCommand.ExecuteScalar

        If Ris > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Codes for XBRLTassonomieRighe.TipoDati; UpdateTassonomieDatiAnagrafici puts Dati_Anagrafici
    ''' (2) into its SQL as a number.
    ''' </summary>
    Public Enum TipoDati
        Tassonomia_Bilancio = 1
        Dati_Anagrafici = 2
        Tassonomia_NI = 3
    End Enum
End Class
