Imports System.Threading

<Collection("Programm")>
Public Class MidiDateiTests

    ''' <summary>
    ''' Format 1: Tempo-Spur mit Text und einem schnelleren Tempo am Ende, Spur 1 Kanal 0 (Programm 0),
    ''' Spur 2 Kanal 1 (Programm 40)
    ''' </summary>
    Private Shared Function MidiDatei() As String
        ' One byte array per track; each is written as a track body after its MTrk header below.
        Dim spuren As Byte()() = {
            New Byte() {&H0, &HFF, &H51, &H3, &H7, &HA1, &H20, &H0, &HFF, &H1, &H5, &H48, &H61, &H6C, &H6C, &H6F,
                        &H83, &H0, &HFF, &H51, &H3, &H1, &H0, &H0, &H0, &HFF, &H2F, &H0},
            New Byte() {&H0, &HC0, &H0, &H0, &H90, &H3C, &H64, &H83, &H0, &H80, &H3C, &H0, &H0, &HFF, &H2F, &H0},
            New Byte() {&H0, &HC1, &H28, &H0, &H91, &H43, &H64, &H83, &H0, &H81, &H43, &H0, &H0, &HFF, &H2F, &H0}}
        ' The file header is built by hand: "MThd" followed by ten fixed bytes.
        Dim daten As New List(Of Byte)(Text.Encoding.ASCII.GetBytes("MThd"))
        daten.AddRange({0, 0, 0, 6, 0, 1, 0, 3, 0, &H60})
        For Each spur As Byte() In spuren
            daten.AddRange(Text.Encoding.ASCII.GetBytes("MTrk"))
            ' The length is written as four bytes with the upper three zero, so this only holds
            ' for tracks shorter than 256 bytes.
            daten.AddRange({0, 0, 0, CByte(spur.Length)})
            daten.AddRange(spur)
        Next
        ' A file name with a space and an umlaut exercises path handling in the open dialog.
        Dim sPfad As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "zwei Kanäle.mid")
        File.WriteAllBytes(sPfad, daten.ToArray)
        Return sPfad
    End Function

    ''' <summary>
    ''' Opens the file through the menu and its file dialog, then returns the note-off, note-on and
    ''' program-change lines (first hex digit 8, 9 or C) sent after the mark.
    ''' </summary>
    Private Shared Function Oeffnen() As List(Of String)
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        ' Begun without waiting, because the click shows the file dialog; DialogBestaetigen
        ' answers the dialog meanwhile, and Warte then awaits the click.
        Dim ar = FrmMain.BeginInvoke(Sub() FrmMain.mnuMidiOpen.PerformClick())
        Programm.DialogBestaetigen(MidiDatei)
        Programm.Warte(ar)
        Return Programm.MidiOut(iMarke).Where(Function(z) z.Substring(0, 1) Like "[89C]").ToList
    End Function

    <Fact>
    Public Sub Midi_Datei_oeffnen_spielt_beide_Spuren()
        ' Both tracks reach the output interleaved: each track's program change and note-on come
        ' before either note-off.
        Assert.Equal({"C0 00 00", "90 3C 64", "C1 28 00", "91 43 64", "80 3C 00", "81 43 00"}, Oeffnen())
    End Sub

    <Fact>
    Public Sub Midi_Details_zeigen_Kanaele_und_wirken_beim_Abspielen()
        Oeffnen()
        Programm.Tue(Sub() FrmMain.mnuMidiDetails.PerformClick())
        Dim frm = CType(Programm.OffenesFenster("FrmMidiFileDetails"), FrmMidiFileDetails)
        Dim zeilen = Programm.Lies(Function() frm.dgvChannels.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(";", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToArray)
        ' One row per channel: on flag, channel label, instrument name and note count.
        Assert.Equal({"True;016;Konzertflügel;1", "True;033;Violine;1"}, zeilen)
        Assert.Contains("Hallo", Programm.Lies(Function() frm.txtInfo.Text))

        ' Transponieren um 2 Halbtöne, Tempo halb so schnell, Kanal 33 solo (Maus über der Zeile)
        Programm.Tue(Sub()
                         frm.trbTonart.Value = 2
                         ' Setting Value does not raise Scroll, so OnScroll is called by hand to
                         ' let the form apply it.
                         Programm.Rufe(frm.trbTonart, "OnScroll", EventArgs.Empty)
                         frm.trbTempo.Value = 500
                         Programm.Rufe(frm.trbTempo, "OnScroll", EventArgs.Empty)
                         ' Entering column 2 of row 1 plays channel 033 alone while the mouse
                         ' stays there.
                         Programm.Rufe(frm.dgvChannels, "OnCellMouseEnter", New DataGridViewCellEventArgs(2, 1))
                     End Sub)
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Dim sw As Stopwatch = Stopwatch.StartNew
        Dim ar = FrmMain.BeginInvoke(Sub() FrmMain.mnuMusikAbspielen.PerformClick())
        ' Tonart verstellen, während die Note klingt: ihr Note Off trifft dieselbe Taste
        Programm.WarteBis(Function() Programm.MidiOut(iMarke).Contains("91 45 64"))
        Programm.Tue(Sub()
                         frm.trbTonart.Value = 5
                         Programm.Rufe(frm.trbTonart, "OnScroll", EventArgs.Empty)
                     End Sub)
        Programm.Warte(ar)
        ' With the tempo slider at 500, playback takes longer than 3.5 s.
        Assert.True(sw.ElapsedMilliseconds > 3500)
        ' Channel 0's note-off comes out as 0x3C + 5 = 0x41 after the change to 5, while channel
        ' 1's note-off keeps 0x45, the key its note-on used.
        Assert.Equal({"91 45 64", "80 41 00", "81 45 00"}, Programm.MidiOut(iMarke).Where(Function(z) z.Substring(0, 1) Like "[89]"))

        ' Maus verlässt die Zeile: wieder alle Kanäle; Umschalten ohne Freischaltung wird abgelehnt
        Dim texte = Programm.Tue(Sub()
                                     Programm.Rufe(frm.dgvChannels, "OnCellMouseLeave", New DataGridViewCellEventArgs(2, 1))
                                     frm.dgvChannels.CurrentCell = frm.dgvChannels.Item(0, 0)
                                     ' Clicking the on flag tries to switch a channel, which needs
                                     ' the full version.
                                     Programm.Rufe(frm.dgvChannels, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
                                 End Sub)
        Assert.Contains("Vollversion", Assert.Single(texte))
        ' Ein Klick auf die Spaltenüberschrift (Zeile -1, wie Windows ihn meldet) schaltet keinen Kanal um
        Assert.Empty(Programm.Tue(Sub() Programm.Rufe(frm, "dgvChannels_CellClick", frm.dgvChannels, New DataGridViewCellEventArgs(0, -1))))
        Assert.Equal("True", Programm.Lies(Function() frm.dgvChannels.Item(0, 0).Value))
        Assert.True(Programm.Lies(Function() cMF.IsChannelOn(16) AndAlso cMF.IsChannelOn(33)))
        ' Closing the form keeps OffenesFenster in later tests from finding it.
        Programm.Tue(Sub() frm.Close())
    End Sub
End Class
