Imports System.IO

Partial Public Class FrmBrowser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds one key animation: the key index, the current image state Zustand (1 to 4), the step
    ''' direction Ri (+1 press, -1 release) and the velocity. TastenAnimation advances Zustand by Ri
    ''' and calls itself, painting and pausing at each step.
    ''' </summary>
    Public Structure AniType
        Public Sub New(index As Short, nZustand As Short, nRi As Short, velo As Short)
            Me.index = index
            Me.Zustand = nZustand
            Me.Ri = nRi
            Me.velo = velo
        End Sub
        ''' <summary>
        ''' Zustand is changed by the recursion, so each animation needs its own instance.
        ''' </summary>
        Public index, Ri, velo, Zustand As Short
        Public Sub TastenAnimation()
            With Main.FrmMain

                'Bild
                If .SetTastenBild(index, Zustand) = False Then Exit Sub

                'Ton
                If Ri = 1 Then
                    ' Only the first press step stores the velocity. Later steps end early once a
                    ' release has reset b_TonVelo to 0. That can happen mid-animation, because
                    ' SetTastenBild calls DoEvents and so lets a queued release run in between.
                    If Zustand = 1 Then .b_TonVelo(index) = velo
                    If .b_TonVelo(index) = 0 Then Exit Sub
                Else
                    ' Zeroing the stored velocity makes a press animation still running for this
                    ' key stop at its next step.
                    .b_TonVelo(index) = 0
                End If


                ' Velocities 1 to 127 pause 128 - velo ms, so harder notes animate faster.
                ' Velocity 100 waits 28 ms per step, and the release velocity 110 waits 18 ms.
                ' Velocity 0 waits 0 ms; values of 128 or more wait velo ms.
                Dim iPause As Short = velo
                If velo > 0 And velo < 128 Then iPause = 128 - velo
                ' Sleep blocks the thread that paints the keys, so every step delays all other UI
                ' work.
                Threading.Thread.Sleep(iPause)

                'Rekursiv
                Zustand += Ri
                ' A press starts at 1 with Ri 1 and shows states 1, 2, 3, 4; state 4 then stays
                ' visible until a release. A release starts at 3 with Ri -1 and shows 3, 2, 1,
                ' then stops at 0.
                If Zustand >= 1 And Zustand <= 4 Then
                    TastenAnimation()
                End If

            End With
        End Sub
    End Structure

    ''' <summary>
    ''' Each call gets a new AniType, so animations of different keys keep separate Zustand values.
    ''' Only b_TonVelo is shared.
    ''' </summary>
    Public Sub TastenAnimation(ByVal index As Short, ByVal Zustand As Short, ByVal Ri As Short, ByVal velo As Short)
        Call New AniType(index, Zustand, Ri, velo).TastenAnimation()
    End Sub

#Region "Software-Anzeige"
    ''' <summary>
    ''' Copies the fields of the app found for this folder into the shared CReg and CApps fields. It
    ''' then recomputes and shows the software state.
    ''' </summary>
    Private Sub RefreshAktSoftware(sAppFolder As String)

        ' sAppFolder carries one delimiter at each end, e.g. "/CADZ\" becomes "CADZ". A string
        ' shorter than two characters makes the length negative and Mid throws.
        Dim sAppOrdner As String = Mid(sAppFolder, 2, Len(sAppFolder) - 2)
        ' The index matches the state codes 0 to 4 that VersionsAnalyse sets.
        Dim sZustaende() As String = {"Keine Software", "Download nötig",
            "Update möglich", "Demoversion", "Vollversion"}
        Dim app As CApps.AppType = CApps.GetAppBySWC(sAppOrdner)
        CReg.i_SoftwareID = app.iID
        ' This must be set before VersionsAnalyse below, which reads s_SWC(MAIN) to find the app
        ' and its unlock key.
        CReg.s_SWC(SWC.MAIN) = app.SWC
        CApps.s_AktMainSWC = app.SWC2
        CApps.s_AktAppOrdnerDefault = app.Ordner
        CReg.s_Softwarename = app.Name
        CReg.s_DownloadUrl = app.InstallPath
        CReg.s_UpdateUrl = app.UpdatePath

        mnuApp.Text = app.Name
        CReg.VersionsAnalyse()

        lblInfo.Text = app.SWC & " -Verknüpft mit: " & app.Ordner & "\" & app.Name & ".exe (" & sZustaende(CReg.GetSoftwareSate()) & ")"

    End Sub
