' Fills a balance-check form with totals from the balance sheet rows and flags any pair that does
' not match. On load, GetParametriConto seeks the total rows in RigheConti by parameter code,
' copies their Importo and ImportoSD amounts into the PD and SD fields, and then seeks back to the
' row that was current before. The load handler then shows each amount set twice: assets against
' liabilities, and the income figure against the profit or loss. Each set uses its own number of
' decimals. A mismatched pair shows the localized error text and its difference; a matching pair
' hides the flag and shows zero.
Namespace AppBase
Partial Public Class QuadraturaLayout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs RigheConti, ParametriRigheBilancio, CategoriaBilancio and both decimal counts set
    ''' beforehand. The PD block and the SD block are independent and follow the same pattern.
    ''' </summary>
    Private Sub QuadraturaLayout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Skips loading in the designer so no data access runs there.
        If Me.DesignMode Then Exit Sub

        ' Loads the eight amounts before any formatting below reads them.
        GetParametriConto()

        ' With zero decimals the pattern has no decimal point. Otherwise the decimal part is built
        ' by padding an empty string with zeros: CifreDecimaliCPD = 2 gives "00" and the pattern
        ' "#,##0.00".
        If Me.CifreDecimaliCPD = 0 Then

            Me.txtTotaleAttivitàPD.Text = Format(Me.AttivitaPD, "#,##0")
            Me.txtTotalePassivitàPD.Text = Format(Me.PassivitaPD, "#,##0")
            ' Compares the formatted strings, not the raw values, so a gap smaller than the shown
            ' precision counts as balanced. With no decimals, 1000.2 and 999.9 both display as
            ' 1,000, and no error is raised.
            If Format(Me.AttivitaPD, "#,##0") <> Format(PassivitaPD, "#,##0") Then
                Me.txtCongrSPPD.Text = ResourceMgr.GetObject("Errore")
                ' The difference is raw assets minus liabilities, so a positive value means assets
                ' are higher.
                Me.txtDifferenzaSPPD.Text = Format(Me.AttivitaPD - Me.PassivitaPD, "#,##0")
            Else
                ' When the pair matches, the flag box is hidden rather than emptied, and the
                ' difference is a formatted zero instead of the computed gap.
                Me.txtCongrSPPD.Visible = False
                Me.txtDifferenzaSPPD.Text = Format(0, "#,##0")
            End If

            Me.txtRedditoNettoPD.Text = Format(Me.RedditiPD, "#,##0")
            Me.txtUtilePerditaPD.Text = Format(Me.UtilePerditaPD, "#,##0")
            If Format(Me.UtilePerditaPD, "#,##0") <> Format(Me.RedditiPD, "#,##0") Then
                Me.txtCongrCEPD.Text = ResourceMgr.GetObject("Errore")
                ' This difference is profit or loss minus the income figure.
                Me.txtDifferenzaCEPD.Text = Format(Me.UtilePerditaPD - Me.RedditiPD, "#,##0")
            Else
                Me.txtCongrCEPD.Visible = False
                Me.txtDifferenzaCEPD.Text = Format(0, "#,##0")
            End If

        Else

            ' Same checks as the zero-decimal branch, with CifreDecimaliCPD zeros after the
            ' decimal point in every pattern.
            Me.txtTotaleAttivitàPD.Text = Format(Me.AttivitaPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            Me.txtTotalePassivitàPD.Text = Format(Me.PassivitaPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            If Format(Me.AttivitaPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0")) <> Format(PassivitaPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0")) Then
                Me.txtCongrSPPD.Text = ResourceMgr.GetObject("Errore")
                Me.txtDifferenzaSPPD.Text = Format(Me.AttivitaPD - Me.PassivitaPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            Else
                Me.txtCongrSPPD.Visible = False
                Me.txtDifferenzaSPPD.Text = Format(0, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            End If

            Me.txtRedditoNettoPD.Text = Format(Me.RedditiPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            Me.txtUtilePerditaPD.Text = Format(Me.UtilePerditaPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            If Format(Me.UtilePerditaPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0")) <> Format(Me.RedditiPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0")) Then
                Me.txtCongrCEPD.Text = ResourceMgr.GetObject("Errore")
                Me.txtDifferenzaCEPD.Text = Format(Me.UtilePerditaPD - Me.RedditiPD, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            Else
                Me.txtCongrCEPD.Visible = False
                Me.txtDifferenzaCEPD.Text = Format(0, "#,##0." & "".PadLeft(Me.CifreDecimaliCPD, "0"))
            End If
        End If

        ' The SD amounts use CifreDecimaliCSD, so the two sets can show different precision.
        If Me.CifreDecimaliCSD = 0 Then

            Me.txtTotaleAttivitàSD.Text = Format(Me.AttivitaSD, "###,###,###,###,###0")
            Me.txtTotalePassivitàSD.Text = Format(Me.PassivitaSD, "###,###,###,###,###0")
            If Format(Me.AttivitaSD, "###,###,###,###,###0") <> Format(Me.PassivitaSD, "###,###,###,###,###0") Then
                Me.txtCongrSPSD.Text = ResourceMgr.GetObject("Errore")
                Me.txtDifferenzaSPSD.Text = Format(Me.AttivitaSD - Me.PassivitaSD, "###,###,###,###,###0")
            Else
                Me.txtCongrSPSD.Visible = False
                Me.txtDifferenzaSPSD.Text = Format(0, "###,###,###,###,##0")
            End If

            Me.txtRedditoNettoSD.Text = Format(Me.RedditiSD, "###,###,###,###,##0")
            Me.txtUtilePerditaSD.Text = Format(Me.UtilePerditaSD, "###,###,###,###,##0")
            If Format(Me.UtilePerditaSD, "###,###,###,###,##0") <> Format(Me.RedditiSD, "###,###,###,###,##0") Then
                Me.txtCongrCESD.Text = ResourceMgr.GetObject("Errore")
                Me.txtDifferenzaCESD.Text = Format(Me.UtilePerditaSD - Me.RedditiSD, "###,###,###,###,##0")
            Else
                Me.txtCongrCESD.Visible = False
                Me.txtDifferenzaCESD.Text = Format(0, "###,###,###,###,##0")
            End If

        Else

            Me.txtTotaleAttivitàSD.Text = Format(Me.AttivitaSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))
            Me.txtTotalePassivitàSD.Text = Format(Me.PassivitaSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))

            If Format(Me.AttivitaSD, "###,###,###,###,###0." & "".PadLeft(Me.CifreDecimaliCSD, "0")) <> Format(Me.PassivitaSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0")) Then
                Me.txtCongrSPSD.Text = ResourceMgr.GetObject("Errore")
                Me.txtDifferenzaSPSD.Text = Format(Me.AttivitaSD - Me.PassivitaSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))
            Else
                Me.txtCongrSPSD.Visible = False
                Me.txtDifferenzaSPSD.Text = Format(0, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))
            End If

            Me.txtRedditoNettoSD.Text = Format(Me.RedditiSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))
            Me.txtUtilePerditaSD.Text = Format(Me.UtilePerditaSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))
            If Format(Me.UtilePerditaSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0")) <> Format(Me.RedditiSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0")) Then
                Me.txtCongrCESD.Text = ResourceMgr.GetObject("Errore")
                Me.txtDifferenzaCESD.Text = Format(Me.UtilePerditaSD - Me.RedditiSD, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))
            Else
                Me.txtCongrCESD.Visible = False
                Me.txtDifferenzaCESD.Text = Format(0, "###,###,###,###,##0." & "".PadLeft(Me.CifreDecimaliCSD, "0"))
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the balance totals by seeking each total line's row in RigheConti. The cursor ends
    ''' back on the account row that was current on entry.
    ''' </summary>
    Private Sub GetParametriConto()

        ' Saves the current row's key first, because the seeks below move the shared cursor.
        Dim Conto As String = RigheConti("Conto")
        Dim Sottoconto As String = RigheConti("Sottoconto")

        ' The key pairs the total line's code, taken from column 0 of ParametriRigheBilancio, with
        ' sottoconto "000". The same array is reused, with only element 0 changing, until the
        ' restore at the end.
        Dim Chiave() As Object = {Me.ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Totale_Attività, 0), "000"}
        RigheConti.SeekRow(Chiave)
        ' If the seek leaves no current row, AttivitaPD and AttivitaSD keep the values they
        ' already had.
        If RigheConti.GetCurrentRow() IsNot Nothing Then
            Me.AttivitaPD = RigheConti("Importo")
            Me.AttivitaSD = RigheConti("ImportoSD")
        End If

        Chiave(0) = Me.ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Totale_Passività, 0)
        RigheConti.SeekRow(Chiave)
        If RigheConti.GetCurrentRow() IsNot Nothing Then
            Me.PassivitaPD = RigheConti("Importo")
            Me.PassivitaSD = RigheConti("ImportoSD")
        End If

        ' The two informe categories take the income figure from the fiscal-year result line.
        ' Every other category uses the income total line.
        If Me.CategoriaBilancio = CategoriaBilancio.Ordinarioinforme Or Me.CategoriaBilancio = CategoriaBilancio.Abbreviatoinforme Then
            Chiave(0) = Me.ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Risultato_Esercizio, 0)
        Else
            Chiave(0) = Me.ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Totale_Reddito, 0)
        End If
        RigheConti.SeekRow(Chiave)
        If RigheConti.GetCurrentRow() IsNot Nothing Then
            Me.RedditiPD = RigheConti("Importo")
            Me.RedditiSD = RigheConti("ImportoSD")
        End If

        ' The profit or loss comes from the equity section's line, so the load handler can check
        ' it against the income figure read above.
        Chiave(0) = Me.ParametriRigheBilancio(ParametriRigheBilancio.IndiceParametro.Utile_Perdita_PN, 0)
        RigheConti.SeekRow(Chiave)
        If RigheConti.GetCurrentRow() IsNot Nothing Then
            Me.UtilePerditaPD = RigheConti("Importo")
            Me.UtilePerditaSD = RigheConti("ImportoSD")
        End If

        ' Both key parts are replaced, which seeks back to the row saved at the start for any code
        ' that shares RigheConti.
        Chiave(0) = Conto
        Chiave(1) = Sottoconto
        RigheConti.SeekRow(Chiave)

    End Sub

End Class
End Namespace
