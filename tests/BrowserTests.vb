''' <summary>
''' Feeds URLs straight into the browser's private Navigating handler and checks how FrmMain reacts.
''' Music links and .mid files are played, pages switch the current application, favorites are kept
''' in cbdata\Favoriten.txt, and the cover pages are fetched again from the server. Played notes are
''' read from the MIDI output log after a mark taken before the action, so only lines sent during
''' the test count.
''' </summary>
<Collection("Programm")>
Public Class BrowserTests

    Private Shared Sub Navigieren(ByVal sUrl As String)
        ' Invoking the handler by reflection bypasses the real browser; the event args carry the
        ' URL and an empty target frame name.
        Programm.Rufe(FrmMain, "wbrBrowser_Navigating", FrmMain.wbrBrowser, New WebBrowserNavigatingEventArgs(New Uri(sUrl), ""))
    End Sub

    Private Shared Function Noten(ByVal iMarke As Integer) As String()
        ' Keeps only lines whose status byte starts with 9, the MIDI note-on messages, from the
        ' mark onward.
        Return Programm.MidiOut(iMarke).Where(Function(z) z.StartsWith("9")).ToArray
    End Function

    <Fact>
    Public Sub Musiklink_aus_Url_Export_spielt_ueber_Seitenlink()
        Programm.Tue(Sub()
                         FrmMain.SetNewMidiFileInstance("MTF1400.7A120.800_0.903C64_100.803C00_0.904364_100.804300")
                         ' The menu copies a link for the music just loaded to the clipboard.
                         FrmMain.mnuCBLink.PerformClick()
                     End Sub)
        Dim sUrl As String = Programm.Lies(Function() Clipboard.GetText)
        Assert.StartsWith("http://www.notenportal.example/NoCBr.aspx?cs=cs@MTF1", sUrl)
        ' The mark is the number of log lines before navigating.
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub() Navigieren(sUrl))
        ' Navigating to the copied link plays the same two notes, so the music survives the round
        ' trip through the URL.
        Assert.Equal({"90 3C 64", "90 43 64"}, Noten(iMarke))
    End Sub

    <Fact>
    Public Sub Midi_Link_wird_geladen_und_gespielt()
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub() Navigieren("http://www.lernseiten.example/CADZ/Tonleiter.mid"))
        Assert.Equal({"90 3C 64", "90 3E 64", "90 40 64", "90 41 64", "90 43 64"}, Noten(iMarke))
        ' The downloaded file is kept as html\temp.mid in DatenOrdner.
        Assert.True(File.Exists(Path.Combine(Programm.DatenOrdner, "html", "temp.mid")))
    End Sub

    <Fact>
    Public Sub Seite_bestimmt_aktuelle_Anwendung()
        Programm.Tue(Sub() Navigieren("http://www.lernseiten.example/NOTR/indexcbr.html"))
        ' Loading a page from the NOTR folder makes NOTR current: the URL box, the info label and
        ' the application menu all change.
        Assert.Equal("online: /NOTR/indexcbr.html", Programm.Lies(Function() FrmMain.tscboUrl.Text))
        Assert.Equal("NOTR -Verknüpft mit: \NOTR\Notentrainer.exe (Download nötig)", Programm.Lies(Function() FrmMain.lblInfo.Text))
        Assert.Equal("Notentrainer", Programm.Lies(Function() FrmMain.mnuApp.Text))
        ' Going back to the start page must restore CADZ as main application, which other tests
        ' expect.
        Programm.Tue(Sub() FrmMain.mnuStartseiteAnzeigen.PerformClick())
        Assert.Equal("CADZ", CReg.s_SWC(CReg.SWC.MAIN))
    End Sub

    <Fact>
    Public Sub Favoriten_aufnehmen_waehlen_und_entfernen()
        Dim sDatei As String = Path.Combine(Programm.DatenOrdner, "cbdata", "Favoriten.txt")
        Const sUrl As String = "http://www.lernseiten.example/NOTR/neu.html"
        Programm.Tue(Sub() FrmMain.tscboUrl.Text = sUrl)
        Assert.Contains("hinzugefügt", Assert.Single(Programm.Tue(Sub() FrmMain.mnuSeiteSpeichern.PerformClick())))
        Assert.Contains(sUrl, File.ReadAllLines(sDatei))
        ' Wie beim Start: die Liste aus der Datei, jede URL ein Eintrag
        Assert.Contains(sUrl, Programm.Lies(Function()
                                                FrmMain.tscboUrl.Items.Clear()
                                                Programm.Rufe(FrmMain, "FillFavoritenListe")
                                                Return FrmMain.tscboUrl.Items.Cast(Of String).ToArray
                                            End Function))
        ' Storing the same URL a second time only yields a "bereits" message.
        Assert.Contains("bereits", Assert.Single(Programm.Tue(Sub() FrmMain.mnuSeiteSpeichern.PerformClick())))

        ' Strg+4 wählt den vierten Favoriten
        Programm.Tue(Sub() Programm.Rufe(FrmMain.tscboUrl, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.D4)))
        ' SelectedIndex is zero-based, so Ctrl+4 gives index 3.
        Assert.Equal(3, Programm.Lies(Function() FrmMain.tscboUrl.SelectedIndex))

        Assert.Contains("entfernt", Assert.Single(Programm.Tue(Sub() FrmMain.mnuSeiteNichtSpeichern.PerformClick())))
        ' Removing the current URL also takes it out of the file.
        Assert.DoesNotContain(sUrl, File.ReadAllLines(sDatei))
        Assert.Contains("muss mit", Assert.Single(Programm.Tue(Sub()
                                                                   ' A URL without the required scheme is refused with
                                                                   ' a message.
                                                                   FrmMain.tscboUrl.Text = "ftp://x"
                                                                   FrmMain.mnuSeiteSpeichern.PerformClick()
                                                               End Sub)))
    End Sub

    <Fact>
    Public Sub Deckblatt_aktualisieren_holt_Seiten_vom_Server()
        Dim sSeite As String = Path.Combine(Programm.DatenOrdner, "html", "_CBR", "indexcbr.html")
        ' Deleting the local page first proves that the update writes it again.
        File.Delete(sSeite)
        Dim texte = Programm.Tue(Sub() FrmMain.DeckblattAktualisierenToolStripMenuItem.PerformClick())
        Assert.Contains("überschrieben", Assert.Single(texte))
        Assert.True(File.Exists(sSeite))
        ' The zip fetched from the server stays in html beside the unpacked folder.
        Assert.True(File.Exists(Path.Combine(Programm.DatenOrdner, "html", "_CBR.zip")))
        ' Nach dem Entpacken hält das Programm die Zip-Datei nicht mehr offen
        Dim ls As Process = Process.Start(New ProcessStartInfo("ls", "-l /proc/" & Process.GetCurrentProcess.Id & "/fd") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.DoesNotContain("_CBR.zip", ls.StandardOutput.ReadToEnd)
    End Sub

    <Fact>
    Public Sub HtmlDownload_eines_unbekannten_Ordners_meldet_Fehler()
        Programm.Tue(Sub() Clipboard.SetText("cs@cmd/HtmlDownload/GIBTESNICHT"))
        Dim texte = Programm.Tue(Sub() FrmMain.mnuFromCB.PerformClick())
        ' The error names the server path of the zip that could not be fetched, and no folder is
        ' created.
        Assert.Contains("/_loc/htmlzip/GIBTESNICHT.zip", Assert.Single(texte))
        Assert.False(Directory.Exists(Path.Combine(Programm.DatenOrdner, "html", "GIBTESNICHT")))
    End Sub

    <Fact>
    Public Sub Ueber_zeigt_Version()
        Assert.Equal("Version: 1.0", Assert.Single(Programm.Tue(Sub() FrmMain.mnuAbout.PerformClick())))
    End Sub
End Class
