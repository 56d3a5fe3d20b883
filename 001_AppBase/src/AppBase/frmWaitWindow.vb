Namespace AppBase
    ''' <summary>
    ''' Progress window shown while ToWord builds a document (ShowWaitForm / SetWaitFormProgressBar).
    ''' </summary>
    Public Class frmWaitWindow

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>Moves the progress bar to the given percentage (0-100).</summary>
        Public Sub SetPerformStep(ByVal Value As Integer)
            ProgressBar1.Value = Math.Max(ProgressBar1.Minimum, Math.Min(ProgressBar1.Maximum, Value))
            Me.Refresh()
        End Sub

    End Class
End Namespace
