''' <summary>
''' Drives the registration dialog, downloads and starts of applications, program calls from control
''' texts, the USB license list and MIDI saving through FrmMain, then checks what lands on disk, in
''' the registry and in messages. All tests share the one Programm of the "Programm" collection, so
''' state left by one test is seen by the next: the current application, a downloaded Kadenz.exe,
''' stored keys. Tests that later tests depend on reset the start page or delete their settings.
''' </summary>
<Collection("Programm")>
Public Class AnwendungTests

    ''' <summary>
    ''' The menu click is only begun, not awaited, so the test thread can wait for FrmReg to become
    ''' visible and act on it. Messages raised by aktion and by the rest of the menu action come
    ''' back in one list, and the k-th is answered with antworten(k-1) as in Programm.Warte.
    ''' </summary>
    Private Shared Function Software_Info(ByVal aktion As Action(Of FrmReg), ByVal ParamArray antworten() As DialogResult) As List(Of String)
        Dim ar = FrmMain.BeginInvoke(Sub() FrmMain.mnuSoftwareInfo.PerformClick())
        Programm.WarteBis(Function() Programm.OffenesFenster("FrmReg") IsNot Nothing)
        Dim frm = CType(Programm.OffenesFenster("FrmReg"), FrmReg)
        Dim texte = Programm.Tue(Sub() aktion(frm))
        texte.AddRange(Programm.Warte(ar, antworten))
        Return texte
    End Function

    <Fact>
    Public Sub Software_Info_zeigt_Anwendung_und_lehnt_Schluessel_ab()
        ' Showing the start page first makes CADZ the current application, which the expected
        ' label text relies on.
        Programm.Tue(Sub() FrmMain.mnuStartseiteAnzeigen.PerformClick())
        Dim sAnzeige As String = ""
        Dim texte = Software_Info(Sub(frm)
                                      sAnzeige = frm.lblSoftware.Text & "|" & frm.lblZustand.Text & "|" & frm.txtHardwareCode.Text
                                      frm.txtKey.Text = "1234-5678-9ABC"
                                      frm.cmdFreischalten.PerformClick()
                                      frm.cmdSchliessen.PerformClick()
                                  End Sub)
        ' Before any download the form reports "Download nötig" and shows the hardware code of
        ' drive C:\ as CReg returns it.
        Assert.Equal("Kadenz (CADZ)|Zustand: Download nötig|" & CReg.GetHardwareCode("C:\"), sAnzeige)
        Assert.Matches("^[0-9A-F]{8}$", CReg.GetHardwareCode("C:\"))
        ' Exactly one message is expected, the rejection; CLizenzPruefung.SchluesselPruefen
        ' returns False for every key.
        Assert.Contains("nicht gültig", Assert.Single(texte))
        Assert.False(CReg.IsFreigeschaltet("CADZ"))

        ' Auch ein gemerkter Schlüssel schaltet nichts frei, den die Prüfung nicht annimmt
        SaveSetting("Lorlenor", "PROS", "Key", "1234-5678-9ABC")
        Assert.False(CReg.IsFreigeschaltet("PROS"))
        ' Removing the section again keeps the stored key away from later tests in the shared
        ' fixture.
        DeleteSetting("Lorlenor", "PROS")
    End Sub

    <Fact>
    Public Sub Download_entpackt_Anwendung_und_F5_startet_sie()
        Programm.Tue(Sub() FrmMain.mnuStartseiteAnzeigen.PerformClick())
        Software_Info(Sub(frm) frm.cmdDownload.PerformClick())
        Dim sExe As String = Path.Combine(Programm.DatenOrdner, "CADZ", "Kadenz.exe")
        ' The download leaves the unpacked program at DatenOrdner\CADZ\Kadenz.exe.
        Assert.True(File.Exists(sExe))
        Programm.Tue(Sub() FrmMain.tscbtnHome.PerformClick())
        ' Once the exe exists the label ends in "(Demoversion)" instead of "(Download nötig)",
        ' since no key was accepted.
        Assert.Equal("CADZ -Verknüpft mit: \CADZ\Kadenz.exe (Demoversion)", Programm.Lies(Function() FrmMain.lblInfo.Text))

        Programm.Tue(Sub() FrmMain.mnuStartSoftware.PerformClick())
        ' The started program appends a line to <exe>.log beside itself, so the file appearing
        ' proves the start; the wait is needed because starting does not block.
        Programm.WarteBis(Function() File.Exists(sExe & ".log"))
        Assert.StartsWith("Kadenz.exe gestartet", File.ReadAllText(sExe & ".log"))
    End Sub

    <Fact>
    Public Sub Installation_laedt_Setup_und_startet_es_nach_Rueckfrage()
        ' Calls the private RefreshAktSoftware directly to make NOTR current without navigating.
        Programm.Rufe(FrmMain, "RefreshAktSoftware", "/NOTR\")
        ' The first question is answered No; the test still expects the setup, saved as
        ' NOTR_Setup.exe in DatenOrdner, to be started, as its log file shows.
        Dim texte = Programm.Tue(Sub() FrmMain.cmdInstallDownload.PerformClick(), DialogResult.No)
        Assert.Contains("Programm-Installation", String.Join("", texte).Replace("Soll der Velvevik-Tutor nun für die Programm-Installation", "Programm-Installation"))
        Dim sSetup As String = Path.Combine(Programm.DatenOrdner, "NOTR_Setup.exe")
        Programm.WarteBis(Function() File.Exists(sSetup & ".log"))

        ' Ein Update ohne installiertes Setup wird abgelehnt
        Assert.Contains("Setup anzubieten", Assert.Single(Programm.Tue(Sub() FrmMain.mnuUpdate.PerformClick())))
        ' No NOTR folder may appear, since the update is refused without an installed setup.
        Assert.False(Directory.Exists(Path.Combine(Programm.DatenOrdner, "NOTR")))
        ' Resets the current application to CADZ for the tests that follow.
        Programm.Tue(Sub() FrmMain.mnuStartseiteAnzeigen.PerformClick())
    End Sub

    <Fact>
    Public Sub Programmaufruf_aus_Steuertext_startet_mit_Argumenten()
        ' A target containing ..\..\ is refused before anything runs.
        Assert.False(CCB.VelvevikSteuerung("cs@exe/CADZ/..\..\fremd"))
        Programm.Tue(Sub() Clipboard.SetText("cs@exe/CADZ/Kadenz/-Uebung1"))
        Dim sExe As String = Path.Combine(Programm.DatenOrdner, "CADZ", "Kadenz.exe")
        ' Whether Kadenz.exe exists depends on which tests ran before; if it does not, the call
        ' must first report it missing, then Software_Info downloads it.
        If Not File.Exists(sExe) Then
            Assert.Contains("existiert noch nicht", Assert.Single(Programm.Tue(Sub() FrmMain.mnuFromCB.PerformClick())))
            Software_Info(Sub(frm) frm.cmdDownload.PerformClick())
        End If
        Programm.Tue(Sub() FrmMain.mnuFromCB.PerformClick())
        ' The log is appended to on every start, so the test waits for a line carrying -Uebung1
        ' rather than for the file alone.
        Programm.WarteBis(Function() File.Exists(sExe & ".log") AndAlso File.ReadAllText(sExe & ".log").Contains("-Uebung1"))
    End Sub

    <Fact>
    Public Sub Lizenzliste_nimmt_Computer_auf_und_findet_ihn_wieder()
        Dim sOrdner As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "USB-Stick")
        Directory.CreateDirectory(sOrdner)
        Dim sListe As String = Path.Combine(sOrdner, "LizenzListe.txt")
        Dim sCode As String = CReg.GetHardwareCode("C:\")
        ' The first pass creates LizenzListe.txt in the chosen folder and adds this computer. The
        ' second must find it and not add it again, which the exact file content checked below
        ' confirms.
        For Each iDurchgang As Integer In {1, 2}
            Dim ar = FrmMain.BeginInvoke(Sub() FrmMain.mnuRegistrierungsliste.PerformClick())
            Programm.DialogBestaetigen(sOrdner)
            Dim texte = Programm.Warte(ar, DialogResult.Yes)
            Assert.Contains(If(iDurchgang = 1, "wurde erstellt", "bereits vorhanden"), texte.Last)
        Next
        ' The header line plus the code, with no trailing line break.
        Assert.Equal("[<Hardware-Liste>]" & vbCrLf & sCode, File.ReadAllText(sListe))

        ' Eine Zeile mit Schlüssel wird als Freischaltung versucht und abgelehnt
        File.WriteAllText(sListe, "[<Hardware-Liste>]" & vbCrLf & sCode & " PROS 1234-5678")
        Dim ar2 = FrmMain.BeginInvoke(Sub() FrmMain.mnuRegistrierungsliste.PerformClick())
        Programm.DialogBestaetigen(sOrdner)
        Assert.Contains("nicht gültig", Assert.Single(Programm.Warte(ar2)))
        Assert.False(CReg.IsFreigeschaltet("PROS"))
    End Sub

    <Fact>
    Public Sub Midi_Speichern_nur_mit_Freischaltung()
        Programm.Tue(Sub() FrmMain.SetNewMidiFileInstance("MTF1400.7A120.800_0.903C64_100.803C00"))
        Dim sDatei As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "gespeichert.mid")
        Dim ar = FrmMain.BeginInvoke(Sub() FrmMain.mnuMidiSave.PerformClick())
        Programm.DialogBestaetigen(sDatei)
        ' Without unlock, saving is refused with one message and no file is written.
        Assert.Contains("Vollversion", Assert.Single(Programm.Warte(ar)))
        Assert.False(File.Exists(sDatei))
    End Sub
End Class
