<Collection("Programma")>
Public Class LicenzaTests
    Private ReadOnly Prg As Programma

    Public Sub New(ByVal Prg As Programma)
        Me.Prg = Prg
    End Sub

    ''' <summary>
    ''' The start reads the licence into AppEnv as the programs do; with the licence allowing no
    ''' database the list of companies the main window offers comes back empty.
    ''' </summary>
    <Fact>
    Public Sub LicenzaSenzaDatabase_ElencoAziendeVuoto()
        Programma.Esegui(Programma.Catalogo, "DELETE FROM Aziende", _
                 "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale) VALUES (1, 'A1', 'Alfa')", _
                 "INSERT INTO Aziende (Codice, CodAzienda, RagioneSociale) VALUES (2, 'B2', 'Beta')")
        Dim Licenza As New AppCore.AppCore
        Dim Env As AppEnv = Prg.NuovoAppEnv()
        Env.NumeroDBGestiti = Licenza.GetNumeroDBGestiti
        Env.FonteDatiEsterna = CBool(Licenza.GetFonteDatiEsterna)

        Dim Elenco As New AppDBBaseClass.Aziende(Env.EnvConnGlobal.Conn, "Aziende")
        Elenco.FieldsNameList = "Codice,CodAzienda,CodiceEsterno,RagioneSociale"
        Elenco.GetTable(Env.NumeroDBGestiti)
        Assert.Equal(2, Elenco.GetDataTable.Rows.Count)
        Assert.Empty(Elenco.GetDataTable.Select())
        Assert.False(Env.FonteDatiEsterna)
    End Sub
End Class
