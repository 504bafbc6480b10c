' Runs the form's one-time startup and draws an on-screen piano keyboard into pnlKlavier.
' FirstInitAfterPaint loads the apps, favourites and home page, then has KlavierZeichnen create
' one PictureBox per slot of picTasten. KlavierNeu later resets the key images and can letter the
' white keys through ShowNote.
Imports System
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class FrmBrowser
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Guard so the startup sequence runs once.
    ''' </summary>
    Private bInitialisiert As Boolean

    Private Sub FirstInitAfterPaint()
        If bInitialisiert = False Then
            bInitialisiert = True

            'Gleich mal die Programme einlesen, SWC-Datei füllen, etc.
            CApps.s_AktAppOrdnerDefault = ""
            CApps.s_AktMainSWC = ""
            ' When FillApps reports False, the first-start settings routine runs.
            If CApps.FillApps() = False Then CCB.VeryFirstStartSettings()
            FillFavoritenListe()

            BrowseHome()

            'Das Klavier auf den Bildschirm malen
            KlavierZeichnen()

            GetSettings()
        End If
    End Sub

    Private Sub ShowNote(ByVal iTaste As Int16)

        ' Refresh first restores the key image, so the letter is drawn on top of it; text drawn
        ' with CreateGraphics vanishes on the next repaint.
        picTasten(iTaste).Refresh()
        Dim Grafik As Graphics = picTasten(iTaste).CreateGraphics()
        Dim cNoten As String = "c-d-ef-g-a-h"
        ' Mid$ is 1-based, so key 14 gives 14 Mod 12 + 1 = 3, which is "d". Dashes fall on
        ' black-key positions.
        Dim sNote As String = Mid$(cNoten, (iTaste Mod 12) + 1, 1)
        Grafik.DrawString(sNote, Me.Font, Brushes.Chocolate, 8, 75)
        Grafik.Dispose()

    End Sub

    Public Sub KlavierNeu(Optional ByVal NotenZeigen As Boolean = False)
        'Das Klavier neu malen
        For i As Short = 0 To UBound(picTasten)
            With picTasten(i)
                ' Choose maps each octave position to 1 (white) or 2 (black); for example, i=13
                ' gives position 2, which is black.
                Select Case Choose((i Mod 12) + 1, 1, 2, 1, 2, 1, 1, 2, 1, 2, 1, 2, 1)
                    Case 1 'Weiß
                        .Image = picTasteWeiss1.Image

                        If NotenZeigen = True Then
                            ShowNote(i)
                        End If
                    Case Else
                        .Image = picTasteSchwarz1.Image
                End Select
            End With
        Next i
    End Sub

    Private Sub KlavierZeichnen()

        Dim iLeft As Long = 2
        Dim i As Short
        For i = 0 To UBound(picTasten)
            picTasten(i) = New PictureBox
            With picTasten(i)
                .Parent = Me.pnlKlavier
                .Parent.Controls.Add(picTasten(i))

                Select Case Choose((i Mod 12) + 1, 1, 2, 1, 2, 1, 1, 2, 1, 2, 1, 2, 1)
                    Case 1 'Weiß
                        .Width = 29
                        .Height = 101
                        .Image = picTasteWeiss1.Image
                        .Left = iLeft
                        ' White keys step 28 pixels but are 29 wide, so neighbours overlap by one
                        ' pixel.
                        iLeft = iLeft + 28
                    Case Else
                        .Width = 15
                        .Height = 65
                        .Image = picTasteSchwarz1.Image
                        ' Shifting back 7 places the 15-wide black key across the boundary to the
                        ' next white key.
                        .Left = iLeft - 7
                End Select

                .BringToFront()
                .Top = 25
                .Visible = True

                AddHandler .MouseDown, AddressOf picTaste_MouseDown
                AddHandler .MouseUp, AddressOf picTaste_MouseUp
                AddHandler .MouseEnter, AddressOf picTaste_MouseEnter
                AddHandler .MouseLeave, AddressOf picTaste_MouseLeave

            End With
        Next i

        ' A second pass lifts the black keys above every white key, because white keys created
        ' after them would otherwise cover them.
        For i = 0 To UBound(picTasten)
            Select Case Choose((i Mod 12) + 1, 1, 2, 1, 2, 1, 1, 2, 1, 2, 1, 2, 1)
                Case Is <> 1 'Nicht Weiß
                    picTasten(i).BringToFront()
            End Select
        Next i

        Me.pnlKlavier.Refresh()
    End Sub

End Class
