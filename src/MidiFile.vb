''' <summary>
''' Loads Standard MIDI File bytes into per-track lists of timed events, lets callers edit, merge,
''' record and play those events, and writes them back out as file bytes. Parsing runs from Load
''' through ReadMidiToStruct, ReadMidiHeader and ReadMidiTrack, which share the raw array b_RohData
''' and the read cursor i_RohBytePos. Along the way, header and meta events update the tempo, time
''' signature, key and text fields in tMidi. Events are kept with relative delta times, and meta and
''' SysEx events are kept without their length field, which GetMidiDataWithLen restores when Save
''' builds the chunks. Playback and recording run on the caller's thread, timing each delta with the
''' performance counter and pumping messages so a handler can stop them.
''' </summary>
Public Class MidiFile

#Region "Externe Deklarationen für Timer"

    ''' <summary>
    ''' Windows high-resolution counter read by GetTicks; the count comes back through the ByRef
    ''' argument and the Boolean reports success.
    ''' </summary>
    <Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="QueryPerformanceCounter", SetLastError:=True)> Public Shared Function QueryPerformanceCounter( _
    <Runtime.InteropServices.Out()> ByRef lpPerformanceCount As Long) As Boolean

    End Function

    ''' <summary>
    ''' Counter ticks per second, which GetTicks divides elapsed counts by to get seconds.
    ''' </summary>
    <Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint:="QueryPerformanceFrequency", SetLastError:=True)> Public Shared Function QueryPerformanceFrequency( _
    <Runtime.InteropServices.Out()> ByRef lpFrequency As Long) As Boolean
    End Function

#End Region

#Region "Hilfs-Deklarationen"

    ''' <summary>
    ''' One stored event of a track. DeltaTime counts MIDI ticks since the previous element of the
    ''' same list, so inserting or removing an element must adjust its neighbour, as ElementInsert
    ''' and ElementDelete do. Data starts with the status byte. Meta events keep their type byte at
    ''' index 1 and, like SysEx, are stored without the length field.
    ''' </summary>
    Public Structure MidiElementeType
        Public DeltaTime As Integer
        Public Data() As Byte
        ''' <summary>
        ''' Channel 0 to 15 for channel messages and -1 for others; channel messages moved by
        ''' SpurenVerschmelzen also carry 16 times their source track, so track 2 channel 3 becomes
        ''' 35.
        ''' </summary>
        Public Kanal As Short
        ''' <summary>
        ''' Derives the channel from the status byte with track 0, e.g. &amp;H93 gives 3 and
        ''' &amp;HFF gives -1. Data must hold at least one byte.
        ''' </summary>
        Public Sub New(ByVal Zeit As Integer, ByVal DataBytes() As Byte)
            DeltaTime = Zeit
            Data = DataBytes
            kanal = MidiFile.GetChannel(Data(0), 0)
        End Sub
        ''' <summary>
        ''' Takes the channel as given, for values computed with a track offset or fixed ones such
        ''' as -1 for End of Track.
        ''' </summary>
        Public Sub New(ByVal Zeit As Integer, ByVal DataBytes() As Byte, ByVal Channel As Short)
            DeltaTime = Zeit
            Data = DataBytes
            kanal = Channel
        End Sub

    End Structure
    ''' <summary>
    ''' All song state for one MidiFile instance; the timing fields are rewritten by tempo and
    ''' time-signature meta events, both while loading and during playback.
    ''' </summary>
    Friend Structure MidiType
        Public Format As Short
        Public PPQN As Short
        ''' <summary>
        ''' One list per track, indexed from 0; the array length is the track count that
        ''' StructToMidiBytes writes.
        ''' </summary>
        Public Track() As List(Of MidiElementeType)
        ''' <summary>
        ''' Track used by MusicPlay and RecordElement.
        ''' </summary>
        Public AktTrack As Short
        ''' <summary>
        ''' MIDI ticks per real second, i.e. PPQN times quarter notes per second. GetTicks scales
        ''' elapsed time by it, so it sets the speed of playback and recording.
        ''' </summary>
        Public TicksPerSecond As Integer
        Public TicksPerTakt As Integer
        Public TaktZaehler As Short
        Public TaktNenner As Short
        ''' <summary>
        ''' Beat count per bar from GetTaktArt; Metrum and GetTempo scale the BPM by it over
        ''' TaktZaehler.
        ''' </summary>
        Public BeatsPerTakt As Short
        ''' <summary>
        ''' Microseconds per quarter note from the last tempo event; 500000 means 120 quarters per
        ''' minute.
        ''' </summary>
        Public MSproQN As Integer
        Public Taktart As Short
        ''' <summary>
        ''' Index into the name table of the TonArt property, 0 to 14 for major and 15 to 29 for
        ''' minor, set by GetTonArt.
        ''' </summary>
        Public Tonart As Short
        Public Text As String
        Public CopyRight As String
        Public RestText As String
        Public IsPlaying As Boolean
        Public IsRecording As Boolean

    End Structure
    ''' <summary>
    ''' The single song state that every method here reads and writes.
    ''' </summary>
    Friend tMidi As MidiType

#End Region

