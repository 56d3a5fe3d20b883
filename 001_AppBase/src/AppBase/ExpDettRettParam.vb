' Modal-style options dialog that copies three checkbox choices into a caller-supplied ExpDettRett
' object when confirmed. Captions come from resources on load, and the first checkbox decides
' which of the other two is usable.
Option Explicit On 
Option Strict On

Namespace AppBase
Public Class ExpDettRettParam
    Inherits System.Windows.Forms.Form

    Private ResourceMgr As New System.Resources.ResourceManager("AppBase._ExpDettRettParam", System.Reflection.Assembly.GetExecutingAssembly)

    ''' <summary>
    ''' Must be set by the caller before Button1 is clicked, or the assignments there fail on
    ''' Nothing.
    ''' </summary>
    Public ExpDettRettObj As ExpDettRett

    Private Sub ExpDettRettParam_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        EspSottoconti.Properties.Caption = CStr(ResourceMgr.GetObject("EspSottoconti_caption"))
        EspContiVal.Properties.Caption = CStr(ResourceMgr.GetObject("EspContiVal_caption"))
        EspSottocontiVal.Properties.Caption = CStr(ResourceMgr.GetObject("EspSottocontiVal_caption"))

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Only Checked maps to True; Unchecked and Indeterminate both give False.
        ExpDettRettObj.EsportaSottoconti = CBool(IIf(EspSottoconti.CheckState = CheckState.Checked, True, False))
        ExpDettRettObj.EsportaContiValorizzati = CBool(IIf(EspContiVal.CheckState = CheckState.Checked, True, False))
        ExpDettRettObj.EsportaSottocontiValorizzati = CBool(IIf(EspSottocontiVal.CheckState = CheckState.Checked, True, False))

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without writing, so ExpDettRettObj keeps its earlier values.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub EspSottoconti_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EspSottoconti.EditValueChanged
        ' Whichever option gets disabled here is also unchecked, so a greyed-out choice never
        ' stays selected.
        If EspSottoconti.CheckState = CheckState.Checked Then
            EspContiVal.Enabled = False
            EspSottocontiVal.Enabled = True
            EspContiVal.CheckState = CheckState.Unchecked

        Else
            EspContiVal.Enabled = True
            EspSottocontiVal.Enabled = False
            EspSottocontiVal.CheckState = CheckState.Unchecked
        End If
    End Sub
End Class
End Namespace
