' Wraps the Windows multimedia MIDI API (winmm) for one input and one output device, whose handles
' are kept in shared fields. Outgoing messages are packed into a 32-bit short message, or sent as
' a long buffer through a prepared header. Incoming data arrives on a winmm callback that raises a
' shared event, and its handler decodes the bytes and passes them to the del_MidiIn delegate.
' Sysex input uses four 64-byte slices of a pinned byte array, described by a pinned header array;
' they are queued when SysexRecive is switched on and re-queued by the handler while it stays on.
' Opening either side first closes its previous handle, and every failing winmm call shows a
' message box with the driver's error text.
Option Explicit On 
Imports System.Runtime.InteropServices

Public Class CMidi

    '***************** In
    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInOpen", SetLastError:=True)>
    Public Shared Function midiInOpen(ByRef lphMidiIn As Integer, ByVal uDeviceID As Integer, ByVal dwCallback As MidiInProc_Delegate, ByVal dwInstance As Integer, ByVal dwFlags As Integer) As Integer
    End Function

    ''' <summary>
    ''' All handles cross the boundary as Integer values, and every winmm result is an MMRESULT
    ''' where 0 means success; the wrappers below test exactly that.
    ''' </summary>
    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInStart", SetLastError:=True)>
    Public Shared Function midiInStart(ByVal hMidiIn As Integer) As Integer
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInGetNumDevs", SetLastError:=True)>
    Public Shared Function midiInGetNumDevs() As Integer
    End Function

    ''' <summary>
    ''' The ANSI entry point is bound, which matches the ANSI-marshalled ByValTStr name field of
    ''' MidiInCaps.
    ''' </summary>
    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInGetDevCapsA", SetLastError:=True)>
    Public Shared Function midiInGetDevCaps(ByVal uDeviceID As Integer, ByRef lpCaps As MidiInCaps, ByVal uSize As Integer) As Integer
    End Function

    <DllImport("WINMM.DLL", ExactSpelling:=True, EntryPoint:="midiInPrepareHeader", SetLastError:=True)>
    Public Shared Function midiInPrepareHeader(ByVal hMidiIn As Integer, ByRef lpMidiInHdr As MIDIHDR, ByVal uSize As Integer) As Integer
    End Function

    <DllImport("WINMM.DLL", ExactSpelling:=True, EntryPoint:="midiInUnprepareHeader", SetLastError:=True)>
    Public Shared Function midiInUnprepareHeader(ByVal hMidiIn As Integer, ByRef lpMidiInHdr As MIDIHDR, ByVal uSize As Integer) As Integer
    End Function

    <DllImport("WINMM.DLL", ExactSpelling:=True, EntryPoint:="midiInAddBuffer", SetLastError:=True)>
    Public Shared Function midiInAddBuffer(ByVal hMidiIn As Integer, ByRef lpMidiInHdr As MIDIHDR, ByVal uSize As Integer) As Integer
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInReset", SetLastError:=True)>
    Public Shared Function midiInReset(ByVal hMidiIn As Integer) As Integer
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInStop", SetLastError:=True)>
    Public Shared Function midiInStop(ByVal hMidiIn As Integer) As Integer
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInClose", SetLastError:=True)>
    Public Shared Function midiInClose(ByVal hMidiIn As Integer) As Integer
    End Function

    ''' <summary>
    ''' With VBByRefStr, winmm writes the text into the existing characters of the passed string, so
    ''' callers must pre-size it to at least uSize.
    ''' </summary>
    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiInGetErrorTextA", SetLastError:=True)>
    Public Shared Function midiInGetErrorText(ByVal err As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpText As String, ByVal uSize As Integer) As Integer
    End Function


    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiStreamOpen", SetLastError:=True)>
    Public Shared Function midiStreamOpen(ByRef phms As Integer, ByRef puDeviceID As Integer, ByVal cMidi As Integer, ByVal dwCallback As Integer, ByVal dwInstance As Integer, ByVal fdwOpen As Integer) As Integer
        'int puDeviceID
        'int cMidi
        'DWORD dwCallback
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiStreamClose", SetLastError:=True)>
    Public Shared Function midiStreamClose(ByVal hms As Integer) As Integer
        'int hms
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiStreamOut", SetLastError:=True)>
    Public Shared Function midiStreamOut(ByVal hms As Integer, ByRef pmh As MIDIHDR, ByVal cbmh As Integer) As Integer
        'int hms
        'LPMIDIHDR pmh
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiStreamRestart", SetLastError:=True)>
    Public Shared Function midiStreamRestart(ByVal hms As Integer) As Integer
        'int hms
    End Function


    '******  OUT
    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutOpen", SetLastError:=True)>
    Public Shared Function MIDIOutOpen(ByRef lphMidiOut As Integer, ByVal uDeviceID As Integer, ByVal dwCallback As Integer, ByVal dwInstance As Integer, ByVal dwFlags As Integer) As Integer
        'int lphMidiOut
        'int uDeviceID
        'DWORD dwCallback
    End Function

    ''' <summary>
    ''' The name without ".dll" resolves to the same winmm library as the other declarations.
    ''' </summary>
    <DllImport("winmm", setLastError:=True, ExactSpelling:=True, EntryPoint:="midiOutGetNumDevs")>
    Public Shared Function midiOutGetNumDevs() As Integer
        'Return Anzahl Geräte
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutGetDevCapsA", SetLastError:=True)>
    Public Shared Function midiOutGetDevCaps(ByVal uDeviceID As Integer, ByRef lpCaps As MidiOutCaps, ByVal uSize As Integer) As Integer
        'int uDeviceId, LPMIDIOUTCAPS lpCaps, UINT uSize) As MMRESULT
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutPrepareHeader", SetLastError:=True)>
    Public Shared Function midiOutPrepareHeader(ByVal hMidiOut As Integer, ByRef lpMidiOutHdr As MIDIHDR, ByVal uSize As Integer) As Integer
        'int hMidiOut, LPMIDIHDR lpMidiOutHdr, UINT uSize) As MMRESULT
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutUnprepareHeader", SetLastError:=True)>
    Public Shared Function midiOutUnprepareHeader(ByVal hMidiOut As Integer, ByRef lpMidiOutHdr As MIDIHDR, ByVal uSize As Integer) As Integer
        'int hMidiOut, LPMIDIHDR lpMidiOutHdr, UINT uSize) As MMRESULT
    End Function


    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutShortMsg", SetLastError:=True)>
    Public Shared Function midiOutShortMsg(ByVal hMidiOut As Integer, ByVal dwMsg As Integer) As Integer
        'int hMidiOut, DWORD dwMsg) As MMRESULT
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutLongMsg", SetLastError:=True)>
    Public Shared Function midiOutLongMsg(ByVal hMidiOut As Integer, ByRef lpMidiOutHdr As MIDIHDR, ByVal uSize As Integer) As Integer
        'int hMidiOut, LPMIDIHDR lpMidiOutHdr, UINT uSize) As MMRESULT
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutClose", SetLastError:=True)>
    Public Shared Function midiOutClose(ByVal hMidiOut As Integer) As Integer
    End Function

    <DllImport("winmm.dll", ExactSpelling:=True, EntryPoint:="midiOutGetErrorTextA", SetLastError:=True)>
    Public Shared Function midiOutGetErrorText(ByVal err As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpText As String, ByVal uSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Holds seven Integer fields in default sequential layout, so Len and Marshal.SizeOf both give
    ''' 28 bytes, and that is the size every prepare, add, send and unprepare call passes.
    ''' </summary>
    Public Structure MIDIHDR
        Public lpData As Integer
        Public dwBufferLength As Integer
        Public dwBytesRecorded As Integer
        Public dwUser As Integer
        Public dwFlags As Integer
        Public lpNext As Integer
        Public Reserved As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure MidiOutCaps
        Public wMid As Short   'manufacturer ID
        Public wPid As Short   'product ID
        Public vDriverVersion As Integer   'gets decoded in a weird way - doesn't seem to be a nicely formed structure
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)>
        Public szPname As String   'product name
        Public wTechnology As Short   'midi hardware type (MIDICAPS_...)
        Public wVoices As Short   'voices (internal synth)
        Public wNotes As Short   'notes (internal synth)
        Public wChannelMask As Short   'Channels used (internal synth)
        Public dwSupport As Integer   'capability flags (MIDICAPS_...)
    End Structure

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Structure MidiInCaps
        ''' <summary>
        ''' With Pack:=1 and a 128-character ANSI name, Marshal.SizeOf gives 2+2+4+128 = 136 bytes,
        ''' which ListInDevs passes as the size.
        ''' </summary>
        Public wMid As Short
        Public wPid As Short
        Public vDriverVersion As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)>
        Public szPname As String   'product name
        'dwSupport present in MIDIINCAPSW only, not MIDIINCAPSA
    End Structure

    <Flags()>
    Public Enum InstrumenteEnum As Short
        ''' <summary>
        ''' Members count up from 0 by one each, so Violine is 40 and Okarina is 79; this number is
        ''' sent directly as the program-change byte by InstrumentSet.
        ''' </summary>
        Konzertflügel
        Klavier
        Flügel_Elektronisch
        Honkey_Tonk_Piano
        Rhodes_Piano
        Piano_Chorus_Effekt
        Cembalo
        Clavinet
        Celesta
        Glockenspiel
        Music_Box
        Vibraphon
        Marimba
        Xylophon
        Röhrenglockenspiel
        Hackbrett
        Hammondorgel
        Perkussionsorgel
        Rockorgel
        Kirchenorgel
        Zungenorgel
        Akkordeon
        Mundharmonika
        Tango_Akkordeon
        Gitarre_Nylon
        Gitarre_Stahl
        Jazzgitarre_Elektrisch
        Gitarre_Unverzerrt
        E_Gitarre_Gedämpft
        E_Gitarre_übersteuert
        E_Gitarre_Verzerrt
        Gitarrenflageolett
        Kontrabass_Gezupft
        E_Bass_Gezupft
        E_Bass_mit_Plektrum
        Bass_Bundlos
        Schlagbass_1
        Schlagbass_2
        Synthesizer_Bass_1
        Synthesizer_Bass_2
        Violine
        Bratsche
        Cello
        Kontrabass
        Streichertremolo
        Streicherpizzicatto
        Orchesterharfe
        Pauken
        Streicherensemble_1
        Streicherensemble_2
        Streicher_1_Synthesizer
        Streicher_2_Synthesizer
        Chor_Ahh_Singend
        Chor_Ohh_Singend
        Irina_Brochin
        Orchesterschlag
        Trompete
        Posaune
        Tuba
        Trompete_Gedämpft
        Französisches_Horn
        Bläsersatz
        Syntho_Blech_1
        Syntho_Blech_2
        Sopran_Saxophon
        Alt_Saxophon
        Tenor_Saxophon
        Bariton_Saxophon
        Oboe
        Englisch_Horn
        Fagott
        Klarinette
        Piccoloflöte
        Querflöte
        Blockflöte
        Panflöte
        Geblasene_Flasche
        Shakuhachi
        Pfiff
        Okarina
        ''' <summary>
        ''' Numbering resumes at 88, so the rest run 88 to 127 (Klangeffekte8), and the values 80 to
        ''' 87 have no member.
        ''' </summary>
        Synthesizer_Flächen = 88
        Synthesizer_Flächen2
        Synthesizer_Flächen3
        Synthesizer_Flächen4
        Synthesizer_Flächen5
        Synthesizer_Flächen6
        Synthesizer_Flächen7
        Synthesizer_Flächen8
        Synthesizer_Effekte
        Synthesizer_Effekte2
        Synthesizer_Effekte3
        Synthesizer_Effekte4
        Synthesizer_Effekte5
        Synthesizer_Effekte6
        Synthesizer_Effekte7
        Synthesizer_Effekte8
        Ethnisch
        Ethnisch2
        Ethnisch3
        Ethnisch4
        Ethnisch5
        Ethnisch6
        Ethnisch7
        Ethnisch8
        Perkussiv
        Perkussiv2
        Perkussiv3
        Perkussiv4
        Perkussiv5
        Perkussiv6
        Perkussiv7
        Perkussiv8
        Klangeffekte
        Klangeffekte2
        Klangeffekte3
        Klangeffekte4
        Klangeffekte5
        Klangeffekte6
        Klangeffekte7
        Klangeffekte8
    End Enum

    Public Enum GO As Short
        MODUS_STOP = 0
        ''' <summary>Nach einem Musiktext (Musiklink) wird gespielt</summary>
        MODUS_TUTOR = 1
    End Enum

    ''' <summary>Nachrichten an die Callback-Funktion von winmm</summary>
    Public Enum MidiInMsg
        ''' <summary>
        ''' These are the winmm callback message codes; the MOM_ values belong to output devices but
        ''' share this enum, and MidiRecived switches on all of them.
        ''' </summary>
        MIM_OPEN = &H3C1
        MIM_CLOSE = &H3C2
        MIM_DATA = &H3C3
        MIM_LONGDATA = &H3C4
        MIM_ERROR = &H3C5
        MIM_LONGERROR = &H3C6
        MOM_OPEN = &H3C7
        MOM_CLOSE = &H3C8
        MOM_DONE = &H3C9
        MIM_MOREDATA = &H3CC
    End Enum

    Public Delegate Sub MidiInProc_Delegate(ByVal hmIN As Integer, ByVal wMsg As Integer, ByVal dwInstance As Integer, ByVal dwParam1 As Integer, ByVal dwParam2 As Integer)
    ''' <summary>
    ''' Kept in a shared field so the delegate, and the native entry point winmm gets from it, stays
    ''' reachable for as long as the driver may call back.
    ''' </summary>
    Public Shared del_MidiInProc As New MidiInProc_Delegate(AddressOf MidiIN_Proc)

    Public Delegate Sub MidiIn_Delegate(ByVal bytes As Byte(), ByVal source As Short)
    ''' <summary>
    ''' MidiRecived invokes this for every decoded short message, so it must be assigned before
    ''' input is opened; invoking an unset delegate throws.
    ''' </summary>
    Public Shared del_MidiIn As MidiIn_Delegate
    Public Shared Event Midi_Recived(ByVal hmIN As Integer, ByVal wMsg As Integer, ByVal dwInstance As Integer, ByVal dwParam1 As Integer, ByVal dwParam2 As Integer)
    ''' <summary>
    ''' The 1024-byte buffer backs the sysex input slices: AddBuffer gives slice n the address base
    ''' + 64*n, so four buffers use bytes 0 to 255.
    ''' </summary>
    Public Shared DatenBytes(1023) As Byte
    ''' <summary>
    ''' Pinning fixes the array's address, so the raw addresses written into the lpData fields stay
    ''' valid while the driver fills them.
    ''' </summary>
    Public Shared gchData As GCHandle = GCHandle.Alloc(DatenBytes, GCHandleType.Pinned)

    Private Structure SysexPropertysType
        ''' <summary>
        ''' Zeigt an, ob Sysex Bytes abgewartet werden sollen
        ''' </summary>
        Public SysexInAktiv As Boolean
    End Structure

    ''' <summary>
    ''' Read by MidiRecived to decide whether a returned sysex buffer is queued again, and changed
    ''' only through the SysexRecive property.
    ''' </summary>
    Private Shared tSysex As SysexPropertysType

    ''' <summary>
    ''' A value of 0 means "not open"; MidiInAktiv tests this, and midiInClose resets it only after
    ''' a successful close.
    ''' </summary>
    Private Shared MidiInHandle As Integer
    Private Shared MidiOutHandle As Integer

    ''' <summary>
    ''' Set by ListOutDevs when the mapper (device -1) answers; MIDIOutOpen then shifts the selected
    ''' list index down by one.
    ''' </summary>
    Private Shared MidiMapper As Boolean

    Private Shared DevI() As MidiInCaps
    ''' <summary>
    ''' Sixteen headers exist, but SysexInStart and SysexInStop use only indices 0 to 3.
    ''' </summary>
    Public Shared tMidiHdr(15) As MIDIHDR
    ''' <summary>
    ''' Der Treiber behält die Adressen der Header, bis er die Puffer zurückgibt; deshalb bleibt das
    ''' Array wie DatenBytes für die Laufzeit des Programms festgehalten.
    ''' </summary>
    Public Shared gchHdr As GCHandle = GCHandle.Alloc(tMidiHdr, GCHandleType.Pinned)

    ''' <summary>
    ''' Input is closed through the wrapper, so sysex buffers are reset and unprepared first; each
    ''' close does nothing harmful when its side is not open.
    ''' </summary>
    Public Shared Sub MidiClose()
        midiInClose()
        midiOutClose()
    End Sub


#Region "MidiIn"

    '''<summary>Ist MidiIn geöffnet?</summary>
    Public Shared ReadOnly Property MidiInAktiv() As Boolean
        Get
            Return MidiInHandle <> 0
        End Get
    End Property

    '''<summary>Fülle eine Combobox mit vorhandenen Midi-In-Geräte-Namen</summary>
    Public Shared Sub ListInDevs(ByVal c As ToolStripComboBox)
        Dim NumDevs As Short  'Anzahl der Geräte
        Dim i As Short        'Index, um Geräte anzusprechen
        Dim m As MidiInCaps   'Struct, das die Werte aufnimmt
        Dim ms As Short       'Größe des MidiInCaps-Structures in Byte

        ' Marshal.SizeOf of the packed MidiInCaps is 136, and that is the size winmm is told it
        ' may fill.
        ms = CShort(Marshal.SizeOf(m))
        NumDevs = CShort(midiInGetNumDevs())
        c.Items.Clear()
        ' A device whose caps call fails is left out, so any later entries then sit one list
        ' position below their device number.
        For i = 0 To NumDevs - 1
            If midiInGetDevCaps(i, m, ms) = 0 Then
                c.Items.Add(m.szPname)
            End If
        Next

        If c.Items.Count > 0 Then
            c.SelectedIndex = 0
        End If
    End Sub

    '''<summary>MidiIn, Midi-Nachrichten empfangen</summary>
    Public Shared Function midiInOpen(ByVal DevID As Short) As Integer

        ' The open call below overwrites MidiInHandle, so any previous input is stopped and closed
        ' first; this also ends sysex mode.
        midiInClose()      '<- War in MidiOutOpen drin, muss wohl auch hier sein!

        ' A negative ID therefore only closes the current input and returns -1.
        If DevID < 0 Then Return -1

        ' &H30000 is the winmm CALLBACK_FUNCTION flag, so the driver calls del_MidiInProc for
        ' every input event; on failure the handle stays 0.
        Dim iResult As Integer = midiInOpen(MidiInHandle, CInt(DevID), del_MidiInProc, 0, &H30000)
        If iResult <> 0 Then
            ShowMidiInErr(CShort(iResult))
            Return iResult
        End If
        ' Opening alone delivers nothing; input events start only after midiInStart.
        iResult = midiInStart(MidiInHandle)
        If iResult <> 0 Then ShowMidiInErr(CShort(iResult))
        Return iResult
    End Function


    Public Shared Sub MidiIN_Proc(ByVal hmIN As Integer, ByVal wMsg As Integer, ByVal dwInstance As Integer, ByVal dwParam1 As Integer, ByVal dwParam2 As Integer)
        ' The callback only raises the shared event, and MidiRecived, bound with Handles MyClass,
        ' does all the decoding.
        RaiseEvent Midi_Recived(hmIN, wMsg, dwInstance, dwParam1, dwParam2)   'Ohne entsprechende Aktionen geht es hier nicht!
    End Sub

    ''' <summary>
    ''' This parameterless wrapper is picked over the one-argument winmm import by overload
    ''' resolution. When no input is open it exits early and returns the default 0.
    ''' </summary>
    Public Shared Function midiInClose() As Integer
        Dim iResult As Integer = 0

        If MidiInHandle = 0 Then Exit Function

        ' Sysex is switched off before stopping, so pending buffers are reset and unprepared while
        ' the handle is still valid.
        SysexRecive = False

        iResult = midiInStop(MidiInHandle)
        If iResult <> 0 Then
            ShowMidiInErr(CShort(iResult))
            Return iResult
        End If

        iResult = midiInClose(MidiInHandle)
        If iResult <> 0 Then
            ShowMidiInErr(CShort(iResult))
            Return iResult
        End If

        ' Reached only when stop and close both succeed; after a failure the handle stays set and
        ' MidiInAktiv remains True.
        MidiInHandle = 0

    End Function

    ''' <summary>Zeige die Fehlermeldung zu Midi in</summary>
    ''' <param name="ErrNr">Nummer des Midi Fehlers</param>
    ''' <param name="FehlerHeader">Überschrift</param>
    Public Shared Sub ShowMidiInErr(ByVal ErrNr As Short, Optional ByVal FehlerHeader As String = "MidiIn-Fehler")
        Dim sFehler As String
        ' The string is filled with 255 spaces first because the API writes into the existing
        ' characters, up to the 255 passed as the size.
        sFehler = Space(255)       'in sFehler den Platz reservieren!
        midiInGetErrorText(ErrNr, sFehler, 255)
        MsgBox(sFehler, MsgBoxStyle.Critical, FehlerHeader)

    End Sub

    Public Shared Sub MidiRecived(ByVal hmIN As Integer, ByVal wMsg As Integer, ByVal dwInstance As Integer, ByVal dwParam1 As Integer, ByVal dwParam2 As Integer) Handles MyClass.Midi_Recived
        'Event-Procedure 
        'Diese Proc muss in Projekt pubslic Function sein, da sie sonst nicht gefunden wird

        Dim b1, b2, b3 As Short
        Dim Hdr As MIDIHDR

        ' Only MIM_DATA and MIM_LONGDATA are processed here; MIM_MOREDATA writes a debug line and
        ' every other message is ignored.
        Select Case wMsg
            Case MidiInMsg.MIM_OPEN
            Case MidiInMsg.MIM_CLOSE
            Case MidiInMsg.MIM_DATA          'Gesamte Nachricht in Ein Fenster!
                'Midi Nachricht ist angekommen !

                b1 = dwParam1 Mod 256
                b2 = (dwParam1 \ 256) Mod 256
                b3 = ((dwParam1 \ 65536) Mod 256)

                ' A message whose three bytes are all 0 is dropped without reaching del_MidiIn.
                If b1 = 0 And b2 = 0 And b3 = 0 Then Exit Sub

                Dim bytes(2) As Byte
                bytes(0) = CByte(b1)
                bytes(1) = CByte(b2)
                bytes(2) = CByte(b3)
                ' Every decoded message is passed on with source 0.
                Dim source As Short = 0

                del_MidiIn(bytes, source)

            Case MidiInMsg.MIM_LONGDATA      'BytePart in eigenes Fenster!
                'An dieser Stelle liegt eine Datencluster Vor!
                ' siehe: http://www.codeproject.com/audio/markheath_midi_one.asp
                Dim HdrPoint As IntPtr
                Dim KanalNr As Integer

                ' dwParam1 carries the address of the header the driver has returned, and
                ' PtrToStructure copies it into Hdr so dwUser can be read.
                HdrPoint = dwParam1
                Hdr = Marshal.PtrToStructure(HdrPoint, Hdr.GetType)

                ' The flag is already False when SysexInStop resets the device, so the buffers
                ' returned by that reset are not queued again.
                If tSysex.SysexInAktiv Then
                    'Wieder neu Hinzufügen!
                    KanalNr = Hdr.dwUser
                    If KanalNr > 999 Then KanalNr = 0
                    AddBuffer(CShort(KanalNr), hmIN)
                End If

            Case MidiInMsg.MIM_ERROR
            Case MidiInMsg.MIM_LONGERROR
            Case MidiInMsg.MIM_MOREDATA      'Noch mehr Midi Nachrichten
                Debug.WriteLine("More")
            Case MidiInMsg.MOM_OPEN
            Case MidiInMsg.MOM_CLOSE
            Case MidiInMsg.MOM_DONE
            Case Else
        End Select

    End Sub

#End Region '############################## MidiIn

#Region "MidiOut"

    '''<summary>Ist MidiOut geöffnet?</summary>
    Public Shared ReadOnly Property MidiOutAktiv() As Boolean
        Get
            Return MidiOutHandle <> 0
        End Get
    End Property

    ''' <summary>Fülle eine Combobox mit vorhandenen Midi-Out-Geräte-Namen</summary>
    Public Shared Sub ListOutDevs(ByVal c As ToolStripComboBox)
        Dim NumDevs As Short  'Anzahl der Geräte
        Dim i As Short        'Index, um Geräte anzusprechen
        Dim m As MidiOutCaps  'Struct, das die Werte aufnimmt
        Dim ms As Short       'Größe des MidiOutCaps-Structures in Byte
        ms = CShort(Marshal.SizeOf(m))

        ' The count covers real devices only, numbered 0 to NumDevs-1; the mapper is queried
        ' separately as -1.
        NumDevs = CShort(midiOutGetNumDevs())

        c.Items.Clear()

        ' Device -1 is the MIDI mapper. It is listed first, so every real device sits one index
        ' higher in the list. ms is the packed size, 52: 2+2+4+32+2+2+2+2+4.
        If midiOutGetDevCaps(-1, m, ms) = 0 Then
            c.Items.Add(m.szPname)
            MidiMapper = True
        End If

        For i = 0 To NumDevs - 1
            If midiOutGetDevCaps(i, m, ms) = 0 Then
                c.Items.Add(m.szPname)
            End If
        Next

        If c.Items.Count > 0 Then
            c.SelectedIndex = 0
        End If
    End Sub


    ''' <summary>Midi Out öffnen</summary>
    ''' <param name="DevID">-1: Default öffnen, >= 0 entsprechendes Gerät aus der Cmb wählen</param>
    ''' <remarks>Alle anderen öffnen Ausgabegeräte werden zugemacht!</remarks>
    Public Shared Function MIDIOutOpen(ByVal DevID As Integer) As Integer
        ' MidiOutHandle is overwritten by the open call, so any previous output is closed first;
        ' the -1 that comes back when nothing was open is ignored.
        midiOutClose()

        ' With the mapper listed, a negative ID becomes 0 and then -1, which opens the mapper
        ' itself.
        If DevID < 0 Then
            DevID = 0
        End If

        If MidiMapper = True Then
            ' This turns the list index into a device ID: with the mapper at entry 0, entry 0
            ' opens -1 and entry 3 opens device 2. It relies on ListOutDevs having filled the
            ' list.
            DevID = DevID - 1
        End If

        ' No callback and no flags are given, so the driver sends no completion notice;
        ' MidiOutLong therefore polls until its buffer is done.
        Dim Result As Integer = MIDIOutOpen(MidiOutHandle, DevID, 0, 0, 0)

        If Result <> 0 Then
            ShowMidiOutError(CShort(Result))
        End If
        Return Result
    End Function

