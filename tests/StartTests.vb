''' <summary>
''' Checks the state after the first start and that a piano key sends a note-on followed by a
''' note-off.
''' </summary>
<Collection("Programm")>
Public Class StartTests

    <Fact>
    Public Sub Erststart_entpackt_Daten_und_zeigt_Klavier()
        Assert.True(File.Exists(Path.Combine(Programm.DatenOrdner, "html", "_CBR", "Software.txt")))
        Assert.True(CApps.diApp.ContainsKey("CADZ"))
        Assert.Contains("http://www.lernseiten.example/CADZ/indexcbr.html", Programm.Lies(Function() FrmMain.tscboUrl.Items.Cast(Of String).ToList))
        Assert.NotEqual("", GetSetting("Lorlenor", "CABR", "dt1"))
        ' The piano panel must hold exactly 49 PictureBox keys.
        Assert.Equal(49, Programm.Lies(Function() FrmMain.pnlKlavier.Controls.OfType(Of PictureBox).Count))
        Assert.True(Programm.Lies(Function() FrmMain.tsbtnMidiOutAktiv.Checked))
    End Sub

    <Fact>
    Public Sub Klaviertaste_sendet_Note_On_und_Off()
        Dim iMarke As Integer = Programm.MidiOutZeilen.Count
        Programm.Tue(Sub() Programm.TasteSpielen(24))
        ' For key 24, the expected output is exactly two lines, both carrying note byte 3C, with
        ' velocity 00 on the off message.
        Assert.Equal({"90 3C 64", "80 3C 00"}, Programm.MidiOut(iMarke))
    End Sub
End Class
