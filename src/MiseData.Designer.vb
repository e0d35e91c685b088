<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiseData
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblRacine = New System.Windows.Forms.Label()
        Me.cboRacine = New System.Windows.Forms.ComboBox()
        Me.lblChemin = New System.Windows.Forms.Label()
        Me.txtChemin = New System.Windows.Forms.TextBox()
        Me.lblNom = New System.Windows.Forms.Label()
        Me.txtNom = New System.Windows.Forms.TextBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.lblValeur = New System.Windows.Forms.Label()
        Me.txtValeur = New System.Windows.Forms.TextBox()
        Me.cmdEcrire = New System.Windows.Forms.Button()
        Me.cmdInserer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblRacine
        '
        Me.lblRacine.AutoSize = True
        Me.lblRacine.Location = New System.Drawing.Point(12, 15)
        Me.lblRacine.Text = "Racine :"
        '
        'cboRacine
        '
        Me.cboRacine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRacine.Location = New System.Drawing.Point(140, 12)
        Me.cboRacine.Size = New System.Drawing.Size(260, 21)
        '
        'lblChemin
        '
        Me.lblChemin.AutoSize = True
        Me.lblChemin.Location = New System.Drawing.Point(12, 42)
        Me.lblChemin.Text = "Chemin de la clef :"
        '
        'txtChemin
        '
        Me.txtChemin.Location = New System.Drawing.Point(140, 39)
        Me.txtChemin.Size = New System.Drawing.Size(260, 20)
        '
        'lblNom
        '
        Me.lblNom.AutoSize = True
        Me.lblNom.Location = New System.Drawing.Point(12, 68)
        Me.lblNom.Text = "Nom de la valeur :"
        '
        'txtNom
        '
        Me.txtNom.Location = New System.Drawing.Point(140, 65)
        Me.txtNom.Size = New System.Drawing.Size(260, 20)
        '
        'lblType
        '
        Me.lblType.AutoSize = True
        Me.lblType.Location = New System.Drawing.Point(12, 94)
        Me.lblType.Text = "Type :"
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.Items.AddRange(New Object() {"REG_SZ", "REG_DWORD"})
        Me.cboType.Location = New System.Drawing.Point(140, 91)
        Me.cboType.Size = New System.Drawing.Size(260, 21)
        '
        'lblValeur
        '
        Me.lblValeur.AutoSize = True
        Me.lblValeur.Location = New System.Drawing.Point(12, 121)
        Me.lblValeur.Text = "Valeur :"
        '
        'txtValeur
        '
        Me.txtValeur.Location = New System.Drawing.Point(140, 118)
        Me.txtValeur.Size = New System.Drawing.Size(260, 20)
        '
        'cmdEcrire
        '
        Me.cmdEcrire.Location = New System.Drawing.Point(140, 150)
        Me.cmdEcrire.Size = New System.Drawing.Size(260, 25)
        Me.cmdEcrire.Text = "Écrire dans la Base des registres"
        '
        'cmdInserer
        '
        Me.cmdInserer.Location = New System.Drawing.Point(140, 185)
        Me.cmdInserer.Size = New System.Drawing.Size(260, 25)
        Me.cmdInserer.Text = "Associer les types de fichiers"
        '
        'MiseData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 222)
        Me.Controls.Add(Me.lblRacine)
        Me.Controls.Add(Me.cboRacine)
        Me.Controls.Add(Me.lblChemin)
        Me.Controls.Add(Me.txtChemin)
        Me.Controls.Add(Me.lblNom)
        Me.Controls.Add(Me.txtNom)
        Me.Controls.Add(Me.lblType)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.lblValeur)
        Me.Controls.Add(Me.txtValeur)
        Me.Controls.Add(Me.cmdEcrire)
        Me.Controls.Add(Me.cmdInserer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "MiseData"
        Me.Text = "Mise en place des données"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblRacine As System.Windows.Forms.Label
    Friend WithEvents cboRacine As System.Windows.Forms.ComboBox
    Friend WithEvents lblChemin As System.Windows.Forms.Label
    Friend WithEvents txtChemin As System.Windows.Forms.TextBox
    Friend WithEvents lblNom As System.Windows.Forms.Label
    Friend WithEvents txtNom As System.Windows.Forms.TextBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents lblValeur As System.Windows.Forms.Label
    Friend WithEvents txtValeur As System.Windows.Forms.TextBox
    Friend WithEvents cmdEcrire As System.Windows.Forms.Button
    Friend WithEvents cmdInserer As System.Windows.Forms.Button
End Class
