Imports System.Threading

<Collection("Programm")>
Public Class MusikTests

    ''' <summary>
    ''' Keeps note-off and note-on lines (status 8n and 9n) and drops program changes and other
    ''' messages.
    ''' </summary>
    Private Shared Function Noten(ByVal zeilen As List(Of String)) As String()
        Return zeilen.Where(Function(z) z.StartsWith("8") OrElse z.StartsWith("9")).ToArray
    End Function

    ''' <summary>F3, Tasten, F3: die Aufnahme liegt in cMF</summary>
    Private Shared Sub Aufnehmen(ByVal iPauseMs As Integer, ByVal ParamArray tasten() As Integer)
        ' The same menu item starts and stops recording.
        Programm.Tue(Sub() FrmMain.mnuMusikAufnehmen.PerformClick())
        Thread.Sleep(iPauseMs)
        For Each t As Integer In tasten
            Programm.Tue(Sub() Programm.TasteSpielen(t))
            Thread.Sleep(iPauseMs)
        Next
        Programm.Tue(Sub() FrmMain.mnuMusikAufnehmen.PerformClick())
    End Sub

    <Fact>
    Public Sub Aufnahme_wird_abgespielt()
        Aufnehmen(100, 24, 26)
        Assert.True(Programm.Lies(Function() cMF.HasMusic(0)))
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub() FrmMain.mnuMusikAbspielen.PerformClick())
        ' Key 24 sounds as 0x3C and key 26 as 0x3E, each as note-on then note-off.
        Assert.Equal({"90 3C 64", "80 3C 00", "90 3E 64", "80 3E 00"}, Noten(Programm.MidiOut(iMarke)))
        ' The playback click returns only after the music ends, so IsPlaying is already False.
        Assert.False(Programm.Lies(Function() cMF.IsPlaying))
    End Sub

    <Fact>
    Public Sub Demo_Zeitgeber_stoppt_Wiedergabe_ohne_Freischaltung()
        Aufnehmen(800, 24, 26, 28)
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub()
                         ' The demo timer is stopped and set to one second so its limit falls
                         ' inside this short recording.
                         FrmMain.tmrDemo.Enabled = False
                         FrmMain.tmrDemo.Interval = 1000
                     End Sub)
        Dim texte = Programm.Tue(Sub() FrmMain.mnuMusikAbspielen.PerformClick())
        ' Restores the 45 s demo interval for later tests.
        Programm.Tue(Sub() FrmMain.tmrDemo.Interval = 45000)
        Assert.Contains("Die Abspielfunktion", Assert.Single(texte))
        Dim gespielt = Noten(Programm.MidiOut(iMarke))
        Assert.Equal("90 3C 64", gespielt.First)
        ' The third key (index 28, note 0x40) was pressed at least 1.6 s after the first, past the
        ' one-second limit, so it is never played.
        Assert.DoesNotContain("90 40 64", gespielt)
    End Sub

    <Fact>
    Public Sub Export_und_Import_ueber_Zwischenablage_spielt_dieselben_Noten()
        Aufnehmen(100, 24, 28)
        Dim alt = Programm.Lies(Function() cMF.Track(0).ToList)
        Programm.Tue(Sub() FrmMain.mnuCBDaten.PerformClick())
        Dim sText As String = Programm.Lies(Function() Clipboard.GetText)
        Assert.StartsWith("cs@MTF1", sText)
        ' Control texts such as cs@exe/... and cs@cmd/... use / as separator, so the music text
        ' must contain neither slashes nor spaces.
        Assert.DoesNotContain("/", sText)
        Assert.DoesNotContain(" ", sText)

        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        ' Importing from the clipboard replaces the music in cMF and plays it straight away.
        Programm.Tue(Sub() FrmMain.mnuFromCB.PerformClick())
        Assert.Equal({"90 3C 64", "80 3C 00", "90 40 64", "80 40 00"}, Noten(Programm.MidiOut(iMarke)))
        Dim neu = Programm.Lies(Function() cMF.Track(0).ToList)
        Assert.Equal(alt.Select(Function(e) e.DeltaTime), neu.Select(Function(e) e.DeltaTime))
        ' Data bytes are compared as hex strings because arrays compare by reference.
        Assert.Equal(alt.Select(Function(e) BitConverter.ToString(e.Data)), neu.Select(Function(e) BitConverter.ToString(e.Data)))
    End Sub

    <Fact>
    Public Sub Import_ohne_Musiktext_meldet_Fehler()
        Programm.Tue(Sub() Clipboard.SetText("kein Musiktext"))
        Dim texte = Programm.Tue(Sub() FrmMain.mnuFromCB.PerformClick())
        ' Text that is not a music text gives exactly this one message.
        Assert.Equal("Kein passender Text im Zwischenspeicher", Assert.Single(texte))
    End Sub

    <Fact>
    Public Sub Anfangspause_entfernen_behaelt_Abstaende()
        Aufnehmen(400, 24, 26)
        Dim vorher = Programm.Lies(Function() cMF.Track(0).Select(Function(e) e.DeltaTime).ToArray)
        ' With 400 ms before the first key, the first delta exceeds 500 ticks.
        Assert.True(vorher(0) > 500)
        Programm.Tue(Sub() FrmMain.mnuErstePauseWeg.PerformClick())
        Dim nachher = Programm.Lies(Function() cMF.Track(0).Select(Function(e) e.DeltaTime).ToArray)
        Assert.Equal(0, nachher(0))
        ' Only the first delta is zeroed; the gaps between notes stay as recorded.
        Assert.Equal(vorher.Skip(1), nachher.Skip(1))
        Assert.Equal("Die Anfangspause wurde entfernt", Programm.Lies(Function() FrmMain.lblInfo.Text))
    End Sub

    <Fact>
    Public Sub Instrument_sendet_Programmwechsel()
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        For Each sInstrument As String In {"002 Klavier", "001 Konzertflügel"}
            ' Instruments are chosen by their item text, number and name.
            Programm.Tue(Sub() FrmMain.tscboMidiOutInstruments.SelectedIndex = FrmMain.tscboMidiOutInstruments.Items.IndexOf(sInstrument))
        Next
        ' Distinct, because the same program change may be sent more than once per selection.
        Assert.Equal({"C0 01 00", "C0 00 00"}, Programm.MidiOut(iMarke).Where(Function(z) z.StartsWith("C0")).Distinct)
    End Sub

    <Fact>
    Public Sub Midi_In_spielt_Noten_und_zeigt_Pedal()
        ' The MIDI-in file supplies a note-on, controller 0x40 (sustain pedal) at 7F, and a
        ' note-off.
        File.WriteAllLines(Programm.MidiInDatei, {"90 40 50", "B0 40 7F", "80 40 00"})
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub() FrmMain.tsbtnMidiInAktiv.PerformClick())
        Programm.WarteBis(Function() Programm.MidiOut(iMarke).Contains("80 40 00"))
        ' Input is passed to the output unchanged and in order.
        Assert.Equal({"90 40 50", "B0 40 7F", "80 40 00"}, Programm.MidiOut(iMarke))
        Assert.True(Programm.Lies(Function() FrmMain.tslblPedalRechts.Enabled))
        Programm.Tue(Sub() FrmMain.tsbtnMidiInAktiv.PerformClick())
        ' Clicking the button again turns MIDI input off.
        Assert.False(Programm.Lies(Function() CMidi.MidiInAktiv))
    End Sub
End Class
