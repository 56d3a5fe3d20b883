' Defines two tables for the extra data of one balance. Each one gets a hand-written SELECT on its
' adapter instead of the base's FROM/WHERE strings. Both queries unite the extra-data links and
' the data-table links of the balance: the first class returns the extra-data value rows, and the
' second returns the definition headers those rows belong to.
Imports System
Imports System.Data.OleDb
Imports AppDb


Namespace AppBase
Public Class DESelezionaDatiExtra
    Inherits AppDbTable
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
        MyBase.new(DataAdapterConn, Name)
        MyBase.KeyFieldsList = ("CodDefinizione,CodInterno")

        Dim SelectCommand As New AppDbCommand(DataAdapterConn.ProviderType)
        SelectCommand.Connection = DataAdapterConn

        Dim CommandTestoSql As String

        CommandTestoSql = "SELECT DatiExtra.CodDefinizione AS CodDefinizione, DatiExtra.CodInterno AS CodInterno, DatiExtra.Codice AS Codice, DatiExtra.Descrizione AS Descrizione, DatiExtra.Valore AS Valore "
        CommandTestoSql = CommandTestoSql + "FROM BilanciDatiExtra INNER JOIN DatiExtra ON BilanciDatiExtra.DatiExtraID = DatiExtra.CodDefinizione "
        ' BilancioID is an Integer, so its text is only digits, and the query uses no positional
        ' parameter.
        CommandTestoSql = CommandTestoSql + "WHERE BilanciDatiExtra.BilancioID = " + BilancioID.ToString

        ' UNION, not UNION ALL, drops rows that are reached through both link tables, so each
        ' value row comes back once.
        CommandTestoSql = CommandTestoSql + " UNION "

        CommandTestoSql = CommandTestoSql + "SELECT DatiExtra.CodDefinizione AS CodDefinizione, DatiExtra.CodInterno AS CodInterno, DatiExtra.Codice AS Codice, DatiExtra.Descrizione AS Descrizione, DatiExtra.Valore AS Valore "
        CommandTestoSql = CommandTestoSql + "FROM  BilanciDatiTabelle INNER JOIN DatiExtra ON BilanciDatiTabelle.DatiTabelleID = DatiExtra.CodDefinizione "
        CommandTestoSql = CommandTestoSql + "WHERE BilanciDatiTabelle.BilancioID = " + BilancioID.ToString

        SelectCommand.CommandText = CommandTestoSql

        ' Replacing the adapter's SelectCommand makes every fill run this text on the connection
        ' passed in.
        MyBase.GetIntDataAdapter.SelectCommand = SelectCommand
    End Sub

End Class

''' <summary>
''' Lists the definitions linked to the balance through either link table. The description column
''' comes out named Descreizione, so readers of the table must use that name.
''' </summary>
Public Class DESelezionaDatiExtraTeste
    Inherits AppDbTable
    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String, ByVal BilancioID As Integer)
        MyBase.new(DataAdapterConn, Name)
        MyBase.KeyFieldsList = ("DefinizioneDatiExt.Codice")

        Dim SelectCommand As New AppDbCommand(DataAdapterConn.ProviderType)
        SelectCommand.Connection = DataAdapterConn

        Dim CommandTestoSql As String

        CommandTestoSql = "SELECT DefinizioneDatiExt.Codice AS CodDefinizione, DefinizioneDatiExt.Descrizione AS Descreizione "
        CommandTestoSql = CommandTestoSql + "FROM DefinizioneDatiExt INNER JOIN BilanciDatiTabelle ON DefinizioneDatiExt.Codice = BilanciDatiTabelle.DatiTabelleID "
        CommandTestoSql = CommandTestoSql + "WHERE BilanciDatiTabelle.BilancioID = " + BilancioID.ToString

        CommandTestoSql = CommandTestoSql + " UNION "

        CommandTestoSql = CommandTestoSql + "SELECT DefinizioneDatiExt.Codice AS CodDefinizione, DefinizioneDatiExt.Descrizione AS Descreizione "
        CommandTestoSql = CommandTestoSql + "FROM DefinizioneDatiExt INNER JOIN BilanciDatiExtra ON DefinizioneDatiExt.Codice = BilanciDatiExtra.DatiExtraID "
        CommandTestoSql = CommandTestoSql + "WHERE BilanciDatiExtra.BilancioID = " + BilancioID.ToString

        SelectCommand.CommandText = CommandTestoSql

        MyBase.GetIntDataAdapter.SelectCommand = SelectCommand
    End Sub

End Class

End Namespace
