Option Explicit On
Imports AppDb

''' <summary>
''' The Menu table as Bilancio.NET and Rendiconto.NET read it to build their menu bar: the rows of
''' one MenuID, chosen by the caller through Param(0). Each program has its own MenuID, and the
''' English rows of a menu are stored under its MenuID plus 10.
''' </summary>
Public Class DTMenu
    Inherits AppDBBaseClass.Menu

    Public Enum Menu
        BILANCIO = 1
        RENDICONTO = 2
    End Enum

    ''' <summary>
    ''' Starts on the Bilancio menu; callers set Param(0) to the MenuID they read.
    ''' </summary>
    Public Sub New(ByRef DataAdapterConn As AppDbConnection, ByVal Name As String)
        MyBase.New(DataAdapterConn, Name, Menu.BILANCIO)
    End Sub
End Class