#Region "Send Short Message"

    '''<summary>MidiOutShortMsg versenden</summary>
    Public Shared Function MidiOutShort(ByVal Status As Short, ByVal Data1 As Short, ByVal Data2 As Short) As Integer
        Dim Midi As Integer
        ' The packed layout is status in the low byte, Data1 in the next and Data2 in the third.
        ' Note_On(60, 100) gives 144 + 60*256 + 100*65536 = 6569104 = &H643C90.
        Midi = Data2 * 65536 + Data1 * &H100 + Status
        Dim iResult As Integer = midiOutShortMsg(MidiOutHandle, Midi)
        If iResult <> 0 Then
            ShowMidiOutError(CShort(iResult))
        End If
        Return iResult
    End Function


    '''<summary>Midi Out Kanal schliessen</summary>
    Public Shared Function midiOutClose() As Integer
        ' Returns -1 when nothing is open. After a close attempt the handle is cleared even if the
        ' close failed, unlike the input side.
        If MidiOutHandle = 0 Then Return -1

        Dim iresult As Integer = midiOutClose(MidiOutHandle)
        If iresult <> 0 Then
            ShowMidiOutError(CShort(iresult))
        End If
        MidiOutHandle = 0
        Return iresult
    End Function

    Public Shared Sub ShowMidiOutError(ByVal ErrNr As Short, Optional ByVal FehlerHeader As String = "MidiOut-Fehler")
        Dim sFehler As String
        ' The buffer is pre-sized to 128 characters, matching the size passed, because the API
        ' writes into the existing string.
        sFehler = Space(128)       'in sFehler den Platz reservieren!
        midiOutGetErrorText(ErrNr, sFehler, 128)
        MsgBox(sFehler, MsgBoxStyle.Critical, FehlerHeader)
    End Sub


    ''' <summary>MidiMessage senden, Kanal ist in Modus eingebaut! Source ist Dummy!</summary>
    Public Shared Sub MidiOut(ByVal bytes() As Byte)
        Dim l As Short
        ' UBound is the last index, so a three-byte message gives 2 and an empty array gives -1.
        l = CShort(UBound(bytes))
        If l < 2 Then
            ' Shorter messages are padded with zero bytes to three, so a two-byte program change
            ' {&HC0, 5} goes out as {&HC0, 5, 0}. The ReDim changes only this method's copy of the
            ' reference.
            ReDim Preserve bytes(2)
        End If

        ' Exactly three bytes go out as a short message; anything longer, such as sysex, goes
        ' through a prepared long buffer.
        If UBound(bytes) = 2 Then
            MidiOutShort(bytes(0), bytes(1), bytes(2))
        Else
            MidiOutLong(bytes)
        End If
    End Sub

    Public Shared Sub MidiOut(ByVal bytes() As Byte, ByVal iSource As Short)

        Select Case iSource
            ' Only a source of -255 is sent; every other source value returns without output.
            Case -255
                MidiOut(bytes)
            Case Else
        End Select

    End Sub

    Public Shared Sub MidiOut(ByVal MidiString As String)
        Dim S() As String     'Midi String in ein String Array umwandeln
        Dim SI As Integer     'So viele Schritte gibt es
        Dim I As Integer      'Schleifenvariable
        Dim b() As Byte       'Byte Array für Senden

        ' Tokens must be hex values separated by single spaces. For example "90 3C 7F" yields
        ' {144, 60, 127}, and "F0 43 10 F7" yields four bytes sent as a long message.
        S = Split(MidiString, " ")
        SI = UBound(S)
        ' Fewer than three tokens sends nothing.
        If SI < 2 Then Exit Sub
        ReDim b(SI)
        For I = 0 To SI
            'S(I) in einen Wert umwandeln
            b(I) = CByte(Val("&h" & S(I)))
        Next
        MidiOut(b)
    End Sub

    '''<summary>Nibblize, in Nibbles umwandeln für Pitchbend</summary>
    Public Shared Sub Nibblize(ByVal value As Integer, ByRef msb As Short, ByRef lsb As Short)
        ' Splits a 14-bit value into two 7-bit halves. For example 8192 (&H2000) gives lsb 0 and
        ' msb &H2000/128 = 64, the pitch-bend centre, and 16383 gives 127 and 127.
        lsb = CShort(value And &H7F)        ' 1111111(lsbs)  by Masking with 127
        ' Clearing the low seven bits first makes the division below exact, so CShort has nothing
        ' to round.
        value = value And &H7F80
        msb = CShort(value / &H80)    ' (msbs)         by Dividing with 128
    End Sub

    '''<summary>Note On</summary>
    Public Shared Sub Note_On(ByVal Note As Short, Optional ByVal Vel As Short = 127, Optional ByVal Channel As Short = 0)
        If MidiOutAktiv Then
            MidiOutShort(CShort(144 + Channel), Note, Vel)
        End If
    End Sub

    '''<summary>Note Off</summary>
    Public Shared Sub Note_Off(ByVal Note As Short, Optional ByVal Vel As Short = 127, Optional ByVal Channel As Short = 0)
        If MidiOutAktiv Then
            ' Status 128 plus the channel is a note-off; the velocity sent is always 0, whatever
            ' Vel holds.
            MidiOutShort(CShort(128 + Channel), Note, 0)
        End If

    End Sub

    Public Shared Sub AllSoundsOff()
        If Not MidiOutAktiv Then Exit Sub

        For i As Short = 0 To 15
            ' Controller &H78 (120) is All Sound Off, sent to each of the 16 channels, with status
            ' &HB0 through &HBF.
            MidiOutShort(CShort(&HB0 + i), &H78, 0)
        Next i

    End Sub

    Public Shared Sub PitchBend(ByVal ch As Short, ByVal value As Integer)
        Dim iLSB, iMSB As Short
        Nibblize(value, iMSB, iLSB)
        ' Pitch bend takes the low 7 bits as the first data byte and the high 7 bits as the
        ' second.
        MidiOutShort(CShort(&HE0 + ch), iLSB, iMSB)
    End Sub

    Public Shared Sub ControlChange(ByVal ch As Integer, ByVal ccNr As Integer, ByVal Value As Integer)
        MidiOutShort(CShort(&HB0 + ch), CShort(ccNr), CShort(Value))
    End Sub


    Public Shared Sub ProgramChange(ByVal ch As Short, ByVal cc0nr As Short, ByVal pnr As Short)
        ' Controller 0 selects the bank before the program change, so the new program comes from
        ' bank cc0nr.
        ControlChange(ch, 0, cc0nr)
        ' A program change has a single data byte, so the trailing 0 fills the unused third byte
        ' of the packed message.
        MidiOutShort(CShort(&HC0 + ch), pnr, 0)
    End Sub


    Public Shared Sub ResetControllers()
        For i As Short = 0 To 15
            ' Controller &H79 (121) is Reset All Controllers; unlike AllSoundsOff, this loop does
            ' not first check MidiOutAktiv.
            MidiOutShort(CShort(&HB0 + i), &H79, 0)            'Reset All Controllers
        Next
    End Sub

    Public Shared Sub InstrumentSet(ByVal InstrumentNr As Short, ByVal Kanal As Short)
        ' Program Change Typ-Wert in Midi-Konstante umwandeln
        If MidiOutAktiv Then
            ' Selects bank 0 on the channel, so the following program number refers to the first
            ' bank.
            MidiOutShort(CShort(&HB0 + Kanal), 0, 0)       'Main-Channel Sint
            MidiOutShort(CShort(&HC0 + Kanal), InstrumentNr, 0)
        End If
    End Sub
    Public Shared Sub InstrumentSet(ByVal Instrument As InstrumenteEnum, ByVal Kanal As Short)
        ' The enum value is sent directly as the program number, so InstrumenteEnum.Violine sends
        ' program 40.
        InstrumentSet(CShort(Instrument), Kanal)
    End Sub

