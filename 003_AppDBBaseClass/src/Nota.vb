''' <summary>
''' Note documents (RTF files under the program's Path) attached to an entity: a balance in the
''' company database, a structure in the global one. Tipo tells the kind of note.
''' </summary>
Public Class Nota
    Inherits AppDb.AppDbTable

    ''' <summary>
    ''' Stored in Tipo. Locale, CommentoCDG and XBRL notes belong to a balance (CodEntitaColl is
    ''' the balance code, company database); Globale and Layout notes belong to a structure
    ''' (global database). The balance screens list their print layouts as the structure's notes
    ''' of Tipo 2, and the batch print takes a balance's notes of Tipo 1.
    ''' </summary>
    Public Enum TipoNota
        Locale = 1
        Layout = 2
        XBRL = 3
        Globale = 4
        CommentoCDG = 5
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)
        MyBase.FromString = "Nota"
        MyBase.KeyFieldsList = "Codice"
        MyBase.FieldsNameList = "Codice,Descrizione,CodEntitaColl,NomeFile,Tipo,TipoBilRif,DivisaTabRif,CodNotaColl"
    End Sub

    ''' <summary>
    ''' Loads only the notes of one kind attached to one entity.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal Tipo As TipoNota, ByVal CodEntitaColl As Integer)
        Me.New(DataAdapterConn, Name)
        MyBase.WhereString = "Tipo = ? AND CodEntitaColl = ?"
        MyBase.Param(0) = CInt(Tipo)
        MyBase.Param(1) = CodEntitaColl
    End Sub

    Public Function GetDataTable() As DataTable
        Return MyBase.GetIntDataTable()
    End Function

    Public Sub GetTableSchema()
        MyBase.GetTableSchema()
    End Sub

    ''' <summary>
    ''' Codice of the XBRL note of the balance (the highest if there are several); 0 when it has
    ''' none.
    ''' </summary>
    Public Shared Function GetCodNotaXBRL(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal BilancioID As Integer) As Integer
        Dim Cmd As New AppDb.AppDbCommand(DataAdapterConn.ProviderType)
        Dim Ris As Object

        Cmd.Connection = DataAdapterConn
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@Tipo"), AppDb.AppDbDataParameter))
        Cmd.Parameters.Add(CType(Cmd.CreateParameter("@CodEntitaColl"), AppDb.AppDbDataParameter))
        Cmd.Parameters(0).Value = CInt(TipoNota.XBRL)
        Cmd.Parameters(1).Value = BilancioID
        Cmd.CommandText = "SELECT MAX(Codice) FROM Nota WHERE Tipo=? AND CodEntitaColl=?"
        Ris = Cmd.ExecuteScalar
        If Ris Is Nothing OrElse IsDBNull(Ris) Then
            Return 0
        End If
        Return CInt(Ris)
    End Function

    ''' <summary>
    ''' Removes the notes of one kind attached to an entity: their files under Path, their
    ''' chapters and the note rows, then the entity's tables of type TipoTabella with their
    ''' cells.
    ''' </summary>
    Public Shared Sub DeleteNotaEntitaColl(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Tipo As TipoNota, _
                                           ByVal TipoTabella As TabelleTeste.TipoTabella, ByVal CodEntitaColl As Integer, _
                                           ByVal Path As String)
        Dim Note As New Nota(DataAdapterConn, "DeleteNota", Tipo, CodEntitaColl)
        Dim Capitoli As NotaCapitoli
        Dim Tabelle As New TabelleTeste(DataAdapterConn, "DeleteNotaTabelle")

        Note.GetTable()
        For Each Riga As DataRow In Note.GetDataTable.Rows
            If Not IsDBNull(Riga("NomeFile")) AndAlso System.IO.File.Exists(Path & Riga("NomeFile")) Then
                System.IO.File.Delete(Path & Riga("NomeFile"))
            End If
            Capitoli = New NotaCapitoli(DataAdapterConn, "DeleteNotaCapitoli", CInt(Riga("Codice")))
            Capitoli.GetTable()
            For Each Capitolo As DataRow In Capitoli.GetDataTable.Rows
                Capitolo.Delete()
            Next
            Capitoli.Update()
            Riga.Delete()
        Next
        Note.Update()

        Tabelle.WhereString = "Tipo = ? AND CodEntitaColl = ?"
        Tabelle.Param(0) = CInt(TipoTabella)
        Tabelle.Param(1) = CodEntitaColl
        Tabelle.GetTable()
        For Each Tabella As DataRow In Tabelle.GetDataTable.Rows
            Tabella.Delete()
        Next
        Tabelle.Update()
    End Sub

End Class
