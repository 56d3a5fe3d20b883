' Exposes the FormulaSintassi table through AppDbLGTable: the constructor sets its source, fields,
' sort order and key, and GetDataTable returns the base class's table built from them.
Imports AppDb
Public Class FormulaSintassi
    Inherits AppDbLGTable

    Public ReadOnly Property FromString() As String
        Get
            Return MyBase.FromString()
        End Get
    End Property

    Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name)

        ' MODIFICARE QUI
        ' ----------------------------------
        '%% MODIFY START
        MyBase.FromString = "FormulaSintassi"
        MyBase.FieldsNameList = "Tipo,Codice,Sintassi"
        MyBase.OrderFieldsList = "Tipo,Codice"
        ' Rows sort by Tipo then Codice, but only Codice is the key.
        MyBase.KeyFieldsList = "Codice"
        '%% MODIFY END
        ' ----------------------------------

    End Sub

    Public Function GetDataTable() As DataTable

        GetDataTable = MyBase.GetIntDataTable()

    End Function
End Class
