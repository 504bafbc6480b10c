''' <summary>
''' Checks MidiFile2 without the window: round trips through the music text and through a saved
''' file, removal of the opening pause, and per-channel queries on track 0. The data is built in
''' memory, and the class is not in the "Programm" collection.
''' </summary>
Public Class MidiFile2Tests

    ''' <summary>
    ''' Puts the given elements into track 0 of a new, otherwise empty MidiFile2.
    ''' </summary>
    Private Shared Function Musik(ByVal ParamArray elemente() As MidiFile.MidiElementeType) As MidiFile2
        Dim mf As New MidiFile2
        mf.Track(0).AddRange(elemente)
        Return mf
    End Function

    <Fact>
    Public Sub Musiktext_behaelt_grosse_Pausen_und_Tempo()
        ' 40000 and 0xFFFF are deltas above 32767, which must survive the text form unchanged.
        Dim mf = Musik(New MidiFile.MidiElementeType(40000, {&H91, &H3C, &H64}), New MidiFile.MidiElementeType(&HFFFF, {&H81, &H3C, &H0}))
        mf.tMidi.TicksPerSecond = 960
        Dim neu As New MidiFile2(mf.GetMidiText(0))
        Assert.Equal({40000, &HFFFF}, neu.Track(0).Select(Function(e) e.DeltaTime))
        Assert.Equal(960, neu.tMidi.TicksPerSecond)
        ' The channel is taken from the low nibble of the status byte 0x91.
        Assert.Equal(CShort(1), neu.Track(0)(0).Kanal)
    End Sub

    <Fact>
    Public Sub Anfangspause_ohne_Note_setzt_alle_Pausen_auf_Null()
        Dim mf = Musik(New MidiFile.MidiElementeType(500, {&HC0, &H5}), New MidiFile.MidiElementeType(300, {&H90, &H3C, &H0}))
        mf.ErstePauseEntfernen()
        ' With no sounding note, every delta becomes 0, not just the first; MusikTests covers the
        ' case with notes, where later gaps are kept.
        Assert.Equal({0, 0}, mf.Track(0).Select(Function(e) e.DeltaTime))
    End Sub

    <Fact>
    Public Sub Kanaele_Instrumente_und_Notenzahl()
        ' A file with no elements yields Nothing rather than an empty array.
        Assert.Null(New MidiFile2().GetAllChannels(0))
        Dim mf = Musik(New MidiFile.MidiElementeType(0, {&HFF, &H51, &H7, &HA1, &H20}),
                       New MidiFile.MidiElementeType(0, {&H92, &H3C, &H64}),
                       New MidiFile.MidiElementeType(0, {&H92, &H3C, &H0}),
                       New MidiFile.MidiElementeType(0, {&HC1, &H28}))
        ' The meta event (0xFF) counts as no channel; channel 1 comes from the program change,
        ' channel 2 from the notes.
        Assert.Equal(New Short() {1, 2}, mf.GetAllChannels(0))
        Assert.Equal(CShort(40), mf.ChannelInstrumentNr(1))
        ' Channel 2 has no program change, so its instrument number is negative.
        Assert.True(mf.ChannelInstrumentNr(2) < 0)
        ' The note-on with velocity 0 ends the note instead of counting as a second one.
        Assert.Equal(1, mf.ChannelAnzahlNoten(2))
    End Sub

    ''' <summary>
    ''' Format 1 mit 200 Zeichen Text in Spur 0 und 9000 Noten in Spur 1: gespeichert wird die
    ''' zusammengeführte Spur einmal, mit ganzem Text, auch über 32767 Bytes
    ''' </summary>
    <Fact>
    Public Sub Speichern_und_Laden_behaelt_Text_und_jede_Note_einmal()
        Dim sText As String = "T" & New String("x"c, 199)
        Dim spur0 As New List(Of Byte)({0, &HFF, &H1, &H81, &H48})
        spur0.AddRange(Text.Encoding.ASCII.GetBytes(sText))
        spur0.AddRange({0, &HFF, &H2F, 0})
        Dim spur1 As New List(Of Byte)
        For i As Integer = 1 To 9000
            spur1.AddRange({0, &H90, &H3C, &H64})
        Next
        spur1.AddRange({0, &HFF, &H2F, 0})
        Dim daten As New List(Of Byte)(Text.Encoding.ASCII.GetBytes("MThd"))
        daten.AddRange({0, 0, 0, 6, 0, 1, 0, 2, 0, &H60})
        For Each spur As List(Of Byte) In {spur0, spur1}
            daten.AddRange(Text.Encoding.ASCII.GetBytes("MTrk"))
            ' GetBytes is little-endian on the usual platforms, so reversing gives the big-endian
            ' length; track 1 is 9000 × 4 + 4 = 36004 bytes, too long for one byte or a signed
            ' 16-bit value.
            daten.AddRange(BitConverter.GetBytes(spur.Count).Reverse)
            daten.AddRange(spur)
        Next

        Dim mf As New MidiFile2
        mf.Load(daten.ToArray)
        Assert.Equal(sText, mf.tMidi.Text)
        Dim sPfad As String = Path.Combine(Path.GetTempPath, "gespeichert_" & Guid.NewGuid.ToString & ".mid")
        mf.Save(sPfad)
        Dim neu As New MidiFile2(sPfad)
        ' Deleting before asserting keeps a failed assertion from leaving the temp file behind.
        File.Delete(sPfad)
        Assert.Equal(sText, neu.tMidi.Text)
        ' The reloaded file holds the notes in track 0, and each of the 9000 notes must appear
        ' there exactly once.
        Assert.Equal(9000, neu.Track(0).Where(Function(e) e.Data(0) = &H90).Count)
    End Sub
End Class
