Imports System
Imports System.Data
Imports AppDb


''' <summary>
''' Rows of one layout sequence, keyed by Codice, Sequenza and NomeCampoExt. An external field
''' name appears at most once per sequence. New rows default TabellaGlobale to "T".
''' </summary>
Public Class TracciatoRighe : Inherits AppDbLGTable

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "Tracciati_Righe"
        MyBase.KeyFieldsList = "Codice,Sequenza,NomeCampoExt"
        MyBase.LoadDefaultValue = True

        'Setto la tabella globale che legge sempre i dati comuni a tutto il gruppo
        MyBase.DefaultValues("TabellaGlobale") = "T"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    Public Overrides Function Validating()

        '======== !!!!!! ATTENZIONE !!!!! =================
        'Non è necessaria una funzione di validazione in quanto
        'il controllo è fatto a livello di Teste

    End Function

    Public Sub DeleteStrutt(ByRef Codice As Integer)
        MyBase.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL


    End Sub

    Public Function GetDataTable() As DataTable
        Return Me.GetIntDataTable()
    End Function

End Class
