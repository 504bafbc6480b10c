''' <summary>
''' MidiFile mit Musiktext (MTF1), Transponieren, Tempo und Kanal-Schaltern für das Abspielen.
''' </summary>
Public Class MidiFile2
    Inherits MidiFile

#Region "Variablen"

    Private i_Transpose As Short = 0
    Private i_Speed As Short = 1000
    Private l_KanalAus As New List(Of Short)

    ''' <summary>
    ''' Die Spur, wie sie gespeichert ist, während eine Kopie davon gespielt wird.
    ''' </summary>
    Private l_Original As List(Of MidiElementeType)
    Private i_PlayPos As Integer

    ''' <summary>
    ''' Verschiebung, mit der eine Note (Kanal * 128 + Originalnote) eingeschaltet wurde; ihr
    ''' Note Off bekommt dieselbe, auch wenn Transpose inzwischen geändert wurde.
    ''' </summary>
    Private d_NoteVerschiebung As New Dictionary(Of Integer, Short)

#End Region

#Region "Konstruktoren"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' s ist ein Pfad zu einer Midi-Datei oder ein Musiktext, der mit "MTF1" beginnt.
    ''' </summary>
    Public Sub New(ByVal s As String)
        MyBase.New()
        If s.StartsWith("MTF1") Then
            SetMidiText(s)
        Else
            Load(s)
        End If
    End Sub

#End Region

#Region "Musiktext"

    ''' <summary>
    ''' Aufbau: MTF1&lt;PPQN&gt;.&lt;MSproQN&gt;.&lt;TicksPerSecond&gt; und je Element
    ''' _&lt;DeltaTime&gt;.&lt;Datenbytes&gt;, alles hexadezimal. Nur 0-9, A-F, "." und "_": so
    ''' passt der Text in eine URL.
    ''' </summary>
    Public Function GetMidiText(Optional ByVal TrackNr As Short = 0) As String
        Dim sb As New System.Text.StringBuilder("MTF1")
        sb.Append(Hex(tMidi.PPQN) & "." & Hex(tMidi.MSproQN) & "." & Hex(tMidi.TicksPerSecond))
        For Each ele As MidiElementeType In tMidi.Track(TrackNr)
            sb.Append("_" & Hex(ele.DeltaTime) & ".")
            For Each b As Byte In ele.Data
                sb.Append(b.ToString("X2"))
            Next
        Next
        Return sb.ToString
    End Function

    Private Sub SetMidiText(ByVal sText As String)
        Dim sTeile() As String = Split(Mid(sText, 5), "_")
        Dim sKopf() As String = Split(sTeile(0), ".")
        tMidi.PPQN = Convert.ToInt16(sKopf(0), 16)
        tMidi.MSproQN = Convert.ToInt32(sKopf(1), 16)
        tMidi.TicksPerSecond = Convert.ToInt32(sKopf(2), 16)

        For i As Integer = 1 To UBound(sTeile)
            Dim sElement() As String = Split(sTeile(i), ".")
            Dim Daten(Len(sElement(1)) \ 2 - 1) As Byte
            For iByte As Integer = 0 To UBound(Daten)
                Daten(iByte) = Convert.ToByte(Mid(sElement(1), iByte * 2 + 1, 2), 16)
            Next
            tMidi.Track(0).Add(New MidiElementeType(Convert.ToInt32(sElement(0), 16), Daten))
        Next
    End Sub

#End Region

