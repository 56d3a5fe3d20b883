' On load, the form lists the backup files in a network folder in a grid, with company names taken
' from BckInfo.Xml in that same folder. NetPathForBackupFolder must be set before the form loads,
' because Load passes it to BackUpInfo.
Imports System.Data.SqlClient
Imports System.IO
Namespace AppBase
Partial Public Class ExtRestoreDB

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

	Public NetPathForBackupFolder As String
	Dim LocalPathForBackupFolder As String

    Private Sub ExtRestoreDB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim mBackUpInfo As New AppBase.BackUpInfo(NetPathForBackupFolder)
		mBackUpInfo.LoadBackUpInfo()
		AppGrid1.DataSource = mBackUpInfo.prvBackUpData
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub
End Class

Public Class BackUpInfo
    Dim prvNetPathForBackupFolder As String
    Public prvBackUpData As New DataTable

    ''' <summary>
    ''' Defines the five grid columns; rows appear only once LoadBackUpInfo is called.
    ''' </summary>
    Sub New(ByVal NetPathForBackupFolder As String)
        prvNetPathForBackupFolder = NetPathForBackupFolder
        prvBackUpData.Columns.Add("FileName", GetType(System.String))
        prvBackUpData.Columns.Add("CodAzienda", GetType(System.String))
        prvBackUpData.Columns.Add("Azienda", GetType(System.String))
        prvBackUpData.Columns.Add("Data", GetType(System.DateTime))
        prvBackUpData.Columns.Add("DBName", GetType(System.String))
    End Sub
    Sub LoadBackUpInfo()
        Dim di As New IO.DirectoryInfo(prvNetPathForBackupFolder)
        Dim fi As IO.FileInfo
        Dim ds As New DataSet
        Dim dt As DataTable
        Dim mRow As DataRow
        Dim ts As TimeSpan

        ds.ReadXml(prvNetPathForBackupFolder & "\" & "BckInfo.Xml")
        dt = ds.Tables(0)

        For Each fi In di.GetFiles("Merger*.*")
            With fi
                ' Only 21-character names are parsed: characters 6-8 are the company code, 10-11
                ' the day, 12-13 the month, 14-15 a two-digit year and 16-20 the seconds since
                ' midnight.
                If .Name.Length = 21 Then
                    mRow = prvBackUpData.NewRow
                    mRow("FileName") = fi.Name

                    ' For example, "05400" gives 5400 seconds, which is 01:30:00.
                    ts = TimeSpan.FromSeconds(CInt(.Name.Substring(16, 5)))
                    mRow("Data") = New DateTime(System.Globalization.CultureInfo.InvariantCulture.Calendar.ToFourDigitYear(CInt(.Name.Substring(14, 2))), .Name.Substring(12, 2), .Name.Substring(10, 2), ts.Hours, ts.Minutes, ts.Seconds)
                    ' CInt drops leading zeros, so code "007" matches Codice='7'; with no match,
                    ' Azienda and CodAzienda stay DBNull.
                    Dim aryRows() As DataRow = dt.Select("Codice='" & CInt(.Name.Substring(6, 3)) & "'")
                    If aryRows.Length > 0 Then
                        mRow("Azienda") = aryRows(0)("RagioneSociale")
                        mRow("CodAzienda") = aryRows(0)("Codice")
                    End If
                    ' This is "Merger" plus the three-digit code.
                    mRow("DBName") = .Name.Substring(0, 9)
                    prvBackUpData.Rows.Add(mRow)
                End If
            End With
        Next
    End Sub

End Class
End Namespace
