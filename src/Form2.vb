''' <summary>
''' The copy-to-lookup popup. Form1 navigates its WebBrowser1 and saves its size in w2 and h2.
''' </summary>
Public Class Form2

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = My.Settings.w2
        Me.Height = My.Settings.h2
    End Sub

End Class
