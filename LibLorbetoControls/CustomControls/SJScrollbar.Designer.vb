Namespace CustomControls
Partial Class SJScrollbar
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        ' 
        ' SJScrollbar
        ' 
        Me.Name = "SJScrollbar"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