#End Region

#Region "Buttons"
    Private Sub tsbtnOnline_Click(sender As System.Object, e As System.EventArgs) Handles tsbtnOnline.Click
        SwitchLocalWeb()
    End Sub
    Private Sub mnuOnline_Click(sender As System.Object, e As System.EventArgs)
        SwitchLocalWeb()
    End Sub
    ''' <summary>
    ''' The home page is reloaded only when the cover-page zip was downloaded and unpacked
    ''' successfully.
    ''' </summary>
    Private Sub tscbtnHtmlUpdate_Click(sender As System.Object, e As System.EventArgs) Handles tscbtnHtmlUpdate.Click, DeckblattAktualisierenToolStripMenuItem.Click
        If UpdateHtml() Then BrowseHome()
    End Sub
    Private Sub tscbtnLeft_Click(sender As System.Object, e As System.EventArgs) Handles tscbtnLeft.Click
        wbrBrowser.GoBack()
    End Sub
    Private Sub tscbtnRight_Click(sender As System.Object, e As System.EventArgs) Handles tscbtnRight.Click
        wbrBrowser.GoForward()
    End Sub
    Private Sub tscbtnInfo_Click(sender As System.Object, e As System.EventArgs) Handles tscbtnInfo.Click
        ShowRegForm()
    End Sub
#End Region

