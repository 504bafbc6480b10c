' Keeps a grid of quick-launch entries and stores them in a tab-separated text file under the data
' folder. The file is read into the grid on Load and written back on FormClosing, so edits persist
' only through closing the form. Column 0 holds a key, column 1 a second field, and column 2 the
' address passed to CCB.VelvevikSteuerung on a double-click or a matching key press. A context
' menu fills column 2 of the current row, and CellMouseDown sets which row that is.
Imports System.IO, System.Text

Public Class FrmSchnellstarter

    Private Sub FrmSchnellstarter_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveGrid()
    End Sub

    Private Sub FrmSchnellstarter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadGrid()
    End Sub

    Private Sub LoadGrid()
        Dim Datei As String = CCB.GetDataFolder & "\cbdata\Schnellstarter.txt", T As String

        If File.Exists(Datei) = False Then MsgBox("Der folgende Pfad existiert nicht: " & vbNewLine & Datei, MsgBoxStyle.Information, "Schnellstarter") : Me.Close() : Exit Sub

        T = File.ReadAllText(Datei)
        Dim Eintraege() As String = Split(T, vbNewLine), Zeile() As String, i As Int16
        grdStarter.Rows.Clear()
        For i = 0 To UBound(Eintraege)
            Zeile = Split(Eintraege(i), vbTab)
            ' A line becomes a row only with exactly three tab-separated fields and a non-empty
            ' key: "a<Tab>x<Tab>C:\y" gives UBound 2, while the empty entry after the final line
            ' break that SaveGrid writes gives UBound 0 and is skipped.
            If UBound(Zeile) = 2 And Zeile(0) <> "" Then
                grdStarter.Rows.Add(Zeile)
            End If
        Next

    End Sub

    Private Sub SaveGrid()
        Dim s As New StringBuilder, Datei As String, i As Int16
        With grdStarter
            For i = 0 To .Rows.Count - 1
                ' Rows with an empty key are not written, matching LoadGrid, which would drop them
                ' anyway.
                If .Item(0, i).Value <> "" Then
                    s.Append(.Item(0, i).Value & vbTab & .Item(1, i).Value & vbTab & .Item(2, i).Value & vbNewLine)
                End If
            Next

        End With

        Datei = CCB.GetDataFolder & "\cbdata\Schnellstarter.txt"
        File.WriteAllText(Datei, s.ToString)
    End Sub




    Private Sub cmnsStarter_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cmnsStarter.ItemClicked
        ' Ohne Zeilen gibt es keine aktuelle Zelle, in die etwas eingefügt werden könnte
        If grdStarter.CurrentCell Is Nothing Then Exit Sub
        ' The row is taken before the menu closes and any dialog opens, so the result goes to the
        ' row that was current when the menu was used.
        Dim Z As Integer = grdStarter.CurrentCell.RowIndex, MenuName As String, Adresse As String = ""

        MenuName = e.ClickedItem.Name
        cmnsStarter.Hide()

        Select Case MenuName

            Case "cmnClipboard"
                Adresse = Clipboard.GetText

            Case "cmnFolder"
                Adresse = GetFolder()

            Case "cmnFile"
                Adresse = GetFile()

        End Select

        ' A cancelled dialog, empty clipboard text or an unhandled menu item leaves Adresse empty,
        ' and the cell keeps its old value.
        If Adresse <> "" Then grdStarter.Item(2, Z).Value = Adresse
    End Sub

    Private Function GetFolder() As String
        Dim FD As New FolderBrowserDialog
        If FD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return FD.SelectedPath
        Else
            Return ""
        End If
    End Function

    Private Function GetFile() As String
        Dim FD As New OpenFileDialog
        If FD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return FD.FileName
        Else
            Return ""
        End If
    End Function

    Private Sub grdStarter_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdStarter.CellDoubleClick
        If grdStarter.CurrentCell Is Nothing Then Exit Sub
        Dim Z As Integer = grdStarter.CurrentCell.RowIndex

        If Z < 0 Then Exit Sub

        CCB.VelvevikSteuerung(grdStarter.Item(2, Z).Value)
    End Sub

    Private Sub grdStarter_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdStarter.CellMouseDown
        Dim C As Integer = e.ColumnIndex, R As Integer = e.RowIndex

        If grdStarter.Rows.Count = 0 Then Exit Sub 'Ohne Zeilen gibt es keine Zelle
        ' Header clicks give index -1: a row header click (C = -1) selects that row's address
        ' column, and a column header click (R = -1) selects row 0, so the context menu always has
        ' a valid current cell.
        If C < 0 Then C = 2
        If R < 0 Then R = 0

        grdStarter.CurrentCell = grdStarter(C, R)
    End Sub

    Private Sub FrmSchnellstarter_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' In the key column any letter or digit launches; elsewhere Ctrl is needed, so typing in
        ' other cells launches nothing.
        If grdStarter.CurrentCell Is Nothing OrElse grdStarter.CurrentCell.ColumnIndex > 0 And e.Control = False Then Exit Sub
        ' Keys.A (65) gives "A"; every row with that key is launched.
        ' Tasten über Keys.Z (Ziffernblock, Funktionstasten) sind keine Buchstaben: NumPad3 (99) wäre "c"
        If e.KeyCode > Keys.Z Then Exit Sub
        Dim Taste As String = Chr(e.KeyCode), i As Integer ' KeyValue enthält unter Mono auch die Umschalttasten
        With grdStarter
            For i = 0 To grdStarter.Rows.Count - 1
                ' Keys are compared case-insensitively, so a stored "a" matches the A key.
                If UCase(.Item(0, i).Value) = UCase(Taste) Then
                    CCB.VelvevikSteuerung(.Item(2, i).Value)
                End If
            Next
        End With


    End Sub
End Class
