<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmReg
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSoftware = New System.Windows.Forms.Label()
        Me.lblZustand = New System.Windows.Forms.Label()
        Me.txtNotiz = New System.Windows.Forms.TextBox()
        Me.lblHardwareCode = New System.Windows.Forms.Label()
        Me.txtHardwareCode = New System.Windows.Forms.TextBox()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.cmdFreischalten = New System.Windows.Forms.Button()
        Me.cmdInstallation = New System.Windows.Forms.Button()
        Me.cmdDownload = New System.Windows.Forms.Button()
        Me.cmdSchliessen = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblSoftware
        '
        Me.lblSoftware.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblSoftware.Location = New System.Drawing.Point(12, 9)
        Me.lblSoftware.Name = "lblSoftware"
        Me.lblSoftware.Size = New System.Drawing.Size(400, 20)
        '
        'lblZustand
        '
        Me.lblZustand.Location = New System.Drawing.Point(12, 32)
        Me.lblZustand.Name = "lblZustand"
        Me.lblZustand.Size = New System.Drawing.Size(400, 18)
        '
        'txtNotiz
        '
        Me.txtNotiz.Location = New System.Drawing.Point(15, 53)
        Me.txtNotiz.Multiline = True
        Me.txtNotiz.Name = "txtNotiz"
        Me.txtNotiz.ReadOnly = True
        Me.txtNotiz.Size = New System.Drawing.Size(397, 60)
        '
        'lblHardwareCode
        '
        Me.lblHardwareCode.Location = New System.Drawing.Point(12, 125)
        Me.lblHardwareCode.Name = "lblHardwareCode"
        Me.lblHardwareCode.Size = New System.Drawing.Size(120, 18)
        Me.lblHardwareCode.Text = "Hardwarecode:"
        '
        'txtHardwareCode
        '
        Me.txtHardwareCode.Location = New System.Drawing.Point(138, 122)
        Me.txtHardwareCode.Name = "txtHardwareCode"
        Me.txtHardwareCode.ReadOnly = True
        Me.txtHardwareCode.Size = New System.Drawing.Size(274, 20)
        '
        'lblKey
        '
        Me.lblKey.Location = New System.Drawing.Point(12, 151)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(120, 18)
        Me.lblKey.Text = "Freischaltschlüssel:"
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(138, 148)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(274, 20)
        '
        'cmdFreischalten
        '
        Me.cmdFreischalten.Location = New System.Drawing.Point(297, 174)
        Me.cmdFreischalten.Name = "cmdFreischalten"
        Me.cmdFreischalten.Size = New System.Drawing.Size(115, 23)
        Me.cmdFreischalten.Text = "Freischalten"
        '
        'cmdInstallation
        '
        Me.cmdInstallation.Location = New System.Drawing.Point(15, 215)
        Me.cmdInstallation.Name = "cmdInstallation"
        Me.cmdInstallation.Size = New System.Drawing.Size(130, 23)
        Me.cmdInstallation.Text = "Installation"
        '
        'cmdDownload
        '
        Me.cmdDownload.Location = New System.Drawing.Point(151, 215)
        Me.cmdDownload.Name = "cmdDownload"
        Me.cmdDownload.Size = New System.Drawing.Size(130, 23)
        Me.cmdDownload.Text = "Download (Update)"
        '
        'cmdSchliessen
        '
        Me.cmdSchliessen.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdSchliessen.Location = New System.Drawing.Point(297, 215)
        Me.cmdSchliessen.Name = "cmdSchliessen"
        Me.cmdSchliessen.Size = New System.Drawing.Size(115, 23)
        Me.cmdSchliessen.Text = "Schließen"
        '
        'FrmReg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdSchliessen
        Me.ClientSize = New System.Drawing.Size(424, 250)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSoftware, Me.lblZustand, Me.txtNotiz, Me.lblHardwareCode, Me.txtHardwareCode, _
            Me.lblKey, Me.txtKey, Me.cmdFreischalten, Me.cmdInstallation, Me.cmdDownload, Me.cmdSchliessen})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmReg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Software-Info"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSoftware As System.Windows.Forms.Label
    Friend WithEvents lblZustand As System.Windows.Forms.Label
    Friend WithEvents txtNotiz As System.Windows.Forms.TextBox
    Friend WithEvents lblHardwareCode As System.Windows.Forms.Label
    Friend WithEvents txtHardwareCode As System.Windows.Forms.TextBox
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents cmdFreischalten As System.Windows.Forms.Button
    Friend WithEvents cmdInstallation As System.Windows.Forms.Button
    Friend WithEvents cmdDownload As System.Windows.Forms.Button
    Friend WithEvents cmdSchliessen As System.Windows.Forms.Button
End Class
