''' <summary>
''' The main window as the programs derive it from AppBase.AppMain (AppMainNota, AppMainRend add
''' the bars of the periods and of the company to the designer's menu and status bars), with the
''' menu of the MenuDefs rows that AppMain itself builds. Comando runs the command of a menu item.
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
            Case 2 : F2()
            Case 5 : F5()
            Case 6 : F6()
            Case 7 : F7()
            Case 8 : F8()
            Case 9 : F9()
            Case 10 : F10()
            Case 13 : F13()
            Case 14 : F14()
            Case 15 : F15()
            Case 16 : F16()
            Case 28 : F28()
            Case 99 : F99()
            Case 100 : F100()
        End Select
        Application.DoEvents()
    End Sub

    Public Function Figlia(ByVal Nome As String) As Form
        For Each Finestra As Form In MdiChildren
            If Finestra.Name = Nome Then Return Finestra
        Next
        Return Nothing
    End Function
End Class
