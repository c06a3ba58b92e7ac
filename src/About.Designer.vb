<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.txtHistorique = New System.Windows.Forms.TextBox
        Me.btOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblName.Location = New System.Drawing.Point(12, 9)
        Me.lblName.Name = "lblName"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(12, 36)
        Me.lblVersion.Name = "lblVersion"
        '
        'txtHistorique
        '
        Me.txtHistorique.Location = New System.Drawing.Point(12, 60)
        Me.txtHistorique.Multiline = True
        Me.txtHistorique.Name = "txtHistorique"
        Me.txtHistorique.ReadOnly = True
        Me.txtHistorique.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtHistorique.Size = New System.Drawing.Size(400, 160)
        Me.txtHistorique.TabIndex = 1
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(337, 228)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 0
        Me.btOK.Text = "OK"
        AddHandler Me.btOK.Click, AddressOf Me.BtOKClick
        '
        'About
        '
        Me.AcceptButton = Me.btOK
        Me.ClientSize = New System.Drawing.Size(424, 261)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.txtHistorique)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "A propos de SyncMX"
        AddHandler Me.Load, AddressOf Me.AboutLoad
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private lblName As System.Windows.Forms.Label
    Private lblVersion As System.Windows.Forms.Label
    Private txtHistorique As System.Windows.Forms.TextBox
    Private btOK As System.Windows.Forms.Button

End Class
