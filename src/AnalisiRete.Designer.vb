<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalisiRete
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnalisiRete))
        Me.Risultati = New System.Windows.Forms.TextBox()
        Me.ContextMenu_TextArea = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Copia_TextArea_MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvaIpconfigtxt_TextArea_MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tasto_Refresh = New System.Windows.Forms.Button()
        Me.Copia = New System.Windows.Forms.Button()
        Me.ToolTip_Copia = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_Refresh = New System.Windows.Forms.ToolTip(Me.components)
        Me.Crea_ipConfig = New System.Windows.Forms.Button()
        Me.ToolTip_IPConfig = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.apri_cartella_config = New System.Windows.Forms.Button()
        Me.ToolTip_emule_cartella_config = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu_TextArea.SuspendLayout()
        Me.SuspendLayout()
        '
        'Risultati
        '
        Me.Risultati.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Risultati.ContextMenuStrip = Me.ContextMenu_TextArea
        Me.Risultati.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Risultati.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Risultati.Location = New System.Drawing.Point(12, 4)
        Me.Risultati.Multiline = True
        Me.Risultati.Name = "Risultati"
        Me.Risultati.ReadOnly = True
        Me.Risultati.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Risultati.Size = New System.Drawing.Size(568, 235)
        Me.Risultati.TabIndex = 0
        Me.Risultati.WordWrap = False
        '
        'ContextMenu_TextArea
        '
        Me.ContextMenu_TextArea.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Copia_TextArea_MenuItem, Me.SalvaIpconfigtxt_TextArea_MenuItem})
        Me.ContextMenu_TextArea.Name = "ContextMenu_TextArea"
        Me.ContextMenu_TextArea.ShowImageMargin = False
        Me.ContextMenu_TextArea.Size = New System.Drawing.Size(140, 48)
        '
        'Copia_TextArea_MenuItem
        '
        Me.Copia_TextArea_MenuItem.Name = "Copia_TextArea_MenuItem"
        Me.Copia_TextArea_MenuItem.Size = New System.Drawing.Size(139, 22)
        Me.Copia_TextArea_MenuItem.Text = "Copia"
        '
        'SalvaIpconfigtxt_TextArea_MenuItem
        '
        Me.SalvaIpconfigtxt_TextArea_MenuItem.Name = "SalvaIpconfigtxt_TextArea_MenuItem"
        Me.SalvaIpconfigtxt_TextArea_MenuItem.Size = New System.Drawing.Size(139, 22)
        Me.SalvaIpconfigtxt_TextArea_MenuItem.Text = "Salva ipconfig.txt"
        '
        'Tasto_Refresh
        '
        Me.Tasto_Refresh.Location = New System.Drawing.Point(12, 242)
        Me.Tasto_Refresh.Name = "Tasto_Refresh"
        Me.Tasto_Refresh.Size = New System.Drawing.Size(75, 23)
        Me.Tasto_Refresh.TabIndex = 1
        Me.Tasto_Refresh.Text = "Refresh"
        Me.ToolTip_Refresh.SetToolTip(Me.Tasto_Refresh, "Legge nuovamente la configurazione di rete")
        Me.Tasto_Refresh.UseVisualStyleBackColor = True
        '
        'Copia
        '
        Me.Copia.Location = New System.Drawing.Point(93, 242)
        Me.Copia.Name = "Copia"
        Me.Copia.Size = New System.Drawing.Size(75, 23)
        Me.Copia.TabIndex = 2
        Me.Copia.Text = "Copia"
        Me.ToolTip_Copia.SetToolTip(Me.Copia, "Copia la configurazione di rete.")
        Me.Copia.UseMnemonic = False
        Me.Copia.UseVisualStyleBackColor = True
        '
        'Crea_ipConfig
        '
        Me.Crea_ipConfig.Location = New System.Drawing.Point(174, 242)
        Me.Crea_ipConfig.Name = "Crea_ipConfig"
        Me.Crea_ipConfig.Size = New System.Drawing.Size(75, 23)
        Me.Crea_ipConfig.TabIndex = 3
        Me.Crea_ipConfig.Text = "IP Config"
        Me.ToolTip_IPConfig.SetToolTip(Me.Crea_ipConfig, "Salva sul Desktop il file ipconfig.txt")
        Me.Crea_ipConfig.UseMnemonic = False
        Me.Crea_ipConfig.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(374, 247)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(206, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Sviluppato da devnick per Team Supporto"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(297, 267)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(283, 13)
        Me.LinkLabel1.TabIndex = 6
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Canale IRC di aiuto - http://www.supporto.example"
        '
        'apri_cartella_config
        '
        Me.apri_cartella_config.Location = New System.Drawing.Point(12, 267)
        Me.apri_cartella_config.Name = "apri_cartella_config"
        Me.apri_cartella_config.Size = New System.Drawing.Size(237, 23)
        Me.apri_cartella_config.TabIndex = 7
        Me.apri_cartella_config.Text = "Apri cartella /Config di eMule"
        Me.ToolTip_emule_cartella_config.SetToolTip(Me.apri_cartella_config, "Apre la cartella di configurazione di eMule")
        Me.apri_cartella_config.UseVisualStyleBackColor = True
        '
        'AnalisiRete
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 291)
        Me.Controls.Add(Me.apri_cartella_config)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Crea_ipConfig)
        Me.Controls.Add(Me.Copia)
        Me.Controls.Add(Me.Tasto_Refresh)
        Me.Controls.Add(Me.Risultati)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(600, 330)
        Me.MinimumSize = New System.Drawing.Size(600, 330)
        Me.Name = "AnalisiRete"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Analisi Rete"
        Me.ContextMenu_TextArea.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Risultati As System.Windows.Forms.TextBox
    Friend WithEvents Tasto_Refresh As System.Windows.Forms.Button
    Friend WithEvents Copia As System.Windows.Forms.Button
    Friend WithEvents ToolTip_Copia As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTip_Refresh As System.Windows.Forms.ToolTip
    Friend WithEvents Crea_ipConfig As System.Windows.Forms.Button
    Friend WithEvents ToolTip_IPConfig As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents apri_cartella_config As System.Windows.Forms.Button
    Friend WithEvents ToolTip_emule_cartella_config As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu_TextArea As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Copia_TextArea_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalvaIpconfigtxt_TextArea_MenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
