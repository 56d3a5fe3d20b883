' Backs up either the local or the global database to a file under the environment's backup path.
' The constructor sets the UI culture from the given language before building the controls, so the
' Load handler reads localized captions. Button1 asks for confirmation, picks the database from
' CheckEdit2 and runs EseguiBackup, which issues a BACKUP DATABASE command and reports the file
' name or the error. MyEnv must be assigned before a backup runs.
Imports System.Globalization
Imports System.Resources
Imports System.Threading


Imports AppDb
Imports AppObject


Namespace AppBase


Public Class BackupDB

    Dim ResourceMgr As ResourceManager

    Public MyEnv As AppObject.AppEnv
    ''' <summary>
    ''' True backs up the local connection's database and False the global one; Button1 overwrites
    ''' it from CheckEdit2 before every backup.
    ''' </summary>
    Public DBAzienda As Boolean = True
    Public Sub New(ByRef Language As String)
        MyBase.New()

        ' Creazione risorse
        ResourceMgr = New ResourceManager("AppBase._BackupDB", GetType(BackupDB).Assembly)

        If (Not Language Is Nothing) Then
            Try
                ' An unknown culture name throws here; the catch only warns, and the current
                ' culture stays in effect.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(Language)
            Catch
                MessageBox.Show("The language you have selected is not avaiable!" + ControlChars.CrLf + "The application will use the default language", "Application message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        InitializeComponent()
    End Sub

    Private Sub BackupDB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Languages
        CheckEdit1.Properties.Caption = ResourceMgr.GetObject("CheckEdit1_caption")
        CheckEdit2.Properties.Caption = ResourceMgr.GetObject("CheckEdit2_caption")


    End Sub

    Public Sub EseguiBackup()
        Dim DBName As String
        Dim myConn As EnvConn
        Dim myCmd As AppDbCommand
        Dim intervallo As TimeSpan
        Dim adessoora As Date
        Dim blkbackup As String


        If Me.DBAzienda Then
            myConn = MyEnv.EnvConnLocal
            DBName = MyEnv.EnvConnLocal.Conn.Database
        Else
            myConn = MyEnv.EnvConnGlobal
            DBName = MyEnv.EnvConnGlobal.Conn.Database
        End If

        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Refresh()

        myCmd = New AppDbCommand(myConn.Conn.ProviderType)
        adessoora = Now()
        intervallo = New TimeSpan(adessoora.Hour, adessoora.Minute, adessoora.Second)
        ' The seconds since midnight are padded to five digits, so at 00:01:40 the name ends in
        ' 00100, and at 14:05:30 in 50730.
        blkbackup = DBName & "_" & Format(Today, "ddMMyy") & Format(intervallo.TotalSeconds, "00000")

        myCmd.Connection = myConn.Conn
        myCmd.CommandTimeout = 120
        ' Doubling ] and ' keeps the database name and path from breaking out of the bracketed
        ' identifier and the string literal.
        myCmd.CommandText = "BACKUP DATABASE [" & DBName.Replace("]", "]]") & "] TO DISK = '" & (MyEnv.PathBck & "\" & blkbackup).Replace("'", "''") & "'"
        Try
            myCmd.ExecuteNonQuery()
        Catch x As System.Exception
            ' The cursor and the enabled state are restored before leaving, otherwise the form
            ' would stay locked.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(ResourceMgr.GetObject("ErrorMsg1") & ControlChars.CrLf & x.Message, MsgBoxStyle.Critical)
            Me.Enabled = True
            Exit Sub
        End Try

        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox(MyEnv.ReplaceSTR(ResourceMgr.GetObject("InfoMsg1"), New String() {blkbackup}), MsgBoxStyle.Information)
        Me.Enabled = True
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If (MsgBox(ResourceMgr.GetObject("InfoMsg2"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No) Then
            Exit Sub
        End If

        ' CheckState converts to Boolean: Unchecked is False, and Checked or Indeterminate is
        ' True.
        DBAzienda = CheckEdit2.CheckState


        EseguiBackup()


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()

    End Sub


    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
End Namespace
