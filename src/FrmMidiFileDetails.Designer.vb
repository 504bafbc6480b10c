<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMidiFileDetails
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
        Me.dgvChannels = New System.Windows.Forms.DataGridView
        Me.dgcAktiv = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.dgcChannel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgcInstrument = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgcNotenAnz = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.grbAnpassung = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.trbStimmung = New System.Windows.Forms.TrackBar
        Me.trbTonart = New System.Windows.Forms.TrackBar
        Me.trbTempo = New System.Windows.Forms.TrackBar
        Me.cmdPlay = New System.Windows.Forms.Button
        CType(Me.dgvChannels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbAnpassung.SuspendLayout()
        CType(Me.trbStimmung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbTonart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbTempo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvChannels
        '
        Me.dgvChannels.AllowUserToAddRows = False
        Me.dgvChannels.AllowUserToDeleteRows = False
        Me.dgvChannels.AllowUserToOrderColumns = True
        Me.dgvChannels.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvChannels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvChannels.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcAktiv, Me.dgcChannel, Me.dgcInstrument, Me.dgcNotenAnz})
        Me.dgvChannels.Location = New System.Drawing.Point(12, 12)
        Me.dgvChannels.Name = "dgvChannels"
        Me.dgvChannels.RowHeadersWidth = 10
        Me.dgvChannels.Size = New System.Drawing.Size(351, 423)
        Me.dgvChannels.TabIndex = 0
        '
        'dgcAktiv
        '
        Me.dgcAktiv.HeaderText = ""
        Me.dgcAktiv.Name = "dgcAktiv"
        Me.dgcAktiv.Width = 40
        '
        'dgcChannel
        '
        Me.dgcChannel.HeaderText = "Kanal"
        Me.dgcChannel.Name = "dgcChannel"
        Me.dgcChannel.ReadOnly = True
        Me.dgcChannel.Width = 40
        '
        'dgcInstrument
        '
        Me.dgcInstrument.HeaderText = "Instrument"
        Me.dgcInstrument.Name = "dgcInstrument"
        Me.dgcInstrument.ReadOnly = True
        Me.dgcInstrument.Width = 150
        '
        'dgcNotenAnz
        '
        Me.dgcNotenAnz.HeaderText = "Noten"
        Me.dgcNotenAnz.Name = "dgcNotenAnz"
        Me.dgcNotenAnz.ReadOnly = True
        Me.dgcNotenAnz.Width = 80
        '
        'txtInfo
        '
        Me.txtInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInfo.Location = New System.Drawing.Point(381, 12)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInfo.Size = New System.Drawing.Size(419, 92)
        Me.txtInfo.TabIndex = 1
        '
        'grbAnpassung
        '
        Me.grbAnpassung.Controls.Add(Me.Label3)
        Me.grbAnpassung.Controls.Add(Me.Label2)
        Me.grbAnpassung.Controls.Add(Me.Label1)
        Me.grbAnpassung.Controls.Add(Me.trbStimmung)
        Me.grbAnpassung.Controls.Add(Me.trbTonart)
        Me.grbAnpassung.Controls.Add(Me.trbTempo)
        Me.grbAnpassung.Location = New System.Drawing.Point(491, 167)
        Me.grbAnpassung.Name = "grbAnpassung"
        Me.grbAnpassung.Size = New System.Drawing.Size(249, 184)
        Me.grbAnpassung.TabIndex = 2
        Me.grbAnpassung.TabStop = False
        Me.grbAnpassung.Text = "Anpassung"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(190, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Stimmung"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Tonart"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(93, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Tempo"
        '
        'trbStimmung
        '
        Me.trbStimmung.Location = New System.Drawing.Point(198, 35)
        Me.trbStimmung.Maximum = 500
        Me.trbStimmung.Minimum = -500
        Me.trbStimmung.Name = "trbStimmung"
        Me.trbStimmung.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbStimmung.Size = New System.Drawing.Size(45, 82)
        Me.trbStimmung.TabIndex = 2
        '
        'trbTonart
        '
        Me.trbTonart.Location = New System.Drawing.Point(9, 35)
        Me.trbTonart.Maximum = 6
        Me.trbTonart.Minimum = -6
        Me.trbTonart.Name = "trbTonart"
        Me.trbTonart.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbTonart.Size = New System.Drawing.Size(45, 82)
        Me.trbTonart.TabIndex = 1
        '
        'trbTempo
        '
        Me.trbTempo.Location = New System.Drawing.Point(20, 133)
        Me.trbTempo.Maximum = 1800
        Me.trbTempo.Minimum = 200
        Me.trbTempo.Name = "trbTempo"
        Me.trbTempo.Size = New System.Drawing.Size(187, 45)
        Me.trbTempo.TabIndex = 0
        Me.trbTempo.Value = 1000
        '
        'cmdPlay
        '
        Me.cmdPlay.Location = New System.Drawing.Point(540, 384)
        Me.cmdPlay.Name = "cmdPlay"
        Me.cmdPlay.Size = New System.Drawing.Size(72, 32)
        Me.cmdPlay.TabIndex = 3
        Me.cmdPlay.Text = "Play"
        Me.cmdPlay.UseVisualStyleBackColor = True
        Me.cmdPlay.Visible = False
        '
        'FrmMidiFileDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(818, 447)
        Me.Controls.Add(Me.cmdPlay)
        Me.Controls.Add(Me.grbAnpassung)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.dgvChannels)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMidiFileDetails"
        Me.Text = "MIDI-Details"
        CType(Me.dgvChannels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbAnpassung.ResumeLayout(False)
        Me.grbAnpassung.PerformLayout()
        CType(Me.trbStimmung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbTonart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbTempo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvChannels As System.Windows.Forms.DataGridView
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents dgcAktiv As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgcChannel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcInstrument As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcNotenAnz As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents grbAnpassung As System.Windows.Forms.GroupBox
    Friend WithEvents trbTonart As System.Windows.Forms.TrackBar
    Friend WithEvents trbTempo As System.Windows.Forms.TrackBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents trbStimmung As System.Windows.Forms.TrackBar
    Friend WithEvents cmdPlay As System.Windows.Forms.Button
End Class