#End Region '############################################ Send Short Message

    '***************** Sysex ********************
    ''' <summary>Sysex In ein-/ausschalten</summary>
    Public Shared Property SysexRecive() As Boolean
        Get
            Return tSysex.SysexInAktiv
        End Get

        Set(ByVal value As Boolean)
            If value Then
                ' The setter acts only on a change of state, so setting True twice does not queue
                ' the buffers twice.
                ' Ohne geöffneten Eingang gibt es keine Puffer; der Schalter bleibt dann aus.
                If Not tSysex.SysexInAktiv AndAlso MidiInAktiv Then
                    ' The flag is set before the buffers are queued, so data returned right after
                    ' midiInStart is already queued again by MidiRecived.
                    tSysex.SysexInAktiv = True
                    SysexInStart()
                End If
            Else
                If tSysex.SysexInAktiv Then
                    ' The flag is cleared before SysexInStop, so the buffers that midiInReset
                    ' hands back are not queued again by MidiRecived.
                    tSysex.SysexInAktiv = False
                    SysexInStop()
                End If
            End If
        End Set

    End Property


    ''' <summary>Begin einer Sysex Nachricht</summary>
    Public Shared Sub MidiOutLong(ByVal MidiBytes() As Byte)

        'AB HIER!
        ' The array stays pinned while the driver uses it, because lpData holds its raw address.
        Dim pinnedArray As GCHandle = GCHandle.Alloc(MidiBytes, GCHandleType.Pinned)

        Dim MidiHeader As MIDIHDR
        ' The header stores the pinned array's address as an Integer; because the array stays
        ' pinned, the driver reads the bytes in place.
        MidiHeader.lpData = pinnedArray.AddrOfPinnedObject().ToInt32()
        MidiHeader.dwBufferLength = MidiBytes.Length
        MidiHeader.dwFlags = 0

        ' The header is prepared, sent and unprepared with the same local variable, so all three
        ' calls describe the same buffer.
        Dim hResult As Integer = midiOutPrepareHeader(MidiOutHandle, MidiHeader, Len(MidiHeader))

        If hResult <> 0 Then
            ShowMidiOutError(CShort(hResult), "PrepareHeader")
            pinnedArray.Free()
            Exit Sub
        End If

        hResult = midiOutLongMsg(MidiOutHandle, MidiHeader, Len(MidiHeader))
        If hResult <> 0 Then
            ShowMidiOutError(CShort(hResult), "MidiOutLongMsg")
            pinnedArray.Free()
            Exit Sub
        End If

        ' Solange der Treiber noch sendet, meldet Unprepare MIDIERR_STILLPLAYING (65): warten
        Do
            ' Unpreparing fails with 65 while the driver is still sending, so this loop blocks the
            ' calling thread, 1 ms per try, until the buffer is done, which is what makes freeing
            ' the pin afterwards possible.
            hResult = midiOutUnprepareHeader(MidiOutHandle, MidiHeader, Len(MidiHeader))
            If hResult <> 65 Then Exit Do
            Threading.Thread.Sleep(1)
        Loop
        ' Every exit path frees the pin, whether prepare, send or unprepare fails, or all succeed.
        If hResult <> 0 Then
            ShowMidiOutError(CShort(hResult), "UnprepareHeader")
            pinnedArray.Free()
            Exit Sub
        End If
        pinnedArray.Free()

        'BIS HIER!
    End Sub

    Public Shared Function SysexInStart(Optional ByVal BufferMax As Short = 2) As Integer
        ' Without an open input there is nothing to queue buffers on, so it returns -1.
        If MidiInHandle = 0 Then Return -1

        Dim i As Short
        For i = 0 To 3
            ' Erstmals=True sets each header's length, index in dwUser and data address; later
            ' re-queues from MidiRecived keep these fields.
            AddBuffer(i, MidiInHandle, True)
        Next

        Dim result As Integer = 0
        ' Input is started again after the buffers are queued; starting an already started input
        ' returns an error that is shown but not acted on.
        result = midiInStart(MidiInHandle)
        If result <> 0 Then
            ShowMidiInErr(CShort(result), "midiInStart")
        End If

        Return result

    End Function

    Public Shared Function SysexInStop() As Integer
        If MidiInHandle = 0 Then Return -1

        Dim result As Integer
        ' Reset returns all queued buffers to the application, marked done, before the device is
        ' stopped; the four headers can only be unprepared after that.
        result = midiInReset(MidiInHandle)
        If result <> 0 Then
            ShowMidiInErr(CShort(result), "midiInReset")
            Return result
        End If

        result = midiInStop(MidiInHandle)
        If result <> 0 Then
            ShowMidiInErr(CShort(result), "midiInStop")
            Return result
        End If
        Dim i As Short
        For i = 0 To 3
            ' Each header is passed by reference from the pinned array, so winmm sees the same
            ' address it was given when the buffer was queued.
            result = midiInUnprepareHeader(MidiInHandle, tMidiHdr(i), Len(tMidiHdr(i)))
            If result <> 0 Then
                ShowMidiInErr(CShort(result), "midiInUnprepareHeader")
            End If
        Next

        ' An unprepare failure is shown but does not stop the loop, so the returned value reflects
        ' only the last of the four calls.
        Return result

    End Function

    Private Shared Sub AddBuffer(ByVal iNr As Short, ByVal InHandle As Integer, Optional ByVal Erstmals As Boolean = False)
        'Buffer für Speicherung des Puffers erzeugen
        If InHandle = 0 Then Exit Sub

        ' Each buffer gets a fixed 64-byte slice, so buffer 2 starts at the base address plus 128.
        Dim tHdrSize As Short = 64
        Dim DatenPoint As IntPtr = gchData.AddrOfPinnedObject()
        Dim iAdresse As Integer = DatenPoint.ToInt32 + tHdrSize * iNr

        With tMidiHdr(iNr)
            ' On the first queueing the fixed fields are set; later calls keep length, index and
            ' address and clear only the count and flags.
            If Erstmals Then
                .dwBufferLength = tHdrSize
                .dwUser = iNr            'Eindeutig machen!
                .lpData = iAdresse
            End If

            ' The recorded count and flags are cleared so the driver sees a fresh, unprepared
            ' header.
            .dwBytesRecorded = 0
            .dwFlags = 0               'Standardwert
            'Wichtig: Der Sysex Modus muss gesetzt sein!
        End With

        Dim tLen As Integer = Marshal.SizeOf(tMidiHdr(iNr))
        ' MIDIHDR holds only Integer fields, so passing the element by reference hands winmm its
        ' own address inside the pinned array, which the driver keeps until it returns the buffer.
        Dim iResult As Integer = midiInPrepareHeader(InHandle, tMidiHdr(iNr), tLen)
        If iResult <> 0 Then
            ShowMidiInErr(CShort(iResult), "midiInPrepareHeader")
            Exit Sub
        End If

        ' A buffer must be prepared before it can be queued; if either step fails, the slice stays
        ' out of the queue until AddBuffer runs again.
        iResult = midiInAddBuffer(InHandle, tMidiHdr(iNr), tLen)
        If iResult <> 0 Then
            ShowMidiInErr(CShort(iResult), "midiInAddBuffer")
            Exit Sub
        End If
    End Sub

    Private Shared Function GetDataPart(ByVal iNr As Short, ByVal iLen As Short) As Byte()
        'Die DatenBytes verarbeiten

        Dim iR As Short       'Index im Rückgabearray
        Dim iDeck As Short    'Deckungsgleich
        Dim i() As Byte       'Rückgabearray
        ' The result holds iLen+1 bytes, because the array bound and the loop run to iLen
        ' inclusive.
        ReDim i(iLen)

        ' The start offset matches AddBuffer's slicing. For example iNr 1 with iLen 9 copies
        ' DatenBytes(64) through DatenBytes(73); an end offset past 1023 throws.
        iDeck = CShort(iNr * 64)
        For iR = 0 To iLen
            i(iR) = DatenBytes(iR + iDeck)
        Next iR

        Return i

    End Function

#End Region '############################## MidiOut

End Class
