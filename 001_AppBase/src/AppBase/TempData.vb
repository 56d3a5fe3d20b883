' Builds a SELECT over a wrapped source query, adding optional WHERE, GROUP BY and ORDER BY
' clauses, and runs it through a command registered as the base table's external select command.
' The constructor creates that command, and GetTable rewrites its text on every call before
' handing off to the base load. Set GroupByFieldsList and OrderByFieldsList before calling
' GetTable, because they are read only while the text is built.
Option Strict Off
Option Explicit On
Imports AppDb

Namespace AppBase

    Public Class TempData

        Inherits AppDbTable


        Private _groupByFieldsList As String = ""
        Private _orderByFieldsList As String = ""
        Private _cmd As AppDbCommand

        Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)

            MyBase.new(DataAdapterConn, Name)
            ' The command uses the same provider type as the base adapter's select connection, so
            ' it produces matching SQL objects.
            _cmd = New AppDbCommand(Me.GetIntDataAdapter.SelectCommand.Connection.ProviderType)
            _cmd.Connection = DataAdapterConn
            _cmd.CommandTimeout = 600
            Me.SetExternalCommand(AppDbTable.AvaiableOperationType.DB_SELECT) = _cmd

        End Sub

        Public Overloads Property GroupByFieldsList() As String
            Get
                Return _groupByFieldsList
            End Get
            Set(ByVal Value As String)
                _groupByFieldsList = Value
            End Set
        End Property


        Public Overloads Property OrderByFieldsList() As String
            Get
                Return _orderByFieldsList
            End Get
            Set(ByVal Value As String)
                _orderByFieldsList = Value
            End Set
        End Property

        Public Function GetDataTable() As DataTable

            Return me.GetIntDataTable

        End Function

        Public Overrides Function GetTable()

            With _cmd
                ' The source is wrapped as derived table T, so clauses apply to its columns; with
                ' fields "A, B" and source "SELECT * FROM X" this gives "SELECT A, B FROM (SELECT
                ' * FROM X) T".
                .CommandText = "SELECT " & FieldsNameList & " FROM (" & FromString & ") T"
            End With
            ' A clause is added only when its text is not Nothing and not empty.
            If Me.WhereString IsNot Nothing AndAlso Me.WhereString.Length > 0 Then
                _cmd.CommandText &= " WHERE " & WhereString
            End If
            If _groupByFieldsList IsNot Nothing AndAlso _groupByFieldsList.Length > 0 Then
                _cmd.CommandText &= " GROUP BY " & _groupByFieldsList
            End If
            If _orderByFieldsList IsNot Nothing AndAlso _orderByFieldsList.Length > 0 Then
                _cmd.CommandText &= " ORDER BY " & _orderByFieldsList
            End If
            ' The base load runs the command text built above.
            MyBase.GetTable()
        End Function


    End Class


End Namespace
