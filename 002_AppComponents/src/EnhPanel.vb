''' <summary>
''' Panel whose single-line border is drawn in BorderColor instead of the system colour.
''' </summary>
Public Class EnhPanel
   Inherits System.Windows.Forms.Panel

   Private prvBorderStyle As BorderStyle = Windows.Forms.BorderStyle.None
   Private prvBorderColor As Color = Color.Empty
   Private prvBorderTest As Boolean = False

   Public Sub New()
      MyBase.New()
      Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
   End Sub

   ''' <summary>
   ''' FixedSingle draws a one-pixel border in BorderColor inside the panel, Fixed3D a sunken one;
   ''' the panel itself keeps no system border, and its child controls lie inside the border.
   ''' </summary>
   Public Shadows Property BorderStyle() As BorderStyle
      Get
         Return prvBorderStyle
      End Get
      Set(ByVal Value As BorderStyle)
         prvBorderStyle = Value
         MyBase.BorderStyle = Windows.Forms.BorderStyle.None
         Select Case Value
            Case Windows.Forms.BorderStyle.None
               Me.DockPadding.All = 0
            Case Windows.Forms.BorderStyle.FixedSingle
               Me.DockPadding.All = 1
            Case Else
               Me.DockPadding.All = 2
         End Select
         Me.Invalidate()
      End Set
   End Property

   ''' <summary>
   ''' Colour of the border; Color.Empty draws it in the system's dark control colour.
   ''' </summary>
   Public Property BorderColor() As Color
      Get
         Return prvBorderColor
      End Get
      Set(ByVal Value As Color)
         prvBorderColor = Value
         Me.Invalidate()
      End Set
   End Property

   ''' <summary>
   ''' When True the border is drawn in red whatever BorderStyle is, to show the panel's bounds.
   ''' </summary>
   Public Property _BorderTest() As Boolean
      Get
         Return prvBorderTest
      End Get
      Set(ByVal Value As Boolean)
         prvBorderTest = Value
         Me.Invalidate()
      End Set
   End Property

   Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
      MyBase.OnPaint(e)
      If prvBorderStyle = Windows.Forms.BorderStyle.Fixed3D AndAlso Not prvBorderTest Then
         ControlPaint.DrawBorder3D(e.Graphics, Me.ClientRectangle, Border3DStyle.Sunken)
         Return
      End If
      Dim clr As Color
      If prvBorderTest Then
         clr = Color.Red
      ElseIf prvBorderStyle = Windows.Forms.BorderStyle.None Then
         Return
      ElseIf prvBorderColor.IsEmpty Then
         clr = SystemColors.ControlDark
      Else
         clr = prvBorderColor
      End If
      Using p As New Pen(clr, 1)
         e.Graphics.DrawRectangle(p, 0, 0, Me.ClientSize.Width - 1, Me.ClientSize.Height - 1)
      End Using
   End Sub

End Class
