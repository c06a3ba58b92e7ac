<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Options
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.chkProgression = New System.Windows.Forms.CheckBox
        Me.chkIgnoreSymlink = New System.Windows.Forms.CheckBox
        Me.chkCasse = New System.Windows.Forms.CheckBox
        Me.chkMatchSize = New System.Windows.Forms.CheckBox
        Me.chkAutoShow = New System.Windows.Forms.CheckBox
        Me.chkShowSize = New System.Windows.Forms.CheckBox
        Me.chkRestoreSize = New System.Windows.Forms.CheckBox
        Me.chkSavePaths = New System.Windows.Forms.CheckBox
        Me.chkLoadRecents = New System.Windows.Forms.CheckBox
        Me.chkCheckForUpdate = New System.Windows.Forms.CheckBox
        Me.chkShellIntegration = New System.Windows.Forms.CheckBox
        Me.chkRule1 = New System.Windows.Forms.CheckBox
        Me.chkRule2 = New System.Windows.Forms.CheckBox
        Me.chkRule3 = New System.Windows.Forms.CheckBox
        Me.chkRule4 = New System.Windows.Forms.CheckBox
        Me.lblTimeOffset = New System.Windows.Forms.Label
        Me.nudTimeOffset = New System.Windows.Forms.NumericUpDown
        Me.lblTimeTolerance = New System.Windows.Forms.Label
        Me.nudTimeTolerance = New System.Windows.Forms.NumericUpDown
        Me.lblCritere = New System.Windows.Forms.Label
        Me.cboCritere = New System.Windows.Forms.ComboBox
        Me.btOK = New System.Windows.Forms.Button
        Me.btCancel = New System.Windows.Forms.Button
        Me.grpOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpOptions
        '
        Me.grpOptions.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkProgression, Me.chkIgnoreSymlink, Me.chkCasse, Me.chkMatchSize, Me.chkAutoShow, Me.chkShowSize, Me.chkRestoreSize, Me.chkSavePaths, Me.chkLoadRecents, Me.chkCheckForUpdate, Me.chkShellIntegration, Me.chkRule1, Me.chkRule2, Me.chkRule3, Me.chkRule4, Me.lblTimeOffset, Me.nudTimeOffset, Me.lblTimeTolerance, Me.nudTimeTolerance, Me.lblCritere, Me.cboCritere})
        Me.grpOptions.Location = New System.Drawing.Point(12, 6)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(600, 296)
        Me.grpOptions.TabIndex = 0
        Me.grpOptions.TabStop = False
        '
        'chkProgression
        '
        Me.chkProgression.AutoSize = True
        Me.chkProgression.Location = New System.Drawing.Point(12, 20)
        Me.chkProgression.Name = "chkProgression"
        Me.chkProgression.TabIndex = 0
        Me.chkProgression.Tag = "Progression"
        Me.chkProgression.Text = "Afficher la progression des traitements"
        '
        'chkIgnoreSymlink
        '
        Me.chkIgnoreSymlink.AutoSize = True
        Me.chkIgnoreSymlink.Location = New System.Drawing.Point(12, 45)
        Me.chkIgnoreSymlink.Name = "chkIgnoreSymlink"
        Me.chkIgnoreSymlink.TabIndex = 1
        Me.chkIgnoreSymlink.Tag = "IgnoreSymlink"
        Me.chkIgnoreSymlink.Text = "Ignorer les liens symboliques"
        '
        'chkCasse
        '
        Me.chkCasse.AutoSize = True
        Me.chkCasse.Location = New System.Drawing.Point(12, 70)
        Me.chkCasse.Name = "chkCasse"
        Me.chkCasse.TabIndex = 2
        Me.chkCasse.Tag = "Casse"
        Me.chkCasse.Text = "Respecter la casse des noms"
        '
        'chkMatchSize
        '
        Me.chkMatchSize.AutoSize = True
        Me.chkMatchSize.Location = New System.Drawing.Point(12, 95)
        Me.chkMatchSize.Name = "chkMatchSize"
        Me.chkMatchSize.TabIndex = 3
        Me.chkMatchSize.Tag = "MatchSize"
        Me.chkMatchSize.Text = "Doublons : même taille exigée"
        '
        'chkAutoShow
        '
        Me.chkAutoShow.AutoSize = True
        Me.chkAutoShow.Location = New System.Drawing.Point(12, 120)
        Me.chkAutoShow.Name = "chkAutoShow"
        Me.chkAutoShow.TabIndex = 4
        Me.chkAutoShow.Tag = "AutoShow"
        Me.chkAutoShow.Text = "Afficher le récapitulatif après comparaison"
        '
        'chkShowSize
        '
        Me.chkShowSize.AutoSize = True
        Me.chkShowSize.Location = New System.Drawing.Point(12, 145)
        Me.chkShowSize.Name = "chkShowSize"
        Me.chkShowSize.TabIndex = 5
        Me.chkShowSize.Tag = "ShowSize"
        Me.chkShowSize.Text = "Afficher les tailles dans le récapitulatif"
        '
        'chkRestoreSize
        '
        Me.chkRestoreSize.AutoSize = True
        Me.chkRestoreSize.Location = New System.Drawing.Point(12, 170)
        Me.chkRestoreSize.Name = "chkRestoreSize"
        Me.chkRestoreSize.TabIndex = 6
        Me.chkRestoreSize.Tag = "RestoreSize"
        Me.chkRestoreSize.Text = "Restaurer la taille de la fenêtre"
        '
        'chkSavePaths
        '
        Me.chkSavePaths.AutoSize = True
        Me.chkSavePaths.Location = New System.Drawing.Point(12, 195)
        Me.chkSavePaths.Name = "chkSavePaths"
        Me.chkSavePaths.TabIndex = 7
        Me.chkSavePaths.Tag = "SavePaths"
        Me.chkSavePaths.Text = "Sauvegarder les sources dans les listes"
        '
        'chkLoadRecents
        '
        Me.chkLoadRecents.AutoSize = True
        Me.chkLoadRecents.Location = New System.Drawing.Point(306, 20)
        Me.chkLoadRecents.Name = "chkLoadRecents"
        Me.chkLoadRecents.TabIndex = 8
        Me.chkLoadRecents.Tag = "LoadRecents"
        Me.chkLoadRecents.Text = "Recharger les dernières sources au démarrage"
        '
        'chkCheckForUpdate
        '
        Me.chkCheckForUpdate.AutoSize = True
        Me.chkCheckForUpdate.Location = New System.Drawing.Point(306, 45)
        Me.chkCheckForUpdate.Name = "chkCheckForUpdate"
        Me.chkCheckForUpdate.TabIndex = 9
        Me.chkCheckForUpdate.Tag = "CheckForUpdate"
        Me.chkCheckForUpdate.Text = "Vérifier les mises à jour au démarrage"
        '
        'chkShellIntegration
        '
        Me.chkShellIntegration.AutoSize = True
        Me.chkShellIntegration.Location = New System.Drawing.Point(306, 70)
        Me.chkShellIntegration.Name = "chkShellIntegration"
        Me.chkShellIntegration.TabIndex = 10
        Me.chkShellIntegration.Tag = "ShellIntegration"
        Me.chkShellIntegration.Text = "Intégrer SyncMX au menu des dossiers"
        '
        'chkRule1
        '
        Me.chkRule1.AutoSize = True
        Me.chkRule1.Location = New System.Drawing.Point(306, 95)
        Me.chkRule1.Name = "chkRule1"
        Me.chkRule1.TabIndex = 11
        Me.chkRule1.Tag = "Rule1"
        Me.chkRule1.Text = "Synchro partielle : copier de 1 vers 2"
        '
        'chkRule2
        '
        Me.chkRule2.AutoSize = True
        Me.chkRule2.Location = New System.Drawing.Point(306, 120)
        Me.chkRule2.Name = "chkRule2"
        Me.chkRule2.TabIndex = 12
        Me.chkRule2.Tag = "Rule2"
        Me.chkRule2.Text = "Synchro partielle : copier de 2 vers 1"
        '
        'chkRule3
        '
        Me.chkRule3.AutoSize = True
        Me.chkRule3.Location = New System.Drawing.Point(306, 145)
        Me.chkRule3.Name = "chkRule3"
        Me.chkRule3.TabIndex = 13
        Me.chkRule3.Tag = "Rule3"
        Me.chkRule3.Text = "Synchro partielle : supprimer sur 1"
        '
        'chkRule4
        '
        Me.chkRule4.AutoSize = True
        Me.chkRule4.Location = New System.Drawing.Point(306, 170)
        Me.chkRule4.Name = "chkRule4"
        Me.chkRule4.TabIndex = 14
        Me.chkRule4.Tag = "Rule4"
        Me.chkRule4.Text = "Synchro partielle : supprimer sur 2"
        '
        'lblTimeOffset
        '
        Me.lblTimeOffset.AutoSize = True
        Me.lblTimeOffset.Location = New System.Drawing.Point(12, 225)
        Me.lblTimeOffset.Name = "lblTimeOffset"
        Me.lblTimeOffset.Text = "Décalage horaire de la source 2 (heures)"
        '
        'nudTimeOffset
        '
        Me.nudTimeOffset.Minimum = -24
        Me.nudTimeOffset.Maximum = 24
        Me.nudTimeOffset.Location = New System.Drawing.Point(260, 222)
        Me.nudTimeOffset.Name = "nudTimeOffset"
        Me.nudTimeOffset.Size = New System.Drawing.Size(150, 20)
        Me.nudTimeOffset.TabIndex = 15
        Me.nudTimeOffset.Tag = "TimeOffset"
        '
        'lblTimeTolerance
        '
        Me.lblTimeTolerance.AutoSize = True
        Me.lblTimeTolerance.Location = New System.Drawing.Point(12, 245)
        Me.lblTimeTolerance.Name = "lblTimeTolerance"
        Me.lblTimeTolerance.Text = "Tolérance sur les dates (secondes)"
        '
        'nudTimeTolerance
        '
        Me.nudTimeTolerance.Minimum = 0
        Me.nudTimeTolerance.Maximum = 3600
        Me.nudTimeTolerance.Location = New System.Drawing.Point(260, 242)
        Me.nudTimeTolerance.Name = "nudTimeTolerance"
        Me.nudTimeTolerance.Size = New System.Drawing.Size(150, 20)
        Me.nudTimeTolerance.TabIndex = 16
        Me.nudTimeTolerance.Tag = "TimeTolerance"
        '
        'lblCritere
        '
        Me.lblCritere.AutoSize = True
        Me.lblCritere.Location = New System.Drawing.Point(12, 265)
        Me.lblCritere.Name = "lblCritere"
        Me.lblCritere.Text = "Critère de comparaison"
        '
        'cboCritere
        '
        Me.cboCritere.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCritere.Items.AddRange(New Object() {"Date de modification", "Taille des fichiers"})
        Me.cboCritere.Location = New System.Drawing.Point(260, 262)
        Me.cboCritere.Name = "cboCritere"
        Me.cboCritere.Size = New System.Drawing.Size(150, 20)
        Me.cboCritere.TabIndex = 17
        Me.cboCritere.Tag = "Critere"
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(456, 310)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.Text = "OK"
        AddHandler Me.btOK.Click, AddressOf Me.BtOKClick
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(537, 310)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 23)
        Me.btCancel.Text = "Annuler"
        AddHandler Me.btCancel.Click, AddressOf Me.BtCancelClick
        '
        'Options
        '
        Me.AcceptButton = Me.btOK
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(624, 345)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Options"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        AddHandler Me.Load, AddressOf Me.OptionsLoad
        Me.grpOptions.ResumeLayout(False)
        Me.grpOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private grpOptions As System.Windows.Forms.GroupBox
    Private chkProgression As System.Windows.Forms.CheckBox
    Private chkIgnoreSymlink As System.Windows.Forms.CheckBox
    Private chkCasse As System.Windows.Forms.CheckBox
    Private chkMatchSize As System.Windows.Forms.CheckBox
    Private chkAutoShow As System.Windows.Forms.CheckBox
    Private chkShowSize As System.Windows.Forms.CheckBox
    Private chkRestoreSize As System.Windows.Forms.CheckBox
    Private chkSavePaths As System.Windows.Forms.CheckBox
    Private chkLoadRecents As System.Windows.Forms.CheckBox
    Private chkCheckForUpdate As System.Windows.Forms.CheckBox
    Private chkShellIntegration As System.Windows.Forms.CheckBox
    Private chkRule1 As System.Windows.Forms.CheckBox
    Private chkRule2 As System.Windows.Forms.CheckBox
    Private chkRule3 As System.Windows.Forms.CheckBox
    Private chkRule4 As System.Windows.Forms.CheckBox
    Private lblTimeOffset As System.Windows.Forms.Label
    Private nudTimeOffset As System.Windows.Forms.NumericUpDown
    Private lblTimeTolerance As System.Windows.Forms.Label
    Private nudTimeTolerance As System.Windows.Forms.NumericUpDown
    Private lblCritere As System.Windows.Forms.Label
    Private cboCritere As System.Windows.Forms.ComboBox
    Private btOK As System.Windows.Forms.Button
    Private btCancel As System.Windows.Forms.Button

End Class
