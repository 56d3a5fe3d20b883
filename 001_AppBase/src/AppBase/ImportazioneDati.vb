Namespace AppBase
    ''' <summary>
    ''' Imports the balance data of the chosen companies and periods through the import parameters (ParametriImportazione).
    ''' One file holds the data of many companies, each under its external code (Aziende.CodiceEsterno): the data of a
    ''' company go, in its own database, to the default balance of the working period with the structure and type of its
    ''' import parameters, as a new data set (DatiBilImpEngine does the reading).
    ''' </summary>
    Public Class ImportazioneDati

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv

        ''' <summary>A table read through its own select, for the lists of the import windows.</summary>
        Friend Class Elenco
            Inherits AppDb.AppDbTable
            Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String)
                MyBase.New(DataAdapterConn, Name)
            End Sub
            Public Function GetDataTable() As DataTable
                Return MyBase.GetIntDataTable
            End Function
        End Class

        Private prvTracciati As Elenco
        Private prvParametri As AppDBBaseClass.ParametriImportazione
        Private prvConnessioni As New Hashtable
        Private prvEsito As DataTable
        Private prvNomeFile As String

        Private Sub ImportazioneDati_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If Me.DesignMode Then Exit Sub

            prvTracciati = New Elenco(AppEnv.EnvConnGlobal.Conn, "TracciatiDatiBilancio")
            prvTracciati.FromString = "Tracciati_Teste"
            prvTracciati.FieldsNameList = "Codice,Sequenza,Descrizione"
            prvTracciati.WhereString = "NomeTabella=?"
            prvTracciati.OrderFieldsList = "Codice,Sequenza"
            prvTracciati.Param(0) = "DatiBilancio"
            prvTracciati.GetTable()
            LookUpTracciato.Properties.LookUpData.DataSource = prvTracciati.GetDataTable
            LookUpTracciato.Properties.PopulateColumns()
            LookUpTracciato.Properties.LookUpData.DisplayField = "Descrizione"
            LookUpTracciato.Properties.LookUpData.KeyField = "Codice"
            LookUpTracciato.Properties.LookUpData.ListFields("Sequenza").Visible = False

            prvParametri = New AppDBBaseClass.ParametriImportazione(AppEnv.EnvConnGlobal.Conn, "ParametriImportazione")
            prvParametri.GetTable()

            prvEsito = NuovoEsito()
            AppGrid1.DataSource = prvEsito
            AppGrid1.ColumnVisible("CodAzienda") = False
            AppGrid1.ColumnCaption("Societa") = "Società"
        End Sub

        ''' <summary>The outcome of an import, one row per company found in the file.</summary>
        Friend Shared Function NuovoEsito() As DataTable
            Dim Esito As New DataTable("Esito")
            Esito.Columns.Add("Societa", GetType(String))
            Esito.Columns.Add("Bilancio", GetType(String))
            Esito.Columns.Add("Dati", GetType(String))
            Esito.Columns.Add("Esito", GetType(String))
            Esito.Columns.Add("CodAzienda", GetType(Integer))
            Return Esito
        End Function

        Private Sub ButtonEditFile_ButtonClick(ByVal sender As Object, ByVal e As DorleMex.XtraEditors.Controls.ButtonClickEventArgs) Handles ButtonEditFile.ButtonClick
            Dim Dlg As New OpenFileDialog
            Dlg.Filter = "File di testo (*.txt;*.csv)|*.txt;*.csv|Tutti i file (*.*)|*.*"
            If Dlg.ShowDialog() = DialogResult.OK Then ButtonEditFile.Text = Dlg.FileName
        End Sub

        Private Sub btnImporta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnImporta.Click
            Dim Motore As ImpExpData.DatiBilImpEngine
            Dim Tracciati(0) As Integer

            If LookUpTracciato.EditValue Is Nothing OrElse IsDBNull(LookUpTracciato.EditValue) Then
                MsgBox("Scegliere il tracciato di importazione.", MsgBoxStyle.Information)
                Exit Sub
            End If
            prvNomeFile = ButtonEditFile.Text
            If Not System.IO.File.Exists(prvNomeFile) Then
                MsgBox("Il file specificato non esiste: " & prvNomeFile, MsgBoxStyle.Information)
                Exit Sub
            End If

            prvEsito.Clear()
            Tracciati(0) = CInt(LookUpTracciato.EditValue)
            Me.Cursor = Cursors.WaitCursor
            Try
                Motore = New ImpExpData.DatiBilImpEngine(Tracciati, System.IO.Path.GetFileName(prvNomeFile), System.IO.Path.GetDirectoryName(prvNomeFile), AppEnv)
                Motore.NumeroDecimali = CInt(SpinDecimali.EditValue)
                AddHandler Motore.TrovatiDati, AddressOf Motore_TrovatiDati
                Motore.LoadStructure()
                Motore.ExecImport()
                ContaRighe(AppEnv, prvEsito, prvConnessioni, "DatiBilancio")
            Catch ex As Exception
                MsgBox("Importazione non riuscita:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
            End Try
            Me.Cursor = Cursors.Default
            MsgBox("Importazione completata: " & prvEsito.Rows.Count & " società trovate nel file.", MsgBoxStyle.Information)
        End Sub

        ''' <summary>
        ''' The data of one company: they go to the company's default balance as a new data set;
        ''' a company with no such balance is skipped.
        ''' </summary>
        Private Sub Motore_TrovatiDati(ByRef InfoDati As ImpExpData.InfoTrovatiDatiEventArgs)
            Dim Bilancio As DataRow
            Dim Conn As AppDb.AppDbConnection
            Dim Esito As DataRow = prvEsito.NewRow

            Esito("Societa") = InfoDati.CodDBLocEst
            Esito("CodAzienda") = InfoDati.CodDBLoc
            prvEsito.Rows.Add(Esito)
            Conn = ConnessioneSocieta(AppEnv, InfoDati.CodDBLoc, prvConnessioni)
            Bilancio = BilancioImportazione(AppEnv, Conn, InfoDati.CodDBLoc, prvParametri)
            If Bilancio Is Nothing Then
                Esito("Esito") = "Nessun bilancio predefinito del periodo con la struttura e il tipo dei parametri di importazione"
                InfoDati.SaltaImportazione = True
                Exit Sub
            End If

            InfoDati.ConnessioneDBLoc = Conn
            InfoDati.CodDefinizione = NuovaDefinizione(AppEnv, Conn, System.IO.Path.GetFileNameWithoutExtension(prvNomeFile), "B", CInt(LookUpTracciato.EditValue), 1, System.IO.Path.GetFileName(prvNomeFile))
            Esegui(Conn, "INSERT INTO BilanciDatiBilancio (BilancioID,DatiBilancioID) VALUES (?,?)", Bilancio("Codice"), InfoDati.CodDefinizione)
            Dim DatiEsistenti As New DEDatiBilancio(Conn, "DatiEsistenti", CInt(Bilancio("Codice")))
            DatiEsistenti.GetTable()
            InfoDati.DatiBilancioEsistenti = DatiEsistenti.GetDataTable

            Esito("Bilancio") = Bilancio("DescBilancio")
            Esito("Dati") = InfoDati.CodDefinizione
        End Sub

        ''' <summary>The number of rows each data set of the import got.</summary>
        Friend Shared Sub ContaRighe(ByVal AppEnv As AppObject.AppEnv, ByVal Esiti As DataTable, ByVal Connessioni As Hashtable, ByVal Tabella As String)
            Dim Conn As AppDb.AppDbConnection

            For Each Esito As DataRow In Esiti.Rows
                If Not IsDBNull(Esito("Dati")) Then
                    Conn = ConnessioneSocieta(AppEnv, CInt(Esito("CodAzienda")), Connessioni)
                    Esito("Esito") = Conta(Conn, "SELECT COUNT(*) FROM " & Tabella & " WHERE CodDefinizione=?", CInt(Esito("Dati"))) & " righe importate"
                End If
            Next
        End Sub

        ''' <summary>
        ''' The database of a company: the open one for the working company, otherwise its own
        ''' (MergerNNN), opened once and kept in Connessioni under the company code.
        ''' </summary>
        Friend Shared Function ConnessioneSocieta(ByVal AppEnv As AppObject.AppEnv, ByVal CodAzienda As Integer, ByVal Connessioni As Hashtable) As AppDb.AppDbConnection
            Dim Env As AppObject.EnvConn

            If CodAzienda = AppEnv.EnvAziende.AziendaCorrente Then Return AppEnv.EnvConnLocal.Conn
            If Not Connessioni.Contains(CodAzienda) Then
                Env = New AppObject.EnvConn(AppEnv.CodiceApplicazione)
                Env.EnvConnOpen("Merger" & CodAzienda.ToString.PadLeft(3, "0"c))
                Connessioni.Add(CodAzienda, Env.Conn)
            End If
            Return Connessioni(CodAzienda)
        End Function

        ''' <summary>
        ''' The balance the imports of a company go to: the default balance of the working period
        ''' with the structure and type of the company's import parameters; Nothing when there is none.
        ''' </summary>
        Friend Shared Function BilancioImportazione(ByVal AppEnv As AppObject.AppEnv, ByVal Conn As AppDb.AppDbConnection, ByVal CodAzienda As Integer, ByVal Parametri As AppDBBaseClass.ParametriImportazione) As DataRow
            Dim Azienda() As DataRow = Parametri.GetDataTable.Select("Codice=" & CodAzienda.ToString)
            Dim Bilanci As AppDBBaseClass.BilanciTeste
            Dim Trovati() As DataRow

            If Conn Is Nothing OrElse Azienda.Length = 0 OrElse IsDBNull(Azienda(0)("StrutturaID")) OrElse IsDBNull(Azienda(0)("Tipo")) Then Return Nothing
            AppEnv.EnvPeriodi.GetPeriodo()
            Bilanci = New AppDBBaseClass.BilanciTeste(Conn, "BilanciImportazione", AppEnv.EnvPeriodi.PeriodoID)
            Bilanci.GetTable()
            Trovati = Bilanci.GetDataTable.Select("CodStruttura=" & CInt(Azienda(0)("StrutturaID")) & " AND Tipo=" & CInt(Azienda(0)("Tipo")) & " AND Predefinito='T'")
            If Trovati.Length = 0 Then Return Nothing
            Return Trovati(0)
        End Function

        ''' <summary>
        ''' A new data set (DefinizioneDatiExt) of the given kind in the company database, its code
        ''' taken from the counter of the definitions; returns the code.
        ''' </summary>
        Friend Shared Function NuovaDefinizione(ByVal AppEnv As AppObject.AppEnv, ByVal Conn As AppDb.AppDbConnection, ByVal Descrizione As String, ByVal Tipo As String, ByVal CodTracciato As Integer, ByVal Sequenza As Integer, ByVal NomeFile As String) As Integer
            Dim Contatore As New AppDBBaseClass.Contatore(AppEnv.EnvConnGlobal.Conn, "Contatori")
            Dim Codice As Integer

            Contatore.GetCounter(AppDBBaseClass.Contatore.Contatori.Definizione_Dati)
            Codice = Contatore.GetCounterValue(1)
            AppEnv.EnvPeriodi.GetPeriodo()
            Esegui(Conn, "INSERT INTO DefinizioneDatiExt (Codice,Descrizione,Tipo,CodTracciato,Sequenza,NomeFile,Data,Periodo,Manuale) VALUES (?,?,?,?,?,?,?,?,?)", _
                   Codice, Descrizione, Tipo, CodTracciato, Sequenza, NomeFile, Now, AppEnv.EnvPeriodi.PeriodoID, "F")
            Return Codice
        End Function

        ''' <summary>Runs one statement, the values bound in order.</summary>
        Friend Shared Sub Esegui(ByVal Conn As AppDb.AppDbConnection, ByVal Testo As String, ByVal ParamArray Valori() As Object)
            Comando(Conn, Testo, Valori).ExecuteNonQuery()
        End Sub

        Friend Shared Function Conta(ByVal Conn As AppDb.AppDbConnection, ByVal Testo As String, ByVal ParamArray Valori() As Object) As Integer
            Return CInt(Comando(Conn, Testo, Valori).ExecuteScalar)
        End Function

        Private Shared Function Comando(ByVal Conn As AppDb.AppDbConnection, ByVal Testo As String, ByVal Valori() As Object) As AppDb.AppDbCommand
            Dim Cmd As New AppDb.AppDbCommand(Conn.ProviderType)
            Dim Parametro As AppDb.AppDbDataParameter

            Cmd.Connection = Conn
            For i As Integer = 0 To Valori.GetUpperBound(0)
                Parametro = New AppDb.AppDbDataParameter(Conn.ProviderType)
                Parametro.ParameterName = "@p" & i.ToString
                Parametro.Value = Valori(i)
                Cmd.Parameters.Add(Parametro)
            Next
            Cmd.CommandText = Testo
            Return Cmd
        End Function

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
