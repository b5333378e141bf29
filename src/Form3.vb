''' <summary>
''' The name dialog. Form1 puts the mode in its TextBox2 ("DirectoryName", which is also the
''' proposed name, or "Rename" with the old name in TextBox3) and reads the new name back from
''' TextBox2; "" means cancel.
''' </summary>
Public Class Form3

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim f1 As Form1 = Me.Owner

        If f1.TextBox2.Text = "Rename" Then
            Me.Text = "Rename"
            TextBox1.Text = f1.TextBox3.Text
        Else
            Me.Text = "Make Directory"
            TextBox1.Text = f1.TextBox2.Text
        End If
        ' Only OK writes a name back; Cancel or closing the window leaves "".
        f1.TextBox2.Text = ""
        TextBox1.SelectAll()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim f1 As Form1 = Me.Owner
        f1.TextBox2.Text = TextBox1.Text
    End Sub

End Class
