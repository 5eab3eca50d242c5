Imports Microsoft.VisualBasic.ApplicationServices

Namespace Global.LibLorbetoWin
''' <summary>
''' Shows the running program's name, version and copyright, with a Donate link.
''' </summary>
Public Class frmAbout
    Inherits Form

    Public lblName As New Label
    Public lblVersion As New Label
    Public lblCopyright As New Label
    Public WithEvents lnkDonate As New LinkLabel
    Private cmdOK As New Button
    Private pnlLayout As New FlowLayoutPanel

    ''' <summary>
    ''' The program is the entry assembly or, where a host runs it, the assembly that opens this.
    ''' </summary>
    Public Sub New()
        ' GetEntryAssembly gives Nothing when no managed program started the process, so the
        ' assembly that calls this constructor is used instead. AssemblyInfo then supplies the
        ' product name for both the title and the name label.
        Dim Info As New AssemblyInfo(If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetCallingAssembly()))

        Text = "About " & Info.ProductName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ' With GrowAndShrink the dialog takes the size of the panel and shrinks again when a
        ' control is hidden, so HideDonate leaves no gap.
        AutoSize = True
        AutoSizeMode = AutoSizeMode.GrowAndShrink

        lblName.Text = Info.ProductName
        lblName.Font = New Font(Font.FontFamily, 14, FontStyle.Bold)
        lblVersion.Text = "Version " & Info.Version.ToString
        lblCopyright.Text = Info.Copyright
        lnkDonate.Text = "Donate"
        cmdOK.Text = "OK"
        ' When the form is shown with ShowDialog, clicking OK closes it with that result.
        ' AcceptButton makes Enter do the same.
        cmdOK.DialogResult = DialogResult.OK
        AcceptButton = cmdOK

        pnlLayout.FlowDirection = FlowDirection.TopDown
        pnlLayout.AutoSize = True
        pnlLayout.Padding = New Padding(12)
        ' The order of this array is the top-to-bottom order of the dialog.
        For Each C As Control In New Control() {lblName, lblVersion, lblCopyright, lnkDonate, cmdOK}
            C.AutoSize = True
            pnlLayout.Controls.Add(C)
        Next C
        Controls.Add(pnlLayout)
    End Sub

    Public Sub HideDonate()
        lnkDonate.Visible = False
    End Sub

    Private Sub lnkDonate_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkDonate.LinkClicked
        ' The page is found under BaseAddress, so it follows the UpdateServer setting.
        Dim Www As New clsWww

        Www.VisitLorbetoCom("donate.html")
    End Sub
End Class
End Namespace