#Region "Bearbeiten"

    ''' <summary>
    ''' Alles vor der ersten Note von Spur 0 rückt auf den Anfang; die Abstände danach bleiben.
    ''' </summary>
    Public Sub ErstePauseEntfernen()
        With tMidi.Track(0)
            For i As Integer = 0 To .Count - 1
                Dim ele As MidiElementeType = .Item(i)
                ele.DeltaTime = 0
                .Item(i) = ele
                If ele.Data(0) >= &H90 AndAlso ele.Data(0) <= &H9F AndAlso ele.Data(2) > 0 Then Exit For
            Next
        End With
    End Sub

#End Region

#Region "Abspiel-Eigenschaften"

    ''' <summary>Halbtöne, die beim Abspielen auf die Noten kommen (0: unverändert)</summary>
    Public Property Transpose() As Short
        Get
            Return i_Transpose
        End Get
        Set(ByVal value As Short)
            i_Transpose = value
        End Set
    End Property

    ''' <summary>Abspieltempo in Tausendstel (1000: normal)</summary>
    Public Property Speed() As Short
        Get
            Return i_Speed
        End Get
        Set(ByVal value As Short)
            i_Speed = value
        End Set
    End Property

    Public Property IsChannelOn(ByVal ch As Short) As Boolean
        Get
            Return Not l_KanalAus.Contains(ch)
        End Get
        Set(ByVal value As Boolean)
            l_KanalAus.Remove(ch)
            If Not value Then l_KanalAus.Add(ch)
        End Set
    End Property

#End Region

#Region "Kanäle"

    Public Function GetAllChannels(Optional ByVal TrackNr As Short = 0) As Short()
        Dim lKanaele As New List(Of Short)
        For Each ele As MidiElementeType In tMidi.Track(TrackNr)
            If ele.Kanal >= 0 AndAlso Not lKanaele.Contains(ele.Kanal) Then lKanaele.Add(ele.Kanal)
        Next
        If lKanaele.Count = 0 Then Return Nothing
        lKanaele.Sort()
        Return lKanaele.ToArray
    End Function

    ''' <summary>Programmnummer des ersten Program Change auf dem Kanal, sonst -1</summary>
    Public Function ChannelInstrumentNr(ByVal ch As Short) As Short
        For Each ele As MidiElementeType In tMidi.Track(0)
            If ele.Kanal = ch AndAlso ele.Data(0) >= &HC0 AndAlso ele.Data(0) <= &HCF Then Return ele.Data(1)
        Next
        Return -1
    End Function

    Public Function ChannelAnzahlNoten(ByVal ch As Short) As Integer
        Dim iAnzahl As Integer = 0
        For Each ele As MidiElementeType In tMidi.Track(0)
            If ele.Kanal = ch AndAlso ele.Data(0) >= &H90 AndAlso ele.Data(0) <= &H9F AndAlso ele.Data(2) > 0 Then iAnzahl += 1
        Next
        Return iAnzahl
    End Function

#End Region

#Region "Abspielen"

    ''' <summary>
    ''' Gespielt wird eine Kopie der Spur; WarteAufDeltaTime richtet jedes Element erst kurz vor
    ''' dem Senden her, so wirken Transponieren und Kanal-Schalter sofort.
    ''' </summary>
    Public Overrides Sub MusicPlay(Optional ByVal TrackNr As Short = 0)
        If tMidi.IsPlaying OrElse TrackNr > UBound(tMidi.Track) Then
            MyBase.MusicPlay(TrackNr)
            Exit Sub
        End If

        l_Original = tMidi.Track(TrackNr)
        tMidi.Track(TrackNr) = New List(Of MidiElementeType)
        For Each ele As MidiElementeType In l_Original
            tMidi.Track(TrackNr).Add(New MidiElementeType(ele.DeltaTime, CType(ele.Data.Clone, Byte()), ele.Kanal))
        Next
        i_PlayPos = 0

        Try
            MyBase.MusicPlay(TrackNr)
        Finally
            tMidi.Track(TrackNr) = l_Original
            l_Original = Nothing
        End Try
    End Sub

    Friend Overrides Sub WarteAufDeltaTime(ByVal Ticks As Integer)
        MyBase.WarteAufDeltaTime(CInt(Ticks * 1000 / i_Speed))
        If l_Original Is Nothing OrElse i_PlayPos >= l_Original.Count Then Exit Sub

        Dim Original As MidiElementeType = l_Original(i_PlayPos)
        Dim Daten() As Byte = tMidi.Track(tMidi.AktTrack)(i_PlayPos).Data
        i_PlayPos += 1

        Select Case CInt(Original.Data(0))
            Case &H80 To &H9F
                ' Abgeschaltete Kanäle: Note On wird zu Status 255, den MusicRecived übergeht
                If Original.Data(0) >= &H90 AndAlso Not IsChannelOn(Original.Kanal) Then
                    Daten(0) = &HFF
                Else
                    Dim iNote As Integer = Original.Kanal * 128 + Original.Data(1), iVerschiebung As Short = i_Transpose
                    If Original.Data(0) >= &H90 AndAlso Original.Data(2) > 0 Then
                        d_NoteVerschiebung(iNote) = i_Transpose
                    ElseIf d_NoteVerschiebung.ContainsKey(iNote) Then
                        iVerschiebung = d_NoteVerschiebung(iNote)
                        d_NoteVerschiebung.Remove(iNote)
                    End If
                    Daten(1) = CByte(Math.Min(127, Math.Max(0, Original.Data(1) + iVerschiebung)))
                End If
        End Select
    End Sub

#End Region

End Class
