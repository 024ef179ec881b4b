<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblProductName.Location = New System.Drawing.Point(12, 12)
        Me.lblProductName.Size = New System.Drawing.Size(360, 17)
        Me.lblVersion.Location = New System.Drawing.Point(12, 35)
        Me.lblVersion.Size = New System.Drawing.Size(360, 17)
        Me.lblCopyright.Location = New System.Drawing.Point(12, 58)
        Me.lblCopyright.Size = New System.Drawing.Size(360, 17)
        Me.lblCompanyName.Location = New System.Drawing.Point(12, 81)
        Me.lblCompanyName.Size = New System.Drawing.Size(360, 17)
        Me.txtDescription.Location = New System.Drawing.Point(12, 104)
        Me.txtDescription.Multiline = True
        Me.txtDescription.ReadOnly = True
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDescription.Size = New System.Drawing.Size(360, 90)
        Me.txtDescription.TabStop = False
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOK.Location = New System.Drawing.Point(297, 204)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "&OK"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(384, 239)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblProductName, Me.lblVersion, Me.lblCopyright, Me.lblCompanyName, Me.txtDescription, Me.btnOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

End Class
