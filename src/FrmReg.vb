''' <summary>
''' A dialog that shows the main module's name, code, licence state, note and the hardware code for
''' drive C:, and offers installation, update download and unlocking. Each time it is shown, it
''' resets Modus and refreshes the display. The install and download buttons only set Modus to 1 or
''' 2 and close with OK, leaving the action to the caller. Unlocking checks the typed key against
''' the shown hardware code and main module code, stores a valid key, re-runs the version analysis
''' and refreshes the display.
''' </summary>
Public Class FrmReg

    ''' <summary>
    ''' Nach OK: 1 Setup laden und starten, 2 Update (Zip) laden
    ''' </summary>
    Public Modus As Short

    Private Sub FrmReg_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires when the form is hidden, so the reset runs only on showing.
        If Not Me.Visible Then Exit Sub
        Modus = 0
        ZeigeSoftware()
    End Sub

    Private Sub ZeigeSoftware()
        Dim sZustaende() As String = {"Keine Software", "Download nötig", "Update möglich", "Demoversion", "Vollversion"}
        Dim app As CApps.AppType = CApps.GetAppBySWC(CReg.s_SWC(SWC.MAIN))

        lblSoftware.Text = CReg.s_Softwarename & " (" & CReg.s_SWC(SWC.MAIN) & ")"
        ' The state number picks one of the five labels, for example 2 gives "Update möglich".
        lblZustand.Text = "Zustand: " & sZustaende(CReg.GetSoftwareSate())
        txtNotiz.Text = app.Notiz
        txtHardwareCode.Text = CReg.GetHardwareCode("C:\")
        ' Each button is enabled only when its URL or module code is non-empty.
        cmdInstallation.Enabled = CReg.s_DownloadUrl <> ""
        cmdDownload.Enabled = CReg.s_UpdateUrl <> ""
        cmdFreischalten.Enabled = CReg.s_SWC(SWC.MAIN) <> ""
    End Sub

    Private Sub cmdInstallation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstallation.Click
        Modus = 1
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDownload.Click
        Modus = 2
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdFreischalten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFreischalten.Click
        If FreischaltungsVersuch(txtHardwareCode.Text, CReg.s_SWC(SWC.MAIN), Trim(txtKey.Text)) Then
            ' The analysis runs before the refresh so that the state label reflects the newly
            ' saved key.
            CReg.VersionsAnalyse()
            ZeigeSoftware()
        End If
    End Sub

    ''' <summary>
    ''' Prüft den Schlüssel für Hardwarecode und Modul; ein gültiger Schlüssel wird für das Modul gemerkt.
    ''' </summary>
    Public Function FreischaltungsVersuch(ByVal sHardwareCode As String, ByVal sSWC As String, ByVal sKey As String) As Boolean
        If Not CLizenzPruefung.SchluesselPruefen(sHardwareCode, sSWC, sKey) Then
            MsgBox("Der Freischaltschlüssel '" & sKey & "' ist für das Modul '" & sSWC & "' und den Hardwarecode '" & sHardwareCode & "' nicht gültig.", _
                   MsgBoxStyle.Exclamation, "Freischaltung fehlgeschlagen")
            Return False
        End If

        ' The key is saved in a settings section named after the module code, so each module keeps
        ' its own key.
        SaveSetting("Lorlenor", sSWC, "Key", sKey)
        MsgBox("Das Modul '" & sSWC & "' ist nun auf diesem Computer freigeschaltet.", MsgBoxStyle.Information, "Freischaltung erfolgreich")
        Return True
    End Function

End Class
