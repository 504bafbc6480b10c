''' <summary>
''' Shows the channels of the MIDI file held in cMF in the dgvChannels grid and lets the user switch
''' channels on or off, transpose, change speed and pitch-bend all channels. On load the form moves
''' to the main form's position, fills the info text and the grid, and sets the sliders from cMF.
''' Column 0 of each row holds the text "True" or "False" as that channel's on-state, and column 1
''' holds the channel number. Hovering a row plays only that channel, and leaving the row applies
''' column 0 to every row again. KeineEreignisseBitte is True only while FillGrid runs, so clicks
''' during a refill are ignored.
''' </summary>
Public Class FrmMidiFileDetails

    Private KeineEreignisseBitte As Boolean

    Private Sub FrmMidiFileDetails_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub FrmMidiFileDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = Main.FrmMain.Top
        Me.Left = Main.FrmMain.Left

        txtInfo.Text = cMF.PropertyString

        FillGrid()

        ' The sliders start from cMF's current values, and their Scroll handlers write any change
        ' straight back to cMF.
        trbTonart.Value = cMF.Transpose
        trbTempo.Value = cMF.Speed

    End Sub

    ''' <summary>
    ''' Rows come from cMF.GetAllChannels for TrackNr (0 by default). Columns are the on-state, the
    ''' channel number, the instrument name found by its index in the enum's name list, and the note
    ''' count.
    ''' </summary>
    Private Sub FillGrid(Optional ByVal TrackNr As Short = 0)
        Dim sTeile() As String
        Dim iChannels() As Short
        Dim iNr As Short
        Dim iInst As Short
        Dim sInstrumente() As String

        KeineEreignisseBitte = True

        ' If a statement fails, it is skipped and the loop goes on with the next statement.
        On Error Resume Next

        dgvChannels.Rows.Clear()

        sInstrumente = System.Enum.GetNames(GetType(CMidi.InstrumenteEnum))

        iChannels = cMF.GetAllChannels(TrackNr)

        If iChannels Is Nothing = False Then
            For iNr = 0 To UBound(iChannels)
                iInst = cMF.ChannelInstrumentNr(iChannels(iNr))
                ' A negative instrument number is shown as the first enum name.
                If iInst < 0 Then iInst = 0
                ReDim sTeile(3)
                sTeile(0) = "True"
                ' Channel 9 is shown as "009", and Val reads it back as 9 in the other handlers.
                sTeile(1) = iChannels(iNr).ToString("000")
                sTeile(2) = sInstrumente(iInst)
                sTeile(3) = cMF.ChannelAnzahlNoten(iChannels(iNr)).ToString
                dgvChannels.Rows.Add(sTeile)
            Next

        End If

        KeineEreignisseBitte = False
    End Sub

    Private Function GetEnumValueTest(ByVal sName As String) As CMidi.InstrumenteEnum

        Dim p As CMidi.InstrumenteEnum

        p = CType(System.Enum.Parse(GetType(CMidi.InstrumenteEnum), sName), CMidi.InstrumenteEnum)

        Dim x() As String
        Dim y() As Integer
        x = System.Enum.GetNames(GetType(CMidi.InstrumenteEnum))
        y = CType([Enum].GetValues(GetType(CMidi.InstrumenteEnum)), Integer())

    End Function

    Private Sub dgvChannels_CellClick(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) _
      Handles dgvChannels.CellClick

        Dim iRow As Integer
        Dim iCol As Integer
        Dim sTeil As String
        Dim iCh As Short

        ' Die angeklickte Zelle, nicht die aktuelle: ein Klick auf die Überschrift hat Zeile -1
        iCol = e.ColumnIndex
        iRow = e.RowIndex

        ' A click on a header gives index -1.
        If iRow < 0 Or iCol < 0 Then Exit Sub

        If KeineEreignisseBitte Then Exit Sub

        sTeil = dgvChannels.Item(0, iRow).Value

        'Wenn nicht freigeschaltet: Meldung und Rückwechsel auf False
        If CReg.IsFreigeschaltet("PROS") = False Then
            MsgBox("Für diese Zusatz-Funktion ist die Vollversion von Velvevik, oder zumindest dessen Play-Along Modules nötig", MsgBoxStyle.Information, "Zusatzfunktion")
            sTeil = "False"
        End If

        If sTeil = "True" Then
            dgvChannels.Item(0, iRow).Value = "False"
        Else
            dgvChannels.Item(0, iRow).Value = "True"
        End If

        iCh = Val(dgvChannels.Item(1, iRow).Value)

        ' The new on-state is the opposite of the old cell text, which matches the text just
        ' written.
        cMF.IsChannelOn(iCh) = Not (sTeil = "True")

        dgvChannels.CurrentCell = dgvChannels.Item(1, iRow)

    End Sub

    Private Sub trbTonart_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbTonart.Scroll
        cMF.Transpose = trbTonart.Value
    End Sub

    Private Sub trbTempo_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbTempo.Scroll
        cMF.Speed = trbTempo.Value
    End Sub


    Private Sub trbStimmung_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbStimmung.Scroll
        Einstimmen(trbStimmung.Value)
    End Sub

    Private Sub Einstimmen(ByVal iStimmung As Integer)
        Dim iKanal As Short

        ' This moves the slider value to the 14-bit pitch-bend centre, so slider 0 gives 8192 (no
        ' bend) and -100 gives 8092. It is sent to all 16 channels, 0 to 15.
        iStimmung = iStimmung + 8192    '16383/2

        For iKanal = 0 To 15
            CMidi.PitchBend(iKanal, iStimmung)
        Next iKanal

    End Sub

    Private Sub dgvChannels_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvChannels.CellContentClick

    End Sub

    Private Sub cmdPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlay.Click

    End Sub

    Private Sub dgvChannels_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvChannels.MouseHover

    End Sub

    Private Sub dgvChannels_CellMouseEnter(ByVal sender As Object, _
       ByVal e As DataGridViewCellEventArgs) Handles dgvChannels.CellMouseEnter

        Dim iRow As Integer
        Dim iCh As Short

        iRow = e.RowIndex
        If iRow < 0 Then Exit Sub

        ' This highlights the instrument cell of the row under the mouse, and then only that row's
        ' channel is played.
        dgvChannels.Item(2, iRow).Style.BackColor = Color.WhiteSmoke

        iCh = Val(dgvChannels.Item(1, iRow).Value)

        PlayOnlyOneChannel(iCh)
    End Sub

    Private Sub dgvChannels_CellMouseLeave(ByVal sender As Object, _
     ByVal e As DataGridViewCellEventArgs) Handles dgvChannels.CellMouseLeave

        Dim iRow As Integer

        iRow = e.RowIndex
        If iRow < 0 Then Exit Sub

        dgvChannels.Item(2, iRow).Style.BackColor = Color.White

        ' This brings back the on-states from column 0 and undoes the solo from CellMouseEnter.
        SetKanalLikeCheckbox()

    End Sub

    Private Sub PlayOnlyOneChannel(ByVal iCh As Short)
        Dim iRow As Short
        Dim iChannel As Short

        Call CMidi.AllSoundsOff()
        Call Main.FrmMain.KlavierNeu(False)


        ' Every listed channel is switched off. Then iCh is switched on, even if its column 0 says
        ' "False".
        For iRow = 0 To dgvChannels.Rows.Count - 1
            iChannel = Val(dgvChannels.Item(1, iRow).Value)
            cMF.IsChannelOn(iChannel) = False
        Next

        cMF.IsChannelOn(iCh) = True

    End Sub

    Private Sub SetKanalLikeCheckbox()
        Dim iRow As Short
        Dim iChannel As Short

        For iRow = 0 To dgvChannels.Rows.Count - 1
            iChannel = Val(dgvChannels.Item(1, iRow).Value)
            ' Any cell text other than "True" switches the channel off.
            If dgvChannels.Item(0, iRow).Value = "True" Then
                cMF.IsChannelOn(iChannel) = True
            Else
                cMF.IsChannelOn(iChannel) = False
            End If
        Next

    End Sub

End Class
