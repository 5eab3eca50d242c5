Namespace Global.LibLorbetoWin
''' <summary>
''' A borderless start-up window: the image with a status line under it.
''' </summary>
Public Class frmSplash
    Inherits Form

    Public lblStatus As New Label
    Private picSplash As New PictureBox

    Public Sub New(Splash As Image)
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False

        picSplash.Image = Splash
        picSplash.Dock = DockStyle.Fill
        picSplash.SizeMode = PictureBoxSizeMode.CenterImage
        lblStatus.Dock = DockStyle.Bottom
        lblStatus.TextAlign = ContentAlignment.MiddleCenter
        ' WinForms docks controls in reverse order of adding. The label, added last, takes the
        ' bottom strip first, and the picture fills what is left.
        Controls.Add(picSplash)
        Controls.Add(lblStatus)
        ' Fits the window to the whole image plus the status line. An image 400 by 300 with a
        ' label 23 high gives a client area of 400 by 323.
        ClientSize = New Size(Splash.Width, Splash.Height + lblStatus.Height)
    End Sub
End Class
End Namespace
