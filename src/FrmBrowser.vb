' Sets up part of a Windows Forms window: its menu items, toolbar buttons, status label, progress
' bar and timer, plus two private arrays and an offset used elsewhere in the class. The
' constructor runs InitializeComponent, and the Dispose override frees the component container
' before passing control to the base form. The controls are declared WithEvents, so Handles
' clauses in other parts of the class attach to them once they are assigned.
Imports Ionic.Zip.ZipFile
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmBrowser
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container may be Nothing, so it is checked before use. When disposing is False, the
        ' call comes from the finalizer, and managed members such as this container are left
        ' alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This call runs in every case and after the container, so the base form still releases
        ' its window handle and child controls when there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents makes Handles clauses attach handlers to whatever control is assigned to each
    ''' field, and detach them from the control it replaces.
    ''' </summary>
    Friend WithEvents mnuStartSoftware As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuInstallDownload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOpenSoftwareFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbtnOnline As System.Windows.Forms.ToolStripButton
    Friend WithEvents HilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pgrDownload As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuStartseiteAnzeigen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tscbtnFolderOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSoftwareRegistrieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSchnellstarter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMidiDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsptnPlay As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuFromCB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCBDaten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCBLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRegistrierungsliste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSelectSoftwareFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeiteSpeichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSeiteNichtSpeichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeckblattAktualisierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMusikAufnehmen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMusikAbspielen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnPause As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuErstePauseWeg As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can use these controls
    ''' directly.
    ''' </summary>
    Friend WithEvents tmrDemo As System.Windows.Forms.Timer

    ''' <summary>
    ''' Speichert die Picturebox-Array der Tasten für das Anwählen eines tastendruckes
    ''' </summary>
    ''' <remarks></remarks>
    Private picTasten(48) As PictureBox

    ''' <summary>
    ''' Declared with an upper bound of 127, so it holds 128 Byte entries indexed 0 through 127,
    ''' each starting at 0. Any index above 127 throws IndexOutOfRangeException.
    ''' </summary>
    Private b_TonVelo(127) As Byte

    ''' <summary>
    ''' Starts at 36. The key box array above is bounded at 48, so it has 49 slots, indexed 0
    ''' through 48.
    ''' </summary>
    Private i_TastenDiff As Short = 36

    ''' <summary>
    ''' InitializeComponent runs first so the WithEvents fields are filled before any other code
    ''' uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
