Imports Ionic.Zip
Imports System.Text
Imports System.Diagnostics
Imports Microsoft.VisualBasic.MsgBoxStyle
Imports System.IO
Imports System.Net
Imports System.Threading

''' <summary>
''' Shared helpers that translate between local paths, file URLs and web URLs, locate the data, HTML
''' and software folders, and run the "cs@" control commands that start programs or load MIDI text.
''' </summary>
Public Class CCB
    ''' <summary>
    ''' Returns the response body as bytes, or Nothing on any exception. The buffer is sized from
    ''' ContentLength before anything is read.
    ''' </summary>
    Public Shared Function GetUrlByteArray(ByVal sUrl As String) As Byte()
        Dim response As System.Net.WebResponse = Nothing
        Try
            Dim request As System.Net.WebRequest = WebRequest.Create(sUrl)
            response = request.GetResponse
            Dim dataStream As Stream = response.GetResponseStream()
            Dim d(response.ContentLength - 1) As Byte
            ' Stream.Read may return fewer bytes than requested. The loop keeps reading at the
            ' current offset until ContentLength bytes are in the buffer or a read returns 0.
            Dim nGelesen As Integer = dataStream.Read(d, 0, response.ContentLength)
            Do While nGelesen > 0 AndAlso nGelesen < response.ContentLength
                Dim nAnzahl As Integer = dataStream.Read(d, nGelesen, CInt(response.ContentLength) - nGelesen)
                If nAnzahl = 0 Then Exit Do
                nGelesen += nAnzahl
            Loop


            Return d

        Catch ex As Exception
            Return Nothing
        Finally
            ' Sonst bleibt die Verbindung belegt und spätere Anfragen warten
            If response IsNot Nothing Then response.Close()
        End Try

    End Function


    ''' <summary>
    ''' The suffix test ignores case, so "Song.MID" and "x.midi" both count as MIDI.
    ''' </summary>
    Public Shared Function UrlIsMidi(ByVal sUrl As String) As Boolean
        Return sUrl.EndsWith(".mid", StringComparison.CurrentCultureIgnoreCase) Or sUrl.EndsWith(".midi", StringComparison.CurrentCultureIgnoreCase)
    End Function
    Public Shared Function UrlIsLocal(ByVal sUrl As String) As Boolean
        Return sUrl.StartsWith(CCB.GetLocalHtmlFolder, StringComparison.CurrentCultureIgnoreCase) Or sUrl.StartsWith(CCB.GetLocalHtmlFolder2, StringComparison.CurrentCultureIgnoreCase)
    End Function
    Public Shared Function UrlIsWeb(ByVal sUrl As String) As Boolean
        Return sUrl.StartsWith(CCB.GetWebHtmlFolder, StringComparison.CurrentCultureIgnoreCase)
    End Function


    ''' <summary>
    ''' Has side effects when the text starts with "MTF1": it stops playback or recording and then
    ''' loads the text as a new MIDI file instance. For any other text it only returns False. The
    ''' prefix check is case-sensitive.
    ''' </summary>
    Public Shared Function TextIsMTF(ByVal sText As String) As Boolean
        If sText.StartsWith("MTF1") Then

            ' wichtig: sonst entstehen die Endlos-Loops bei Events!
            If cMF.IsPlaying Or cMF.IsRecording Then
                FrmMain.SetModus(CMIDI.GO.MODUS_STOP, False)
            End If

            FrmMain.SetNewMidiFileInstance(sText)

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns everything after the last separator, e.g. "C:\a\b.txt" gives "b.txt". Without a
    ''' separator the input comes back unchanged.
    ''' </summary>
    Public Shared Function GetFile(ByVal sPfad As String, Optional ByVal Trenner As String = "\") As String
        Dim nPos As Short = InStrRev(sPfad, Trenner, , CompareMethod.Binary)
        If nPos = 0 Then
            Return sPfad
        Else
            Return Mid(sPfad, nPos + 1)
        End If
    End Function

    ''' <summary>
    ''' Keeps the trailing separator, e.g. "C:\a\b.txt" gives "C:\a\", so callers append a file name
    ''' directly. Without a separator the whole input is returned, not an empty string.
    ''' </summary>
    Public Shared Function GetFolder(ByVal sPfad As String, Optional ByVal Trenner As String = "\") As String
        Dim nPos As Short = InStrRev(sPfad, Trenner, , CompareMethod.Binary)
        If nPos = 0 Then
            Return sPfad
        Else
            Return Left(sPfad, nPos)
        End If
    End Function

    ''' <summary>
    ''' Cuts at the last dot first and then at the last separator, e.g. "C:\a\b.txt" gives "C:\a\b"
    ''' and then "b".
    ''' </summary>
    Public Shared Function GetLastFolderName(ByVal sPfad As String, Optional ByVal Trenner As String = "\") As String
        Dim sName As String = sPfad, nPos As Short

        nPos = InStrRev(sName, ".")
        If nPos > 0 Then sName = Left(sName, nPos - 1)

        nPos = InStrRev(sName, Trenner)
        If nPos > 0 Then sName = Mid(sName, nPos + 1)

        Return sName
    End Function

    ''' <summary>
    ''' Creates the folder under My Documents on first use, so callers can write into the returned
    ''' path at once. The path has no trailing backslash.
    ''' </summary>
    Public Shared Function GetDataFolder() As String
        Dim sDatenOrdner As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Velvevik"
        If Not Directory.Exists(sDatenOrdner) Then
            Directory.CreateDirectory(sDatenOrdner)
        End If

        Return sDatenOrdner
    End Function
    ''' <summary>
    ''' An empty registry value falls back to the "html" subfolder of the data folder.
    ''' </summary>
    Public Shared Function GetLocalHtmlFolder() As String
        Dim sOrdnerPfad As String = GetSetting("Lorlenor", "CABR", "html-folder", "")
        If sOrdnerPfad = "" Then sOrdnerPfad = GetDataFolder() & "\html"

        Return sOrdnerPfad
    End Function
    ''' <summary>
    ''' Builds the file URL form of the same folder, with backslashes turned into forward slashes.
    ''' </summary>
    Public Shared Function GetLocalHtmlFolder2() As String
        Dim sOrdnerPfad As String = GetLocalHtmlFolder()
        Return "file:///" & sOrdnerPfad.Replace("\", "/")
    End Function
    Public Shared Function GetWebHtmlFolder() As String
        Return "http://www.lernseiten.example"
    End Function
    Public Shared Function LocalUrlToPath(ByVal sUrl As String) As String
        If Len(sUrl) < 10 Or Not sUrl.StartsWith("file:///") Then Return sUrl
        sUrl = Mid(sUrl, 9)
        Return sUrl.Replace("/", "\")
    End Function
    Public Shared Function PathToUrl(ByVal sPfad As String) As String
        Return "file:///" & sPfad.Replace("\", "/")
    End Function


    ''' <summary>
    ''' Looks in three places in order: the path stored in the registry for this SWC (used only if
    ''' the file still exists), then the data folder plus App.Ordner plus App.Name.exe, then
    ''' App.Name.exe in the startup folder. An empty string means none of them exists.
    ''' </summary>
    Public Shared Function GetSoftwarePath(ByVal sSWC As String) As String
        ' ist eigentlich nur von außen aufzurufen, weil AktMainSWC berücksichtigt werden soll
        ' (statt sSWC auf dem aktuellen Hauptprogramm den Pfad zurückgegeben wird)

        Dim App As CApps.AppType
        App = CApps.GetAppBySWC(sSWC)

        'zunächst ist der pfad eingetragen oder kann bei Erfolg direkt eingetragen werden:
        Dim sFilePath As String = GetSetting("Lorlenor", sSWC, "path", "")
        If sFilePath = "" OrElse Not File.Exists(sFilePath) Then
            ' ins Datenverzeichnis schauen...
            sFilePath = GetDataFolder() _
                        & App.Ordner & "\" _
                        & App.Name _
                        & ".exe"
            If Not File.Exists(sFilePath) Then
                ' von der Basisversion sichern und ganz anders suchen:
                sFilePath = Application.StartupPath & "\" & App.Name & ".exe"
                If Not File.Exists(sFilePath) Then
                    sFilePath = ""
                End If
            End If
        End If

        Return sFilePath
    End Function
    ''' <summary>
    ''' Returns "" when no software name or no current main SWC is known. If the current main SWC
    ''' differs from the registered main SWC, only the folder of that program is kept and the file
    ''' name is swapped for the current software name plus ".exe".
    ''' </summary>
    Public Shared Function GetAktSoftwarePath() As String
        If CReg.s_Softwarename = "" Or CApps.s_AktMainSWC = "" Then Return ""

        Dim bAktuellesPrg As Boolean = True

        If CReg.s_SWC(SWC.MAIN) <> CApps.s_AktMainSWC Then bAktuellesPrg = False

        Dim sFilePath As String = GetSoftwarePath(CApps.s_AktMainSWC)

        If Not bAktuellesPrg Then sFilePath = GetFolder(sFilePath) & CReg.s_Softwarename & ".exe"

        Return sFilePath
    End Function
    ''' <summary>
    ''' Keeps the path up to and including the last backslash, e.g. "C:\P\App.exe" gives "C:\P\".
    ''' </summary>
    Public Shared Function GetAktSoftwareFolder() As String
        Dim sFilePath As String = GetAktSoftwarePath()
        If sFilePath = "" Then Return ""

        Dim nPos As Short = InStrRev(sFilePath, "\")
        sFilePath = Left(sFilePath, nPos)

        Return sFilePath
    End Function

    Public Shared Function GetIfUpdate() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Removes the matching folder prefix plus the one separator after it, and puts "/" (web) or
    ''' "\" (local) in front. For example, web folder + "/kurs/a.html" gives "/kurs/a.html". The
    ''' plain local path is tested before its file URL form.
    ''' </summary>
    Public Shared Function GetShortUrl(ByVal sUrl As String) As String
        If sUrl.StartsWith(GetWebHtmlFolder, StringComparison.CurrentCultureIgnoreCase) Then
            sUrl = "/" & Right(sUrl, Len(sUrl) - Len(GetWebHtmlFolder) - 1)
        ElseIf sUrl.StartsWith(GetLocalHtmlFolder, StringComparison.CurrentCultureIgnoreCase) Then
            sUrl = "\" & Right(sUrl, Len(sUrl) - Len(GetLocalHtmlFolder) - 1)
        ElseIf sUrl.StartsWith(GetLocalHtmlFolder2, StringComparison.CurrentCultureIgnoreCase) Then
            sUrl = "\" & Right(sUrl, Len(sUrl) - Len(GetLocalHtmlFolder2) - 1)
        End If

        Return sUrl
    End Function
    ''' <summary>
    ''' For pages ending in ".html", cuts after the last "/", e.g. "/kurs/a.html" gives "/kurs/".
    ''' </summary>
    Public Shared Function GetAppFolder(ByVal sUrl As String) As String
        sUrl = GetShortUrl(sUrl)

        If sUrl.EndsWith(".html") Then
            Dim nPos As Short = InStrRev(sUrl, "/")
            sUrl = Left(sUrl, nPos)
        End If


        Return sUrl
    End Function

    ''' <summary>
    ''' Decodes the body as UTF-8 whatever the server declares. A failure shows a message box and
    ''' returns an empty string rather than throwing.
    ''' </summary>
    Public Shared Function GetTextPage(ByVal sURL As String) As String
        Dim sText As String = ""
        Dim resp As System.Net.WebResponse = Nothing
        Dim sr As StreamReader = Nothing

        Try

            Dim req As System.Net.WebRequest

            req = System.Net.WebRequest.Create(sURL)
            req.Method = "GET"
            ' Timeout is in milliseconds, so 120000 allows two minutes for the response.
            req.Timeout = 120000
            resp = req.GetResponse()
            sr = New StreamReader(resp.GetResponseStream(), System.Text.Encoding.UTF8)
            sText = sr.ReadToEnd()

        Catch EX As Exception
            MsgBox(EX.Message & vbCrLf & "URL:" & vbCrLf & sURL, vbCritical + vbOKOnly, "Fehler beim Laden eines Dokumentes")
        Finally
            ' The reader is closed before the response because it wraps the response stream.
            If sr IsNot Nothing Then sr.Close()
            If resp IsNot Nothing Then resp.Close()
        End Try

        Return sText
    End Function

    ''' <summary>
    ''' Returns True only when the string was recognised and handled. Missing parts after splitting
    ''' raise an index exception, which the outer Catch turns into False.
    ''' </summary>
    Public Shared Function VelvevikSteuerung(ByVal SteuerString As String) As Boolean
        ' Format-Regel: <cs@><SubFunction>/<Befehl><Parameter>[/<OptionalParameter>]
        If Not SteuerString.StartsWith("cs@") Then Return False
        ' Drops the three characters of "cs@" so the rest can be split into subfunction, command
        ' and parameters.
        SteuerString = Right(SteuerString, Len(SteuerString) - 3)

        Try

            ' MTF text is handled before any software lookup. TextIsMTF has already loaded the
            ' file by the time tutor mode is switched on.
            If CCB.TextIsMTF(SteuerString) Then
                ' Ist vor Prüfung, ob Software noch vorhanden ist.
                ' DAher:
                FrmMain.SetModus(CMIDI.GO.MODUS_TUTOR, True)

                Return True
            End If

            ' Splits on every "/". "cs@cmd/HtmlDownload/kurs" gives {"cmd","HtmlDownload","kurs"},
            ' so the parameters themselves cannot contain "/".
            Dim sFunction() As String = Split(SteuerString, "/")

            Select Case sFunction(0) ' ist die Subfunktion

                Case "cmd"
                    Select Case sFunction(1) ' ist die Befehlsparameter

                        Case "HtmlDownload"
                            FrmMain.UpdateHtml(sFunction(2), "Ordner '" & sFunction(2) & "' update")
                        Case "SoftwareDownload"
                            ' muss dort stehen, weil hier i.d.R. feststeht, welches Projekt die Musikdaten bestimmt

                        Case "InstallList"
                            FrmMain.LizenzListe()
                    End Select

                    ' Any "cmd" subcommand returns True, including unknown ones.
                    Return True

                Case "exe"


                    ' exe@<SWC>/<exe-Name>[/Programmoptionen]
                    Dim sSWC As String = sFunction(1)
                    ' The executable is looked for in the folder of the main program that owns
                    ' this SWC, not of the SWC itself.
                    Dim sMainSWC As String = CApps.GetMainSwcBySWC(sSWC)

                    Dim sExeName As String = sFunction(2)
                    Dim sExeFolder As String = GetFolder(GetSoftwarePath(sMainSWC))
                    ' For "cs@exe/KLTR/Tool/-x", this builds the main program's folder +
                    ' "Tool.exe", and "-x" becomes the arguments.
                    Dim sFilePath As String = sExeFolder & sExeName & ".exe"
                    ' Refuses names such as "..\x" or rooted paths that would resolve outside the
                    ' software folder.
                    If Not IsInsideFolder(sExeFolder, sFilePath) Then Return False
                    If Not File.Exists(sFilePath) Then
                        MsgBox("Das Programm '" & sExeName & "' existiert noch nicht auf diesem Rechner." & vbCrLf & _
                               "Es sollte daher zunächst (z.B mit F1 über die Software-Info) heruntergeladen werden." & vbCrLf & _
                               vbCrLf & _
                               "(Falls die Software in einem anderen Ordner bereits vorhanden ist, bitte alternativ diesen Pfad über Software-Ordner bekannt machen)", vbInformation, "Software nicht vorhanden")

                        Return False
                    End If

                    Dim MyProcessStartInfo As New ProcessStartInfo(sFilePath)
                    ' wird ja nun eine andere Anwendung gestartet, ist die Bedingung eines Induktiven Einstieges 
                    ' unbedingt aufzuheben:
                    MidiInCheck(sSWC)

                    FrmMain.lblInfo.Text = "Aufruf von '" & sExeName & "'..."

                    If UBound(sFunction) > 2 Then
                        MyProcessStartInfo.Arguments = sFunction(3)
                    End If

                    Dim proc As Process = Process.Start(MyProcessStartInfo)
                    ' AppActivate needs the new process id, so a zero id ends here with False.
                    If proc.Id = 0 Then Return False

                    ' Das Active Window greift manchmal nicht, weil
                    ' eine Anwendung dies stört. Also warten:
                    Thread.Sleep(1000) ' geht schon, aber es geht auch keine Zeit verloren, wenn klappt (d.h. Active ergreift sich vor Ende der Sekunde)


                    AppActivate(proc.Id)

                    Return True


                Case Else

                    Return False
            End Select

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' An empty folder stands for the current directory. Trailing separators are trimmed and
    ''' exactly one is added, so "C:\App" does not match "C:\App2\x.exe". The comparison ignores
    ''' case.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal sFolder As String, ByVal sFilePath As String) As Boolean
        ' GetFullPath liefert unter Mono "/" als Trenner
        Dim sBase As String = Path.GetFullPath(If(sFolder = "", ".", sFolder)).TrimEnd("\"c, Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim sFull As String = Path.GetFullPath(sFilePath)
        Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Sub MidiInCheck(ByVal sSWC As String)
        ' Acts only when MIDI input is open and the registry setting for this SWC is exactly
        ' "True". It then unchecks the toolbar button and closes the input.
        If CMidi.MidiInAktiv Then
            If GetSetting("Lorlenor", sSWC, "MidiInAktiv", "") = "True" Then
                FrmMain.tsbtnMidiInAktiv.Checked = False
                CMidi.midiInClose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts the current software if its resolved path exists, and otherwise asks the user to
    ''' download it or name its folder. Start errors are shown, not thrown.
    ''' </summary>
    Public Shared Sub SoftwareStarten()
        Dim sPfad As String = CCB.GetAktSoftwarePath()
        Try
            If File.Exists(sPfad) Then
                System.Diagnostics.Process.Start(sPfad)
            Else
                MsgBox("Die folgende Anwendung scheint nicht zu existieren:" & vbCrLf & sPfad & vbCrLf & _
                       vbCrLf & _
                       "Bitte laden Sie die Anwendung zunächst herunter (über das Menü oder über 'Software-Info')!" & vbCrLf & _
                       "Alternativ kann der Software-Ordner hier auch angegeben werdenen, falls dieser schon auf dem Rechner vorhanden sein sollte.", vbInformation, "Anwendung nicht gefunden")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Fehler beim Starten der Anwendung")
        End Try
    End Sub
    Public Shared Sub SoftwareFolderOpen()
        If CReg.s_Softwarename = "" Or CApps.s_AktMainSWC = "" Then
            MsgBox("Die aktuelle Seite ist mit keiner Anwendung in Verbindung gesetzt.", vbInformation, "Keine eindeutige Software")
            Exit Sub
        End If

        Dim sPfad As String = GetFolder(GetAktSoftwarePath)
        Try
            ' When the folder is missing, the user is sent straight to the folder selection
            ' dialog.
            If Directory.Exists(sPfad) Then
                System.Diagnostics.Process.Start(sPfad)
            Else
                SoftwareFolderSelect()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Fehler beim Öffnen des Anwendungsordners")
        End Try
    End Sub
    ''' <summary>
    ''' If the chosen folder contains the expected executable, its path is stored in the registry
    ''' for the current main SWC. Otherwise the folder must contain the app's zip file (when
    ''' InstallPath is empty) or its setup file. Every failure ends in a message box through the
    ''' Catch.
    ''' </summary>
    Public Shared Sub SoftwareFolderSelect()
        If CReg.s_Softwarename = "" Or CApps.s_AktMainSWC = "" Then
            MsgBox("Die aktuelle Seite ist mit keiner Anwendung in Verbindung gesetzt.", vbInformation, "Keine eindeutige Software")
            Exit Sub
        End If

        Try

            Dim sPfad As String = GetFolder(GetAktSoftwarePath)
            If Not Directory.Exists(sPfad) Then
                ' Falls back to the Programs folder so the dialog opens somewhere that exists.
                sPfad = My.Computer.FileSystem.SpecialDirectories.Programs
            End If

            Dim browser As New FolderBrowserDialog()
            browser.ShowNewFolderButton = False
            browser.SelectedPath = sPfad
            browser.Description = "Bitte den Ordner der Anwendung wählen!" & vbCrLf & vbCrLf & "(sollte '" & CReg.s_Softwarename & ".exe' oder Setup-Datei enthalten)"

            If browser.ShowDialog() = DialogResult.OK Then
                sPfad = browser.SelectedPath & "\" & CReg.s_Softwarename & ".exe"
                If File.Exists(sPfad) Then
                    SaveSetting("Lorlenor", CApps.s_AktMainSWC, "path", sPfad)

                Else
                    Dim App As CApps.AppType
                    ' The app entry comes from the registered main SWC, while the path above is
                    ' saved under the current main SWC.
                    App = CApps.GetAppBySWC(CReg.s_SWC(SWC.MAIN))

                    If App.InstallPath = "" Then
                        ' ist Zip-Datei, dann entpacken, falls richtige Datei ausgewählt wurde:
                        sPfad = browser.SelectedPath & "\" & App.UpdatePath
                        If Not File.Exists(sPfad) Then
                            Throw New Exception("Der Ordner enthält weder die Anwendung noch '" & App.UpdatePath & "'.")
                        End If
                        If MsgBox("Soll die angegebene Datei entpackt werden?", vbQuestion + vbYesNo, "Zip-Datei für Software") = vbYes Then
                            ' The zip is unpacked into the current software folder, and only after
                            ' the user confirms.
                            CZip.UnzipFolder(sPfad, CCB.GetFolder(CCB.GetAktSoftwarePath), "", True)
                        End If

                    Else
                        ' ist Setup-Datei, dann starten, falls richtige Datei ausgewählt wurde:
                        sPfad = browser.SelectedPath & "\" & App.InstallPath
                        If Not File.Exists(sPfad) Then
                            Throw New Exception("Der Ordner enthält weder die Anwendung noch '" & App.InstallPath & "'.")
                        End If
                        StartSoftwareSetup(sPfad)
                    End If

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, vbInformation, "Fehler beim Selektieren des Anwendungsordners")
        End Try
    End Sub
    ''' <summary>
    ''' Cancel aborts. Yes and No both start the setup, and Yes also exits this application so the
    ''' installer can replace its files.
    ''' </summary>
    Public Shared Sub StartSoftwareSetup(ByVal sPfad As String)
        Dim iAntwort As MsgBoxResult = MsgBox("Die folgende Setup-Datei kann nun ausgeführt werden:" & vbCrLf & sPfad & vbCrLf & _
                                              vbCrLf & _
                                              "Falls das Programm nicht in den vorgeschlagenen Standard-Ordner installiert wird, sollte dem Velvevik-Tutor (z.B. über das Symbol 'Softwareordner') der Programmpfad bekannt gemacht werden." & vbCrLf & _
                                              "Soll der Velvevik-Tutor nun für die Programm-Installation beendet werden? (Empfohlen)", _
                                              vbInformation + vbYesNoCancel, "Programm-Installation")
        If iAntwort = vbCancel Then Exit Sub

        Process.Start(sPfad)

        If iAntwort = vbYes Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Runs first-start setup in a fixed order: unpack Reset.zip from the startup folder into the
    ''' data folder, then build the software list, then seed a setting. Each step throws on failure,
    ''' so later steps never run after an earlier one fails. The status label reports the outcome,
    ''' and the return value is False on any failure.
    ''' </summary>
    Public Shared Function VeryFirstStartSettings() As Boolean
        FrmMain.lblInfo.Text = "Erststart der Anwendung. Einrichtung..."

        Try
            Dim sDatenOrdner As String = CCB.GetDataFolder
            ' Musikdaten liegen in eigenen Datenordnern
            Dim sZipPfad As String = Application.StartupPath & "\Reset.zip"
            If Not File.Exists(sZipPfad) Then
                Throw New Exception("Die Datei 'Reset.zip' wird für die Erstinstallation benötigt. Diese Datei fehlt jedoch im Anwendungsordner.")
            Else
                If Not CZip.UnzipFolder(sZipPfad, sDatenOrdner, "", False) Then
                    Throw New Exception("Die Datei 'Reset.zip' zur erstmaligen Einrichtung (oder zum Zurücksetzen konnte nicht ordnungsgemäß entpackt werden.")
                End If
            End If

            If Not CApps.FillApps Then
                Throw New Exception("Die Software-Liste konnte nicht ordnungsgemäß initialisiert werden.")
            End If

            ' Ab v2.8.5 und mangels Lernprogress
            ' dient nur dazu, im Falle eines Updates dort das MidiIn-Verhalten zu sichern, aber:
            ' Wenn zuvor noch kein Update-Test vorgenommen wurde (das Projekt KLTR dann aber
            ' im Daten-Menü für MidiIn nicht aktiv sein soll, muss bereits hier ein Setting eingetragen sein.
            ' Vgl. CMidi.SetNewMainAnwendung
            If GetSetting("Lorlenor", "KLTR", "MidiInAktiv", "") = "" Then
                SaveSetting("Lorlenor", "KLTR", "MidiInAktiv", "True")
            End If

        Catch ex As Exception
            FrmMain.lblInfo.Text = "Erststart der Anwendung. Einrichtungsfehler"
            MsgBox(ex.Message, vbCritical, "Fehler beim erstmaligen Einrichten des Velvevik-Tutors")

            Return False
        End Try

        FrmMain.lblInfo.Text = "Erststart der Anwendung. Einrichtung erfolgreich ausgeführt."

        Return True
    End Function


    ''' <summary>
    ''' Replaces only German umlauts and ß with fixed single-byte percent escapes. Every other
    ''' character, including spaces and reserved URL characters, passes through unchanged.
    ''' </summary>
    Public Shared Function UrlEncode(ByVal sText As String) As String
        sText = sText.Replace("ä", "%E4")
        sText = sText.Replace("ö", "%F6")
        sText = sText.Replace("ü", "%FC")
        sText = sText.Replace("Ä", "%C4")
        sText = sText.Replace("Ö", "%D6")
        sText = sText.Replace("Ü", "%DC")
        sText = sText.Replace("ß", "%DF")

        Return sText
    End Function
End Class
