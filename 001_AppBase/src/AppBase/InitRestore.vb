' Creates the configured database by running named sections of a provider-specific SQL script over
' the server connection. Load reads the server and database name from the connection settings and
' enables creation only when a database name is set. btnCrea_Click confirms the choice, finds the
' script beside the program, and runs each section of Sezioni in array order. Each section
' receives the database name as its first script parameter.
Namespace AppBase
    ''' <summary>
    ''' Creazione Archivi Base: creates the global database named by the connection settings (Initial Catalog) on the configured server,
    ''' running the sections of the database script that make a company's tables and then the base archives with their first data.
    ''' </summary>
    Public Class InitRestore

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public AppEnv As AppObject.AppEnv

        ''' <summary>
        ''' The order matters: the database is created first, then its tables, and the records of
        ''' each group only after that group's tables exist.
        ''' </summary>
        Private ReadOnly Sezioni() As String = {"Crea DB Azienda", "Crea Tabelle", "Record Rettifiche", "Crea Tabelle Archivi Base", "Record Archivi Base"}
        Private EnvServer As AppObject.EnvConn

        Private Sub InitRestore_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            EnvServer = New AppObject.EnvConn(AppEnv.CodiceApplicazione)
            lblServer.Text = EnvServer.EnvConnParameter(1, 1)
            lblDatabase.Text = EnvServer.EnvConnParameter(4, 1)
            ' An empty database name disables creation, because the script needs it as ParamSQL(0,
            ' 1).
            btnCrea.Enabled = (lblDatabase.Text <> "")
        End Sub

        ''' <summary>The script of the configured provider, beside the program.</summary>
        Private Function GetScriptName() As String
            ' The provider code is compared with AppDb.ProviderSupported, and every provider other
            ' than MSDE uses the MSSQL script.
            Select Case CInt(EnvServer.EnvConnParameter(0, 1))
                Case AppDb.ProviderSupported.MSDE
                    Return "ScriptMSDE.Sql"
                Case Else
                    Return "ScriptMSSQL.Sql"
            End Select
        End Function

        Private Sub btnCrea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCrea.Click
            Dim Script As AppObject.ScriptSQL
            Dim NomeScript As String

            If MsgBox("Creare gli archivi base nel database " & lblDatabase.Text & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Me.Text) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
            NomeScript = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, GetScriptName())
            If Not System.IO.File.Exists(NomeScript) Then
                MsgBox("Script non trovato: " & NomeScript, MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            Try
                EnvServer.EnvConnEngOpen()
                Script = New AppObject.ScriptSQL(AppEnv.Path & "\Documenti")
                Script.ParamSQL(0, 1) = lblDatabase.Text
                For Each Sezione As String In Sezioni
                    lblStato.Text = Sezione
                    lblStato.Refresh()
                    ' An exception in a section stops the remaining ones and leaves lblStato
                    ' showing that section's name. The Finally block only restores the cursor.
                    Script.ExecuteScriptSQL(EnvServer.Conn, NomeScript, Sezione)
                Next
                EnvServer.Conn.Close()
                lblStato.Text = "Archivi base creati."
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub btnChiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChiudi.Click
            Me.Close()
        End Sub

    End Class
End Namespace
