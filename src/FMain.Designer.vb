Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProfileAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSetProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendProfileToInstrumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteProfileAsAssemblerFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetUserPasswordMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetConfiguratioPasswordMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep01 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuUpdate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep02 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.pbAvanzamento = New System.Windows.Forms.ProgressBar()
        Me.lblVersione = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(369, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenProfileToolStripMenuItem, Me.SaveProfileToolStripMenuItem, Me.SaveProfileAsToolStripMenuItem, Me.mnuSetProfile, Me.SendProfileToInstrumentToolStripMenuItem, Me.WriteProfileAsAssemblerFileToolStripMenuItem, Me.ToolStripSeparator2, Me.SetUserPasswordMenuItem, Me.SetConfiguratioPasswordMenuItem, Me.sep01, Me.mnuUpdate, Me.ToolStripSeparator1, Me.SettingsMenuItem, Me.sep02, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        '
        'OpenProfileToolStripMenuItem
        '
        Me.OpenProfileToolStripMenuItem.Name = "OpenProfileToolStripMenuItem"
        Me.OpenProfileToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenProfileToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.OpenProfileToolStripMenuItem.Text = "&Open profile..."
        '
        'SaveProfileToolStripMenuItem
        '
        Me.SaveProfileToolStripMenuItem.Name = "SaveProfileToolStripMenuItem"
        Me.SaveProfileToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveProfileToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.SaveProfileToolStripMenuItem.Text = "Save profile"
        '
        'SaveProfileAsToolStripMenuItem
        '
        Me.SaveProfileAsToolStripMenuItem.Name = "SaveProfileAsToolStripMenuItem"
        Me.SaveProfileAsToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.SaveProfileAsToolStripMenuItem.Text = "&Save profile as..."
        '
        'mnuSetProfile
        '
        Me.mnuSetProfile.Name = "mnuSetProfile"
        Me.mnuSetProfile.Size = New System.Drawing.Size(238, 22)
        Me.mnuSetProfile.Text = "Edit profile..."
        '
        'SendProfileToInstrumentToolStripMenuItem
        '
        Me.SendProfileToInstrumentToolStripMenuItem.Name = "SendProfileToInstrumentToolStripMenuItem"
        Me.SendProfileToInstrumentToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.SendProfileToInstrumentToolStripMenuItem.Text = "Send profile to instrument..."
        '
        'WriteProfileAsAssemblerFileToolStripMenuItem
        '
        Me.WriteProfileAsAssemblerFileToolStripMenuItem.Name = "WriteProfileAsAssemblerFileToolStripMenuItem"
        Me.WriteProfileAsAssemblerFileToolStripMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.WriteProfileAsAssemblerFileToolStripMenuItem.Text = "Write profile as assembler file..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(235, 6)
        '
        'SetUserPasswordMenuItem
        '
        Me.SetUserPasswordMenuItem.Name = "SetUserPasswordMenuItem"
        Me.SetUserPasswordMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.SetUserPasswordMenuItem.Text = "Set user password..."
        '
        'SetConfiguratioPasswordMenuItem
        '
        Me.SetConfiguratioPasswordMenuItem.Name = "SetConfiguratioPasswordMenuItem"
        Me.SetConfiguratioPasswordMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.SetConfiguratioPasswordMenuItem.Text = "Set configuration password..."
        '
        'sep01
        '
        Me.sep01.Name = "sep01"
        Me.sep01.Size = New System.Drawing.Size(235, 6)
        '
        'mnuUpdate
        '
        Me.mnuUpdate.Name = "mnuUpdate"
        Me.mnuUpdate.Size = New System.Drawing.Size(238, 22)
        Me.mnuUpdate.Text = "&Update Check Point firmware..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(235, 6)
        '
        'SettingsMenuItem
        '
        Me.SettingsMenuItem.Name = "SettingsMenuItem"
        Me.SettingsMenuItem.Size = New System.Drawing.Size(238, 22)
        Me.SettingsMenuItem.Text = "Settings..."
        '
        'sep02
        '
        Me.sep02.Name = "sep02"
        Me.sep02.Size = New System.Drawing.Size(235, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Q), System.Windows.Forms.Keys)
        Me.mnuExit.Size = New System.Drawing.Size(238, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'pbAvanzamento
        '
        Me.pbAvanzamento.Location = New System.Drawing.Point(12, 52)
        Me.pbAvanzamento.Name = "pbAvanzamento"
        Me.pbAvanzamento.Size = New System.Drawing.Size(345, 19)
        Me.pbAvanzamento.TabIndex = 1
        Me.pbAvanzamento.Visible = False
        '
        'lblVersione
        '
        Me.lblVersione.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVersione.Location = New System.Drawing.Point(73, 97)
        Me.lblVersione.Name = "lblVersione"
        Me.lblVersione.Size = New System.Drawing.Size(284, 18)
        Me.lblVersione.TabIndex = 2
        Me.lblVersione.Text = "Label1"
        Me.lblVersione.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(369, 124)
        Me.Controls.Add(Me.lblVersione)
        Me.Controls.Add(Me.pbAvanzamento)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FMain"
        Me.Text = "Check Point 4 setup"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuSetProfile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep01 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuUpdate As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents sep02 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbAvanzamento As System.Windows.Forms.ProgressBar
    Friend WithEvents lblVersione As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SettingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetUserPasswordMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetConfiguratioPasswordMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenProfileToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveProfileAsToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveFileDialog1 As Windows.Forms.SaveFileDialog
    Friend WithEvents SendProfileToInstrumentToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteProfileAsAssemblerFileToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveProfileToolStripMenuItem As Windows.Forms.ToolStripMenuItem
End Class