#Region "Variablen"

    ''' <summary>
    ''' Raw file bytes being parsed; it refers to the array passed to Load, not a copy.
    ''' </summary>
    Dim b_RohData() As Byte
    ''' <summary>
    ''' Read cursor into b_RohData. GetNextVarLen and GetNextMidiEvent advance it, and
    ''' ReadMidiToStruct sets it for each chunk.
    ''' </summary>
    Dim i_RohBytePos As Integer

#End Region

#Region "Konstruktoren"

    ''' <summary>
    ''' Starts with one empty track and the default timing.
    ''' </summary>
    Public Sub New()
        MusicReset()
    End Sub
    ''' <summary>
    ''' Parses the given file bytes; when the header is not valid, the instance stays in its reset
    ''' state.
    ''' </summary>
    Public Sub New(ByVal data() As Byte)
        Load(data)
    End Sub
    ''' <summary>
    ''' Reads the file at the path fully and parses it like the byte constructor.
    ''' </summary>
    Public Sub New(ByVal Pfad As String)
        Load(Pfad)
    End Sub

#End Region

#Region "Öffentliche Eigenschaften + weitere"

    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '******************* Öffentliche Eigenschaften + weitere *****************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    Public Sub MusicReset()
        ' Goes through the IsPlaying and IsRecording setters, which with False only clear the
        ' flags, then leaves exactly one empty track before restoring the defaults. Because
        ' ReadMidiToStruct calls this first, a rejected header leaves this empty state.
        IsPlaying = False
        IsRecording = False

        ReDim tMidi.Track(0)
        tMidi.Track(0) = New List(Of MidiElementeType)
        SetMidiDefaults()


    End Sub
    ''' <summary>
    ''' The defaults agree with one another: 500000 microseconds per quarter gives 2 quarters per
    ''' second, which at PPQN 1024 is 2048 ticks per second, and a 4/4 bar holds 4 × 1024 = 4096
    ''' ticks.
    ''' </summary>
    Public Sub SetMidiDefaults()
        tMidi.Format = 0
        tMidi.PPQN = 1024

        tMidi.MSproQN = 500000                 'Mikrosekunden pro Viertelnote
        tMidi.TaktZaehler = 4
        tMidi.TaktNenner = 4
        tMidi.BeatsPerTakt = 4
        tMidi.Tonart = 0
        tMidi.TicksPerTakt = 4096
        tMidi.TicksPerSecond = 2048

        tMidi.AktTrack = 0

        tMidi.Text = ""
        tMidi.CopyRight = ""
        tMidi.RestText = ""

        tMidi.IsPlaying = False
        tMidi.IsRecording = False

    End Sub
    ''' <summary>
    ''' Removes status bytes 241, 248 and 254 from one track. Walking from the end keeps the indices
    ''' of unvisited elements valid after RemoveAt. ElementDelete adds each removed delta to the
    ''' following element, so later events keep their absolute times; e.g. deltas 10, 20 (a clock),
    ''' 30 become 10, 50.
    ''' </summary>
    Public Sub RemoveRealTimeEvents(Optional ByVal TrackNr As Short = 0)
        'Entfernt Beat (Real Time Events und Echzeitänderungen)
        Dim i As Integer
        With tMidi.Track(TrackNr)
            For i = .Count - 1 To 0 Step -1
                ' Only the first byte of each element is checked.
                Select Case CInt(.Item(i).Data(0))

                    Case 241, 248, 254                'Time Code, Timing Clock, Active Sensing

                    Case Else
                        Continue For

                End Select
                ElementDelete(TrackNr, i)

            Next
        End With
    End Sub
    ''' <summary>
    ''' Merges the source track into the target by absolute time, giving each moved channel event a
    ''' channel of 16 times the source track plus its own. Both tracks must hold data; otherwise the
    ''' thrown message is caught here and nothing changes. End of Track is removed from both first
    ''' so it cannot land in the middle, and it is put back once at the end of the target.
    ''' </summary>
    Public Sub SpurenVerschmelzen(ByVal iTrackVon As Short, Optional ByVal iTrackNach As Short = 0)

        Dim iElDaTi As Integer
        ' Absolute time of the current source element.
        Dim iDaTiVon As Integer = 0
        ' Absolute time of the target position iNachPos, the sum of the target deltas already
        ' passed.
        Dim iDaTiBisher As Integer = 0
        Dim iNachPos As Integer = 0
        Dim iVonPos As Integer = tMidi.Track(iTrackVon).Count
        Dim iZielPos As Integer = tMidi.Track(iTrackNach).Count

        Dim i As Integer

        Dim tElement As MidiElementeType
        tElement = Nothing
        Dim NachIstVorhanden As Boolean = True
        Dim tNachElement As MidiElementeType
        Try

            If iVonPos = 0 Then
                Throw New Exception("Einzufügender Track enthält keine Daten")

            End If
            If iZielPos = 0 Then
                Throw New Exception("Ziel-Track enthält keine Daten")

            End If

            EndOfTrackRemove(iTrackVon)
            EndOfTrackRemove(iTrackNach)

            iVonPos = tMidi.Track(iTrackVon).Count
            iZielPos = tMidi.Track(iTrackNach).Count

            For i = 0 To iVonPos - 1

                tElement = tMidi.Track(iTrackVon).Item(i)
                iDaTiVon += tElement.DeltaTime

                ' Skips target elements whose absolute time is at or before the source element, so
                ' on equal times the existing target event stays first. Example: target deltas 0,
                ' 100, 100 (times 0, 100, 200) and a source event at 150 stop the walk at index 2,
                ' with iDaTiBisher at 100.
                If NachIstVorhanden And iZielPos > 0 Then
                    Do While iDaTiBisher + tMidi.Track(iTrackNach).Item(iNachPos).DeltaTime <= iDaTiVon
                        iDaTiBisher += tMidi.Track(iTrackNach).Item(iNachPos).DeltaTime
                        iNachPos += 1
                        If iNachPos >= iZielPos Then
                            NachIstVorhanden = False
                            Exit Do
                        End If
                    Loop
                Else
                    NachIstVorhanden = False
                End If


                ' Delta from the target position to the source event; in the example, 150 - 100 =
                ' 50.
                iElDaTi = iDaTiVon - iDaTiBisher

                If NachIstVorhanden Then

                    ' The event is inserted before the next later target event, and that event's
                    ' delta is reduced by the same amount so its absolute time stays fixed; in the
                    ' example it goes from 100 to 50. MidiElementeType is a structure, so Item
                    ' returns a copy that must be written back.
                    tMidi.Track(iTrackNach).Insert(iNachPos, _
                        New MidiElementeType(iElDaTi, tElement.Data, MidiFile.GetChannel(tElement.Data(0), iTrackVon)))

                    iZielPos += 1
                    iNachPos += 1

                    tNachElement = tMidi.Track(iTrackNach).Item(iNachPos)
                    tNachElement.DeltaTime -= iElDaTi
                    tMidi.Track(iTrackNach).Item(iNachPos) = tNachElement


                Else
                    ' Once the target has no later events, the rest of the source is appended with
                    ' deltas relative to the last placed event.
                    tMidi.Track(iTrackNach).Add(New MidiElementeType(iElDaTi, tElement.Data, MidiFile.GetChannel(tElement.Data(0), iTrackVon)))


                End If

                ' The merged event becomes the point the next source delta is measured from.
                iDaTiBisher = iDaTiVon

            Next
            EndOfTrackAdd(iTrackNach)
            ' Die Elemente stehen nun im Ziel; sonst würden sie beim Speichern doppelt geschrieben
            tMidi.Track(iTrackVon).Clear()
        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Inserts an element before ItemNr without shifting later events in time: the new delta is
    ''' taken out of the existing element's delta. Example: an existing delta of 100 and an inserted
    ''' delta of 30 give 30 then 70. Returns False and changes nothing when the existing delta is
    ''' smaller than the requested one.
    ''' </summary>
    Public Function ElementInsert(ByVal TrackNr As Short, ByVal ItemNr As Integer, _
                                ByVal DeltaTime As Integer, ByVal Bytes() As Byte) As Boolean
        'Fügt ein Element vor itemnr ein

        Dim TrackItem As MidiElementeType = tMidi.Track(TrackNr).Item(ItemNr)
        If TrackItem.DeltaTime < DeltaTime Then Return False            'wenn das DeltaTime des nächsten events
        'kleiner als das des eigenen
        'wird einfüge nicht ausgeführt

        TrackItem.DeltaTime -= DeltaTime
        ' Item returns a copy of the structure, so the changed copy must be stored back.
        tMidi.Track(TrackNr).Item(ItemNr) = TrackItem
        AddMidiData(TrackNr, DeltaTime, Bytes, ItemNr)
        Return True

    End Function
    ''' <summary>
    ''' Removes an element and adds its delta to the next one, so later events keep their absolute
    ''' times; e.g. deltas 10, 20, 30 with the middle one removed give 10, 50. When the last element
    ''' is removed, no delta is carried over.
    ''' </summary>
    Public Function ElementDelete(ByVal TrackNr As Short, ByVal ItemNr As Integer) As Boolean
        'Entfernt Element aus Item
        Dim DeltaTime As Integer
        DeltaTime = tMidi.Track(TrackNr).Item(ItemNr).DeltaTime
        Dim tNext As MidiElementeType

        If ItemNr < tMidi.Track(TrackNr).Count - 1 Then
            tNext = tMidi.Track(TrackNr).Item(ItemNr + 1)
            tNext.DeltaTime += DeltaTime
            tMidi.Track(TrackNr).Item(ItemNr + 1) = tNext

        End If

        tMidi.Track(TrackNr).RemoveAt(ItemNr)

    End Function

#End Region

#Region "Hilfsfunktionen"

    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '******************* Hilfsfunktionen   ***********************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    Private Function BytesGleich(ByVal byte1() As Byte, ByVal byte2() As Byte) As Boolean
        ' Arrays count as equal only with the same upper bound and identical bytes; any exception,
        ' such as from a Nothing array, gives False.
        Dim i As Integer
        Dim UbyteTemp As Integer
        Try
            UbyteTemp = UBound(byte1)
            If UBound(byte2) <> UbyteTemp Then Return False

            For i = 0 To UbyteTemp
                If byte1(i) <> byte2(i) Then Return False
            Next
            Return True
        Catch ex As Exception
            GoTo End_Function


        End Try
End_Function:

        Return False

    End Function
    ''' <summary>
    ''' &amp;HFF &amp;H2F is the End of Track meta event, stored without its length. Appended if
    ''' the track is empty or its last element is not exactly these two bytes. Returns True when
    ''' added.
    ''' </summary>
    Private Function EndOfTrackAdd(ByVal TrackNr As Short) As Boolean
        Dim byteEnde() As Byte = {CByte(&HFF), CByte(&H2F)}
        Dim lLetzteDaTen As Integer
        lLetzteDaTen = tMidi.Track(TrackNr).Count - 1
        With tMidi.Track(TrackNr)
            If lLetzteDaTen < 0 OrElse Not BytesGleich(.Item(lLetzteDaTen).Data, byteEnde) Then

                ' Delta 0 places it at the time of the last event; channel -1 matches other
                ' non-channel events.
                .Add(New MidiElementeType(0, byteEnde, -1S))

                Return True
            End If
        End With
        Return False
    End Function
    ''' <summary>
    ''' The track must not be empty; Item(Count - 1) throws then.
    ''' </summary>
    Private Function EndOfTrackRemove(ByVal TrackNr As Short) As Boolean
        ' Only the last element is checked, and at most one End of Track is removed.
        Dim byteEnde() As Byte = {CByte(&HFF), CByte(&H2F)}
        Dim lLetzteDaTen As Integer
        lLetzteDaTen = tMidi.Track(TrackNr).Count - 1
        With tMidi.Track(TrackNr)
            If BytesGleich(.Item(lLetzteDaTen).Data, byteEnde) Then
                .RemoveAt(lLetzteDaTen)
                Return True
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' Events other than &amp;HFF and &amp;HF0 are returned unchanged as the same array.
    ''' </summary>
    Private Function GetMidiDataWithLen(ByVal Bytes() As Byte) As Byte()
        'Fügt Bytelänge vor den Daten ein

        Dim uBtData() As Byte = Bytes
        ' Data is stored without its length field; this puts it back for writing. ReDim Preserve
        ' allocates a new array, so the stored Data stays as it is. Example: &HFF &H51 &H07 &HA1
        ' &H20 becomes &HFF &H51 &H03 &H07 &HA1 &H20, and &HFF &H2F becomes &HFF &H2F &H00. The
        ' length is written as a variable-length value, so 200 bytes give &H81 &H48.
        If Bytes(0) = &HFF Or Bytes(0) = CByte(&HF0) Then
            Dim UBTuBtLen As Short

            Dim i As Short
            Dim Index As Short
            Dim VarLen() As Byte

            ' Number of stored bytes, n.
            UBTuBtLen = CShort(UBound(Bytes) + 1)

            Select Case Bytes(0)
                Case &HFF
                    ' A meta length counts the bytes after the type byte, n - 2, which is UBound -
                    ' 1; the varlen goes at index 2, after the status and type bytes.
                    VarLen = Int32ToVarlen(UBound(Bytes) - 1)
                    ' The new upper bound is n + VarLen.Length - 1, so the array grows by exactly
                    ' the size of the varlen.
                    ReDim Preserve uBtData(UBTuBtLen + UBound(VarLen))
                    AddToByteArray(uBtData, VarLen, 2)
                    ' Reads come from Bytes, not uBtData, so writing the varlen over those indices
                    ' loses nothing; each data byte moves up by the size of the varlen.
                    For i = 2 To UBound(Bytes)
                        uBtData(i + VarLen.Length) = Bytes(i)
                    Next
                Case &HF0 'SysEx
                    'Die Byte-Länge wird als Variable Length kodiert
                    VarLen = Int32ToVarlen(UBound(Bytes))
                    ReDim Preserve uBtData(UBTuBtLen + UBound(VarLen))
                    AddToByteArray(uBtData, VarLen, 1)
                    For Index = 1 To UBound(Bytes)
                        uBtData(Index + VarLen.Length) = Bytes(Index)
                    Next

            End Select
        End If
        Return uBtData
    End Function
    ''' <summary>
    ''' Builds a string with one character per byte from Start to the end, each converted by Chr on
    ''' its own. Meta text callers pass Start 2 to skip the status and type bytes. Any exception is
    ''' shown in a message box, and the text built so far is returned.
    ''' </summary>
    Private Function GetText(ByVal Bytes() As Byte, ByVal Start As Short) As String
        Dim i As Short
        Dim sBuilder As New System.Text.StringBuilder()
        Try
            For i = Start To CShort(UBound(Bytes))

                sBuilder.Append(Chr(Bytes(i)))

            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return sBuilder.ToString
    End Function
    ''' <summary>
    ''' Big-endian four-byte value, computed in floating point and converted with CInt; e.g. 0,
    ''' &amp;H07, &amp;HA1, &amp;H20 gives 458752 + 41216 + 32 = 500000. A first byte above 127
    ''' exceeds Integer and overflows, which the loading callers check before calling.
    ''' </summary>
    Private Function BytesToInt32(ByVal Byte1 As Byte, ByVal Byte2 As Byte, _
                                  ByVal Byte3 As Byte, ByVal Byte4 As Byte) As Integer
        Dim lBase As Long = 256

        Return CInt(Byte1 * lBase ^ 3 + Byte2 * lBase ^ 2 + Byte3 * lBase + Byte4)
    End Function
    ''' <summary>
    ''' Big-endian two-byte value, e.g. 1, 0 gives 256.
    ''' </summary>
    Public Function BytesToInt16(ByVal Byte1 As Byte, ByVal Byte2 As Byte) As Integer
        Dim lBase As Long = 256
        Return CInt(Byte1 * lBase + Byte2)
    End Function

    ''' <summary>
    ''' Splits a value into big-endian bytes by repeated division; e.g. 500000 gives 0, 7, 161, 32.
    ''' A negative value makes the first CByte overflow.
    ''' </summary>
    Private Sub Int32ToBytes(ByVal lZahl As Integer, ByRef Byte1 As Byte, ByRef Byte2 As Byte, _
                            ByRef Byte3 As Byte, ByRef Byte4 As Byte)
        Dim lBase As Long = 256

        Byte1 = CByte(Int(lZahl / lBase ^ 3))
        lZahl = CInt(lZahl - Byte1 * (lBase ^ 3))
        Byte2 = CByte(Int(lZahl / lBase ^ 2))
        lZahl = CInt(lZahl - Byte2 * lBase ^ 2)
        Byte3 = CByte(Int(lZahl / lBase))
        lZahl = CInt(lZahl - Byte3 * lBase)
        Byte4 = CByte(lZahl)
    End Sub
    ''' <summary>
    ''' Splits 0 to 65535 into a high and a low byte; 1024 gives 4 and 0.
    ''' </summary>
    Private Sub Int16ToBytes(ByVal lZahl As Integer, ByRef Byte1 As Byte, ByRef Byte2 As Byte)
        Dim lBase As Long = 256

        Byte1 = CByte(Int(lZahl / lBase))
        lZahl = CInt(lZahl - Byte1 * lBase)
        Byte2 = CByte(lZahl)

    End Sub

    ''' <summary>
    ''' Array form of Int32ToBytes, most significant byte first.
    ''' </summary>
    Private Function GetInt32Bytes(ByVal lZahl As Integer) As Byte()
        Dim Byte1, Byte2, Byte3, Byte4 As Byte
        Int32ToBytes(lZahl, Byte1, Byte2, Byte3, Byte4)
        Return New Byte() {Byte1, Byte2, Byte3, Byte4}

    End Function
    ''' <summary>
    ''' Array form of Int16ToBytes, high byte first.
    ''' </summary>
    Private Function GetInt16Bytes(ByVal iZahl As Short) As Byte()
        Dim Byte1, Byte2 As Byte
        Int16ToBytes(iZahl, Byte1, Byte2)
        Return New Byte() {Byte1, Byte2}
    End Function

    ''' <summary>
    ''' Encodes a non-negative number as a MIDI variable-length quantity: seven bits per byte, most
    ''' significant first, with the high bit set on every byte but the last.
    ''' </summary>
    Private Function Int32ToVarlen(ByVal Zahl As Integer) As Byte()
        Dim i As Short
        Dim globBytes As Short = 0
        Dim globBasis As Short = 2 ^ 7
        Dim globHelp As Integer
        'Errechnet zuerst Die Anzahl der Bytes, 
        'die zur Darstellung der Zahl notwendig sind
        globHelp = globBasis
        ' Counts the extra bytes needed, since each multiplication by 128 covers seven more bits.
        ' Example 200: 200 ≥ 128, so globHelp becomes 16384 and globBytes 1. Values 0 to 127 need
        ' no extra byte.
        While Zahl >= globHelp
            globHelp = globHelp * globBasis
            globBytes += 1S
        End While

        'Rechnet die Zahl in globBytes + 1 Bytes um
        Dim GlobVarlen(globBytes) As Byte
        ' Example 200 continued: globHelp drops back to 128, the first digit is Int(200 / 128) = 1
        ' with 72 left over, and the digit gets the high bit, giving &H81. The last byte is 72,
        ' &H48.
        For i = 0 To globBytes - 1S
            globHelp = CInt(globHelp / globBasis)
            GlobVarlen(i) = CByte(Int(Zahl / globHelp))
            Zahl = CInt(Zahl - (CShort(GlobVarlen(i)) * globHelp))
            GlobVarlen(i) += 128

        Next
        GlobVarlen(globBytes) = CByte(Zahl)

        ' Return der Bytes
        Return GlobVarlen

    End Function
    ''' <summary>
    ''' Decodes a variable-length quantity at the start of the array. It finds the first byte below
    ''' 128 within four bytes, then adds the seven-bit digits from the last back to the first; e.g.
    ''' &amp;H81 &amp;H48 gives 72 + 1 × 128 = 200. If no terminating byte appears in four bytes,
    ''' the count stays 0 and the result is 0.
    ''' </summary>
    Private Function VarlenToInt32(ByVal VarLen() As Byte) As Integer
        Dim globBytes As Short
        Dim Zahl As Integer = 0
        Dim globBasis As Integer = 1
        Dim i As Short = 0

        globBytes = 0
        Do

            If VarLen(i) < 128 Then
                globBytes = i + 1S
                Exit Do
            End If
            i += 1S
        Loop While i <= 3

        For i = globBytes - 1S To 0 Step -1S
            If (i < globBytes - 1S) Then
                Zahl += CInt(VarLen(i) - 128S) * globBasis
            Else
                Zahl += VarLen(i) * globBasis
            End If
            globBasis *= 128
        Next
        Return Zahl
    End Function

    ''' <summary>
    ''' Formats each byte as two upper-case hex digits followed by a space, e.g. {&amp;H90, 5} gives
    ''' "90 05 ".
    ''' </summary>
    Private Function BytesToString(ByVal Bytes() As Byte) As String
        Dim sBytes As String
        Dim s As String = ""
        Dim i As Short
        For i = 0 To CShort(UBound(Bytes))
            sBytes = Hex(Bytes(i))
            If Len(sBytes) = 1 Then sBytes = "0" & sBytes
            s += sBytes & " "
        Next i
        Return s
    End Function
    ''' <summary>
    ''' Parses space-separated hex pieces back into bytes, one byte per piece. A piece whose value
    ''' does not fit a byte makes CByte throw, which leaves that byte at 0.
    ''' </summary>
    Private Function StringToBytes(ByVal DatenString As String) As Byte()


        Dim sDaten() As String = Split(DatenString, " ")
        Dim Daten() As Byte
        Dim i As Short
        Dim l As Short = CShort(UBound(sDaten))
        ReDim Daten(l)
        For i = 0 To l
            Try
                Daten(i) = CByte(Val("&h" & sDaten(i)))
            Catch ex As Exception

            End Try
        Next
        Return Daten
    End Function
    ''' <summary>
    ''' Copies Bytes into ZielBytes from iStartPos and returns the number of bytes copied. ZielBytes
    ''' is not resized, so it must already be long enough.
    ''' </summary>
    Private Function AddToByteArray(ByRef ZielBytes() As Byte, ByVal Bytes() As Byte, _
                                   ByVal iStartPos As Integer) As Integer
        Dim i As Integer

        Dim ub As Integer = UBound(Bytes)

        For i = 0 To ub
            ZielBytes(iStartPos + i) = Bytes(i)
        Next

        Return ub + 1

    End Function

