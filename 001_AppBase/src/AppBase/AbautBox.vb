' Fills an About dialog from assembly metadata and the shared AppEnv, and shows a logo in place of
' the company labels when one sits beside the executable. It also reports SQL Server details, read
' by splitting the global connection string and by opening a short-lived connection to fetch the
' server version.
Imports System.Data.SqlClient

Namespace AppBase
Public NotInheritable Class AbautBox

    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads VersionDB, Path and
    ''' EnvConnGlobal.Conn from it.
    ''' </summary>
    Public AppEnv As AppObject.AppEnv

    Private Sub AbautBox_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim vConnection() As String

        ' When the logo file exists, the picture replaces the company name and description labels
        ' and the form takes a fixed 550x320 size.
        If (System.IO.File.Exists(My.Application.Info.DirectoryPath.ToString & "\Logo_Small.png")) Then
            Me.PictureBox1.BackgroundImage = System.Drawing.Image.FromFile(IO.Path.Combine(My.Application.Info.DirectoryPath, "Logo_Small.png"))
            Me.PictureBox1.BackgroundImageLayout = ImageLayout.None
            Me.LabelCompanyName.Visible = False
            Me.LabelCompanyDescription.Visible = False
            Me.Width = 550
            Me.Height = 320
        End If

        Dim applicationTitle As String
        ' A non-empty Title selects ProductName; otherwise the assembly name without its extension
        ' is used.
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.ProductName
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        Me.Text = String.Format("Informazioni su {0}", applicationTitle)
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.TextBoxDescription.Text = My.Application.Info.Description
        Me.LabelVersion.Text = String.Format("Versione prodotto: {0}", My.Application.Info.Version.ToString)
        Me.LabelVersionDB.Text = String.Format("Versione DB dati: {0}", AppEnv.VersionDB)
        Me.LabelPathDoc.Text = String.Format("Percorso documenti: {0}", AppEnv.Path)
        Me.LabelPathBCK.Text = String.Format("Percorso eseguibile: {0}", My.Application.Info.DirectoryPath.ToString)

        Me.LabelCompanyName.Text = My.Application.Info.CompanyName

        ' Parsing is positional: part 0 is read as the server, part 1 as the user and part 3 as
        ' the database, each split on "=". For "Data Source=S;User ID=U;Password=P;Initial
        ' Catalog=D" this shows S, U and D. Fewer parts, or a part without "=", throws an index
        ' error.
        vConnection = AppEnv.EnvConnGlobal.Conn.ConnectionString.Split(CChar(";"))
        Me.LabelInfoSQL.Text = String.Format("Nome server SQL: {0}", vConnection(0).Split(CChar("="))(1)) & vbCrLf
        Me.LabelInfoSQL.Text += String.Format("Utente: {0}", vConnection(1).Split(CChar("="))(1)) & vbCrLf
        Me.LabelInfoSQL.Text += String.Format("Database: {0}", vConnection(3).Split(CChar("="))(1)) & vbCrLf

        Me.LabelInfoSQL.Text += String.Format("Versione SQL: {0}", CreateSqlConnection(AppEnv.EnvConnGlobal.Conn.ConnectionString))

    End Sub

    ''' <summary>
    ''' The Using block closes the connection even though Return happens inside it, so each call
    ''' opens and disposes its own connection. An open failure propagates to the Load handler.
    ''' </summary>
    Private Function CreateSqlConnection(ByVal connectionString As String) As String
        Using connection As SqlConnection = New SqlConnection(connectionString)
            connection.Open()
            Return connection.ServerVersion
        End Using
    End Function

End Class
End Namespace
