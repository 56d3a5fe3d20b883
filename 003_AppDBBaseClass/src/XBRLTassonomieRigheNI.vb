' Points the AppDbLGTable base at XBRLTassonomieRigheNI keyed on Codice, ID and TassonomiaID and
' ordered by Sequenza, and adds a shared lookup of a prospetto's type run directly on a given
' connection.
Imports AppDb

Public Class XBRLTassonomieRigheNI
    Inherits AppDbLGTable
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "XBRLTassonomieRigheNI"
        KeyFieldsList = "Codice,ID,TassonomiaID"
        OrderFieldsList = "Sequenza"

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
    ''' Reads TipoProspetto for the given CodiceProspetto, with quotes doubled for the literal;
    ''' ExecuteScalar takes the first matching row's value, and appending "" makes a missing row
    ''' return an empty string.
    ''' </summary>
    Public Shared Function GetTipoProspetto(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal CodProspetto As String) As String
        Dim StringSQL As String = ""

        Dim mySqlCommand As AppDbCommand = New AppDbCommand(DataAdapterConn.ProviderType)
        mySqlCommand.Connection = DataAdapterConn

        StringSQL = "SELECT TipoProspetto FROM XBRLTassonomieRigheNI WHERE CodiceProspetto = '" & Replace(CodProspetto.ToString, "'", "''") & "'"
        mySqlCommand.CommandText = StringSQL

        Dim Ris As Object = mySqlCommand.ExecuteScalar

        GetTipoProspetto = Ris & ""


    End Function


End Class
