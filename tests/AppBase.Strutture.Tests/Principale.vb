''' <summary>
''' The main window as the programs derive it from AppBase.AppMain (AppMainNota, AppMainRend add
''' the bars of the periods and of the company to the designer's bars). Comando runs the command
''' of a menu item of this group: 3 Parametri_Bilancio, 11 Strutture_Bilancio, 19 Riclassifiche,
''' 27 Tassonomie_XBRL.
''' </summary>
Public Class Principale
    Inherits AppBase.AppMain

    Public Sub New()
        MyBase.New()
        BarManager1.Bars.Add(New DorleMex.XtraBars.Bar(BarManager1, "Periodi"))
        BarManager1.Bars.Add(New DorleMex.XtraBars.Bar(BarManager1, "Società"))
    End Sub

    Public Sub Comando(ByVal Numero As Integer)
        Select Case Numero
            Case 3 : F3()
            Case 11 : F11()
            Case 19 : F19()
            Case 27 : F27()
        End Select
        Application.DoEvents()
    End Sub
End Class
