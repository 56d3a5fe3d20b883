Partial Public Class TracciatiTests

    ''' <summary>
    ''' Escape on the open list of a lookup, while a new head is being entered, closes the list
    ''' only: the new head is still there and Conferma saves it.
    ''' </summary>
    <Fact>
    Public Sub EscapeSullElencoApertoChiudeSoloLElenco()
        Using f As TracciatiTeste = ApriTracciati()
            Clicca(f, "Inserisci")
            Scrivi(Campo(f, "Descrizione"), "Saldi con Escape")
            Scegli(Campo(f, "NomeTabella"), "DatiBilancio")
            Scegli(Campo(f, "TipoFileExt"), 0)
            Scegli(Campo(f, "TipoFlusso"), 0)
            Dim Separatore As DorleMex.XtraEditors.LookUpEdit = Campo(f, "SeparatoreCampo")
            f.ActiveControl = Separatore
            Separatore.DoPopup()
            Tasto(Keys.Escape)
            Assert.False(Separatore.IsPopupOpen)
            Assert.Equal("Saldi con Escape", CType(Campo(f, "Descrizione"), Control).Text)
            Scegli(Separatore, ";")
            Scegli(Campo(f, "SeparatoreDecimali"), ",")
            Scegli(Campo(f, "SeparatoreMigliaia"), ".")
            Conferma(f)
        End Using
        Assert.Equal(";", Archivio.Valore(Archivio.Catalogo, "SELECT SeparatoreCampo FROM Tracciati_Teste WHERE Descrizione = 'Saldi con Escape'"))
    End Sub

End Class