#End Region

#Region "Öffentliche Leseigenschaften"

    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '******************* Öffentliche Leseigenschaften Beginn *****************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    Public ReadOnly Property Format() As Short
        Get
            ' Read from header byte 9 on load; SetMidiDefaults sets 0.
            Return tMidi.Format
        End Get
    End Property
    ''' <summary>
    ''' Ticks per quarter note. Setting it does not recompute TicksPerSecond or TicksPerTakt; those
    ''' change only on the next tempo or time-signature event.
    ''' </summary>
    Public Property PPQN() As Short
        Get
            Return tMidi.PPQN
        End Get
        Set(ByVal Value As Short)
            tMidi.PPQN = Value
        End Set
    End Property

    Public ReadOnly Property Tracks() As Short
        Get
            ' Length of the track array; after a format 1 file is loaded, the emptied merged
            ' tracks still count.
            Return CShort(UBound(tMidi.Track) + 1S)
        End Get
    End Property
    ''' <summary>
    ''' Returns the list object itself, so changes made through it change the song directly.
    ''' </summary>
    Default Public ReadOnly Property Track(ByVal iNr As Short) As List(Of MidiElementeType)
        Get
            Return tMidi.Track(iNr)
        End Get
    End Property

    ''' <summary>
    ''' Builds a German text report of the header, tempo, time signature, key and the texts
    ''' collected while loading.
    ''' </summary>
    Public ReadOnly Property PropertyString() As String
        Get
            Dim sBuild As New System.Text.StringBuilder
            sBuild.AppendLine("-Technische Details")
            sBuild.Append("  Format: " & tMidi.Format.ToString)
            Select Case tMidi.Format
                Case 0
                    sBuild.Append(" (single track)")
                Case 1
                    sBuild.Append(" (multi track - simultaneously)")
                Case 2
                    sBuild.Append(" (multi track - single tracks)")
            End Select
            sBuild.AppendLine("   -   PPQN: " & tMidi.PPQN.ToString & " (Ticks pro Viertelnote)")
            sBuild.AppendLine("  Tracks: " & CStr(Tracks))
            sBuild.AppendLine()

            sBuild.AppendLine("-Musikalische Details (laut MidiFile-Informationen)")
            sBuild.AppendLine("  Metrum: " & Metrum.ToString)
            sBuild.AppendLine("  Takt: " & TaktArt)
            sBuild.AppendLine("  Tonart: " & TonArt)
            sBuild.AppendLine()

            sBuild.AppendLine("-Copyright: " & tMidi.CopyRight & vbCrLf)
            sBuild.AppendLine("-Weitere Texte:")
            sBuild.AppendLine(tMidi.Text & vbCrLf)
            sBuild.AppendLine(tMidi.RestText)

            Return sBuild.ToString
        End Get
    End Property

    ''' <summary>
    ''' Tempo in beats per minute: 60 divided by the seconds per quarter, scaled by BeatsPerTakt
    ''' over TaktZaehler. Example: 6/8 loaded through GetTaktArt(6, 3, 24, 8) sets BeatsPerTakt to
    ''' 3, so 500000 microseconds gives 120 × 3 / 6 = 60.
    ''' </summary>
    Public ReadOnly Property Metrum() As Integer
        Get
            Dim lMetrum As Long
            lMetrum = CLng(60 / (tMidi.MSproQN / 1000000))
            lMetrum = CLng(lMetrum * (tMidi.BeatsPerTakt / tMidi.TaktZaehler))
            Return CInt(lMetrum)
        End Get
    End Property
    ''' <summary>
    ''' For the defaults this gives "4/4 in 4".
    ''' </summary>
    Public ReadOnly Property TaktArt() As String
        Get
            TaktArt = CStr(tMidi.TaktZaehler) & "/" _
                        & CStr(tMidi.TaktNenner) & " in " _
                        & CStr(tMidi.BeatsPerTakt)

        End Get
    End Property
    Public ReadOnly Property TonArt() As String
        Get
            Dim Tonarten() As String = {"C-Dur", "G-Dur", "D-Dur", _
                                        "A-Dur", "E-Dur", "H-Dur", _
                                        "Fis-Dur", "Cis-Dur", "F-Dur", _
                                        "B-Dur", "Es-Dur", "As-Dur", _
                                        "Des-Dur", "Ges-Dur", "Ces-Dur", _
                                        "a-Moll", "e-Moll", "h-Moll", _
                                        "fis-Moll", "cis-Moll", "gis-Moll", _
                                        "dis-Moll", "ais-Moll", "d-Moll", _
                                        "g-Moll", "c-Moll", "f-Moll", _
                                        "b-Moll", "es-Moll", "as-Moll"}

            ' Values outside 0 to 29 give the fallback text.
            If tMidi.Tonart < 0 Or tMidi.Tonart > UBound(Tonarten) Then
                Return "(unbekannt)"
            End If
            Return Tonarten(tMidi.Tonart)


        End Get
    End Property
    Public ReadOnly Property HasCopyright() As Boolean
        Get
            Return tMidi.CopyRight <> ""
        End Get
    End Property

#End Region

#Region "Hilf- und Event-Funktionen & Konstanten"

#Region "Hilfsfunktionen"

    ''' <summary>
    ''' For a channel status byte from &amp;H80 to &amp;HEF, adds 16 times Spur to the low nibble;
    ''' e.g. &amp;H93 with Spur 2 gives 32 + 3 = 35. Any other status gives -1 whatever Spur is.
    ''' </summary>
    Private Shared Function GetChannel(ByVal StatusByte As Short, Optional ByVal Spur As Short = 0) As Short
        Dim iKanal As Short = 16S * Spur
        With StatusByte
            Select Case StatusByte
                Case 128S To 143S 'Note off
                    iKanal += StatusByte - 128S
                Case 144S To 159S         'Note on
                    iKanal += StatusByte - 144S
                Case 160S To 175S
                    iKanal += StatusByte - 160S
                Case 176S To 191S
                    iKanal += StatusByte - 176S
                Case 192S To 207S
                    iKanal += StatusByte - 192S
                Case 208S To 223S
                    iKanal += StatusByte - 208S
                Case 224S To 239S
                    iKanal += StatusByte - 224S
                Case Else
                    iKanal = -1S
            End Select
            Return iKanal
        End With
    End Function
    ''' <summary>
    ''' Returns a label with a one-based, two-digit channel for channel messages, e.g. &amp;H93
    ''' gives "[04] Note on". System, real-time and meta statuses keep the " - " prefix because
    ''' their iKanal values are negative, and unlisted statuses give " - " alone.
    ''' </summary>
    Private Function GetMessageType(ByVal StatusByte As Short) As String
        'Liefert Message-Type des Status-Bytes mit Kanalangabe
        Dim iKanal As Short = -9S
        Dim sTemp As String = ""

        Dim sKanal As String = " - "
        With StatusByte

            Select Case StatusByte
                Case 128S To 143S 'Note off
                    iKanal = StatusByte - 128S
                    sTemp = "Note off"

                Case 144S To 159S
                    iKanal = StatusByte - 144S
                    sTemp = "Note on"

                Case 160S To 175S
                    iKanal = StatusByte - 160S
                    sTemp = "Polyphon Pressure"

                Case 176S To 191S
                    iKanal = StatusByte - 176S
                    sTemp = "Control Change"

                Case 192S To 207S
                    iKanal = StatusByte - 192S
                    sTemp = "Instrument"

                Case 208S To 223S
                    iKanal = StatusByte - 208S
                    sTemp = "Channel Pressure"

                Case 224S To 239S
                    iKanal = StatusByte - 224S
                    sTemp = "Pitch Bend"

                Case 240S
                    iKanal = -1S
                    sTemp = "System Exclusive"
                Case 241S
                    iKanal = -2S
                    sTemp = "MIDI Time Code"
                Case 242S
                    iKanal = -2S
                    sTemp = "Song Position Pointer"
                Case 243S
                    iKanal = -2S
                    sTemp = "Song Select"
                Case 246S
                    iKanal = -2S
                    sTemp = "Tune Request"
                Case 245S
                    iKanal = -2S
                    sTemp = "Song Select"
                Case 248S       'Ziemlich häufigeEVENTS
                    iKanal = -3S
                    sTemp = "-Timing Clock"
                Case 250S
                    iKanal = -3S
                    sTemp = "-Start"
                Case 251S
                    iKanal = -3S
                    sTemp = "-Continue"
                Case 252S
                    iKanal = -3S
                    sTemp = "-Stop"
                Case 254S 'Meistens letztes Event vor Versiegen des Datenstroms
                    iKanal = -3S
                    sTemp = "-Activ Sensing"

                Case 255S
                    iKanal = -4S
                    sTemp = "META-EVENT"
            End Select

            If iKanal >= 0 And iKanal < 9S Then
                sKanal = "[0" & CStr(iKanal + 1S) & "] "
            ElseIf iKanal >= 9S And iKanal <= 15S Then
                sKanal = "[" & CStr(iKanal + 1S) & "] "
            End If

            Return sKanal & sTemp
        End With

    End Function
    ''' <summary>
    ''' Name of a meta event type byte, empty for types not listed.
    ''' </summary>
    Private Function GetMetaEvent(ByVal EventByte As Short) As String
        'Liefert von MetaEvent
        Dim sMetaEvent As String = ""
        Select Case EventByte

            Case 0
                sMetaEvent = "Sequence Number"
            Case 1
                sMetaEvent = "Text"
            Case 2
                sMetaEvent = "Copyright"
            Case 3
                sMetaEvent = "Track Name"
            Case 4
                sMetaEvent = "Instrument Name"
            Case 5
                sMetaEvent = "Silbe"
            Case 6
                sMetaEvent = "Marker"
            Case 7
                sMetaEvent = "Cue Point"
            Case 8
                sMetaEvent = "Program Name"
            Case 9
                sMetaEvent = "Device"
            Case 47S
                sMetaEvent = "End of Track"
            Case 81S
                sMetaEvent = "Tempo"
            Case 84S
                sMetaEvent = "SMPTE Offset"
            Case 88S
                sMetaEvent = "Taktart"
            Case 89S
                sMetaEvent = "Tonart"
            Case 127S
                sMetaEvent = "Proproetary Event"
        End Select
        Return sMetaEvent

    End Function
    ''' <summary>
    ''' Name of an MMC command byte, empty for others.
    ''' </summary>
    Private Function GetMMCComand(ByVal Byte5 As Short) As String
        Dim sTemp As String = ""
        Select Case Byte5
            Case 1S
                sTemp = "Stop"
            Case 2S
                sTemp = "Play "
            Case 3S
                sTemp = "Deferred Play "
            Case 4S
                sTemp = "Fast Forward "
            Case 5S
                sTemp = "Rewind "
            Case 6S
                sTemp = "Record Strobe (Punch In) "
            Case 7S
                sTemp = "Record Exit (Punch out) "
            Case 8S
                sTemp = "Record Ready (Record Pause)"
            Case 9S
                sTemp = "Pause"
            Case 10S
                sTemp = "Eject"
            Case 11S
                sTemp = "Chase "
            Case 15S
                sTemp = "MMC Reset"
            Case 64S
                sTemp = "Write ... "
            Case 66S
                sTemp = "Read (Location ...)"
            Case 68S
                sTemp = "Locate/Go to"
            Case 71S
                sTemp = "Shuttle"
            Case 77S
                sTemp = "Record-Status"

        End Select
        Return sTemp
    End Function
    ''' <summary>
    ''' Puts the controller number in front of its range group, e.g. 7 gives "7 : Regler (MSB)";
    ''' values outside 0 to 127 get no group.
    ''' </summary>
    Private Function GetController(ByVal Data1 As Short) As String
        Dim sTemp As String = ""
        With Data1
            Select Case Data1
                Case 0S To 31S
                    sTemp = "Regler (MSB)"
                Case 32S To 63S
                    sTemp = "Regler (LSB)"
                Case 64S To 79S
                    sTemp = "Schalter"
                Case 80S To 95S
                    sTemp = "Effekt Modulat"
                Case 96S To 120S
                    sTemp = "diverse"
                Case 121S To 127S
                    sTemp = "Channel Mode Message"
            End Select
        End With
        Return Data1.ToString & " : " & sTemp

    End Function
    ''' <summary>
    ''' Besides returning the BPM text, stores the tempo and recomputes TicksPerSecond, which
    ''' changes how fast GetTicks counts. Example: PPQN 480 and 500000 microseconds give 480 × 2 =
    ''' 960 ticks per second and a return of "120" in 4/4.
    ''' </summary>
    Private Function GetTempo(ByVal NewTempo As Long) As String
        Dim lMetrum As Long
        lMetrum = CLng(60 / (NewTempo / 1000000))
        tMidi.MSproQN = CInt(NewTempo) 'Mikrosekunden pro Viertelnote
        tMidi.TicksPerSecond = CInt(tMidi.PPQN * (1000000 / NewTempo))
        lMetrum = CLng(lMetrum * (tMidi.BeatsPerTakt / tMidi.TaktZaehler))
        Return lMetrum.ToString
    End Function
    ''' <summary>
    ''' dd is the power of two of the denominator, cc the clocks per metronome click and bb the 32nd
    ''' notes per quarter. Example 4/4 with cc 24 and bb 8: iNenner is 4, lTicksPtt = 4 × 1 × 24 =
    ''' 96 and iScala = 96 / 24 = 4. TicksPerTakt becomes PPQN × 4, which is 4096 at PPQN 1024.
    ''' </summary>
    Private Function GetTaktArt(ByVal nn As Short, ByVal dd As Short, _
                               ByVal cc As Short, ByVal bb As Short) As Short
        'Gibt 32tel pro Quaterln zurück
        Dim iScala As Short

        Dim lTicksPtt As Integer
        Dim iNenner As Short
        ' Choose is one-based, so dd 0 selects 1 and dd 3 selects 8.
        iNenner = CShort(Choose(dd + 1, 1, 2, 4, 8, 16, 32, 64, 128))
        lTicksPtt = CInt(nn * (4 / iNenner) * (3 * bb))
        iScala = CShort(lTicksPtt / cc)
        tMidi.TicksPerTakt = CInt(tMidi.PPQN * (4 * (nn / iNenner)))
        tMidi.TaktNenner = iNenner
        tMidi.TaktZaehler = nn
        tMidi.BeatsPerTakt = iScala
        Return iScala

    End Function
    ''' <summary>
    ''' sf arrives as the unsigned byte of the signed count of sharps or flats. Flats, bytes 249 to
    ''' 255, map to 14 down to 8; e.g. 255 (one flat) gives 256 - 255 + 7 = 8, "F-Dur". Sharps 0 to
    ''' 7 stay as they are. Minor adds 15, so 0 in minor gives 15, "a-Moll".
    ''' </summary>
    Private Function GetTonArt(ByVal sf As Short, ByVal mi As Short) As Short
        '0- 7 Dur
        '8-15 Moll

        Dim iTone As Short
        '247=-9 4=+4 254=-2

        iTone = sf
        If sf > CShort(128 + 120) Then iTone = CShort(256S - sf + 7S)
        If mi = 1 Then iTone += 15S


        tMidi.Tonart = iTone

        Return iTone

    End Function

#End Region

    ''' <summary>
    ''' Raises one Ton_Out with fixed values.
    ''' </summary>
    Public Sub [Test]()
        RaiseEvent Ton_Out(3, 3, 4)

    End Sub
