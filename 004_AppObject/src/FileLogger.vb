Option Explicit On
Imports System.IO

''' <summary>
''' Writes the log of a script run as text: each WriteLog call appends one line (time, entry type,
''' message) to FileName in the folder Path, creating the folder when it is missing.
''' </summary>
Public Class FileLogger
    Implements ILog

    Private prvPath As String
    Private prvFileName As String

    Public Sub New(ByVal FileName As String, ByVal Path As String)
        prvPath = Path
        prvFileName = System.IO.Path.Combine(Path, FileName)
    End Sub

    Public Sub WriteLog(ByVal strMsg As String, ByVal eLogType As EventLogEntryType) Implements ILog.WriteLog
        Directory.CreateDirectory(prvPath)
        File.AppendAllText(prvFileName, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & eLogType.ToString & " " & strMsg & vbCrLf)
    End Sub
End Class