#Region "Download"

    ''' <summary>
    ''' install chooses between the setup download and the update download. The file goes to the
    ''' data folder. A setup is then started; an update zip is unpacked into the app's folder. Every
    ''' failure ends in the single message in the Catch.
    ''' </summary>
    Private Sub DownloadSoftware(Optional install As Boolean = False)

        Try
            If CReg.s_Softwarename = "" Then Throw New Exception("Keine Software ausgewählt")

            Dim sUrl, sLocal, sModus As String
            Dim app As CApps.AppType = CApps.GetAppBySWC(CReg.s_SWC(SWC.MAIN))
            ' The update URL is the default even when no update URL exists. With install = False
            ' and an empty update URL, sUrl is "" and the dot check below rejects it.
            sUrl = CReg.s_UpdateUrl   'Update vor Setup
            sModus = "Software-Update"
            If install Then
                sUrl = CReg.s_DownloadUrl
                sModus = "Software-Download"
            End If

            ' Without a setup URL, a setup request falls back to the update. Example:
            ' s_DownloadUrl "" and s_UpdateUrl "x.zip" set install to False, so x.zip is unpacked
            ' instead of run.
            If (CReg.s_DownloadUrl = "") And (CReg.s_UpdateUrl <> "") Then
                sUrl = CReg.s_UpdateUrl
                sModus = "Software-Update"
                install = False
            End If

            ' The local name comes from the part of sUrl that CCB.GetFile returns for the
            ' separator "/".
            sLocal = CCB.GetDataFolder() & "\" & CCB.GetFile(sUrl, "/")

            ' Both the URL and the local name must contain a dot. This also stops the case where
            ' both configured URLs are empty.
            If Not sUrl.Contains(".") Or Not sLocal.Contains(".") Then
                Throw New Exception("Fehler bei der Pfadangabe")
            End If

            ' Setup und Zip kommen über https, damit unterwegs niemand das ausgeführte Programm austauscht
            If DateiDownload("https://download.notenschule.example/" & sUrl, sLocal, sModus) = False Then
                ' DateiDownload already shows its own message when it catches an error. In that
                ' case this adds a second, shorter one.
                Throw New Exception("Download fehlgeschlagen")
            End If
            ' On the update path only .zip files are processed further. Any other downloaded file
            ' stays in the data folder and nothing else happens.
            If install Then
                CCB.StartSoftwareSetup(sLocal)
            Else
                If sLocal.EndsWith(".zip", System.StringComparison.CurrentCultureIgnoreCase) Then
                    ' An update zip is refused while a setup URL exists but no installed program
                    ' is found, so an update is never unpacked over a missing installation.
                    If CReg.s_DownloadUrl <> "" And File.Exists(CCB.GetAktSoftwarePath()) = False Then
                        Throw New Exception("Die Software scheint ein Setup anzubieten welches noch nicht installiert wurde" _
                        & vbNewLine & "Bitte wählen Sie die Installations-Version bzw. (falls schon installiert wurde) machen" _
                        & " Sie Velvevik den Pfad bekannt.")
                    End If
                    ' The target is the data folder joined directly with app.Ordner; no separator
                    ' is added here.
                    CZip.UnzipFolder(sLocal, CCB.GetDataFolder() & app.Ordner, "", True)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Fehler beim Datei-Download")
        End Try
    End Sub
    ''' <summary>
    ''' Modus 1 downloads the setup and Modus 2 the update. Other values, and any dialog result
    ''' other than OK, do nothing.
    ''' </summary>
    Private Sub ShowRegForm()
        If FrmReg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Select Case FrmReg.Modus
                Case 1 : DownloadSoftware(True)
                Case 2 : DownloadSoftware()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Copies the response byte by byte into sLocal while updating the label and progress bar. The
    ''' result is False only if an exception was caught, and in that case a message has already been
    ''' shown.
    ''' </summary>
    Private Function DateiDownload(sURL As String, sLocal As String, Optional sMsg As String = "Download") As Boolean
        DateiDownload = True
        Dim response As System.Net.WebResponse = Nothing, fs As FileStream = Nothing
        Try
            ' The whole URL, including the scheme and host, is passed through CCB.UrlEncode before
            ' the request.
            sURL = CCB.UrlEncode(sURL)
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(sURL)
            response = request.GetResponse()

            Dim resStream As Stream = response.GetResponseStream()
            Dim br As New BinaryReader(resStream)

            ' The old file is deleted before the download, so after a failure there is either no
            ' file or a partial one, never the previous version.
            If File.Exists(sLocal) Then File.Delete(sLocal)
            fs = New FileStream(sLocal, FileMode.Create)
            Dim byteBuffer As Integer

            ' A missing Content-Length header gives -1, and a value above Integer.MaxValue makes
            ' CInt throw. Both cases end in the Catch, so such responses are never saved.
            byteBuffer = CInt(response.ContentLength)
            If byteBuffer <= 0 Then Throw New Exception("Datei konnte nicht geladen werden")
            lblInfo.Text = sMsg & " - Dateigröße: " & byteBuffer.ToString & " Bytes"
            pgrDownload.Visible = True
            ' Lets the label and the progress bar paint before the loop. The loop itself runs
            ' without DoEvents.
            Application.DoEvents()
            For lng As Integer = 1 To byteBuffer
                'Da kein Progress importiert wurde muss hier aufwendig gearbeitet werden.
                'ReadByte ist langsamer, dagegen sind alle Daten (byteBuffer) bekannt.
                'WriteBytes ist schneller, dagegen sind 'Buffer' Bytes unbekannt,
                'folglich könne immer nur komplette Blöcke angefügt werden.
                'ReadBytes (byteBuffer) ist korrekt, dagegen blockiert der Download => byteBuffer = 0
                '  => besser:
                '  Buffer = byteBuffer / 100 ist keine Mango-Zahl
                '  Die Abweichung ist aber memoryfressent, ohne extremen Nutzen
                '  => es heißt Wahl zwischen Verklemmung und Datenkorruption
                fs.WriteByte(br.ReadByte)
                ' The percentage is computed as a Double and rounded by CInt. For example, byte
                ' 250 of 1000 gives 25, and the last byte gives exactly 100. If the stream ends
                ' early, ReadByte throws and the download fails.
                pgrDownload.Value = CInt(lng / byteBuffer * 100)
            Next
            lblInfo.Text = "Download fertig"
            pgrDownload.Visible = False
            fs.Flush()
            fs.Close()
            ' After a normal close fs is Nothing, so the Finally does not close it a second time.
            fs = Nothing
        Catch ex As Exception
            DateiDownload = False
            MsgBox(ex.Message & vbNewLine & "URL:" & vbNewLine & sURL & vbNewLine & "Lokal:" & vbNewLine & sLocal, MsgBoxStyle.Critical, "Fehler beim Download einer Datei")
        Finally
            ' Auch nach einem Fehler: sonst bleiben Datei und Verbindung belegt und spätere Downloads
            ' warten bis zum Timeout
            If fs IsNot Nothing Then fs.Close()
            If response IsNot Nothing Then response.Close()
        End Try
    End Function
    ''' <summary>
    ''' The zip for sFolder is fetched from the web folder's _loc/htmlzip path and unpacked into a
    ''' local folder of the same name. For example, "_CBR" loads ".../_loc/htmlzip/_CBR.zip" into
    ''' "...\_CBR.zip" and unpacks it to "...\_CBR". The result is UnzipFolder's result.
    ''' </summary>
    Public Function UpdateHtml(sFolder As String, Optional sInfo As String = "Dokumentations-Update") As Boolean
        Dim sLocalZipPath, sLocalFolderPath, sUrl As String
        sUrl = CCB.GetWebHtmlFolder() & "/_loc/htmlzip" & "/" & sFolder & ".zip"
        sLocalZipPath = CCB.GetLocalHtmlFolder() & "\" & sFolder & ".zip"
        sLocalFolderPath = CCB.GetLocalHtmlFolder() & "\" & sFolder
        If File.Exists(sLocalZipPath) Then File.Delete(sLocalZipPath)
        If Not DateiDownload(sUrl, sLocalZipPath, sInfo) Then Return False
        Return CZip.UnzipFolder(sLocalZipPath, sLocalFolderPath, "", True)
    End Function
    ''' <summary>
    ''' The parameterless form updates the cover pages in _CBR and is the one the toolbar and menu
    ''' use.
    ''' </summary>
    Public Function UpdateHtml() As Boolean
        Return UpdateHtml("_CBR", "Deckblatt-Update")
    End Function
#End Region

#Region "Werkzeuge"
    Private Sub cmdInstallDownload_Click(sender As System.Object, e As System.EventArgs) Handles cmdInstallDownload.Click
        DownloadSoftware(True)
    End Sub
    Private Sub cmdUpdate_Click(sender As System.Object, e As System.EventArgs) Handles cmdUpdate.Click
        DownloadSoftware()
    End Sub
    Private Sub mnuInstallDownload_Click(sender As System.Object, e As System.EventArgs) Handles mnuInstallDownload.Click
        DownloadSoftware(True)
    End Sub
    Private Sub mnuUpdate_Click(sender As System.Object, e As System.EventArgs) Handles mnuUpdate.Click
        DownloadSoftware()
    End Sub
#End Region

#Region "Talentor"
    ''' <summary>
    ''' Modus 1 copies the music text with a "cs@" prefix. Modus 2 and 3 wrap the same text after
    ''' "?cs=" in a web or local NoCBr link, so UrlIsSpezial later passes exactly the mode-1 text to
    ''' VelvevikSteuerung.
    ''' </summary>
    Private Sub MusicExport(modus As Short)
        If Main.cMF.HasMusic(0) = False Then
            MsgBox("Bitte erst Musik einspielen!", vbInformation, "Es gibt nichts zu exportieren")
            Exit Sub
        End If
        If Main.cMF.HasCopyright Then
            If MsgBox("Achtung: Die originale Midi-Datei hatte Copyrights." & vbNewLine _
            & "Sie dürfen die neue Datei ohne diese Informationen nicht verteilen, wenn das Original nicht Ihr eigenes ist." _
            & vbNewLine & vbNewLine & "Trotzdem in den Zwischenspeicher?", vbInformation + MsgBoxStyle.YesNo, "Original-Datei mit Copyright-Informationen") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        ' The clipboard is cleared only after both checks pass, so a refused export leaves it
        ' unchanged. A modus outside 1 to 3 leaves it empty.
        Clipboard.Clear()
        Select Case modus
            Case 1 'Daten
                Clipboard.SetText("cs@" & Main.cMF.GetMidiText(0))
                lblInfo.Text = "Daten in Zwischenspeicher kopiert"
            Case 2 'Url
                Clipboard.SetText("http://www.notenportal.example/NoCBr.aspx?cs=cs@" & Main.cMF.GetMidiText(0))
                lblInfo.Text = "Daten-URL in Zwischenspeicher kopiert"
            Case 3 'internliche URL
                Clipboard.SetText("../_CBR/NoCBr.html?cs=cs@" & Main.cMF.GetMidiText(0))
                MsgBox("Der interne Musik-Link befinded sich nun im Zwischenspeicher und " _
                & "kann in eine entsprechende Website (wie z.B. musikerseite.example) eingefügt werden.", MsgBoxStyle.Information, "interner Musik-Link")
        End Select
    End Sub
    Private Sub mnuFromCB_Click(sender As System.Object, e As System.EventArgs) Handles mnuFromCB.Click
        Dim s = Clipboard.GetText
        ' Accepts the same text that MusicExport mode 1 places on the clipboard. A False result
        ' from VelvevikSteuerung is reported as an import error.
        If CCB.VelvevikSteuerung(s) = False Then
            MsgBox("Kein passender Text im Zwischenspeicher", vbInformation, "Import-Fehler")
        End If
    End Sub

    Private Sub ClipBoardDatenExport(sender As System.Object, e As System.EventArgs) Handles mnuCBDaten.Click
        MusicExport(1)
    End Sub
    Private Sub ClipboardLinkExport(sender As System.Object, e As System.EventArgs) Handles mnuCBLink.Click
        MusicExport(2)
    End Sub
