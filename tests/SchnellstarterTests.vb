''' <summary>
''' Drives the quick-launcher window opened from the main form's menu, and checks its grid of key,
''' label and command rows from start to finish. The menu click goes through BeginInvoke, so the
''' test keeps running while the menu action runs, and Warte(ar) waits for that action to return
''' after the window is closed. UI actions run through Programm.Tue and reads through Programm.Lies.
''' MIDI output is compared only for lines recorded after a marker count. Rows are checked for being
''' saved to the file on Close and read back on the next open.
''' </summary>
<Collection("Programm")>
Public Class SchnellstarterTests

    <Fact>
    Public Sub Taste_startet_Eintrag_und_Liste_bleibt_erhalten()
        Dim sDatei As String = Path.Combine(Programm.DatenOrdner, "cbdata", "Schnellstarter.txt")
        Dim ar = FrmMain.BeginInvoke(Sub() FrmMain.mnuSchnellstarter.PerformClick())
        Programm.WarteBis(Function() Programm.OffenesFenster("FrmSchnellstarter") IsNot Nothing)
        Dim frm = CType(Programm.OffenesFenster("FrmSchnellstarter"), FrmSchnellstarter)
        ' Tasten is a lambda over the variable frm, so the call after frm is reassigned reads the
        ' first column of the newly opened window.
        Dim Tasten = Function() Programm.Lies(Function() frm.grdStarter.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray)
        Assert.Equal({"C", "K", "U", "L"}, Tasten())

        ' Taking the current line count as a marker keeps earlier output out of the comparison.
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub()
                         frm.grdStarter.CurrentCell = frm.grdStarter.Item(0, 0)
                         Programm.Rufe(frm, "OnKeyUp", New KeyEventArgs(Keys.C))
                     End Sub)
        ' Only note-on lines, whose status byte starts with 9, are compared, so note-off messages
        ' do not affect the result.
        Assert.Equal({"90 3C 64", "90 3E 64", "90 40 64", "90 41 64", "90 43 64"}, Programm.MidiOut(iMarke).Where(Function(z) z.StartsWith("9")))
        ' Ziffernblock und Funktionstasten sind keine Buchstaben: NumPad3 (99 = "c") startet nichts
        iMarke = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub() Programm.Rufe(frm, "OnKeyUp", New KeyEventArgs(Keys.NumPad3)))
        ' Nothing may be sent after the marker.
        Assert.Empty(Programm.MidiOut(iMarke))

        ' Eine neue Zeile mit Taste wird beim Schließen gespeichert, eine ohne Taste nicht
        Programm.Tue(Sub()
                         frm.grdStarter.Rows.Add("M", "Startseite", "cs@cmd/HtmlDownload/CADZ")
                         frm.grdStarter.Rows.Add("", "ohne Taste", "cs@cmd/InstallList")
                         frm.Close()
                     End Sub)
        ' Waiting here ensures Close has finished writing the file before it is read.
        Programm.Warte(ar)
        Dim zeilen = File.ReadAllLines(sDatei)
        ' There are five lines: the four starting rows plus "M". The row without a key is dropped.
        Assert.Equal(5, zeilen.Length)
        Assert.Equal("M" & vbTab & "Startseite" & vbTab & "cs@cmd/HtmlDownload/CADZ", zeilen.Last)

        ' Beim nächsten Öffnen liest LoadGrid die gespeicherten Zeilen wieder
        ar = FrmMain.BeginInvoke(Sub() FrmMain.mnuSchnellstarter.PerformClick())
        Programm.WarteBis(Function() Programm.OffenesFenster("FrmSchnellstarter") IsNot Nothing)
        frm = CType(Programm.OffenesFenster("FrmSchnellstarter"), FrmSchnellstarter)
        Assert.Equal({"C", "K", "U", "L", "M"}, Tasten())

        ' Ohne Zeilen: Taste, Klick auf die Spaltenüberschrift und Kontextmenü tun nichts
        Programm.Tue(Sub()
                         frm.grdStarter.Rows.Clear()
                         Programm.Rufe(frm, "OnKeyUp", New KeyEventArgs(Keys.C))
                         ' Row index -1 addresses the column header, here with the right mouse
                         ' button.
                         Programm.Rufe(frm, "grdStarter_CellMouseDown", frm.grdStarter, New DataGridViewCellMouseEventArgs(0, -1, 5, 5, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
                         Programm.Rufe(frm.cmnsStarter, "OnItemClicked", New ToolStripItemClickedEventArgs(frm.cmnClipboard))
                         frm.Close()
                     End Sub)
        Programm.Warte(ar)
    End Sub
End Class
