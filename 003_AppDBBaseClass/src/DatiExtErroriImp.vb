' Keeps the import error log in DatiExtErroriImp. ScriviLog inserts one row per reported error.
' CancellaLog deletes a definition's rows in the database and then clears the rows held locally.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports AppDb
Public Class DatiExtErroriImp
    Inherits AppDbTable

    Public Enum ErrorType
        WARNING = 0
        NORMAL = 1
        SEVERE = 2
    End Enum

    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

        MyBase.New(DataAdapterConn, Name)

        MyBase.FromString = "DatiExtErroriImp"
        KeyFieldsList = "CodDefinizione,Riga,CodiceErrore,Descrizione,Importo"

    End Sub

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString
        End Get
    End Property

    ''' <summary>
    ''' Each call begins a new row, fills it from the arguments and inserts it. Descrizione is
    ''' passed by reference but is never modified.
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
        ' The delete must match on the CodDefinizione filter rather than on key columns. Restoring
        ' both flags and clearing WhereString afterwards keeps later updates key-based and later
        ' reads unfiltered.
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
