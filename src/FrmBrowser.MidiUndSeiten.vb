' Connects the piano keyboard, MIDI devices, the MIDI file player/recorder and the embedded
' browser on the main form. Every note event, whether it comes from a clicked key, from MIDI input
' (passed to the UI thread through BeginInvoke) or from cMF playback, goes through MusicRecived,
' which records it, forwards it to MIDI out and animates the keyboard. SetModus switches between
' stop, play and record and drives cMF, which SetNewMidiFileInstance replaces whenever a file is
' loaded or recording starts. Browser navigation runs through a chain of checks that can cancel
' the page load and instead redirect it, download missing local pages, pass commands on or play
' MIDI links. Device and instrument choices and the favourites list are kept across sessions in
' settings and a text file.
Imports System.Text
Imports System.IO

Partial Public Class FrmBrowser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Linear search that maps a key PictureBox back to its slot in picTasten; the callers use -1
    ''' to ignore controls that are not piano keys.
    ''' </summary>
    Private Function GetTastenIndex(ByVal Taste As PictureBox) As Short
        For i = LBound(picTasten) To UBound(picTasten)
            If picTasten(i) Is Taste Then Return i
        Next
        Return -1
    End Function

#Region "Midi"

    ''' <summary>
    ''' Each call creates a new cMF, so any music held by the previous instance is no longer used
    ''' here; an empty path gives an empty file for recording.
    ''' </summary>
    Public Sub SetNewMidiFileInstance(Optional ByVal sPfad As String = "")
        If sPfad = "" Then
            cMF = New MidiFile2
        Else
            cMF = New MidiFile2(sPfad)
        End If
        ' Playback output from the file takes the same route as live input, so it is recorded,
        ' sent out and animated the same way.
        AddHandler cMF.Midi_Out, AddressOf MusicRecived
    End Sub

    ''' <summary>
    ''' Single entry point for all note and controller events. Only messages of at most three bytes
    ''' (UBound &lt;= 2) whose status byte is below 255 are handled; longer messages are dropped.
    ''' </summary>
    Public Sub MusicRecived(ByVal bytes() As Byte, ByVal kanal As Short)
        If UBound(bytes) <= 2 AndAlso bytes(0) < 255 Then
            'von Hier aus später noch Record/Play:
            If cMF.IsRecording Then cMF.RecordElement(bytes, 0)
            'Hier auswerten und an Midi senden:
            If MidiOutAktiv Then MidiOut(bytes)
            'Animierung:
            MidiAnimation(bytes, kanal)
        End If
    End Sub

    ''' <summary>
    ''' Standard MIDI controller numbers: 64 sustain, 66 sostenuto, 67 soft pedal. Any non-zero
    ''' value lights the pedal label and 0 turns it off; other controllers are ignored.
    ''' </summary>
    Private Sub ShowController(ByVal Nr As Short, ByVal Wert As Short)
        Select Case Nr
            Case 67 : tslblPedalLinks.Enabled = Not Wert = 0
            Case 66 : tslblPedalMitte.Enabled = Not Wert = 0
            Case 64 : tslblPedalRechts.Enabled = Not Wert = 0
        End Select
    End Sub

    ''' <summary>
    ''' Status bytes follow the MIDI standard: 128–143 note off, 144–159 note on, 176–191 control
    ''' change, each covering 16 channels. A note-on with velocity 0 counts as note off. The note
    ''' number minus i_TastenDiff gives the picTasten index.
    ''' </summary>
    Public Sub MidiAnimation(ByVal data() As Byte, ByVal kanal As Short)
        Try
            Dim Key = CInt(data(0))
            If Key >= 128 AndAlso Key <= 143 Then
                Me.TastenAnimation(data(1) - i_TastenDiff, 3, -1, 110)
            ElseIf Key >= 144 AndAlso Key <= 159 Then
                ' A two-byte message reaches this line and throws on data(2); the empty Catch then
                ' drops it, so only the animation is skipped.
                If data(2) = 0 Then
                    Me.TastenAnimation(data(1) - i_TastenDiff, 3, -1, 110)
                Else
                    Me.TastenAnimation(data(1) - i_TastenDiff, 1, 1, data(2))
                End If
            ElseIf Key >= 176 AndAlso Key <= 191 Then
                ShowController(data(1), data(2))
            End If
        Catch ex As Exception
            'wenn es nicht gezeigt wird, dann gibts hald kein Fehler!
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for an index outside picTasten or a state outside 0–4. State 0 passes the
    ''' check but matches no Case, so the image stays the same, the key is still refreshed and the
    ''' result is True.
    ''' </summary>
    Public Function SetTastenBild(ByVal index As Short, ByVal Zustand As Short) As Boolean
        Try
            'Absicherung:
            If index < 0 Or index > UBound(picTasten) Then Return False
            If Zustand < 0 Or Zustand > 4 Then Return False
            ' Key colour repeats every 12 keys and index 0 is white. Example: index 13 gives 13
            ' Mod 12 + 1 = 2, Choose picks the second value 2, so the key is black.
            Select Case Choose(index Mod 12 + 1, 1, 2, 1, 2, 1, 1, 2, 1, 2, 1, 2, 1)
                Case 1 ': WeißeTaste
                    Select Case Zustand
                        ' Only white keys show the note name when returning to state 1.
                        Case 1 : picTasten(index).Image = picTasteWeiss1.Image : If tsbtnNotenAnzeigen.Checked Then ShowNote(index)
                        Case 2 : picTasten(index).Image = picTasteWeiss2.Image
                        Case 3 : picTasten(index).Image = picTasteWeiss3.Image
                        Case 4 : picTasten(index).Image = picTasteWeiss4.Image
                    End Select
                Case Else ': SchwarzeTaste
                    Select Case Zustand
                        Case 1 : picTasten(index).Image = picTasteSchwarz1.Image
                        Case 2 : picTasten(index).Image = picTasteSchwarz2.Image
                        Case 3 : picTasten(index).Image = picTasteSchwarz3.Image
                        Case 4 : picTasten(index).Image = picTasteSchwarz4.Image
                    End Select
            End Select
            'Bild auch sofort anzeigen:
            picTasten(index).Refresh()
            ' DoEvents lets the repaint appear at once even inside long loops such as playback.
            Application.DoEvents()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

