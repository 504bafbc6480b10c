''' <summary>
''' Global access to the main browser form and an event-raising MidiFile2.
''' </summary>
Module Main
    Public FrmMain As FrmBrowser
    Public WithEvents cMF As New MidiFile2
End Module
