''' <summary>
''' Shows a window kept above all other windows; its button sets the shared StopFlag to True, and
''' this form never clears it.
''' </summary>
Public Class Form2

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '終了します

        StopFlag = True
    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = True
    End Sub
End Class
