Public Class CZip

    ''' <summary>
    ''' Zippt einen Ordner
    ''' </summary>
    ''' <param name="sFolderPath">Pfad zum Ordner</param>
    ''' <param name="sZipPath">Pfad zum Zip-File</param>
    ''' <param name="sKennwort">Kennwort zum Öffnen des Zip-Files</param>
    Shared Function ZipFolder(ByVal sFolderPath As String, ByVal sZipPath As String, Optional ByVal sKennwort As String = "") As Boolean
        Dim hZip As New Ionic.Zip.ZipFile
        Try
            ' An empty password leaves the archive unencrypted.
            If sKennwort <> "" Then hZip.Password = sKennwort
            hZip.AddDirectory(sFolderPath)
            hZip.Save(sZipPath)
        Catch ex As Exception
            MsgBox("Datei wird zurückgeschrieben!", MsgBoxStyle.Information, "Zip-Datei")
            Try
                ' The save is tried once more. If it fails again, the method returns False.
                hZip.Save(sZipPath)
            Catch ex2 As Exception
                MsgBox(ex2.Message, MsgBoxStyle.Critical, "Die Datei konnte nicht gezippt werden.")
                hZip.Dispose()
                Return False
            End Try
        End Try
        hZip.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' Entzippt eine Zip-Datei
    ''' </summary>
    ''' <param name="sZipPath">Pfad zum Zip-Datei</param>
    ''' <param name="sFolderPath">Zielordner</param>
    ''' <param name="sKennwort">Kennwort der Zip-Datei</param>
    ''' <param name="Sicherheitsabfrage">Kontrollfrage: ja/nein</param>
    Shared Function UnzipFolder(ByVal sZipPath As String, Optional ByVal sFolderPath As String = "", Optional ByVal sKennwort As String = "", Optional ByVal Sicherheitsabfrage As Boolean = True) As Boolean

        Try
            'Erkenne den Namen des Folders aus dem Zip-Pfad
            If sFolderPath = "" Then sFolderPath = GetFolderFromZip(sZipPath)

            ' The prompt is shown only when the target folder already exists.
            If IO.Directory.Exists(sFolderPath) Then
                If Sicherheitsabfrage = True Then
                    If MsgBox("Alle gleichnamigen Dateien im Ordner: " & vbNewLine & sFolderPath & vbCrLf & "werden bei dieser Aktion überschrieben.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "Unzip - Hinweis") = MsgBoxResult.Cancel Then Return False
                End If
            End If

            ' Using schließt die Zip-Datei wieder, auch wenn das Entpacken scheitert
            Using hZip As New Ionic.Zip.ZipFile(sZipPath)
                If sKennwort <> "" Then hZip.Password = sKennwort

                ' Existing files are replaced without further asking. The prompt above is the only
                ' confirmation.
                hZip.ExtractAll(sFolderPath, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently)
            End Using
            Return True
        Catch exPass As Ionic.Zip.BadPasswordException
            Dim strPasswort As String = InputBox("Bitte Kennwort eingeben", "Kennwort ungültig")
            If strPasswort <> "" Then
                ' Retrying passes the new password and Sicherheitsabfrage, so the overwrite prompt
                ' appears again only if the caller asked for it. Each wrong entry asks again, and an
                ' empty entry ends the loop.
                Return UnzipFolder(sZipPath, sFolderPath, strPasswort, Sicherheitsabfrage)
            Else
                'Ohne Passwort nichts anzeigen
                Exit Function
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Die Datei konnte nicht entzippt werden.")
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Bestimmt den Ordnernamen aus dem Zip-Datei-Namen
    ''' </summary>
    ''' <param name="sZipPath">Pfad zur Zip-Datei</param>
    Public Shared Function GetFolderFromZip(ByVal sZipPath As String) As String
        ' Drops the last four characters, so "C:\Kurs\Test.zip" becomes "C:\Kurs\Test". This
        ' assumes a four-character extension such as ".zip".
        Return Left(sZipPath, Len(sZipPath) - 4)
    End Function

End Class
