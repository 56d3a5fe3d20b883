' Writes and clears import error log rows in DatiEsterniErroriImp. ScriviLog adds one row per
' error. CancellaLog removes every row of one definition in the database and empties the local
' table.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb
Public Class DatiEsterniErroriImp
    Inherits AppDbTable

    Public Enum ErrorType
        WARNING = 0
        NORMAL = 1
        SEVERE = 2
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "DatiEsterniErroriImp"
        KeyFieldsList = "CodDefinizione,Riga,CodiceErrore,Descrizione,Importo"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Starts a fresh row for each call, so each call adds its own entry. Descrizione is only read,
    ''' even though it is passed by reference.
    ''' </summary>
    Public Sub ScriviLog(ByVal CodDef As Integer, ByVal Riga As Integer, ByVal TipoErrore As ErrorType, ByVal CodiceErrore As Integer, ByRef Descrizione As String)
        GetNewRow()
        Item("CodDefinizione") = CodDef
        Item("Riga") = Riga
        Item("TipoErrore") = TipoErrore
        Item("CodiceErrore") = CodiceErrore
        Item("Descrizione") = Descrizione
        Insert()
    End Sub

    Public Sub CancellaLog(ByVal CodDef As Integer)
        WhereString = "CodDefinizione=?"
        ' Switches from a key-based delete to a filter-based one. Afterwards it restores both
        ' flags and clears the filter, so later updates and reads on this instance are not limited
        ' to this definition.
        UseWhereForUpdate = True
        UseIndexForUpdate = False
        Param(0) = CodDef
        ExecDirectCommand(AvaiableOperationType.DB_DELETE)
        UseWhereForUpdate = False
        UseIndexForUpdate = True
        'SvuotaDataTable
        WhereString = ""
        GetIntDataTable.Clear()
    End Sub

End Class
