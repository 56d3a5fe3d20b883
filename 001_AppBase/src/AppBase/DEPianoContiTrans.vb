Namespace AppBase
    ''' <summary>
    ''' The accounts of the imported data of one balance that no transcoding row uses yet
    ''' (NumTrascodifiche = 0): what is left to transcode.
    ''' </summary>
    Public Class DEPianoContiTrans
        Inherits DEPianoConti

        Public Sub New(ByRef DataAdapterConn As AppDb.AppDbConnection, ByVal Name As String, ByVal CodiceBilancio As Integer)
            MyBase.New(DataAdapterConn, Name, CodiceBilancio)
            MyBase.WhereString = "NumTrascodifiche = 0"
        End Sub

    End Class
End Namespace
