<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSchnellstarter
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.grdStarter = New System.Windows.Forms.DataGridView()
        Me.cmnsStarter = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnClipboard = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmnFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.starterTaste = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.starterBeschreibung = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.starterAdresse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.grdStarter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnsStarter.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdStarter
        '
        Me.grdStarter.AllowUserToAddRows = False
        Me.grdStarter.AllowUserToDeleteRows = False
        Me.grdStarter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdStarter.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.starterTaste, Me.starterBeschreibung, Me.starterAdresse})
        Me.grdStarter.ContextMenuStrip = Me.cmnsStarter
        Me.grdStarter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStarter.Location = New System.Drawing.Point(0, 0)
        Me.grdStarter.Name = "grdStarter"
        Me.grdStarter.Size = New System.Drawing.Size(742, 329)
        Me.grdStarter.TabIndex = 0
        '
        'cmnsStarter
        '
        Me.cmnsStarter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnClipboard, Me.ToolStripSeparator2, Me.cmnFolder, Me.ToolStripSeparator1, Me.cmnFile})
        Me.cmnsStarter.Name = "cmnsStarter"
        Me.cmnsStarter.Size = New System.Drawing.Size(204, 82)
        '
        'cmnClipboard
        '
        Me.cmnClipboard.Name = "cmnClipboard"
        Me.cmnClipboard.Size = New System.Drawing.Size(203, 22)
        Me.cmnClipboard.Text = "Zwischenspeicher einfügen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(200, 6)
        '
        'cmnFolder
        '
        Me.cmnFolder.Name = "cmnFolder"
        Me.cmnFolder.Size = New System.Drawing.Size(203, 22)
        Me.cmnFolder.Text = "Ordner einfügen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(200, 6)
        '
        'cmnFile
        '
        Me.cmnFile.Name = "cmnFile"
        Me.cmnFile.Size = New System.Drawing.Size(203, 22)
        Me.cmnFile.Text = "Datei einfügen"
        '
        'starterTaste
        '
        Me.starterTaste.FillWeight = 40.0!
        Me.starterTaste.Frozen = True
        Me.starterTaste.HeaderText = "Taste"
        Me.starterTaste.Name = "starterTaste"
        Me.starterTaste.ReadOnly = True
        Me.starterTaste.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.starterTaste.Width = 40
        '
        'starterBeschreibung
        '
        Me.starterBeschreibung.FillWeight = 400.0!
        Me.starterBeschreibung.Frozen = True
        Me.starterBeschreibung.HeaderText = "Optionale Beschreibung der Aufruf-Adresse"
        Me.starterBeschreibung.Name = "starterBeschreibung"
        Me.starterBeschreibung.Width = 400
        '
        'starterAdresse
        '
        Me.starterAdresse.FillWeight = 400.0!
        Me.starterAdresse.Frozen = True
        Me.starterAdresse.HeaderText = "Aufruf-Adresse (Pfad, URL, MTF usw.)"
        Me.starterAdresse.Name = "starterAdresse"
        Me.starterAdresse.Width = 400
        '
        'FrmSchnellstarter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(742, 329)
        Me.Controls.Add(Me.grdStarter)
        Me.KeyPreview = True
        Me.Name = "FrmSchnellstarter"
        Me.ShowInTaskbar = False
        Me.Text = "Schnellstarter"
        CType(Me.grdStarter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnsStarter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdStarter As System.Windows.Forms.DataGridView
    Friend WithEvents cmnsStarter As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnClipboard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents starterTaste As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents starterBeschreibung As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents starterAdresse As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