#End Region

#Region "Öffentliche Aktivität"

#Region "Daten aus MidiFiles laden,schreiben und konvertieren"

    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '******************* Öffentliche Aktivitäten von MidiFiles  **************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    Public Sub Load(ByVal data() As Byte)
        ' Keeps a reference to the array and parses it into tMidi, replacing all previous tracks.
        b_RohData = data
        ReadMidiToStruct()
    End Sub
    ''' <summary>
    ''' Reads the whole file into memory with one Read call, then parses it.
    ''' </summary>
    Public Sub Load(ByVal Pfad As String)
        Dim FI As New IO.FileInfo(Pfad)
        Dim FS As IO.FileStream

        FS = FI.OpenRead
        Dim lLen As Integer = CInt(FS.Length)
        Dim uData(lLen - 1) As Byte
        FS.Read(uData, 0, lLen)
        FS.Close()
        Load(uData)


    End Sub

    ''' <summary>
    ''' Writes all tracks to the path, adding ".mid" when the path does not already end that way in
    ''' any letter case; an existing file is overwritten.
    ''' </summary>
    Public Sub Save(ByVal Pfad As String)
        If Pfad.EndsWith(".mid", StringComparison.CurrentCultureIgnoreCase) = False Then Pfad += ".mid"
        Dim BytesNeu() As Byte = StructToMidiBytes(0, -1)

        Dim FS As IO.FileStream = New IO.FileStream(Pfad, IO.FileMode.Create)
        FS.Write(BytesNeu, 0, BytesNeu.Length)
        FS.Close()

    End Sub
    ''' <summary>
    ''' Reads a variable-length value at the cursor and advances past it, decoding the same way as
    ''' VarlenToInt32. If the data ends, or no byte below &amp;H80 comes within four bytes, iBytes
    ''' stays 0: the result is 0 and the cursor does not move.
    ''' </summary>
    Private Function GetNextVarLen() As Integer
        Dim lLaenge As Integer = 0
        Dim iBytes As Short = 0
        Dim lBasis As Integer = 1
        Dim iPos As Short = 0
        Do
            If i_RohBytePos + iPos >= b_RohData.Length Then Exit Do
            If b_RohData(i_RohBytePos + iPos) < &H80 Then
                iBytes = iPos + 1S
                Exit Do
            End If
            iPos += 1S
        Loop While iPos <= 3S

        For iPos = iBytes - 1S To 0 Step -1S
            Dim d As Short
            d = b_RohData(i_RohBytePos + iPos)
            If iPos < iBytes - 1S Then d -= 128S
            lLaenge += d * lBasis
            lBasis *= 128
        Next
        i_RohBytePos = i_RohBytePos + iBytes
        Return lLaenge
    End Function
    ''' <summary>
    ''' Returns -1 for lengths above Short.MaxValue - 2, which GetNextMidiEvent treats as a failed
    ''' read.
    ''' </summary>
    Private Function GetNextDataLen() As Short
        Dim lLaenge As Integer = GetNextVarLen()
        If lLaenge > Short.MaxValue - 2S Then Return -1S
        Return CShort(lLaenge)
    End Function

    ''' <summary>
    ''' Reads the 14-byte header chunk and returns the format, or -1 when the header is missing or
    ''' too short. The chunk length bytes 4 to 7 are not read.
    ''' </summary>
    Private Function ReadMidiHeader() As Short
        Dim sTemp As String

        If b_RohData Is Nothing OrElse b_RohData.Length < 14 Then Return -1

        'Header checken
        sTemp = Chr(b_RohData(0)) & Chr(b_RohData(1)) & _
                Chr(b_RohData(2)) & Chr(b_RohData(3))

        If sTemp.ToLower <> "mthd" Then Return -1

        'Format einlesen
        tMidi.Format = b_RohData(9)

        'Anzahl Tracks einlesen
        If b_RohData(10) > 127 Then Return -1
        ' A high byte above 127 was rejected above, so the count fits a Short; a count of 0 gives
        ' an empty track array.
        Dim iTrackAnzahl As Short = CShort(BytesToInt16(b_RohData(10), b_RohData(11)))
        ReDim tMidi.Track(iTrackAnzahl - 1S)

        'Takteinstellung
        If b_RohData(12) > 127 Then

            'Wird übergangen
            b_RohData(12) = 4
            ' A set high bit means SMPTE timing, which is replaced by 4, 0, i.e. PPQN 1024 as in
            ' SetMidiDefaults. This writes into the array that was passed to Load.
            b_RohData(13) = 0

        End If
        tMidi.PPQN = CShort(BytesToInt32(0, 0, b_RohData(12), b_RohData(13)))

        ' Track chunks start right after the header.
        i_RohBytePos = 14S

        'Format zurückgeben
        Return tMidi.Format

    End Function
    ''' <summary>
    ''' Parses one track chunk body of iLen bytes from the cursor. Each pass reads a delta and an
    ''' event, lets tempo, time-signature, key and text meta events update tMidi, and appends every
    ''' event, meta included, with its delta. Reading stops at the chunk end, at the data end, or at
    ''' an event GetNextMidiEvent cannot read.
    ''' </summary>
    Private Sub ReadMidiTrack(ByVal TrackNr As Short, ByVal iLen As Integer)

        'Daten einlesen

        Dim lStartPos As Integer = i_RohBytePos
        Dim DaTi As Integer
        Dim Daten() As Byte

        'DaTi einlesen
        tMidi.Track(TrackNr) = New List(Of MidiElementeType)
        Do While (i_RohBytePos - lStartPos < iLen) AndAlso i_RohBytePos < b_RohData.Length



            DaTi = GetNextVarLen()
            If i_RohBytePos >= b_RohData.Length Then Exit Do
            Daten = GetNextMidiEvent()
            If Daten Is Nothing Then Exit Do

            'Daten auswerten

            Select Case CInt(Daten(0))
                Case &HFF  'Meta Event
                    Select Case CInt(Daten(1))
                        Case &H51  'Tempo

                            ' Tempo data is three bytes, big-endian; a shorter event is stored but
                            ' not applied.
                            If UBound(Daten) >= 4 Then GetTempo(BytesToInt32(0, Daten(2), Daten(3), Daten(4)))

                        Case &H58 'Taktart
                            '03 00      33 CC BB
                            ' 01 08    000CC0 30

                            If UBound(Daten) >= 5 Then
                                GetTaktArt(Daten(2), Daten(3), _
                                              Daten(4), Daten(5))
                            End If

                        Case &H59  'Tonart
                            ' Key events need the sf and mi bytes at indices 2 and 3.
                            If UBound(Daten) >= 3 Then GetTonArt(Daten(2), Daten(3))

                        Case &H1S   'Texte
                            ' Repeated texts are joined with line breaks.
                            AddText(tMidi.Text, GetText(Daten, 2S))

                        Case &H2S   'Copyright

                            AddText(tMidi.CopyRight, GetText(Daten, 2S))

                        Case &H3S To &H9S 'Restliche Texte

                            AddText(tMidi.RestText, GetText(Daten, 2S))

                    End Select
                Case &H80S To &H8FS 'Note off
                Case &H90S To &H9FS 'Note on
                    If Daten(2) = 0 Then

                    End If

                Case &HB0S To &HBFS 'Control Change


                Case &HC0S To &HCFS
                Case &HE0S To &HEFS


            End Select

            ' An event whose resolved status is 0, as with data bytes before any status byte, is
            ' not stored by AddMidiData.
            AddMidiData(TrackNr, DaTi, Daten, -1)


        Loop


    End Sub
    ''' <summary>
    ''' Resets, reads the header, then walks the chunks by their length fields, each track slot
    ''' taking the next chunk. A chunk that is not "MTrk" still uses up a slot and leaves it empty.
    ''' When fewer than 8 bytes remain, or a length's high byte is above 127, the slot stays empty
    ''' and the position does not advance, so every later slot stays empty too.
    ''' </summary>
    Private Sub ReadMidiToStruct()


        MusicReset()

        If ReadMidiHeader() = -1 Then Exit Sub
        Dim lBytePos As Integer = 14
        Dim sTemp As String
        Dim iLen As Integer
        'Die einzelnen Spuren einlesen
        Dim i As Short
        For i = 0 To CShort(UBound(tMidi.Track))
            tMidi.Track(i) = New List(Of MidiElementeType)
            If lBytePos > b_RohData.Length - 8 Then Continue For
            If b_RohData(lBytePos + 4S) > 127 Then Continue For

            sTemp = Chr(b_RohData(lBytePos)) & Chr(b_RohData(lBytePos + 1S)) & _
                    Chr(b_RohData(lBytePos + 2S)) & Chr(b_RohData(lBytePos + 3S))
            iLen = BytesToInt32(b_RohData(lBytePos + 4S), b_RohData(lBytePos + 5S), _
                           b_RohData(lBytePos + 6S), b_RohData(lBytePos + 7S))
            ' A length reaching past the end of the data is cut to what remains.
            If iLen > b_RohData.Length - lBytePos - 8 Then iLen = b_RohData.Length - lBytePos - 8

            If sTemp.ToLower = "mtrk" Then
                i_RohBytePos = lBytePos + 8S
                ReadMidiTrack(i, iLen)
                ' End of Track is dropped from the stored list; GetTrackBytes adds it back when
                ' saving.
                If tMidi.Track(i).Count > 0 Then EndOfTrackRemove(i)
            End If
            ' The next chunk starts after this one's 8-byte header and body.
            lBytePos += iLen + 8S

        Next

        'Spuren verschmelzen (wenn nötig)

        If tMidi.Format = 1 Then
            Dim ii As Short
            ' Format 1 tracks play together, so each is merged into track 0 by absolute time.
            ' A merged track is left empty.
            For ii = 1S To CShort(UBound(tMidi.Track))
                SpurenVerschmelzen(ii)

            Next

        End If


    End Sub

