Imports LibLorbetoWin.Globals.modGlobals

Namespace Global.LibLorbetoWin
''' <summary>
''' Asks for a name and serial and checks them with cReg. It stores nothing: the caller reads the
''' registration again after the dialog closes.
''' </summary>
Public Class frmReg
    Inherits Form

    Public txtName As New TextBox
    Public txtSerial As New TextBox
    Public WithEvents cmdOK As New Button
    Private cmdCancel As New Button
    Private pnlLayout As New FlowLayoutPanel
    Private mvarProgramCode As String

    Public Sub New(ProgramCode As String, ProgramName As String)
        mvarProgramCode = ProgramCode
        Text = "Register " & ProgramName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink

        txtName.Width = 260
        txtSerial.Width = 260
        cmdOK.Text = "OK"
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        AcceptButton = cmdOK
        CancelButton = cmdCancel

        pnlLayout.FlowDirection = FlowDirection.TopDown
        pnlLayout.AutoSize = True
        pnlLayout.Padding = New Padding(12)
        pnlLayout.Controls.AddRange(New Control() {New Label With {.Text = "Name", .AutoSize = True}, txtName,
                                                New Label With {.Text = "Serial", .AutoSize = True}, txtSerial, cmdOK, cmdCancel})
        Controls.Add(pnlLayout)
    End Sub

    ''' <summary>
    ''' A refused serial keeps the dialog open so the user can correct it.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If txtName.Text.Trim = "" Or txtSerial.Text.Trim = "" Then
            MsgBox("Please enter both your name and your serial.", MsgBoxStyle.Exclamation)
        ElseIf cReg.PassedReg(mvarProgramCode, txtName.Text.Trim, txtSerial.Text.Trim) Then
            DialogResult = DialogResult.OK
        Else
            MsgBox("The serial is not valid for this name.", MsgBoxStyle.Exclamation)
        End If
    End Sub
End Class
End Namespace
