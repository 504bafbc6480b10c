Partial Class FrmBrowser
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBrowser))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuApp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSoftwareInfo = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuStartSoftware = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuInstallDownload = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpenSoftwareFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSelectSoftwareFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMidiOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMidiSave = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuRegistrierungsliste = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator
        Me.DeckblattAktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSeiteSpeichern = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSeiteNichtSpeichern = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuStartseiteAnzeigen = New System.Windows.Forms.ToolStripMenuItem
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFromCB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCB = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCBDaten = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCBLink = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMidiDetails = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuMusikAufnehmen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuErstePauseWeg = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMusikAbspielen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSchnellstarter = New System.Windows.Forms.ToolStripMenuItem
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSoftwareRegistrieren = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.pgrDownload = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.pnlTastenVorlagen = New System.Windows.Forms.Panel
        Me.picTasteWeiss4 = New System.Windows.Forms.PictureBox
        Me.picTasteWeiss3 = New System.Windows.Forms.PictureBox
        Me.picTasteWeiss2 = New System.Windows.Forms.PictureBox
        Me.picTasteWeiss1 = New System.Windows.Forms.PictureBox
        Me.picTasteSchwarz4 = New System.Windows.Forms.PictureBox
        Me.picTasteSchwarz3 = New System.Windows.Forms.PictureBox
        Me.picTasteSchwarz2 = New System.Windows.Forms.PictureBox
        Me.picTasteSchwarz1 = New System.Windows.Forms.PictureBox
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.pnlKlavier = New System.Windows.Forms.Panel
        Me.tlstrpKlavier = New System.Windows.Forms.ToolStrip
        Me.tsbtnNotenAnzeigen = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbtnStatus = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbtnMidiInAktiv = New System.Windows.Forms.ToolStripButton
        Me.tscboMidiInDevs = New System.Windows.Forms.ToolStripComboBox
        Me.tslblPedalLinks = New System.Windows.Forms.ToolStripLabel
        Me.tslblPedalMitte = New System.Windows.Forms.ToolStripLabel
        Me.tslblPedalRechts = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbtnMidiOutAktiv = New System.Windows.Forms.ToolStripButton
        Me.tscboMidiOutDevs = New System.Windows.Forms.ToolStripComboBox
        Me.tscboMidiOutInstruments = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.tsBtnStop = New System.Windows.Forms.ToolStripButton
        Me.tsptnPlay = New System.Windows.Forms.ToolStripButton
        Me.tsBtnPause = New System.Windows.Forms.ToolStripButton
        Me.tsBtnRecord = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.wbrBrowser = New System.Windows.Forms.WebBrowser
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tscbtnInfo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.tscbtnStart = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.tscbtnFolderOpen = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.cmdInstallDownload = New System.Windows.Forms.ToolStripButton
        Me.cmdUpdate = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.tscbtnLeft = New System.Windows.Forms.ToolStripButton
        Me.tscbtnRight = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.tscbtnHome = New System.Windows.Forms.ToolStripButton
        Me.tscboUrl = New System.Windows.Forms.ToolStripComboBox
        Me.tscbtnHtmlUpdate = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbtnOnline = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.tmrDemo = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.pnlTastenVorlagen.SuspendLayout()
        CType(Me.picTasteWeiss4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTasteWeiss3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTasteWeiss2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTasteWeiss1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTasteSchwarz4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTasteSchwarz3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTasteSchwarz2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTasteSchwarz1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKlavier.SuspendLayout()
        Me.tlstrpKlavier.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuApp, Me.DateiToolStripMenuItem, Me.ExtrasToolStripMenuItem, Me.HilfeToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(820, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuApp
        '
        Me.mnuApp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSoftwareInfo, Me.ToolStripMenuItem1, Me.mnuStartSoftware, Me.ToolStripMenuItem5, Me.mnuInstallDownload, Me.mnuUpdate, Me.ToolStripMenuItem7, Me.mnuOpenSoftwareFolder, Me.mnuSelectSoftwareFolder})
        Me.mnuApp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.mnuApp.Name = "mnuApp"
        Me.mnuApp.Size = New System.Drawing.Size(135, 20)
        Me.mnuApp.Text = "Aktuelle Anwendung"
        '
        'mnuSoftwareInfo
        '
        Me.mnuSoftwareInfo.Image = My.Resources.Resources.SoftwareInfo
        Me.mnuSoftwareInfo.Name = "mnuSoftwareInfo"
        Me.mnuSoftwareInfo.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuSoftwareInfo.Size = New System.Drawing.Size(169, 22)
        Me.mnuSoftwareInfo.Text = "Info"
        Me.mnuSoftwareInfo.ToolTipText = "Infos über die (mit der aktuellen Seite verknüpften) Anwendung" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Möglichkeit für Freischaltu" & _
            "ng, Feedback und mehr ..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(166, 6)
        '
        'mnuStartSoftware
        '
        Me.mnuStartSoftware.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.mnuStartSoftware.Image = My.Resources.Resources.SoftwareStarten
        Me.mnuStartSoftware.Name = "mnuStartSoftware"
        Me.mnuStartSoftware.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnuStartSoftware.Size = New System.Drawing.Size(169, 22)
        Me.mnuStartSoftware.Text = "Starten"
        Me.mnuStartSoftware.ToolTipText = "Starten der (mit der aktuellen Seite verknüpften) Anwendung..." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(166, 6)
        '
        'mnuInstallDownload
        '
        Me.mnuInstallDownload.Image = My.Resources.Resources.Installation
        Me.mnuInstallDownload.Name = "mnuInstallDownload"
        Me.mnuInstallDownload.Size = New System.Drawing.Size(169, 22)
        Me.mnuInstallDownload.Text = "Installation"
        Me.mnuInstallDownload.ToolTipText = "Download und Installieren der (mit der aktuellen Seite verknüpften) Anwendung" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Nur wählen, fa" & _
            "lls die Software ein Setup benötigt)"
        '
        'mnuUpdate
        '
        Me.mnuUpdate.Image = My.Resources.Resources.Download
        Me.mnuUpdate.Name = "mnuUpdate"
        Me.mnuUpdate.Size = New System.Drawing.Size(169, 22)
        Me.mnuUpdate.Text = "Download"
        Me.mnuUpdate.ToolTipText = "Download und Entpacken der (mit der aktuellen Seite verknüpften) Anwendung" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Bitte wäh" & _
            "len, falls die Software kein Setup benötigt oder bereits installiert wurde)"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(166, 6)
        '
        'mnuOpenSoftwareFolder
        '
        Me.mnuOpenSoftwareFolder.Image = My.Resources.Resources.SoftwareOrdner
        Me.mnuOpenSoftwareFolder.Name = "mnuOpenSoftwareFolder"
        Me.mnuOpenSoftwareFolder.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
        Me.mnuOpenSoftwareFolder.Size = New System.Drawing.Size(169, 22)
        Me.mnuOpenSoftwareFolder.Text = "Ordner"
        Me.mnuOpenSoftwareFolder.ToolTipText = "Öffnet den Ordner einer aktuell verknüpften Velvevik-Software." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(oder lässt diesen festlegen" & _
            "...)"
        '
        'mnuSelectSoftwareFolder
        '
        Me.mnuSelectSoftwareFolder.Name = "mnuSelectSoftwareFolder"
        Me.mnuSelectSoftwareFolder.Size = New System.Drawing.Size(169, 22)
        Me.mnuSelectSoftwareFolder.Text = "Ordner festlegen"
        Me.mnuSelectSoftwareFolder.ToolTipText = "Legt den Ordner der aktuellen Velvevik-Software fest." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Diese Pfadangabe wird ebenfalls f" & _
            "estgelegt bzw. geändert, wenn die Software im entsprechenden Ordner außerhalb de" & _
            "s Velvevik-Tutor gestartet wird."
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMidiOpen, Me.mnuMidiSave, Me.ToolStripMenuItem3, Me.mnuRegistrierungsliste, Me.ToolStripMenuItem12, Me.DeckblattAktualisierenToolStripMenuItem, Me.ToolStripMenuItem8, Me.mnuSeiteSpeichern, Me.mnuSeiteNichtSpeichern, Me.ToolStripMenuItem4, Me.mnuStartseiteAnzeigen})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.DateiToolStripMenuItem.Text = "Datei"
        '
        'mnuMidiOpen
        '
        Me.mnuMidiOpen.AutoSize = False
        Me.mnuMidiOpen.Image = CType(resources.GetObject("mnuMidiOpen.Image"), System.Drawing.Image)
        Me.mnuMidiOpen.Name = "mnuMidiOpen"
        Me.mnuMidiOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuMidiOpen.Size = New System.Drawing.Size(152, 22)
        Me.mnuMidiOpen.Text = "Öffnen (Midi)"
        '
        'mnuMidiSave
        '
        Me.mnuMidiSave.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuMidiSave.Image = CType(resources.GetObject("mnuMidiSave.Image"), System.Drawing.Image)
        Me.mnuMidiSave.Name = "mnuMidiSave"
        Me.mnuMidiSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuMidiSave.Size = New System.Drawing.Size(229, 22)
        Me.mnuMidiSave.Text = "Speichern (Midi)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(226, 6)
        '
        'mnuRegistrierungsliste
        '
        Me.mnuRegistrierungsliste.Image = CType(resources.GetObject("mnuRegistrierungsliste.Image"), System.Drawing.Image)
        Me.mnuRegistrierungsliste.Name = "mnuRegistrierungsliste"
        Me.mnuRegistrierungsliste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuRegistrierungsliste.Size = New System.Drawing.Size(229, 22)
        Me.mnuRegistrierungsliste.Text = "Lizenz-Liste"
        Me.mnuRegistrierungsliste.ToolTipText = "Hinzufügen dieses Computers zur Lizenzliste" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "oder Vollversion erlangen mit freigeschal" & _
            "teter Lizenzliste" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Diese Funktion ist nur sinnvoll bei Freischaltung f" & _
            "ür  viele Rechner)"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(226, 6)
        '
        'DeckblattAktualisierenToolStripMenuItem
        '
        Me.DeckblattAktualisierenToolStripMenuItem.Image = My.Resources.Resources.DeckblattAktualisieren
        Me.DeckblattAktualisierenToolStripMenuItem.Name = "DeckblattAktualisierenToolStripMenuItem"
        Me.DeckblattAktualisierenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F7), System.Windows.Forms.Keys)
        Me.DeckblattAktualisierenToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.DeckblattAktualisierenToolStripMenuItem.Text = "Deckblatt aktualisieren"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(226, 6)
        '
        'mnuSeiteSpeichern
        '
        Me.mnuSeiteSpeichern.Name = "mnuSeiteSpeichern"
        Me.mnuSeiteSpeichern.Size = New System.Drawing.Size(229, 22)
        Me.mnuSeiteSpeichern.Text = "Aktuelle Seite speichern"
        Me.mnuSeiteSpeichern.ToolTipText = "Fügt die aktuelle Adresse der Favoritenliste hinzu" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Favoriten können dort über rechten Ab" & _
            "wärtspfeil gewählt werden)"
        '
        'mnuSeiteNichtSpeichern
        '
        Me.mnuSeiteNichtSpeichern.Name = "mnuSeiteNichtSpeichern"
        Me.mnuSeiteNichtSpeichern.Size = New System.Drawing.Size(229, 22)
        Me.mnuSeiteNichtSpeichern.Text = "Gespeicherte Seite entfernen"
        Me.mnuSeiteNichtSpeichern.ToolTipText = "Entfernt die aktuelle Adresse aus der Favoritenliste"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(226, 6)
        '
        'mnuStartseiteAnzeigen
        '
        Me.mnuStartseiteAnzeigen.Image = My.Resources.Resources.Home
        Me.mnuStartseiteAnzeigen.Name = "mnuStartseiteAnzeigen"
        Me.mnuStartseiteAnzeigen.Size = New System.Drawing.Size(229, 22)
        Me.mnuStartseiteAnzeigen.Text = "Startseite anzeigen"
        Me.mnuStartseiteAnzeigen.ToolTipText = "Home (Startseite)"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFromCB, Me.mnuCB, Me.ToolStripMenuItem6, Me.mnuMidiDetails, Me.ToolStripMenuItem9, Me.mnuMusikAufnehmen, Me.mnuErstePauseWeg, Me.mnuMusikAbspielen, Me.ToolStripMenuItem13, Me.mnuSchnellstarter})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(50, 20)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'mnuFromCB
        '
        Me.mnuFromCB.Name = "mnuFromCB"
        Me.mnuFromCB.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuFromCB.Size = New System.Drawing.Size(277, 22)
        Me.mnuFromCB.Text = "Musik Import von Zwischenablage"
        '
        'mnuCB
        '
        Me.mnuCB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCBDaten, Me.ToolStripMenuItem11, Me.mnuCBLink})
        Me.mnuCB.Name = "mnuCB"
        Me.mnuCB.Size = New System.Drawing.Size(277, 22)
        Me.mnuCB.Text = "Musik Export in Zwischenablage"
        '
        'mnuCBDaten
        '
        Me.mnuCBDaten.Name = "mnuCBDaten"
        Me.mnuCBDaten.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.mnuCBDaten.Size = New System.Drawing.Size(349, 22)
        Me.mnuCBDaten.Text = "Nur Daten (für Import z.B. via Email)"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(346, 6)
        '
        'mnuCBLink
        '
        Me.mnuCBLink.Name = "mnuCBLink"
        Me.mnuCBLink.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.mnuCBLink.Size = New System.Drawing.Size(349, 22)
        Me.mnuCBLink.Text = "Als URL (für Email, Foren, Website-Tutorials, ...)"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(274, 6)
        '
        'mnuMidiDetails
        '
        Me.mnuMidiDetails.Image = My.Resources.Resources.MidiDetails
        Me.mnuMidiDetails.Name = "mnuMidiDetails"
        Me.mnuMidiDetails.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.M), System.Windows.Forms.Keys)
        Me.mnuMidiDetails.Size = New System.Drawing.Size(277, 22)
        Me.mnuMidiDetails.Text = "MIDI-Details..."
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(274, 6)
        '
        'mnuMusikAufnehmen
        '
        Me.mnuMusikAufnehmen.Image = My.Resources.Resources.Aufnahme
        Me.mnuMusikAufnehmen.Name = "mnuMusikAufnehmen"
        Me.mnuMusikAufnehmen.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.mnuMusikAufnehmen.Size = New System.Drawing.Size(277, 22)
        Me.mnuMusikAufnehmen.Text = "Aufnahme / Stop"
        '
        'mnuErstePauseWeg
        '
        Me.mnuErstePauseWeg.Name = "mnuErstePauseWeg"
        Me.mnuErstePauseWeg.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.mnuErstePauseWeg.Size = New System.Drawing.Size(277, 22)
        Me.mnuErstePauseWeg.Text = "Anfangspause entfernen"
        Me.mnuErstePauseWeg.ToolTipText = "Entfernt die Pause vor der 1. Note" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Beim Einspielen von externen Keyboards ent" & _
            "ehen oft ungewollt lange Anfangspausen)"
        '
        'mnuMusikAbspielen
        '
        Me.mnuMusikAbspielen.Image = My.Resources.Resources.Abspielen
        Me.mnuMusikAbspielen.Name = "mnuMusikAbspielen"
        Me.mnuMusikAbspielen.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.mnuMusikAbspielen.Size = New System.Drawing.Size(277, 22)
        Me.mnuMusikAbspielen.Text = "Abspielen / Stop"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(274, 6)
        '
        'mnuSchnellstarter
        '
        Me.mnuSchnellstarter.Image = My.Resources.Resources.Schnellstarter
        Me.mnuSchnellstarter.Name = "mnuSchnellstarter"
        Me.mnuSchnellstarter.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.mnuSchnellstarter.Size = New System.Drawing.Size(277, 22)
        Me.mnuSchnellstarter.Text = "Schnellstarter..."
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSoftwareRegistrieren, Me.ToolStripMenuItem10, Me.mnuAbout})
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HilfeToolStripMenuItem.Text = "Hilfe"
        '
        'mnuSoftwareRegistrieren
        '
        Me.mnuSoftwareRegistrieren.Name = "mnuSoftwareRegistrieren"
        Me.mnuSoftwareRegistrieren.Size = New System.Drawing.Size(229, 22)
        Me.mnuSoftwareRegistrieren.Text = "Software-Info (Registrierung...)"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(226, 6)
        '
        'mnuAbout
        '
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.Size = New System.Drawing.Size(229, 22)
        Me.mnuAbout.Text = "Über Lanrerix"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInfo, Me.pgrDownload})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 578)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(820, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblInfo
        '
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(107, 17)
        Me.lblInfo.Text = "Velvevik-Tutor v 1.0"
        '
        'pgrDownload
        '
        Me.pgrDownload.Name = "pgrDownload"
        Me.pgrDownload.Size = New System.Drawing.Size(100, 16)
        Me.pgrDownload.Visible = False
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.pnlTastenVorlagen)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.picLogo)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.pnlKlavier)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.wbrBrowser)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(820, 529)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(820, 554)
        Me.ToolStripContainer1.TabIndex = 2
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'pnlTastenVorlagen
        '
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteWeiss4)
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteWeiss3)
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteWeiss2)
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteWeiss1)
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteSchwarz4)
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteSchwarz3)
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteSchwarz2)
        Me.pnlTastenVorlagen.Controls.Add(Me.picTasteSchwarz1)
        Me.pnlTastenVorlagen.Location = New System.Drawing.Point(66, 35)
        Me.pnlTastenVorlagen.Name = "pnlTastenVorlagen"
        Me.pnlTastenVorlagen.Size = New System.Drawing.Size(336, 141)
        Me.pnlTastenVorlagen.TabIndex = 50
        Me.pnlTastenVorlagen.Visible = False
        '
        'picTasteWeiss4
        '
        Me.picTasteWeiss4.Image = CType(resources.GetObject("picTasteWeiss4.Image"), System.Drawing.Image)
        Me.picTasteWeiss4.Location = New System.Drawing.Point(269, 20)
        Me.picTasteWeiss4.Name = "picTasteWeiss4"
        Me.picTasteWeiss4.Size = New System.Drawing.Size(29, 101)
        Me.picTasteWeiss4.TabIndex = 48
        Me.picTasteWeiss4.TabStop = False
        '
        'picTasteWeiss3
        '
        Me.picTasteWeiss3.Image = CType(resources.GetObject("picTasteWeiss3.Image"), System.Drawing.Image)
        Me.picTasteWeiss3.Location = New System.Drawing.Point(228, 20)
        Me.picTasteWeiss3.Name = "picTasteWeiss3"
        Me.picTasteWeiss3.Size = New System.Drawing.Size(29, 101)
        Me.picTasteWeiss3.TabIndex = 47
        Me.picTasteWeiss3.TabStop = False
        '
        'picTasteWeiss2
        '
        Me.picTasteWeiss2.Image = CType(resources.GetObject("picTasteWeiss2.Image"), System.Drawing.Image)
        Me.picTasteWeiss2.Location = New System.Drawing.Point(193, 20)
        Me.picTasteWeiss2.Name = "picTasteWeiss2"
        Me.picTasteWeiss2.Size = New System.Drawing.Size(29, 101)
        Me.picTasteWeiss2.TabIndex = 46
        Me.picTasteWeiss2.TabStop = False
        '
        'picTasteWeiss1
        '
        Me.picTasteWeiss1.Image = CType(resources.GetObject("picTasteWeiss1.Image"), System.Drawing.Image)
        Me.picTasteWeiss1.Location = New System.Drawing.Point(153, 20)
        Me.picTasteWeiss1.Name = "picTasteWeiss1"
        Me.picTasteWeiss1.Size = New System.Drawing.Size(29, 101)
        Me.picTasteWeiss1.TabIndex = 45
        Me.picTasteWeiss1.TabStop = False
        '
        'picTasteSchwarz4
        '
        Me.picTasteSchwarz4.Image = CType(resources.GetObject("picTasteSchwarz4.Image"), System.Drawing.Image)
        Me.picTasteSchwarz4.Location = New System.Drawing.Point(54, 28)
        Me.picTasteSchwarz4.Name = "picTasteSchwarz4"
        Me.picTasteSchwarz4.Size = New System.Drawing.Size(15, 65)
        Me.picTasteSchwarz4.TabIndex = 44
        Me.picTasteSchwarz4.TabStop = False
        '
        'picTasteSchwarz3
        '
        Me.picTasteSchwarz3.Image = CType(resources.GetObject("picTasteSchwarz3.Image"), System.Drawing.Image)
        Me.picTasteSchwarz3.Location = New System.Drawing.Point(33, 28)
        Me.picTasteSchwarz3.Name = "picTasteSchwarz3"
        Me.picTasteSchwarz3.Size = New System.Drawing.Size(15, 65)
        Me.picTasteSchwarz3.TabIndex = 43
        Me.picTasteSchwarz3.TabStop = False
        '
        'picTasteSchwarz2
        '
        Me.picTasteSchwarz2.Image = CType(resources.GetObject("picTasteSchwarz2.Image"), System.Drawing.Image)
        Me.picTasteSchwarz2.Location = New System.Drawing.Point(12, 28)
        Me.picTasteSchwarz2.Name = "picTasteSchwarz2"
        Me.picTasteSchwarz2.Size = New System.Drawing.Size(15, 65)
        Me.picTasteSchwarz2.TabIndex = 42
        Me.picTasteSchwarz2.TabStop = False
        '
        'picTasteSchwarz1
        '
        Me.picTasteSchwarz1.Image = CType(resources.GetObject("picTasteSchwarz1.Image"), System.Drawing.Image)
        Me.picTasteSchwarz1.Location = New System.Drawing.Point(-10, 28)
        Me.picTasteSchwarz1.Name = "picTasteSchwarz1"
        Me.picTasteSchwarz1.Size = New System.Drawing.Size(15, 65)
        Me.picTasteSchwarz1.TabIndex = 41
        Me.picTasteSchwarz1.TabStop = False
        '
        'picLogo
        '
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(917, 438)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(191, 114)
        Me.picLogo.TabIndex = 3
        Me.picLogo.TabStop = False
        Me.picLogo.Visible = False
        '
        'pnlKlavier
        '
        Me.pnlKlavier.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.pnlKlavier.BackColor = System.Drawing.Color.Silver
        Me.pnlKlavier.Controls.Add(Me.tlstrpKlavier)
        Me.pnlKlavier.Location = New System.Drawing.Point(3, 406)
        Me.pnlKlavier.Name = "pnlKlavier"
        Me.pnlKlavier.Size = New System.Drawing.Size(816, 120)
        Me.pnlKlavier.TabIndex = 49
        '
        'tlstrpKlavier
        '
        Me.tlstrpKlavier.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.tlstrpKlavier.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnNotenAnzeigen, Me.ToolStripSeparator1, Me.tsbtnStatus, Me.ToolStripSeparator2, Me.tsbtnMidiInAktiv, Me.tscboMidiInDevs, Me.tslblPedalLinks, Me.tslblPedalMitte, Me.tslblPedalRechts, Me.ToolStripSeparator3, Me.tsbtnMidiOutAktiv, Me.tscboMidiOutDevs, Me.tscboMidiOutInstruments, Me.ToolStripSeparator4, Me.tsBtnStop, Me.tsptnPlay, Me.tsBtnPause, Me.tsBtnRecord, Me.ToolStripButton2})
        Me.tlstrpKlavier.Location = New System.Drawing.Point(0, 0)
        Me.tlstrpKlavier.Name = "tlstrpKlavier"
        Me.tlstrpKlavier.Size = New System.Drawing.Size(816, 25)
        Me.tlstrpKlavier.TabIndex = 6
        Me.tlstrpKlavier.Text = "ToolStrip2"
        '
        'tsbtnNotenAnzeigen
        '
        Me.tsbtnNotenAnzeigen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnNotenAnzeigen.Image = CType(resources.GetObject("tsbtnNotenAnzeigen.Image"), System.Drawing.Image)
        Me.tsbtnNotenAnzeigen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnNotenAnzeigen.Name = "tsbtnNotenAnzeigen"
        Me.tsbtnNotenAnzeigen.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnNotenAnzeigen.ToolTipText = "Notennamen anzeigen"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnStatus
        '
        Me.tsbtnStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnStatus.Image = CType(resources.GetObject("tsbtnStatus.Image"), System.Drawing.Image)
        Me.tsbtnStatus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnStatus.Name = "tsbtnStatus"
        Me.tsbtnStatus.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnStatus.ToolTipText = "Aufnahme start/stop (Rechtsklick)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Abspielen start/stop (Linksklick)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Aufnahme: Rot, Play: Grün, Pause: " & _
            "Gelb"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnMidiInAktiv
        '
        Me.tsbtnMidiInAktiv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnMidiInAktiv.Image = CType(resources.GetObject("tsbtnMidiInAktiv.Image"), System.Drawing.Image)
        Me.tsbtnMidiInAktiv.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnMidiInAktiv.Name = "tsbtnMidiInAktiv"
        Me.tsbtnMidiInAktiv.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnMidiInAktiv.ToolTipText = "Midi In - Device aktivieren/deaktivieren" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(z.B. bei Anschluß einer Klaviere oder Key" & _
            "bords)"
        '
        'tscboMidiInDevs
        '
        Me.tscboMidiInDevs.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tscboMidiInDevs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscboMidiInDevs.Name = "tscboMidiInDevs"
        Me.tscboMidiInDevs.Size = New System.Drawing.Size(200, 25)
        Me.tscboMidiInDevs.ToolTipText = "Midi In - Device auswählen"
        '
        'tslblPedalLinks
        '
        Me.tslblPedalLinks.Enabled = False
        Me.tslblPedalLinks.Name = "tslblPedalLinks"
        Me.tslblPedalLinks.Size = New System.Drawing.Size(12, 22)
        Me.tslblPedalLinks.Text = "L"
        Me.tslblPedalLinks.ToolTipText = "Linkes Pedal"
        '
        'tslblPedalMitte
        '
        Me.tslblPedalMitte.Enabled = False
        Me.tslblPedalMitte.Name = "tslblPedalMitte"
        Me.tslblPedalMitte.Size = New System.Drawing.Size(15, 22)
        Me.tslblPedalMitte.Text = "M"
        Me.tslblPedalMitte.ToolTipText = "Mittleres Pedal"
        '
        'tslblPedalRechts
        '
        Me.tslblPedalRechts.Enabled = False
        Me.tslblPedalRechts.Name = "tslblPedalRechts"
        Me.tslblPedalRechts.Size = New System.Drawing.Size(14, 22)
        Me.tslblPedalRechts.Text = "R"
        Me.tslblPedalRechts.ToolTipText = "Rechtes Pedal"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnMidiOutAktiv
        '
        Me.tsbtnMidiOutAktiv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnMidiOutAktiv.Image = CType(resources.GetObject("tsbtnMidiOutAktiv.Image"), System.Drawing.Image)
        Me.tsbtnMidiOutAktiv.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnMidiOutAktiv.Name = "tsbtnMidiOutAktiv"
        Me.tsbtnMidiOutAktiv.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnMidiOutAktiv.ToolTipText = "Midi Out - Device aktivieren/deaktivieren"
        '
        'tscboMidiOutDevs
        '
        Me.tscboMidiOutDevs.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tscboMidiOutDevs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscboMidiOutDevs.Name = "tscboMidiOutDevs"
        Me.tscboMidiOutDevs.Size = New System.Drawing.Size(200, 25)
        Me.tscboMidiOutDevs.ToolTipText = "Midi Out - Device auswählen"
        '
        'tscboMidiOutInstruments
        '
        Me.tscboMidiOutInstruments.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tscboMidiOutInstruments.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscboMidiOutInstruments.Items.AddRange(New Object() {"KLAVIER", "001 Konzertflügel", "002 Klavier", "003 Flügel Elektronisch", "004 Honkey-Tonk Piano", "005 Rhodes Piano", "006 Piano Chorus-Effekt", "007 Cembalo", "008 Clavinet", "", "CHROMATISCHE PERKUSSION", "009 Celesta", "010 Glockenspiel", "011 Music Box", "012 Vibraphon", "013 Marimba", "014 Xylophon", "015 Röhrenglockenspiel", "016 Hackbrett", "", "ORGEL", "017 Hammondorgel", "018 Perkussionsorgel", "019 Rockorgel", "020 Kirchenorgel", "021 Zungenorgel", "022 Akkordeon", "023 Mundharmonika", "024 Tango-Akkordeon", "", "GITARRE", "025 Gitarre Nylon", "026 Gitarre Stahl", "027 Jazzgitarre Elektrisch", "028 Gitarre Unverzerrt", "029 E-Gitarre Gedämpft", "030 E-Gitarre übersteuert", "031 E-Gitarre Verzerrt", "032 Gitarrenflageolett", "", "BASS", "033 Kontrabass Gezupft", "034 E-Bass Gezupft", "035 E-Bass mit Plektrum", "036 Bass Bundlos", "037 Schlagbass 1", "038 Schlagbass 2", "039 Synthesizer Bass 1", "040 Synthesizer Bass 2", "", "STREICHER", "041 Violine", "042 Bratsche", "043 Cello", "044 Kontrabass", "045 Streichertremolo", "046 Streicherpizzicatto", "047 Orchesterharfe", "048 Pauken", "", "ENSEMBLE", "049 Streicherensemble 1", "050 Streicherensemble 2", "051 Streicher 1 Synthesizer", "052 Streicher 2 Synthesizer", "053 Chor, Ahh Singend", "054 Chor, Ohh Singend", "055 Lena Morvik", "056 Orchesterschlag", "BLECHBLASINSTRUMENTE", "057 Trompete", "058 Posaune", "059 Tuba", "060 Trompete Gedämpft", "061 Französisches Horn", "062 Bläsersatz", "063 Syntho-Blech 1", "064 Syntho Blech 2", "", "HOLZBLASINSTRUMENTE", "065 Sopran-Saxophon", "066 Alt-Saxophon", "067 Tenor-Saxophon", "068 Bariton-Saxophon", "069 Oboe", "070 Englisches Horn", "071 Fagott", "072 Klarinette", "", "FLöTEN", "073 Piccoloflöte", "074 Querflöte", "075 Blockflöte", "076 Panflöte", "077 Geblasene Flasche", "078 Shakuhachi", "079 Pfiff", "080 Okarina", "089-096 Synthesizer-Flächen", "097-104 Synthesizer-Effekte", "105-112 Ethnisch", "113-120 Perkussiv", "121-128 Klangeffekte"})
        Me.tscboMidiOutInstruments.Name = "tscboMidiOutInstruments"
        Me.tscboMidiOutInstruments.Size = New System.Drawing.Size(180, 25)
        Me.tscboMidiOutInstruments.ToolTipText = "Instrument für Midi Out auswählen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Dieses erklingt bei Betätigung der Klaviatur" & _
            " oder eines ""Musiklinks"")"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsBtnStop
        '
        Me.tsBtnStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnStop.Image = My.Resources.Resources.Stopp
        Me.tsBtnStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnStop.Name = "tsBtnStop"
        Me.tsBtnStop.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnStop.Text = "ToolStripButton2"
        Me.tsBtnStop.Visible = False
        '
        'tsptnPlay
        '
        Me.tsptnPlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsptnPlay.Image = My.Resources.Resources.Abspielen
        Me.tsptnPlay.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsptnPlay.Name = "tsptnPlay"
        Me.tsptnPlay.Size = New System.Drawing.Size(23, 22)
        Me.tsptnPlay.Text = "ToolStripButton3"
        Me.tsptnPlay.Visible = False
        '
        'tsBtnPause
        '
        Me.tsBtnPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnPause.Image = My.Resources.Resources.Pause
        Me.tsBtnPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnPause.Name = "tsBtnPause"
        Me.tsBtnPause.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnPause.Text = "ToolStripButton4"
        Me.tsBtnPause.Visible = False
        '
        'tsBtnRecord
        '
        Me.tsBtnRecord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnRecord.Image = My.Resources.Resources.Aufnahme
        Me.tsBtnRecord.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnRecord.Name = "tsBtnRecord"
        Me.tsBtnRecord.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnRecord.Text = "ToolStripButton4"
        Me.tsBtnRecord.Visible = False
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        Me.ToolStripButton2.Visible = False
        '
        'wbrBrowser
        '
        Me.wbrBrowser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wbrBrowser.Location = New System.Drawing.Point(0, 0)
        Me.wbrBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbrBrowser.Name = "wbrBrowser"
        Me.wbrBrowser.ScriptErrorsSuppressed = True
        Me.wbrBrowser.Size = New System.Drawing.Size(818, 403)
        Me.wbrBrowser.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tscbtnInfo, Me.ToolStripSeparator9, Me.tscbtnStart, Me.ToolStripSeparator5, Me.tscbtnFolderOpen, Me.ToolStripSeparator6, Me.cmdInstallDownload, Me.cmdUpdate, Me.ToolStripSeparator8, Me.tscbtnLeft, Me.tscbtnRight, Me.ToolStripSeparator11, Me.tscbtnHome, Me.tscboUrl, Me.tscbtnHtmlUpdate, Me.ToolStripSeparator7, Me.tsbtnOnline})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(800, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'tscbtnInfo
        '
        Me.tscbtnInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tscbtnInfo.Image = My.Resources.Resources.SoftwareInfo
        Me.tscbtnInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tscbtnInfo.Name = "tscbtnInfo"
        Me.tscbtnInfo.Size = New System.Drawing.Size(23, 22)
        Me.tscbtnInfo.Text = "Software-Infos, Vollversion"
        Me.tscbtnInfo.ToolTipText = "Software-Info (F1) über die (mit der aktuellen Seite verknüpften) Anwendung" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Möglichkeit für Freischaltung, " & _
            "Feedback und mehr ..."
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'tscbtnStart
        '
        Me.tscbtnStart.AccessibleName = "cmdNext"
        Me.tscbtnStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tscbtnStart.Image = My.Resources.Resources.SoftwareStarten
        Me.tscbtnStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tscbtnStart.Name = "tscbtnStart"
        Me.tscbtnStart.Size = New System.Drawing.Size(23, 22)
        Me.tscbtnStart.Text = "Aktuelle Software starten"
        Me.tscbtnStart.ToolTipText = "Starten der (mit der aktuellen Seite verknüpften) Anwendung..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'tscbtnFolderOpen
        '
        Me.tscbtnFolderOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tscbtnFolderOpen.Image = My.Resources.Resources.SoftwareOrdner
        Me.tscbtnFolderOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tscbtnFolderOpen.Name = "tscbtnFolderOpen"
        Me.tscbtnFolderOpen.Size = New System.Drawing.Size(23, 22)
        Me.tscbtnFolderOpen.Text = "Softwareordner"
        Me.tscbtnFolderOpen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tscbtnFolderOpen.ToolTipText = "Software-Ordner (Strg + F5) zum Öffnen des Ordners der aktuellen Software" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Oder Angabe" & _
            " des Software-Pfades falls dieser vom Standard-Ordner abweicht)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'cmdInstallDownload
        '
        Me.cmdInstallDownload.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdInstallDownload.Image = My.Resources.Resources.Installation
        Me.cmdInstallDownload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdInstallDownload.Name = "cmdInstallDownload"
        Me.cmdInstallDownload.Size = New System.Drawing.Size(23, 22)
        Me.cmdInstallDownload.Text = "Download und Installation der Software"
        Me.cmdInstallDownload.ToolTipText = "Download und Installieren der (mit der aktuellen Seite verknüpften) Anwendung" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Nur wäh" & _
            "len, falls die Software ein Setup benötigt)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Das Setup wird dabei heruntergeladen und ausgeführt"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdUpdate.Image = My.Resources.Resources.Download
        Me.cmdUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(23, 22)
        Me.cmdUpdate.Text = "Download und Entpacken der Software"
        Me.cmdUpdate.ToolTipText = resources.GetString("cmdUpdate.ToolTipText")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'tscbtnLeft
        '
        Me.tscbtnLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tscbtnLeft.Image = My.Resources.Resources.Zurueck
        Me.tscbtnLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tscbtnLeft.Name = "tscbtnLeft"
        Me.tscbtnLeft.Size = New System.Drawing.Size(23, 22)
        Me.tscbtnLeft.Text = "Rückwärts navigieren"
        '
        'tscbtnRight
        '
        Me.tscbtnRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tscbtnRight.Image = My.Resources.Resources.Vorwaerts
        Me.tscbtnRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tscbtnRight.Name = "tscbtnRight"
        Me.tscbtnRight.Size = New System.Drawing.Size(23, 22)
        Me.tscbtnRight.Text = "Vorwärts navigieren"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(6, 25)
        '
        'tscbtnHome
        '
        Me.tscbtnHome.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tscbtnHome.Image = My.Resources.Resources.Home
        Me.tscbtnHome.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tscbtnHome.Name = "tscbtnHome"
        Me.tscbtnHome.Size = New System.Drawing.Size(23, 22)
        Me.tscbtnHome.Text = "Home (Startseite)"
        '
        'tscboUrl
        '
        Me.tscboUrl.Name = "tscboUrl"
        Me.tscboUrl.Size = New System.Drawing.Size(520, 25)
        '
        'tscbtnHtmlUpdate
        '
        Me.tscbtnHtmlUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tscbtnHtmlUpdate.Image = CType(resources.GetObject("tscbtnHtmlUpdate.Image"), System.Drawing.Image)
        Me.tscbtnHtmlUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tscbtnHtmlUpdate.Name = "tscbtnHtmlUpdate"
        Me.tscbtnHtmlUpdate.Size = New System.Drawing.Size(23, 22)
        Me.tscbtnHtmlUpdate.Text = "Offline-Seiten aktualisieren"
        Me.tscbtnHtmlUpdate.ToolTipText = "Offline-Startordner aktualisieren" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Dies aktualisiert nur das ""Deckblatt"" d" & _
            "amit Neuerungen sichtbar werden)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnOnline
        '
        Me.tsbtnOnline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnOnline.Image = My.Resources.Resources.Online
        Me.tsbtnOnline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnOnline.Name = "tsbtnOnline"
        Me.tsbtnOnline.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnOnline.Text = "Online"
        Me.tsbtnOnline.ToolTipText = "Offline/Online" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Bei Aktivierung wird  statt der lokalen Dokumentation die Onli" & _
            "ne-Doku von www.notenhilfe.example angezeigt." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 23)
        '
        'tmrDemo
        '
        Me.tmrDemo.Interval = 45000
        '
        'FrmBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(820, 600)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmBrowser"
        Me.Text = "Velvevik-Tutor"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.pnlTastenVorlagen.ResumeLayout(False)
        CType(Me.picTasteWeiss4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTasteWeiss3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTasteWeiss2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTasteWeiss1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTasteSchwarz4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTasteSchwarz3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTasteSchwarz2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTasteSchwarz1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKlavier.ResumeLayout(False)
        Me.pnlKlavier.PerformLayout()
        Me.tlstrpKlavier.ResumeLayout(False)
        Me.tlstrpKlavier.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
