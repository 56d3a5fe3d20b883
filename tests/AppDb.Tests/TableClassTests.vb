''' <summary>
''' Filters and write protocols of the 003 table classes, checked on the SQL they build.
''' </summary>
Public Class TableClassTests

    ''' <summary>
    ''' Shared by every table built below. The tests only build SQL text, so this connection is
    ''' never opened and no server is needed.
    ''' </summary>
    Private ReadOnly Conn As New AppDbConnection(ProviderSupported.MSSQL)

    <Fact>
    Public Sub RowAndColumnTablesKeepTheirTypeInFrontOfEveryFilter()
        ' Tipo.Riga makes the table put Tipo='R' in front of the caller's filter, joined with
        ' "And".
        Dim Righe As New AppDBBaseClass.TabelleRigheCol(Conn, "Righe", AppDBBaseClass.TabelleRigheCol.Tipo.Riga)
        Righe.WhereString = "Codice=?"
        Righe.Param(0) = 4
        Assert.Equal("SELECT * FROM TabelleRigheCol WHERE Tipo='R' And Codice=?", Build(Righe, AppDbTable.AvaiableOperationType.DB_SELECT).CommandText)
        ' WhereString reads back only the caller's part, without the type condition added when the
        ' SELECT is built.
        Assert.Equal("Codice=?", Righe.WhereString)

        Dim Colonne As New AppDBBaseClass.TabelleRigheCol(Conn, "Colonne", AppDBBaseClass.TabelleRigheCol.Tipo.Colonna)
        ' With no caller filter the type condition stands alone, with no dangling "And".
        Assert.Equal("SELECT * FROM TabelleRigheCol WHERE Tipo='C'", Build(Colonne, AppDbTable.AvaiableOperationType.DB_SELECT).CommandText)
    End Sub

    <Fact>
    Public Sub RowAndColumnFilterReadsBackWithoutTheType()
        ' A new table has an empty caller filter even though its type still limits what it
        ' selects.
        Assert.Equal("", New AppDBBaseClass.TabelleRigheCol(Conn, "Righe", AppDBBaseClass.TabelleRigheCol.Tipo.Riga).WhereString)
        ' Tipo.Tutto adds no type condition, so a caller filter on Tipo is kept word for word.
        Dim Tutte As New AppDBBaseClass.TabelleRigheCol(Conn, "Tutte", AppDBBaseClass.TabelleRigheCol.Tipo.Tutto)
        Tutte.WhereString = "Codice=5 And Tipo='R'"
        Assert.Equal("Codice=5 And Tipo='R'", Tutte.WhereString)
    End Sub

    ''' <summary>
    ''' TabelleCelleUnione fills the where markers of its cell table by integer index.
    ''' </summary>
    <Fact>
    Public Sub CellsTakeWhereValuesByIntegerIndex()
        Dim Celle As New AppDBBaseClass.TabelleCelle(Conn, "Celle")
        Celle.WhereString = "Codice=? And PosRiga=? And PosCol=?"
        ' The integer default property sets the where values: Celle(0) fills the first marker,
        ' Celle(1) the second, and so on.
        Celle(0) = 10
        Celle(1) = 2
        Celle(2) = 3
        Dim Sel As AppDbCommand = Build(Celle, AppDbTable.AvaiableOperationType.DB_SELECT)
        ' This class selects its own column list instead of "*".
        Assert.Equal("SELECT Codice,PosRiga,PosCol,TipoContenuto,CodStile,NumeroDecimali,AppCambioRidDec,Bordo,Allineamento FROM TabelleCelle WHERE Codice=? And PosRiga=? And PosCol=?", Sel.CommandText)
        ' Where values are named by position, from @_param0 upward.
        Assert.Equal("@_param0,@_param1,@_param2", Names(Sel))
        Assert.Equal(3, Sel.Parameters(2).Value)
        ' A column name still addresses the current row, of which there is none yet.
        Assert.Null(Celle("Codice"))
    End Sub

    <Fact>
    Public Sub NotesOfOneKindAndEntityAreSelectedByTypeCode()
        Dim Note As New AppDBBaseClass.Nota(Conn, "Note", AppDBBaseClass.Nota.TipoNota.XBRL, 12)
        Dim Sel As AppDbCommand = Build(Note, AppDbTable.AvaiableOperationType.DB_SELECT)
        ' The kind and the entity code given to the constructor become the two markers of the
        ' filter.
        Assert.EndsWith("FROM Nota WHERE Tipo = ? AND CodEntitaColl = ?", Sel.CommandText)
        ' XBRL notes are stored with Tipo 3.
        Assert.Equal(3, Sel.Parameters(0).Value)
        ' The second parameter carries the entity code exactly as it was passed to the
        ' constructor.
        Assert.Equal(12, Sel.Parameters(1).Value)
    End Sub

    ''' <summary>
    ''' DEIntercompany and DEStruttureTeste write through these classes with EXTERNAL parameters:
    ''' Param(0) onwards hold every field, then every key, in the order of the field and key lists.
    ''' </summary>
    <Fact>
    Public Sub ExternalWritesTakeTheFieldsThenTheKeysInTheCallersOrder()
        Dim Ic As New AppDBBaseClass.Intercompany(Conn, "Intercompany")
        ' With EXTERNAL, the values in Param fill the write commands in order, instead of values
        ' taken from a row.
        Ic.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        ' Indexes 0 to 24 give 25 values: 19 fields followed by 6 keys.
        For i As Integer = 0 To 24
            Ic.Param(i) = i
        Next
        Dim Upd As String = Build(Ic, AppDbTable.AvaiableOperationType.DB_UPDATE).CommandText
        ' UPDATE uses all 25: 19 SET markers plus 6 WHERE markers.
        Assert.Equal(25, Markers(Upd))
        Assert.StartsWith("UPDATE Intercompany SET BilancioID=?,Conto=?,SottoConto=?,TipoConto=?,AziendaSrcID=?,AziendaDestID=?,TipoIntercompany=?,Origine=?", Upd)
        Assert.EndsWith(" WHERE BilancioID=? AND Conto=? AND SottoConto=? AND AziendaSrcID=? AND AziendaDestID=? AND TipoIntercompany=?", Upd)
        ' INSERT takes only the 19 fields, and DELETE below takes only the 6 keys.
        Assert.Equal(19, Markers(Build(Ic, AppDbTable.AvaiableOperationType.DB_INSERT).CommandText))
        Assert.Equal(6, Markers(Build(Ic, AppDbTable.AvaiableOperationType.DB_DELETE).CommandText))

        Dim St As New AppDBBaseClass.StruttureTeste(Conn, "StruttureTeste")
        St.ParameterType = AppDbTable.ParameterTypeAvaiable.EXTERNAL
        ' Indexes 0 to 10 give 11 values: 10 fields and the single key Codice.
        For i As Integer = 0 To 10
            St.Param(i) = i
        Next
        ' Codice appears both in the SET list and as the WHERE key, so the key can be rewritten by
        ' the same command.
        Assert.Equal("UPDATE StruttureTeste SET Codice=?,CodStruttura=?,DescStruttura=?,TipoCE=?,CodTradDef=?,StruttCompatibile=?,TabellaGlobale=?,EntitaLocale=?,TipoStruttura=?,CodTassonomia=? WHERE Codice=?", Build(St, AppDbTable.AvaiableOperationType.DB_UPDATE).CommandText)
        Assert.Equal("DELETE FROM StruttureTeste WHERE Codice=?", Build(St, AppDbTable.AvaiableOperationType.DB_DELETE).CommandText)
    End Sub

    ''' <summary>
    ''' Classes whose FROM text holds a marker bind it in the order the callers set Param.
    ''' </summary>
    <Fact>
    Public Sub MarkersInTheSourceTextAreBoundBeforeTheFilters()
        Dim Dati As New AppDBBaseClass.DatiEsterniPerBilancio(Conn, "Dati")
        ' Param(0) here fills the marker inside the FROM subquery, not a filter marker.
        Dati.Param(0) = 21
        ' A filter written with a literal value adds no marker, so the single parameter still
        ' belongs to the subquery.
        Dati.WhereString = "CodTabella='T1'"
        Dim Sel As AppDbCommand = Build(Dati, AppDbTable.AvaiableOperationType.DB_SELECT)
        Assert.Contains("FROM BilanciDatiEsterni WHERE BilancioID=?) T ", Sel.CommandText)
        Assert.Equal(1, Markers(Sel.CommandText))
        Assert.Equal("@_param0", Names(Sel))

        ' The two constructor values become, in order, the two markers of the join filter.
        Dim Voci As New AppDBBaseClass.ParametriVociConto(Conn, "Voci", 5, 2)
        Sel = Build(Voci, AppDbTable.AvaiableOperationType.DB_SELECT)
        Assert.Contains("WHERE (SR.Codice = ?) AND (SRT.CodTraduzione = ?)", Sel.CommandText)
        Assert.Equal(2, Markers(Sel.CommandText))
        Assert.Equal(5, Sel.Parameters(0).Value)
        Assert.Equal(2, Sel.Parameters(1).Value)
    End Sub

End Class
