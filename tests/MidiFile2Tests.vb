Public Class MidiFile2Tests

    Private Shared Function Musik(ByVal ParamArray elemente() As MidiFile.MidiElementeType) As MidiFile2
        Dim mf As New MidiFile2
        mf.Track(0).AddRange(elemente)
        Return mf
    End Function

    <Fact>
    Public Sub Musiktext_behaelt_grosse_Pausen_und_Tempo()
        Dim mf = Musik(New MidiFile.MidiElementeType(40000, {&H91, &H3C, &H64}), New MidiFile.MidiElementeType(&HFFFF, {&H81, &H3C, &H0}))
        mf.tMidi.TicksPerSecond = 960
        Dim neu As New MidiFile2(mf.GetMidiText(0))
        Assert.Equal({40000, &HFFFF}, neu.Track(0).Select(Function(e) e.DeltaTime))
        Assert.Equal(960, neu.tMidi.TicksPerSecond)
        Assert.Equal(CShort(1), neu.Track(0)(0).Kanal)
    End Sub

    <Fact>
    Public Sub Anfangspause_ohne_Note_setzt_alle_Pausen_auf_Null()
        Dim mf = Musik(New MidiFile.MidiElementeType(500, {&HC0, &H5}), New MidiFile.MidiElementeType(300, {&H90, &H3C, &H0}))
        mf.ErstePauseEntfernen()
        Assert.Equal({0, 0}, mf.Track(0).Select(Function(e) e.DeltaTime))
    End Sub

    <Fact>
    Public Sub Kanaele_Instrumente_und_Notenzahl()
        Assert.Null(New MidiFile2().GetAllChannels(0))
        Dim mf = Musik(New MidiFile.MidiElementeType(0, {&HFF, &H51, &H7, &HA1, &H20}),
                       New MidiFile.MidiElementeType(0, {&H92, &H3C, &H64}),
                       New MidiFile.MidiElementeType(0, {&H92, &H3C, &H0}),
                       New MidiFile.MidiElementeType(0, {&HC1, &H28}))
        Assert.Equal(New Short() {1, 2}, mf.GetAllChannels(0))
        Assert.Equal(CShort(40), mf.ChannelInstrumentNr(1))
        Assert.True(mf.ChannelInstrumentNr(2) < 0)
        Assert.Equal(1, mf.ChannelAnzahlNoten(2))
    End Sub
End Class