#End Region

#Region "Daten in Struktur Schreiben"

    ''' <summary>
    ''' The body starts at offset 8 so the chunk header can be written once its length is known.
    ''' Appends End of Track to the stored track if missing, so the track in memory keeps it after
    ''' saving. The buffer holds 100001 bytes.
    ''' </summary>
    Private Function GetTrackBytes(ByVal TrackNr As Short) As Byte()
        Dim BytesTrack(100000) As Byte
        Dim i As Integer

        Dim iBytePos As Integer = 8
        Dim xEle As MidiElementeType
        Dim TrackLen() As Byte
        Dim iLen As Integer

        EndOfTrackAdd(TrackNr)

        For i = 0 To tMidi.Track(TrackNr).Count - 1
            xEle = tMidi.Track(TrackNr).Item(i)
            ' Each event is written as its delta in variable-length form followed by its bytes
            ' with any length field restored; every event is written with its own status byte.
            iLen = AddToByteArray(BytesTrack, Int32ToVarlen(xEle.DeltaTime), _
                                  iBytePos)

            iBytePos += iLen
            iLen = AddToByteArray(BytesTrack, GetMidiDataWithLen(xEle.Data), _
                                  iBytePos)
            iBytePos += iLen
        Next

        TrackLen = {CByte(&H4DS), CByte(&H54S), CByte(&H72S), CByte(&H6BS), _
                 CByte(0S), CByte(0S), CByte(0S), CByte(0S)}
        ' The chunk length excludes the 8 header bytes; e.g. a body ending at position 20 gives a
        ' length of 12.
        Int32ToBytes(iBytePos - 8S, TrackLen(4), TrackLen(5), TrackLen(6), TrackLen(7))

        iLen = AddToByteArray(BytesTrack, TrackLen, 0)
        ' Trims the buffer to the bytes written.
        ReDim Preserve BytesTrack(iBytePos - 1S)
        Return BytesTrack

    End Function

    ''' <summary>
    ''' Builds the file: a 14-byte MThd header with length 6, format, track count and PPQN, followed
    ''' by one MTrk chunk per track from VonTrack to BisTrack, where -1 means up to the last track.
    ''' The count in the header covers the whole track array, whatever range is written. The buffer
    ''' holds 500001 bytes.
    ''' </summary>
    Private Function StructToMidiBytes(Optional ByVal VonTrack As Short = 0, Optional ByVal BisTrack As Short = -1) As Byte()
        If BisTrack = -1 Then BisTrack = CShort(UBound(tMidi.Track))
        Dim MidiBytes(500000) As Byte
        Dim iLen As Integer
        MidiBytes(0) = &H4DS 'M
        MidiBytes(1) = &H54S 'T
        MidiBytes(2) = &H68S 'h
        MidiBytes(3) = &H64S 'd
        MidiBytes(7) = 6S

        MidiBytes(9) = CByte(tMidi.Format)
        ' Only the low byte of the track count is written, so CByte limits it to 255; byte 10
        ' stays 0.
        MidiBytes(11) = CByte(UBound(tMidi.Track) + 1)

        ' PPQN goes big-endian into bytes 12 and 13.
        Int16ToBytes(tMidi.PPQN, MidiBytes(12), MidiBytes(13))

        Dim iBytePos As Integer = 14S
        Dim i As Short
        For i = VonTrack To BisTrack
            ' A track emptied by merging still gets a chunk holding only End of Track, since
            ' GetTrackBytes appends it.
            iLen = AddToByteArray(MidiBytes, GetTrackBytes(i), iBytePos)
            iBytePos += iLen

        Next
        ReDim Preserve MidiBytes(iBytePos - 1S)
        Return MidiBytes

    End Function

#End Region

    ''' <summary>
    ''' Reads one event at the cursor and returns it as MidiElementeType stores it: status byte,
    ''' meta type byte, then data bytes, without any length field. Example: FF 51 03 07 A1 20 gives
    ''' FF 51 07 A1 20, and FF 2F 00 gives FF 2F. Returns Nothing when the length is invalid or runs
    ''' past the data.
    ''' </summary>
    Private Function GetNextMidiEvent() As Byte()
        Dim NextMidiEvent() As Byte

        Dim iLen As Short
        Dim iStartByte As Integer
        Dim iDataLen As Short
        Dim iPos As Integer = i_RohBytePos
        Dim iStartDatenLen As Short = 1S

        iDataLen = 2S
        ' Starts with room for a status byte and two data bytes, the common case; other sizes are
        ' resized below.
        ReDim NextMidiEvent(iDataLen)
        NextMidiEvent(0) = b_RohData(iPos)

        ' Static keeps the last status byte between calls on this instance, so events that use
        ' running status reuse it.
        Static bLaufStatus As Byte 'Falls der Code mit dem Status Byte auf laufenden befehl hinweist
        ' A status byte is consumed. A data byte is left at the cursor because it belongs to this
        ' event; e.g. after 90 3C 64, the bytes 3E 64 read as 90 3E 64.
        If NextMidiEvent(0) >= &H80S Then
            bLaufStatus = NextMidiEvent(0)

            i_RohBytePos = iPos + 1S
        Else
            NextMidiEvent(0S) = bLaufStatus
        End If

        ' Decides how many data bytes follow: one for program change, channel pressure and some
        ' system messages, none for real-time messages, a read length for SysEx and meta, and two
        ' otherwise.
        Select Case NextMidiEvent(0)
            Case &HC0S To &HCFS
                iDataLen = 1S

            Case &HD0S To &HDFS
                iDataLen = 1S

            Case &HF0S 'Variable Length bis Message-Ende ermitteln

                iDataLen = GetNextDataLen()

            Case &HF1S
                iDataLen = 1S

            Case &HF3S To &HF6S

                iDataLen = 1S

            Case &HF8S To &HFES

                iDataLen = 0S
            Case &HFFS 'METAEvent

                If iPos + 1S >= b_RohData.Length Then Return Nothing
                NextMidiEvent(1S) = b_RohData(iPos + 1S)
                ' Meta data is placed after the status and type bytes, from index 2.
                iStartDatenLen = 2S
                i_RohBytePos = i_RohBytePos + 1S
                iDataLen = GetNextDataLen()

            Case Else
                iDataLen = 2S

        End Select

        ' Rejects negative lengths and lengths past the end of the data before anything is copied.
        If iDataLen < 0S OrElse iDataLen > b_RohData.Length - i_RohBytePos Then Return Nothing

        ' The last index is the data count minus 1 plus the leading bytes. A meta event with 3
        ' data bytes gives index 4, five bytes in all; 0 data bytes with start index 1 give a
        ' one-byte array.
        iLen = CShort(iDataLen - 1S + iStartDatenLen)
        If iLen <> 2S Then
            ReDim Preserve NextMidiEvent(iLen)
        End If
        For iStartByte = 0 To iDataLen - 1
            NextMidiEvent(iStartByte + iStartDatenLen) = b_RohData(i_RohBytePos + iStartByte)
        Next


        i_RohBytePos = i_RohBytePos + iDataLen

        'Ergebnis wird hochgereicht

        Return NextMidiEvent

    End Function
    ''' <summary>
    ''' Appends at the end when Position is -1 and otherwise inserts at that index; an element whose
    ''' first byte is 0 is skipped. The channel comes from the status byte with track 0.
    ''' </summary>
    Private Sub AddMidiData(ByVal TrackNr As Short, ByVal DeltaTime As Integer, _
                            ByVal Bytes() As Byte, Optional ByVal Position As Integer = -1)

        If Bytes(0) > 0 Then
            Dim ele As MidiElementeType = New MidiElementeType(DeltaTime, Bytes)
            If Position = -1 Then
                tMidi.Track(TrackNr).Add(ele)
            Else
                tMidi.Track(TrackNr).Insert(Position, ele)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Takes the bytes as space-separated hex, e.g. "90 3C 64", parses them with StringToBytes and
    ''' appends them.
    ''' </summary>
    Private Sub AddMidiData(ByVal TrackNr As Short, ByVal DeltaTime As Integer, _
                           ByVal sHex As String)

        AddMidiData(TrackNr, DeltaTime, StringToBytes(sHex), -1)

    End Sub
    ''' <summary>
    ''' Joins texts with a line break, adding none when the target is still empty.
    ''' </summary>
    Private Sub AddText(ByRef sText As String, ByVal sAdd As String)
        If sText <> "" Then sText &= vbCrLf
        sText &= sAdd

    End Sub

