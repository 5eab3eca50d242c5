''' <summary>
''' The window an alarm opens. Label1 shows the alarm's title; closing the window raises ClosedForm.
''' </summary>
Public Class frmMessage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised from FormClosed, so it fires however the window closes: OK, Enter, or the title-bar
    ''' close box.
    ''' </summary>
    Public Event ClosedForm()

    Public Label1 As New Label
    Public WithEvents cmdOK As New Button

    Public Sub New()
        Text = "yTimer2 Alarm"
        Icon = My.Resources.yTimerRed
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(360, 140)
        Font = New Font("Segoe UI", 12.0!)

        Label1.Dock = DockStyle.Fill
        Label1.TextAlign = ContentAlignment.MiddleCenter
        cmdOK.Text = "OK"
        cmdOK.Dock = DockStyle.Bottom
        cmdOK.Height = 40
        ' Pressing Enter clicks OK, which closes the window and so raises ClosedForm.
        AcceptButton = cmdOK
        ' Docking follows the order controls are added: cmdOK, added last, takes the bottom 40
        ' pixels first, and Label1 fills what is left above it.
        Controls.Add(Label1)
        Controls.Add(cmdOK)
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Close()
    End Sub

    Private Sub frmMessage_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RaiseEvent ClosedForm()
    End Sub
End Class
