''' <summary>
''' Logo Animation Tester: clicking the picture plays the logo animation set in identity\seq,
''' through the same routine as the main window's logo.
''' </summary>
Public Class Form4

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Form1.pictureboxanimate(PictureBox1)
    End Sub

End Class