#End Region

#Region "Öffentliche Aktivitäten von Midi-Ereignissen"

#Region "Abspiel-Eingenschaften (Konstanten und Funktionen)"
    ''' <summary>
    ''' Raised by MusicPlay for each element it reaches, with the stored bytes and channel; meta and
    ''' SysEx bytes arrive without their length field.
    ''' </summary>
    Public Delegate Sub Midi_OutEventHandler(ByVal bytes() As Byte, ByVal kanal As Short)
    Public Event Midi_Out As Midi_OutEventHandler
    ''' <summary>
    ''' Raised for note on and note off; note off arrives with velocity 0, as does a note on stored
    ''' with velocity 0.
    ''' </summary>
    Public Delegate Sub Ton_OutEventHandler(ByVal note As Short, ByVal velo As Short, ByVal kanal As Short)
    Public Event Ton_Out As Ton_OutEventHandler
#End Region

#Region "Aktivitäten"

    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '******************* Öffentliche Aktivitäten von MidiEvents **************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************

    Public Property IsPlaying() As Boolean
        Get
            ' Setting True when not playing runs MusicPlay on track 0, which returns only after
            ' playback ends or is stopped; setting False makes a running MusicPlay leave at its
            ' next check.
            Return tMidi.IsPlaying
        End Get
        Set(ByVal Value As Boolean)
            If Value And Not tMidi.IsPlaying Then MusicPlay() Else tMidi.IsPlaying = Value


        End Set
    End Property
    Public Property IsRecording() As Boolean
        Get
            Return tMidi.IsRecording
        End Get
        Set(ByVal Value As Boolean)
            ' Starting recording goes through MusicRecord on track 0, which clears that track.
            If Value = True And tMidi.IsRecording = False Then MusicRecord()
            tMidi.IsRecording = Value

        End Set
    End Property
    ''' <summary>
    ''' False for a track index beyond the array or for a slot that holds no list.
    ''' </summary>
    Public ReadOnly Property HasMusic(Optional ByVal TrackNr As Short = 0) As Boolean
        Get
            If UBound(tMidi.Track) < TrackNr Then Return False
            If tMidi.Track(TrackNr) Is Nothing Then Return False
            Return tMidi.Track(TrackNr).Count > 0

        End Get
    End Property

    ''' <summary>
    ''' Works while playing because MusicPlay pumps messages, so a handler can call this; clearing
    ''' the flag makes the playback loop leave at its next check.
    ''' </summary>
    Public Sub MusicStop()
        IsRecording = False
        IsPlaying = False
        tMidi.AktTrack = 0
    End Sub
    ''' <summary>
    ''' Starts recording into the track by replacing it with an empty list and restarting the tick
    ''' clock, so the first recorded delta counts from here. The track array grows when TrackNr is
    ''' beyond it. Calling this while already recording only clears the flag, so it acts as a stop.
    ''' </summary>
    Public Sub MusicRecord(Optional ByVal TrackNr As Short = 0)

        Try
            If tMidi.IsRecording Then
                tMidi.IsRecording = False
                Throw New Exception("Music is allready recording")
            End If

            If TrackNr > UBound(tMidi.Track) Then ReDim Preserve tMidi.Track(TrackNr)

            tMidi.AktTrack = TrackNr
            tMidi.Track(TrackNr) = New List(Of MidiElementeType)

            GetTicks(True)
            tMidi.IsRecording = True

        Catch ex As Exception
            Exit Sub
        End Try


    End Sub
    ''' <summary>
    ''' Appends the bytes with a delta equal to the ticks since the previous recorded element or
    ''' since MusicRecord, then restarts the clock. Example: 0.25 s at 2048 ticks per second gives a
    ''' delta of 512. An exception ends the call quietly.
    ''' </summary>
    Public Sub RecordElement(ByVal bytes() As Byte, Optional ByVal kanal As Short = 0)

        Try
            Dim ele As MidiElementeType = New MidiElementeType(CInt(GetTicks), bytes, kanal)

            If tMidi.AktTrack > UBound(tMidi.Track) Then
                Throw New Exception("Track is out of index")

            End If
            tMidi.Track(tMidi.AktTrack).Add(ele)

            GetTicks(True)

        Catch ex As Exception
            Exit Sub
        End Try


    End Sub
    ''' <summary>
    ''' Plays one track on the calling thread. For each element it waits out the delta, raises
    ''' Midi_Out, raises Ton_Out for notes, and applies tempo events so later waits use the new
    ''' speed. Calling it while already playing only clears the flag, which stops the running loop.
    ''' </summary>
    Public Overridable Sub MusicPlay(Optional ByVal TrackNr As Short = 0)

        Dim i As Integer
        Dim ele As MidiElementeType

        Try
            If tMidi.IsPlaying Then
                tMidi.IsPlaying = False

                Throw New Exception("Music is allready playing")
            End If

            If TrackNr > UBound(tMidi.Track) Then Throw New Exception("Track is out of index")
            tMidi.AktTrack = TrackNr

            tMidi.IsRecording = False
            tMidi.IsPlaying = True
            For i = 0 To tMidi.Track(TrackNr).Count - 1
                ele = tMidi.Track(TrackNr).Item(i)

                'Wartet auf Zeit
                WarteAufDeltaTime(ele.DeltaTime)

                ' A handler or the pumped message loop may have stopped playback during the wait.
                If tMidi.IsPlaying = False Then Exit Sub

                RaiseEvent Midi_Out(ele.Data, ele.Kanal)

                Select Case ele.Data(0)

                    Case &H80 To &H8F
                        RaiseEvent Ton_Out(ele.Data(1), 0S, ele.Kanal)

                    Case &H90 To &H9F
                        RaiseEvent Ton_Out(ele.Data(1), ele.Data(2), ele.Kanal)

                    Case &HFF
                        ' Ein Tempowechsel gilt für die folgenden Pausen
                        If ele.Data(1) = &H51 AndAlso UBound(ele.Data) >= 4 Then GetTempo(BytesToInt32(0, ele.Data(2), ele.Data(3), ele.Data(4)))

                End Select

            Next
            ' Am Ende angekommen: die nächste Anfrage spielt wieder
            tMidi.IsPlaying = False

        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Returns the MIDI ticks elapsed since the last reset: performance counter counts divided by
    ''' the frequency and scaled by TicksPerSecond. Example: frequency 10,000,000 and 5,000,000
    ''' counts elapsed at 2048 ticks per second give 1024. The Static values live per instance;
    ''' Frequency is read once, and the first call sets the starting point.
    ''' </summary>
    Friend Function GetTicks(Optional ByVal reset As Boolean = False) As Double
        Dim tTimer As Decimal
        Static First As Decimal
        Static Frequency As Decimal

        ' Decimal variables are passed to Long ByRef parameters; VB converts the value and copies
        ' it back after the call.
        If Frequency = 0 Then QueryPerformanceFrequency(Frequency)
        QueryPerformanceCounter(tTimer)

        If First = 0 Or reset Then
            First = tTimer

        End If

        ' TicksPerSecond is read at this moment, so a tempo change also rescales time already
        ' elapsed since the last reset.
        Dim lTicks As Integer = CInt((tTimer - First) / Frequency * tMidi.TicksPerSecond)

        Return Math.Abs(lTicks)
    End Function
    ''' <summary>
    ''' Restarts the clock and waits until the given number of ticks has passed, pumping window
    ''' messages on each pass so the UI and event handlers keep running. It returns as soon as
    ''' playback is stopped; with 0 ticks the loop runs once.
    ''' </summary>
    Friend Overridable Sub WarteAufDeltaTime(ByVal Ticks As Integer)

        GetTicks(True) 'Zeitnehmung einschalten

        Do
            Application.DoEvents()
            If tMidi.IsPlaying = False Then Exit Sub

        Loop While GetTicks() < Ticks
    End Sub

#End Region

#End Region

End Class
