' Runs the adjustments window over a base form, adding only the selection wiring and a few layout
' tweaks. Both menu items share one SelezionaRendiconto window and pass it to the base
' OpenSelezionaBilancio, with mode 1 or 2. The row and connection chosen there come back through
' the SelectedRow event and go unchanged to the base handler.
Imports AppBase
Imports AppObject

Partial Public Class RettificheRend

#Region " Descrizione classe "
    '*******************************************************************************
    ' Gestione delle rettifiche alle uscite
    '
    '*******************************************************************************
#End Region

    ''' <summary>
    ''' Declared WithEvents so the Handles clause below can bind to it; one instance is kept and
    ''' reused by both menu items.
    ''' </summary>
    Private WithEvents SelBil As SelezionaRendiconto
    Private ResourceMgr As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LangDesc))

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' These two controls are hidden on every instance of this form.
        Label5.Visible = False
        GroupBox2.Visible = False
    End Sub

#Region " Codice locale "

    Protected Overrides Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A window that was never opened, or was closed and disposed, is rebuilt; an open one is
        ' brought to the front, so only one selection window exists per form.
        If SelBil Is Nothing OrElse SelBil.IsDisposed() Then
            SelBil = New SelezionaRendiconto
        Else
            SelBil.Activate()
        End If
        OpenSelezionaBilancio(SelBil, 1)
    End Sub

    Protected Overrides Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If SelBil Is Nothing OrElse SelBil.IsDisposed() Then
            SelBil = New SelezionaRendiconto
        Else
            SelBil.Activate()
        End If
        OpenSelezionaBilancio(SelBil, 2)
    End Sub

    ''' <summary>
    ''' The Handles clause needs this class's own WithEvents field, so this forwarder is how the
    ''' base logic receives the selection.
    ''' </summary>
    Private Sub SelBil_SelectedRow(ByRef Row As DataRow, ByRef Conn As AppDb.AppDbConnection) Handles SelBil.SelectedRow
        MyBase.SelBil_SelectedRow(Row, Conn)
    End Sub

    Private Sub RettificheRend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the ContiOrdine group changes the title; every other group keeps the title set
        ' elsewhere.
        If Me.GruppoRettifiche = DERettificheTeste.GruppiRettifiche.ContiOrdine Then Me.Text = "Rettifiche Movimenti quote"
    End Sub
#End Region

End Class
