''' <summary>
''' The SQL text and parameter lists that AppDbTable builds for its four operations.
''' </summary>
Public Class AppDbTableSqlTests

    ''' <summary>
    ''' Table, Build and Names are this class's helpers; Names gives a command's parameter names
    ''' joined by commas.
    ''' </summary>
    <Fact>
    Public Sub SelectListsFieldsWhereAndOrderOrEveryColumn()
        Dim T As AppDbTable = Table(ProviderSupported.MSSQL, "Righe")
        ' With no field list, filter or order set, the select takes every column.
        Assert.Equal("SELECT * FROM Righe", Build(T, AppDbTable.AvaiableOperationType.DB_SELECT).CommandText)

        T.FieldsNameList = "Conto,Importo"
        T.WhereString = "BilancioID=?"
        T.OrderFieldsList = "Conto,Sottoconto"
        ' Param(0) becomes the parameter "@_param0" that fills the single "?" of the where text.
        T.Param(0) = 3
        Dim Sel As AppDbCommand = Build(T, AppDbTable.AvaiableOperationType.DB_SELECT)
        Assert.Equal("SELECT Conto,Importo FROM Righe WHERE BilancioID=? ORDER BY Conto,Sottoconto", Sel.CommandText)
        Assert.Equal("@_param0", Names(Sel))
    End Sub

    <Fact>
    Public Sub InsertAndUpdateBindEachFieldToItsColumnAndTheKeyToItsOriginalValue()
        Dim T As AppDbTable = Table(ProviderSupported.MSSQL, "Righe")
        T.FieldsNameList = "ID,Descrizione,Importo"
        T.KeyFieldsList = "ID"

        ' INSERT puts one "?" per field in FieldsNameList order, with each parameter named "@"
        ' plus its column.
        Dim Ins As AppDbCommand = Build(T, AppDbTable.AvaiableOperationType.DB_INSERT)
        Assert.Equal("INSERT INTO Righe(ID,Descrizione,Importo) VALUES (?,?,?)", Ins.CommandText)
        Assert.Equal("@ID,@Descrizione,@Importo", Names(Ins))

        Dim Upd As AppDbCommand = Build(T, AppDbTable.AvaiableOperationType.DB_UPDATE)
        ' UPDATE sets every listed field, the key included, and adds a WHERE on the key with
        ' "@pk_" parameters.
        Assert.Equal("UPDATE Righe SET ID=?,Descrizione=?,Importo=? WHERE ID=?", Upd.CommandText)
        Assert.Equal("@ID,@Descrizione,@Importo,@pk_ID", Names(Upd))
        Assert.Equal("ID", Upd.Parameters(0).SourceColumn)
        Assert.Equal(DataRowVersion.Current, Upd.Parameters(0).SourceVersion)
        Assert.Equal("ID", Upd.Parameters(3).SourceColumn)
        ' The key parameter reads the row's Original version, so a row whose key was edited is
        ' still found by its old value.
        Assert.Equal(DataRowVersion.Original, Upd.Parameters(3).SourceVersion)

        ' A second build reuses the parameters instead of adding them again.
        Assert.Equal("@ID,@Descrizione,@Importo,@pk_ID", Names(Build(T, AppDbTable.AvaiableOperationType.DB_UPDATE)))
    End Sub

    <Fact>
    Public Sub DeleteFindsTheRowByEveryKeyField()
        ' Every field in KeyFieldsList goes into the WHERE, joined with AND, and each reads its
        ' Original value.
        Dim T As AppDbTable = Table(ProviderSupported.MSSQL, "Celle")
        T.KeyFieldsList = "Codice,PosRiga,PosCol"
        Dim Del As AppDbCommand = Build(T, AppDbTable.AvaiableOperationType.DB_DELETE)
        Assert.Equal("DELETE FROM Celle WHERE Codice=? AND PosRiga=? AND PosCol=?", Del.CommandText)
        Assert.Equal("@pk_Codice,@pk_PosRiga,@pk_PosCol", Names(Del))
        Assert.Equal(DataRowVersion.Original, Del.Parameters(2).SourceVersion)
    End Sub

    ''' <summary>
    ''' The way 003 clears a balance's detail tables: one table object, a where text with a
    ''' marker, the value through Param, and a new FromString for each table.
    ''' </summary>
    <Fact>
    Public Sub DeleteByWhereTakesTheParamValuesAndANewSourceStartsTheirListAgain()
        Dim T As AppDbTable = Table(ProviderSupported.MSSQL, "Cancella")
        ' With the index off and the where on, DELETE takes WhereString instead of the key fields.
        T.UseIndexForUpdate = False
        T.UseWhereForUpdate = True
        T.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        T.KeyFieldsList = "BilancioID,Conto"
        ' FromString names the table actually deleted from, in place of "Cancella".
        T.FromString = "BilanciFormule"
        T.WhereString = "BilancioID=?"
        T.Param(0) = 7
        Dim Del As AppDbCommand = Build(T, AppDbTable.AvaiableOperationType.DB_DELETE)
        Assert.Equal("DELETE FROM BilanciFormule WHERE BilancioID=?", Del.CommandText)
        Assert.Equal("@_param0", Names(Del))
        Assert.Equal(7, Del.Parameters(0).Value)

        T.FromString = "BilanciTraduzioni"
        T.Param(0) = 8
        ' After FromString changes, the build starts its parameter list again: still one
        ' "@_param0", now valued 8, not a second parameter.
        Del = Build(T, AppDbTable.AvaiableOperationType.DB_DELETE)
        Assert.Equal("DELETE FROM BilanciTraduzioni WHERE BilancioID=?", Del.CommandText)
        Assert.Equal("@_param0", Names(Del))
        Assert.Equal(8, Del.Parameters(0).Value)
    End Sub

    ''' <summary>
    ''' With EXTERNAL parameters the class builds none: the caller's Param values fill the
    ''' markers in order (the way DEIntercompany and DEStruttureTeste write).
    ''' </summary>
    <Fact>
    Public Sub ExternalParametersLeaveTheMarkersToTheCallersParams()
        Dim T As AppDbTable = Table(ProviderSupported.MSSQL, "Righe")
        ' With EXTERNAL, the text still comes from the field and key lists, but the parameters are
        ' @_param0 to @_param2, taken from Param in marker order.
        T.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        T.FieldsNameList = "ID,Descrizione"
        T.KeyFieldsList = "ID"
        T.Param(0) = 1
        T.Param(1) = "Cassa"
        T.Param(2) = 1
        Dim Upd As AppDbCommand = Build(T, AppDbTable.AvaiableOperationType.DB_UPDATE)
        Assert.Equal("UPDATE Righe SET ID=?,Descrizione=? WHERE ID=?", Upd.CommandText)
        Assert.Equal("@_param0,@_param1,@_param2", Names(Upd))
        Assert.Equal("Cassa", Upd.Parameters(1).Value)
        ' The value passed into the command stays readable through Param(1).
        Assert.Equal("Cassa", T.Param(1))
    End Sub

End Class