#End Region

#Region "Vollversion"
    Private Sub tscbtnStart_Click(sender As System.Object, e As System.EventArgs) Handles tscbtnStart.Click
        CCB.SoftwareStarten()
    End Sub
    Private Sub mnuSchnellstarter_Click(sender As System.Object, e As System.EventArgs) Handles mnuSchnellstarter.Click
        FrmSchnellstarter.ShowDialog()
    End Sub
    Private Sub mnuMidiDetails_Click(sender As System.Object, e As System.EventArgs) Handles mnuMidiDetails.Click
        If Main.cMF.HasMusic(0) = False Then
            MsgBox("Es ist keine Musik für Detailanzeigen vorhanden." & vbNewLine & vbNewLine _
            & "Bitte erst etwas laden, einspielen oder importieren!", vbInformation)
            Exit Sub
        End If
        FrmMidiFileDetails.Show()
        FrmMidiFileDetails.Focus()
    End Sub
    Private Sub mnuSoftwareInfo_Click(sender As System.Object, e As System.EventArgs) Handles mnuSoftwareInfo.Click
        ShowRegForm()
    End Sub
    Private Sub mnuStartSoftware_Click(sender As System.Object, e As System.EventArgs) Handles mnuStartSoftware.Click
        CCB.SoftwareStarten()
    End Sub
    Private Sub tscbtnFolderOpen_Click(sender As System.Object, e As System.EventArgs) Handles tscbtnFolderOpen.Click
        CCB.SoftwareFolderOpen()
    End Sub
    Private Sub mnuOpenSoftwareFolder_Click(sender As System.Object, e As System.EventArgs) Handles mnuOpenSoftwareFolder.Click
        CCB.SoftwareFolderOpen()
    End Sub
    Private Sub mnuSelectSoftwareFolder_Click(sender As System.Object, e As System.EventArgs) Handles mnuSelectSoftwareFolder.Click
        CCB.SoftwareFolderSelect()
    End Sub
    Private Sub mnuRegistrierungsliste_Click(sender As System.Object, e As System.EventArgs) Handles mnuRegistrierungsliste.Click
        LizenzListe()
    End Sub
    ''' <summary>
    ''' Keeps a shared list file, LizenzListe.txt, in a chosen folder that each PC visits in turn.
    ''' The first run creates it with a header, and each new PC appends its hardware code. A PC
    ''' whose line carries at least two more words has those words passed to FreischaltungsVersuch.
    ''' </summary>
    Public Sub LizenzListe()
        Dim oDlg As New FolderBrowserDialog
        Dim sPath, sHardwareCode As String
        Dim bIsRegisterted As Boolean
        oDlg.Description = ("Für Freischaltungen in größerer Zahl (z.B. Schulversionen)" _
            & vbNewLine & "Bitte mobilen Datenträger (z.B. USB-Stick oder Diskette)" _
            & vbNewLine & "oder netzwekfähigen Ordner wählen! Alle PCs durchlaufen!")
        If oDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                sPath = oDlg.SelectedPath & "\LizenzListe.txt"
                sHardwareCode = CReg.GetHardwareCode("C:\")
                If File.Exists(sPath) Then
                    'Liste vorhanden
                    Dim sAll = File.ReadAllText(sPath)
                    ' Lines are split on CR LF. vbNewLine writes exactly that on Windows, so
                    ' appended lines split cleanly.
                    Dim sLine() As String = Split(sAll, vbCrLf)
                    ' Any first line starting with "[<" is accepted as the header, not only the
                    ' exact text written below.
                    If Not sLine(0).StartsWith("[<") Then Throw New Exception("Der Datei fehlt der Header")
                    For i As Short = 1 To UBound(sLine)
                        ' StartsWith matches every line that begins with this PC's code. Each
                        ' matching line is processed and the loop goes on.
                        If sLine(i).StartsWith(sHardwareCode) Then
                            bIsRegisterted = True
                            Dim sPart() As String = Split(sLine(i), " ")
                            ' For example, "00001A2B A B" calls FreischaltungsVersuch("00001A2B",
                            ' "A", "B"). A line holding only the code just reports that the PC is
                            ' listed.
                            If UBound(sPart) >= 2 Then
                                FrmReg.FreischaltungsVersuch(sPart(0), sPart(1), sPart(2))
                            Else
                                MsgBox("Dieser Computer (Hardwarecode '" & sHardwareCode & "') ist in der Hardware-Liste bereits vorhanden", vbInformation)
                            End If
                        End If
                    Next
                    If Not bIsRegisterted Then
                        ' The leading newline keeps each code on its own line, as long as the file
                        ' does not already end with a line break.
                        File.AppendAllText(sPath, vbNewLine & sHardwareCode)
                        MsgBox("Der Computer wurde der Hardware-Liste hinzugefügt." & vbNewLine _
                        & "Fügen Sie weitere Computer hinzu oder lassen Sie für alle Computer der Liste " _
                        & "(über Software-Info / Freischaltung) die Freischaltschlüssel zur Vollversion ermitteln!", vbInformation)
                    End If

                Else
                    'Liste nicht vorhanden => neue Lizenzliste erstellen
                    If MsgBox("Im angegebenen Ordner existiert noch keine Hardware-Liste (eine Datei 'LizenzListe.txt')" _
                    & vbNewLine & "Eine solche Liste kann helfen, zügig alle beteiligten Computer für eine Vollversion " _
                    & "festzulegen um diese dann gemeinsam freizuschalten." _
                    & vbNewLine & "Soll diese Liste nun erstellt werden?", vbQuestion + vbYesNo, "Erstellen einer Hardware-Liste") = MsgBoxResult.Yes Then
                        ' The new file holds the header and this PC's code, so the header check
                        ' and the search above work on the next run.
                        Dim s As String = "[<Hardware-Liste>]" & vbNewLine & sHardwareCode
                        File.WriteAllText(sPath, s)
                        MsgBox("Die Hardware-Liste wurde erstellt und der Computer wurde dieser hinzugefügt." _
                        & vbNewLine & "Fügen Sie der Liste nun alle beteiligten Computer hinzu, " _
                          & "indem Sie diesen Ordner von dort aus erneut anwählen!", MsgBoxStyle.Information)
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Fehler mit der LizenzListe")
            End Try
        End If
    End Sub
    Private Sub mnuSoftwareRegistrieren_Click(sender As System.Object, e As System.EventArgs) Handles mnuSoftwareRegistrieren.Click
        ShowRegForm()
    End Sub
    Private Sub mnuAbout_Click(sender As System.Object, e As System.EventArgs) Handles mnuAbout.Click
        MsgBox("Version: 1.0", vbInformation, "Velvevik-Tutor")
    End Sub

    'Demo
    Private Sub mnuMusikAbspielen_Click(sender As System.Object, e As System.EventArgs) Handles mnuMusikAbspielen.Click
        ' Uses the same codes that tsbtnStatus_MouseUp passes to SetModus: 1 plays and 2 records.
        ' Recording is chosen when nothing is loaded, and 0 stops while play or record is running.
        Dim i As Short = 1
        If Main.cMF.HasMusic(0) = False Then i = 2
        If Main.cMF.IsPlaying Or Main.cMF.IsRecording Then i = 0
        SetModus(i, False)
    End Sub
    Private Sub mnuMusikAufnehmen_Click(sender As System.Object, e As System.EventArgs) Handles mnuMusikAufnehmen.Click
        ' Always records unless play or record is running, in which case it stops.
        Dim i As Short = 2
        If Main.cMF.IsPlaying Or Main.cMF.IsRecording Then i = 0
        SetModus(i, False)
    End Sub
    Private Sub mnuErstePauseWeg_Click(sender As System.Object, e As System.EventArgs) Handles mnuErstePauseWeg.Click
        Try
            ' The Throw only routes the message through the Catch below.
            If Not Main.cMF.HasMusic(0) Then Throw New Exception("Es ist noch keine Musik im Speicher." _
            & vbNewLine & "Diese kann z.B. über F3 eingespielt werden.")
            Main.cMF.ErstePauseEntfernen()
            lblInfo.Text = "Die Anfangspause wurde entfernt"
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Entfernen der Anfangspause nicht möglich")
        End Try
    End Sub
#End Region


    Private Sub tscboUrl_Click(sender As System.Object, e As System.EventArgs) Handles tscboUrl.Click

    End Sub

    ''' <summary>
    ''' SetModus enables the timer when play or record starts, and the first tick disables it again.
    ''' Without the "PROS" unlock, play or record therefore stops after one timer interval, with a
    ''' message saying which of the two was running.
    ''' </summary>
    Private Sub tmrDemo_Tick(sender As System.Object, e As System.EventArgs) Handles tmrDemo.Tick
        tmrDemo.Enabled = False
        If Main.cMF.IsPlaying Or Main.cMF.IsRecording Then
            If Not CReg.IsFreigeschaltet("PROS") Then
                If Main.cMF.IsPlaying Then
                    MsgBox("Die Abspielfunktion wird vom Velvevik- Begleitungsmodul zur Verfügung gestellt." _
                    & " Für länge Nutzung sollte Velvevik (oder zumindest dieses eine Modul) in der Vollversion vorliegen." & vbNewLine _
                    & "Die Freischaltung kann über die 'Software-Info' erfolgen.", MsgBoxStyle.Information, "Zusatzfunktion vom Velvevik-Studio")
                Else
                    MsgBox("Die Aufnahmefunktion wird vom Velvevik- Begleitungsmodul zur Verfügung gestellt." _
                    & " Für länge Nutzung sollte Velvevik (oder zumindest dieses eine Modul) in der Vollversion vorliegen." & vbNewLine _
                    & "Die Freischaltung kann über die 'Software-Info' erfolgen.", MsgBoxStyle.Information, "Zusatzfunktion vom Velvevik-Studio")
                End If
                ' MusicStop is called whether playback or recording was running.
                Main.cMF.MusicStop()
            End If
        End If
    End Sub
End Class
