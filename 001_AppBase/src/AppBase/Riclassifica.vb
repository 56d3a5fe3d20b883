' Load fills the sign and rule drop-downs and the rule table of CodiceRiclassifica, then
' CaricaConti reads the source and destination sub-accounts. Linking the focused source row to the
' focused destination row appends a rule with the chosen sign and rule, and removal only marks
' rows. Salva writes the rules and reads the sub-accounts again, so their counts and flags follow
' the saved rules. All data objects use the connection chosen by SoloStruttura, so every public
' field must be set before the form loads.
Namespace AppBase
    ''' <summary>
    ''' Reclassification rules of the balance CodiceRiclassifica: how the accounts of the source balance CodiceOrigine (translation CodiceTraduzioneSrc)
    ''' make up those of the destination CodiceDestinazione (translation CodiceTraduzione); SoloStruttura edits the rules of the structure only.
    ''' The source sub-accounts show how many rules use them, the destination ones whether a rule reads a source that is missing.
    ''' </summary>
    Public Class Riclassifica

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public MyEnv As AppObject.AppEnv
        Public SoloStruttura As Boolean
        Public CodiceRiclassifica As Integer
        Public CodiceOrigine As Integer
        Public CodiceDestinazione As Integer
        Public CodiceTraduzione As Integer
        Public CodiceTraduzioneSrc As Integer

        Private prvOrigine As DESrcBilRiclassifica
        Private prvDestinazione As DEDestBilRiclassifica
        Private prvRegole As DERiclassifiche
        Private ElencoSegni As New ArrayList
        Private ElencoRegole As New ArrayList

        ''' <summary>The rules of a structure are global, those of a balance belong to its company.</summary>
        Private ReadOnly Property Connessione() As AppDb.AppDbConnection
            Get
                ' SoloStruttura is read on each use, so changing it after Load would send later
                ' reads to a different database from the one the rules came from.
                If SoloStruttura Then Return MyEnv.EnvConnGlobal.Conn
                Return MyEnv.EnvConnLocal.Conn
            End Get
        End Property

        Private Sub Riclassifica_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If Me.DesignMode Then Exit Sub

            ElencoSegni.Add(New AppObject.ValueDescriptionItem(CShort(1), "Positivo (+)"))
            ElencoSegni.Add(New AppObject.ValueDescriptionItem(CShort(-1), "Negativo (-)"))
            LookUpSegno.Properties.LookUpData.DataSource = ElencoSegni
            LookUpSegno.Properties.PopulateColumns()
            LookUpSegno.Properties.LookUpData.DisplayField = "Description"
            LookUpSegno.Properties.LookUpData.KeyField = "StoreValue"
            LookUpSegno.Properties.LookUpData.ListFields("StoreValue").Visible = False
            ' New rules default to the positive sign and, below, to all amounts.
            LookUpSegno.EditValue = CShort(1)

            ElencoRegole.Add(New AppObject.ValueDescriptionItem(CShort(0), "Tutti gli importi"))
            ElencoRegole.Add(New AppObject.ValueDescriptionItem(CShort(1), "Solo importi positivi"))
            ElencoRegole.Add(New AppObject.ValueDescriptionItem(CShort(-1), "Solo importi negativi"))
            LookUpRegola.Properties.LookUpData.DataSource = ElencoRegole
            LookUpRegola.Properties.PopulateColumns()
            LookUpRegola.Properties.LookUpData.DisplayField = "Description"
            LookUpRegola.Properties.LookUpData.KeyField = "StoreValue"
            LookUpRegola.Properties.LookUpData.ListFields("StoreValue").Visible = False
            LookUpRegola.EditValue = CShort(0)

            ' DERiclassifiche receives SoloStruttura and CodiceRiclassifica to pick which rules it
            ' reads.
            prvRegole = New DERiclassifiche(Connessione, "Riclassifiche", SoloStruttura, CodiceRiclassifica)
            prvRegole.GetTable()
            AppGrid1.DataSource = prvRegole.GetDataTable
            AppGrid1.ColumnVisible("Codice") = False

            CaricaConti()
        End Sub

        ''' <summary>Reads again the source and destination sub-accounts with their rule counts and flags.</summary>
        Private Sub CaricaConti()
            ' A new data object is made on every call, so the rule counts shown are those in the
            ' database at that moment, not the unsaved rows in the grid.
            prvOrigine = New DESrcBilRiclassifica(Connessione, "RiclassificaOrigine", SoloStruttura, CodiceOrigine, CodiceTraduzioneSrc, DESrcBilRiclassifica.TipoConto.SottoConto, CodiceRiclassifica)
            prvOrigine.GetTable()
            GridOrigine.DataSource = prvOrigine.GetDataTable
            NascondiColonne(GridOrigine, "BilancioID,CodTraduzione,TipoConto,Parametro,Importo,ImportoSD,CodStile,BilanciamentoRegola,FormatCond")
            GridOrigine.ColumnCaption("NumContiRicl") = "Regole"

            prvDestinazione = New DEDestBilRiclassifica(Connessione, "RiclassificaDestinazione", SoloStruttura, CodiceDestinazione, CodiceTraduzione, DEDestBilRiclassifica.TipoConto.SottoConto, CodiceRiclassifica, CodiceOrigine)
            prvDestinazione.GetTable()
            GridDestinazione.DataSource = prvDestinazione.GetDataTable
            NascondiColonne(GridDestinazione, "BilancioID,CodTraduzione,TipoConto,Parametro,Importo,ImportoSD,CodStile,FormatCond")
            GridDestinazione.ColumnCaption("ContoMancante") = "Origine mancante"
        End Sub

        Private Sub NascondiColonne(ByVal Griglia As AppComponents.AppGrid, ByVal Colonne As String)
            ' Names are split on commas without trimming, so the list must not contain spaces.
            For Each Colonna As String In Colonne.Split(","c)
                Griglia.ColumnVisible(Colonna) = False
            Next
        End Sub

        Private Function RigaCorrente(ByVal Griglia As AppComponents.AppGrid) As DataRow
            Dim Vista As DevExpress.XtraGrid.Views.Grid.GridView = Griglia.MainView
            ' Gives Nothing when no data row has focus, as in an empty grid; callers check for
            ' that.
            Return Vista.GetDataRow(Vista.FocusedRowHandle)
        End Function

        ''' <summary>
        ''' Adds the rule that takes the chosen source sub-account into the chosen destination one.
        ''' </summary>
        Private Sub btnCollega_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCollega.Click
            Dim Origine As DataRow = RigaCorrente(GridOrigine)
            Dim Destinazione As DataRow = RigaCorrente(GridDestinazione)
            Dim Regola As DataRow

            ' A rule needs both ends, so nothing is added until a row is focused in each grid.
            If Origine Is Nothing Or Destinazione Is Nothing Then
                MsgBox("Scegliere il sottoconto di origine e quello di destinazione.", MsgBoxStyle.Information)
                Exit Sub
            End If
            ' A rule is a duplicate only when all four codes match: linking source 10/5 to
            ' destination 20/1 a second time finds the first row and stops. Rows deleted but not
            ' saved are not matched, so the same link can be made again.
            If prvRegole.GetDataTable.Select("ContoSrc='" & Origine("Conto") & "' AND SottocontoSrc='" & Origine("Sottoconto") & _
                                             "' AND ContoDest='" & Destinazione("Conto") & "' AND SottocontoDest='" & Destinazione("Sottoconto") & "'").Length > 0 Then
                MsgBox("La regola esiste già.", MsgBoxStyle.Information)
                Exit Sub
            End If
            Regola = prvRegole.GetDataTable.NewRow
            ' Every rule gets the reclassification code, which ties it to the rules
            ' DERiclassifiche reads for this form.
            Regola("Codice") = CodiceRiclassifica
            Regola("ContoSrc") = Origine("Conto")
            Regola("SottocontoSrc") = Origine("Sottoconto")
            Regola("ContoDest") = Destinazione("Conto")
            Regola("SottocontoDest") = Destinazione("Sottoconto")
            ' The current choices of the two drop-downs are copied, so changing them later affects
            ' only new rules.
            Regola("Segno") = LookUpSegno.EditValue
            Regola("Regola") = LookUpRegola.EditValue
            Regola("AppRegolaSuSottoConto") = "T"
            ' The rule is only added to the table; Salva writes it.
            prvRegole.GetDataTable.Rows.Add(Regola)
        End Sub

        Private Sub btnRimuovi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRimuovi.Click
            Dim Regola As DataRow = RigaCorrente(AppGrid1)
            ' The row is marked deleted only; it leaves the database on Salva.
            If Not Regola Is Nothing Then Regola.Delete()
        End Sub

        Private Sub btnSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSalva.Click
            ' The rules are written first so that CaricaConti reads counts and flags that include
            ' them.
            prvRegole.Update()
            CaricaConti()
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            ' Added or removed rules not yet saved are dropped on close.
            Me.Close()
        End Sub

    End Class
End Namespace