#End Region

    ''' <summary>
    ''' A bare name is resolved against the local HTML folder. A matching file becomes a URL under
    ''' GetLocalHtmlFolder2, a matching folder gets "/indexcbr.html" appended, and anything else,
    ''' such as a full http URL, is passed to the browser unchanged.
    ''' </summary>
    Public Sub NavigateToUrl(ByVal sUrl As String)
        If File.Exists(GetLocalHtmlFolder() & "\" & sUrl) Then
            sUrl = GetLocalHtmlFolder2() & "/" & sUrl
        End If
        If Directory.Exists(GetLocalHtmlFolder() & "\" & sUrl) Then
            sUrl = GetLocalHtmlFolder2() & "/" & sUrl & "/indexcbr.html"
        End If
        wbrBrowser.Navigate(sUrl)
    End Sub

#Region "Inits und Events"

    ''' <summary>
    ''' The lambda runs on the winmm callback thread; BeginInvoke queues MusicRecived on the form's
    ''' thread without blocking that callback.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'FirstInitAfterPaint wird bei tscbtnInfo_Paint aufgerufen
        ' Midi-In kommt auf dem Thread von winmm an und wird an den Thread des Fensters gereicht:
        del_MidiIn = Sub(bytes, source) BeginInvoke(New MidiIn_Delegate(AddressOf MusicRecived), bytes, source)
        ListInDevs(tscboMidiInDevs)
        ListOutDevs(tscboMidiOutDevs)
    End Sub

    Private Sub picTaste_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim index = Me.GetTastenIndex(CType(sender, PictureBox))
        If index = -1 Then Exit Sub
        ' A click acts like a note-on (status 144, velocity 100, channel 0), so it is recorded,
        ' played and animated like real MIDI input.
        Me.MusicRecived(New Byte() {144, index + i_TastenDiff, 100}, 0)
    End Sub

    Private Sub picTaste_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim index = Me.GetTastenIndex(CType(sender, PictureBox))
        If index = -1 Then Exit Sub
        ' Releasing the mouse sends the matching note-off with status 128 for the same note
        ' number.
        Me.MusicRecived(New Byte() {128, index + i_TastenDiff, 0}, 0)
    End Sub

    Private Sub picTaste_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim index = Me.GetTastenIndex(CType(sender, PictureBox))
        If index = -1 Then Exit Sub
        ' State 2 is the hover picture; MouseLeave sets it back to state 1.
        Me.SetTastenBild(index, 2)
    End Sub

    Private Sub picTaste_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim index = Me.GetTastenIndex(CType(sender, PictureBox))
        If index = -1 Then Exit Sub
        Me.SetTastenBild(index, 1)
        If tsbtnNotenAnzeigen.Checked Then
            ' Here the note is also shown for black keys, which SetTastenBild state 1 only does
            ' for white keys.
            ShowNote(index)
        End If
    End Sub

    ''' <summary>
    ''' Busy wait that keeps processing window messages until ms milliseconds have passed, so the UI
    ''' stays responsive meanwhile.
    ''' </summary>
    Private Sub Wait(ByVal ms As Long)
        Dim sp As Stopwatch = Stopwatch.StartNew
        Do : Application.DoEvents()
        Loop Until sp.ElapsedMilliseconds >= ms
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' SaveSettings reads the toolbar Checked states; these still hold the values from before
        ' MidiClose because CheckMidiStatus is not called in between.
        cMF.MusicStop()
        MidiClose()
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Moves forward past items whose leading number is 0 until it reaches a numbered item or the
    ''' last entry. Changing SelectedIndex fires SelectedIndexChanged, so this method re-enters
    ''' through the handler.
    ''' </summary>
    Private Sub SetInstrument()
        'frmBespieltes Instrument merken, beim nächsten mal
        'den gleichen Instrument-Kanal nehmen (Save Settings)
        While Val(tscboMidiOutInstruments.SelectedItem) = 0& And tscboMidiOutInstruments.SelectedIndex < tscboMidiOutInstruments.Items.Count - 1
            tscboMidiOutInstruments.SelectedIndex += 1
        End While
        If tscboMidiOutInstruments.Enabled Then
            ' Die Liste zählt ab 001, die Programmnummern ab 0 (wie CMidi.InstrumenteEnum)
            Dim x As Short = Val(tscboMidiOutInstruments.SelectedItem) - 1
            ' The instrument is sent only while output is active, because CheckMidiStatus enables
            ' the list only then.
            InstrumentSet(x, CShort(0))
        End If
        CheckMidiStatus()
    End Sub

    Private Sub tscboMidiOutInstruments_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscboMidiOutInstruments.SelectedIndexChanged
        SetInstrument()
    End Sub

    Private Sub tsbtnMidiOutAktiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnMidiOutAktiv.Click
        ' The branch is chosen by the Checked value as seen in the handler; CheckMidiStatus then
        ' syncs the button with the real MidiOutAktiv state, whatever the open or close call did.
        If Me.tsbtnMidiOutAktiv.Checked Then
            midiOutClose()
        Else
            MIDIOutOpen(Me.tscboMidiOutDevs.SelectedIndex)
        End If
        CheckMidiStatus()
    End Sub

    Private Sub tscboMidiOutDevs_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscboMidiOutDevs.DropDownClosed
        ' The output device is reopened each time the list closes, even if the same device is
        ' selected again.
        MIDIOutOpen(Me.tscboMidiOutDevs.SelectedIndex)
        CheckMidiStatus()
    End Sub

    Private Sub tsbtnMidiInAktiv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnMidiInAktiv.Click
        If Me.tsbtnMidiInAktiv.Checked Then
            midiInClose()
        Else
            midiInOpen(Me.tscboMidiInDevs.SelectedIndex)
        End If
        CheckMidiStatus()
    End Sub

    Private Sub tscboMidiInDevs_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscboMidiInDevs.DropDownClosed
        ' Same as for output: the chosen input device is reopened when the list closes.
        midiInOpen(Me.tscboMidiInDevs.SelectedIndex)
        CheckMidiStatus()
    End Sub

    Private Sub tscbtnInfo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tscbtnInfo.Paint
        ' Runs on every paint of tscbtnInfo, not only the first.
        FirstInitAfterPaint()
    End Sub

    ''' <summary>
    ''' Updates the buttons from the real device state, never the other way round; the instrument
    ''' list can be used only while output is open.
    ''' </summary>
    Private Sub CheckMidiStatus()
        If MidiOutAktiv Then
            tsbtnMidiOutAktiv.Checked = True
            tscboMidiOutInstruments.Enabled = True
        Else
            tsbtnMidiOutAktiv.Checked = False
            tscboMidiOutInstruments.Enabled = False
        End If
        If MidiInAktiv Then
            tsbtnMidiInAktiv.Checked = True
        Else
            tsbtnMidiInAktiv.Checked = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Mode 2 is recording. After cMF.MusicPlay returns, the play mode calls SetModus again with
    ''' the stop mode, so the stop steps (sound off, keyboard reset) follow.
    ''' </summary>
    Public Sub SetModus(ByVal modus As Short, Optional ByVal MitCheck As Boolean = False)
        'unterschiedliches Update der Buttons und der Anzeige der Modi:
        Select Case modus
            Case GO.MODUS_STOP : lblInfo.Text = "Musik Stop (F4 zum abspielen)"
                tsbtnStatus.Image = tsBtnPause.Image
                cMF.MusicStop()
                AllSoundsOff()
                KlavierNeu(False)
            Case GO.MODUS_TUTOR : lblInfo.Text = "Musik Play... (F4 zum stoppen)"
                tsbtnStatus.Image = tsptnPlay.Image
                tmrDemo.Enabled = True
                cMF.MusicPlay(0)
                SetModus(GO.MODUS_STOP)
            Case 2 : lblInfo.Text = "Musik Aufnahme... (F3 zum stoppen)"
                tsbtnStatus.Image = tsBtnRecord.Image
                ' Recording always starts into a new empty file instance.
                SetNewMidiFileInstance("")
                tmrDemo.Enabled = True
                cMF.MusicRecord(0)
        End Select
        If MitCheck Then CheckMidiStatus()
    End Sub

#Region "Browserdinge"

    ''' <summary>
    ''' Left click plays, or records if nothing is loaded; right click records. Any running play or
    ''' record turns the click into stop, and other buttons leave iMode at its default 0.
    ''' </summary>
    Private Sub tsbtnStatus_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tsbtnStatus.MouseUp
        Dim iMode As Short
        If e.Button = Windows.Forms.MouseButtons.Left Then   'LinksKlick: Start/Stop
            iMode = 1
            'hier keine Musik: Aufnahme:
            If Not cMF.HasMusic() Then iMode = 2
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            iMode = 2 'immer Aufnahme
        End If
        'Wenn gerade eine Aufnahme oder Musik läuft:
        If cMF.IsPlaying Or cMF.IsRecording Then iMode = 0 'Stop
        SetModus(iMode)
    End Sub

    ''' <summary>
    ''' Navigation errors are ignored here; the fixed start page lies in the local HTML folder.
    ''' </summary>
    Private Sub BrowseHome()
        Dim sUrl = GetLocalHtmlFolder() & "\_CBR\indexcbr.html"
        Try
            wbrBrowser.Navigate(sUrl)
            Me.RefreshAktSoftware("/CADZ\")
        Catch ex As Exception
            'do nothing... the Webserver is good...
        End Try
    End Sub

    Private Sub GetSettings()
        Dim sAppName As String = "CABR"
        ' The first-run timestamp is written only when none exists yet; the executable path is
        ' updated on every start.
        If GetSetting("Lorlenor", sAppName, "dt1") = "" Then SaveSetting("Lorlenor", sAppName, "dt1", Now)
        SaveSetting("Lorlenor", sAppName, "path", Application.ExecutablePath)
        tscboMidiInDevs.Text = GetSetting("Lorlenor", sAppName, "MidiInDev", tscboMidiInDevs.Text)
        tscboMidiOutDevs.Text = GetSetting("Lorlenor", sAppName, "MidiOutDev", tscboMidiOutDevs.Text)
        ' Devices are opened by SelectedIndex, so restoring the combo Text must select the
        ' matching entry first. Input defaults to off and output to on.
        If CBool(GetSetting("Lorlenor", sAppName, "MidiInAktiv", False)) Then
            midiInOpen(tscboMidiInDevs.SelectedIndex)
        End If
        If CBool(GetSetting("Lorlenor", sAppName, "MidiOutAktiv", True)) Then
            MIDIOutOpen(tscboMidiOutDevs.SelectedIndex)
        End If
        'Jetzt alles checken:
        CheckMidiStatus()
        ' Val turns the stored text into an index, with 0 when nothing is stored; SetInstrument
        ' then skips forward if that item has no number.
        tscboMidiOutInstruments.SelectedIndex = Val(GetSetting("Lorlenor", sAppName, "InstrumentIndex", 0))
        SetInstrument()
    End Sub

    Private Sub SaveSettings()
        Dim sAppName As String = "CABR"
        ' Flags are stored as Boolean text, which GetSettings reads back with CBool.
        SaveSetting("Lorlenor", sAppName, "MidiInAktiv", CStr(tsbtnMidiInAktiv.Checked))
        SaveSetting("Lorlenor", sAppName, "MidiInDev", tscboMidiInDevs.Text)
        SaveSetting("Lorlenor", sAppName, "MidiOutAktiv", CStr(tsbtnMidiOutAktiv.Checked))
        SaveSetting("Lorlenor", sAppName, "MidiOutDev", tscboMidiOutDevs.Text)
        SaveSetting("Lorlenor", sAppName, "InstrumentIndex", CStr(tscboMidiOutInstruments.SelectedIndex))
    End Sub

    Private Sub wbrBrowser_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles wbrBrowser.DocumentCompleted
    End Sub

    ''' <summary>
    ''' The temp file is deleted before the download so the file loaded afterwards comes from this
    ''' URL. Playback is stopped before and after the download, then the new file is loaded and
    ''' played.
    ''' </summary>
    Private Sub PlayMidiUrl(ByVal sUrl As String)
        Me.SetModus(GO.MODUS_STOP)
        'Zuerst Temp rätumen:
        Dim sPath = GetLocalHtmlFolder() & "\temp.mid"
        If File.Exists(sPath) Then File.Delete(sPath)
        Me.DateiDownload(sUrl, sPath, "Download MIDI-File")
        Me.SetModus(GO.MODUS_STOP)
        Me.SetNewMidiFileInstance(sPath)
        Me.SetModus(GO.MODUS_TUTOR)
    End Sub

    Private Sub DateiLaden()
        Dim dia As New OpenFileDialog
        With dia
            .Filter = "Midi-Datei (*.Mid)|*.Mid"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Stop comes first so the old instance is not playing when it is replaced.
                Me.SetModus(GO.MODUS_STOP)
                Me.SetNewMidiFileInstance(.FileName)
                Me.SetModus(GO.MODUS_TUTOR)
            End If
        End With
    End Sub

    Private Sub DateiSpeichern()
        Dim dia As New SaveFileDialog
        If Not cMF.HasMusic() Then
            MsgBox("Es ist keine Musik im Speicher", MsgBoxStyle.Information Or vbOKOnly, "Kein Speichern von Midi möglich")
            Exit Sub
        End If
        'Ab hier ist Speichern:
        With dia
            .Filter = "Midi-Datei (*.Mid)|*.Mid"
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                If Not IsFreigeschaltet("PROS") Then
                    MsgBox("Für diese Zusatz-Funktion ist die Vollversion von Velvevik, oder zumindest dessen Begleitungs-Modules ('Play Along') nötig", MsgBoxStyle.Information, "Zusatzfunktion")
                    Exit Sub
                End If
                If cMF.HasCopyright Then
                    If MsgBox("Achtung: Die originale Midi-Datei hatte Copyrights." & vbCrLf & "Sie dürfen die neue Datei" _
                    & " ohne diese Informationen nicht verteilen, wenn das Original nicht Ihr eigenes ist." & vbCrLf & _
                    vbCrLf & "Trotzdem speichern?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, "Original-Datei mit Copyright-Informationen") = vbNo Then Exit Sub
                End If
                cMF.Save(.FileName)
            End If
        End With
    End Sub

    Public Sub KlavierTaste(ByVal iMidiNr As Short, ByVal iVelo As Short, ByVal iKanal As Short)
    End Sub

    ''' <summary>
    ''' Each check that handles the URL itself cancels the browser's own navigation and stops the
    ''' chain; only URLs that pass all checks load normally and update the address box.
    ''' </summary>
    Private Sub wbrBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wbrBrowser.Navigating
        Dim sUrl = e.Url.ToString

        ' LocalURLDownload is False when a local page is missing and no update was made.
        If Not LocalURLDownload(sUrl) Then e.Cancel = True : Exit Sub 'Url kommt von local, holt online aktuelle seite
        If UrlUmleiten(sUrl) Then e.Cancel = True : Exit Sub 'eine URL zu einer anderen umleiten
        If UrlIsSpezial(sUrl) Then e.Cancel = True : Exit Sub 'Sollte schon gefunden werden, um ungewollte Seitenwechsel zu vermeiden
        'Links vom Typ *.mid separat abspielen, nicht im Browser laden
        If UrlIsMidi(sUrl) Then
            'Musik abspielen, vorher stoppen
            PlayMidiUrl(sUrl)
            e.Cancel = True
            Exit Sub
        End If
        'Fall: gewöhnliche URL:
        ShowUrl(sUrl)
        'Und der Normalfall: Die Url ist OK, es kommt an die Reihe
    End Sub

    Private Function UrlUmleiten(ByVal sUrl As String) As Boolean
        ' Exit Function here returns False, so only local or web URLs are considered.
        If Not UrlIsLocal(sUrl) And Not UrlIsWeb(sUrl) Then Exit Function
        Dim Redirected As Boolean = False
        If sUrl.EndsWith("dex.html") Then
            ' Example: ".../index.html" loses its last five characters ".html" and becomes
            ' ".../indexcbr.html"; the redirect is used only if that local file exists.
            sUrl = Strings.Left(sUrl, Len(sUrl) - 5) & "cbr.html"
            If Not File.Exists(LocalUrlToPath(sUrl)) Then Exit Function
            Redirected = True
        End If
        ' Both rules can apply one after the other, because the second one works on the URL the
        ' first rule already changed.
        If UrlIsLocal(sUrl) And sUrl.Contains("noten_online") Then
            If sUrl.EndsWith("Noten_lernen.html") Or sUrl.EndsWith("Notennamen.html") Or sUrl.EndsWith("Notenwerte.html") _
            Or sUrl.EndsWith("Tonarten.html") Or sUrl.EndsWith("Vorzeichen.html") Or sUrl.EndsWith("Notentest.html") Then
                sUrl = sUrl.Replace("noten_online", "NOTR")
                If Not File.Exists(LocalUrlToPath(sUrl)) Then Exit Function
                Redirected = True
            End If
        End If
        'Redirect:
        If Redirected Then
            tscboUrl.Text = sUrl
            ' A new navigation starts here, so the caller cancels the current one.
            wbrBrowser.Navigate(sUrl)
        End If
        Return Redirected
    End Function

    Private Function LocalURLDownload(ByVal sUrl As String) As Boolean
        ' Non-local URLs, anchors and URLs with "@" always pass; a local URL passes if its file
        ' exists.
        If Not UrlIsLocal(sUrl) Then Return True
        If sUrl.Contains("#") Then Return True
        If sUrl.Contains("@") Then Return True
        Dim sDatei, sOrdner As String
        Dim sPfad As String = LocalUrlToPath(sUrl)
        If File.Exists(sPfad) Then Return True
        sDatei = GetFile(sPfad, "\")
        sOrdner = GetAppFolder(sUrl)
        ' Strips the first and last character of the folder, e.g. "/CADZ\" becomes "CADZ".
        sOrdner = Mid(sOrdner, 2, Len(sOrdner) - 2)
        ' AndAlso runs the update only after Yes; the URL passes only when the update also returns
        ' True.
        Return MsgBox("Die gewählte Offline-Datei ' " & sDatei & "' im Ordner '" & sOrdner & "' ist nicht vorhanden." & vbCrLf & vbCrLf & _
            "Soll versucht werden, diesen Ordner für den Offline-Betrieb online zu aktualisieren?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Datei nicht vorhanden") = MsgBoxResult.Yes _
            AndAlso Main.FrmMain.UpdateHtml(sOrdner, "Dokumentations-Update")
    End Function

    Private Function UrlIsSpezial(ByVal sUrl As String) As Boolean
        If sUrl.Contains("NoCBr.") Then
            Dim sFind As String = "?cs="
            ' Everything after "?cs=" goes to VelvevikSteuerung, e.g. "...NoCBr.html?cs=abc" passes
            ' "abc". A "NoCBr." URL without "?cs=" navigates normally.
            Dim pos As Short = InStr(sUrl, sFind)
            If pos > 0 Then VelvevikSteuerung(Mid(sUrl, pos + Len(sFind))) : Return True
        End If
        Return False
    End Function

    Private Sub FillFavoritenListe()
        Dim sDatei As String = GetDataFolder() & "\cbdata\Favoriten.txt"
        If Not File.Exists(sDatei) Then Exit Sub
        Dim sInhalt = File.ReadAllText(sDatei)
        Dim sText() As String = Split(sInhalt, vbNewLine)
        Dim i As Short
        For i = 0 To UBound(sText)
            If sText(i).StartsWith("http://") Or sText(i).StartsWith("file:///") Then tscboUrl.Items.Add(sText(i))
        Next
    End Sub

    ''' <summary>
    ''' Rewrites the whole file from every item in the address box, one per line, each ending with a
    ''' newline.
    ''' </summary>
    Private Sub SaveFavoritenListe()
        Dim sDatei As String = GetDataFolder() & "\cbdata\Favoriten.txt"
        'Füllen:
        Dim sb As New StringBuilder
        Dim i As Short
        With tscboUrl
            For i = 0 To .Items.Count - 1
                sb.Append(CStr(.Items(i)) & vbNewLine)
            Next
        End With
        File.WriteAllText(sDatei, sb.ToString)
    End Sub

    Private Sub mnuSeiteSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSeiteSpeichern.Click
        'In die Favoritenliste aufnehmen:
        Try
            With Me.tscboUrl
                Dim sUrl = .Text
                ' Validation failures are thrown and shown by the Catch as an error message, so
                ' nothing is added.
                If Not (sUrl.StartsWith("http://") Or sUrl.StartsWith("file:///")) Then Throw New Exception("URL muss mit 'http://' oder mit 'file:///' beginnen")
                Dim i As Short
                For i = 0 To .Items.Count - 1
                    ' Duplicates are compared without regard to case.
                    If LCase(sUrl) = LCase(.Items(i)) Then Throw New Exception("URL ist bereits in der Favoritenliste enthalten")
                Next
                .Items.Add(sUrl)
                SaveFavoritenListe()
                MsgBox(sUrl & vbNewLine & "wurde der Favoritenliste hinzugefügt.", MsgBoxStyle.Information Or vbOKOnly, Nothing)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical Or vbOKOnly, "Fehler bei URL-Aufnahme in Favoritenliste")
        End Try
    End Sub

    Private Sub mnuSeiteNichtSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSeiteNichtSpeichern.Click
        'Aus der Favoritenliste entfernen:
        Try
            With Me.tscboUrl
                Dim sUrl = .Text
                ' Only the first matching entry is removed; if there is no match, no message is
                ' shown.
                If Not (sUrl.StartsWith("http://") Or sUrl.StartsWith("file:///")) Then Throw New Exception("URL muss mit 'http://' oder mit 'file:///' beginnen")
                Dim i As Short
                For i = 0 To .Items.Count - 1
                    If LCase(sUrl) = LCase(.Items(i)) Then
                        .Items.RemoveAt(i)
                        SaveFavoritenListe()
                        MsgBox(sUrl & vbNewLine & "wurde aus der Favoritenliste entfernt.", MsgBoxStyle.Information Or vbOKOnly, Nothing)
                        ' Exit For is needed because the loop end was fixed before RemoveAt
                        ' shortened the list, so continuing would read past the last item.
                        Exit For
                    End If
                Next
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical Or vbOKOnly, "Fehler bei URL-Entfernung aus Favoritenliste")
        End Try
    End Sub

    Private Sub mnuStartseiteAnzeigen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStartseiteAnzeigen.Click
        BrowseHome()
    End Sub

    Private Sub tscbtnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscbtnHome.Click
        BrowseHome()
    End Sub

    Private Sub tsbtnNotenAnzeigen_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnNotenAnzeigen.MouseEnter
        KlavierNeu(True)
    End Sub

    Private Sub tsbtnNotenAnzeigen_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnNotenAnzeigen.MouseLeave
        KlavierNeu(False)
    End Sub

    Private Sub picTasteWeiss1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTasteWeiss1.Click

    End Sub

#End Region


#Region "Favoriten und Normaler Tasteneingaben"

    ''' <summary>
    ''' Enter navigates to whatever is typed or selected, using the same resolution as
    ''' NavigateToUrl.
    ''' </summary>
    Private Sub tscboUrl_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tscboUrl.KeyDown
        'URL vom der Combobox (History, Favoriten und menü/oder Tastatureigaben) anzeigen:
        If e.KeyCode = Keys.Enter Then
            NavigateToUrl(tscboUrl.Text)
        End If

        'Über STRG- + 0-9/numpad0-9 den Favouriten hervorholen:
        If e.Control Then
            Dim i As Short = -1, Key As Short
            Key = e.KeyCode ' KeyValue enthält unter Mono auch die Umschalttasten
            ' Ctrl with top-row keys (D0-D9) or numpad keys (NumPad0-NumPad9). 0 goes home; n opens
            ' the nth favourite, so Ctrl+3 selects item index 2, and only when at least 3 items
            ' exist. Other keys leave i at -1.
            If Key >= Keys.D0 And Key <= Keys.D9 Then 'zahlenreihe
                i = Key - Keys.D0
            ElseIf Key >= Keys.NumPad0 And Key <= Keys.NumPad9 Then ' numpad
                i = Key - Keys.NumPad0
            End If
            If i = 0 Then
                BrowseHome()
            ElseIf i > 0 AndAlso tscboUrl.Items.Count >= i Then
                tscboUrl.SelectedIndex = i - 1
                NavigateToUrl(tscboUrl.Text)
            End If
        End If
    End Sub

    Private Sub mnuMidiOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMidiOpen.Click
        'Stück laden:
        DateiLaden()
    End Sub

    Private Sub mnuMidiSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMidiSave.Click
        DateiSpeichern()
    End Sub

#End Region

    Private Sub wbrBrowser_NewWindow(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles wbrBrowser.NewWindow
        ' Links that would open a new window are cancelled, so nothing opens outside this browser.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' A short URL starting with "\" is a local page and is opened from the web folder; one
    ''' starting with "/" is a web page and is opened from the local folder. Any other form is
    ''' ignored.
    ''' </summary>
    Private Sub SwitchLocalWeb()
        Dim rest As String = GetShortUrl(wbrBrowser.Url.ToString)
        If rest.StartsWith("\") Then
            wbrBrowser.Navigate(GetWebHtmlFolder() & rest)
        ElseIf rest.StartsWith("/") Then
            wbrBrowser.Navigate(GetLocalHtmlFolder() & rest)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same "\" (offline) and "/" (online) marking as SwitchLocalWeb to set the online
    ''' button and label the address box; other URLs are shown in full.
    ''' </summary>
    Private Sub ShowUrl(ByVal sUrl As String)
        Dim s = GetShortUrl(sUrl)
        If s.StartsWith("\") Then
            s = "offline: " & s
            tsbtnOnline.Checked = False
        ElseIf s.StartsWith("/") Then
            s = "online: " & s
            tsbtnOnline.Checked = True
        Else
            s = sUrl
        End If
        tscboUrl.Text = s
        RefreshAktSoftware(GetAppFolder(sUrl))
    End Sub


End Class
