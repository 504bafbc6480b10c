Namespace My.Resources

    ''' <summary>
    ''' Die Bilder aus My\Resources.resx (Menüs und Werkzeugleisten).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("LanreRix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function Bild(ByVal sName As String) As System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(sName), System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property SoftwareInfo() As System.Drawing.Bitmap
            Get
                Return Bild("SoftwareInfo")
            End Get
        End Property

        Friend ReadOnly Property SoftwareStarten() As System.Drawing.Bitmap
            Get
                Return Bild("SoftwareStarten")
            End Get
        End Property

        Friend ReadOnly Property Installation() As System.Drawing.Bitmap
            Get
                Return Bild("Installation")
            End Get
        End Property

        Friend ReadOnly Property Download() As System.Drawing.Bitmap
            Get
                Return Bild("Download")
            End Get
        End Property

        Friend ReadOnly Property SoftwareOrdner() As System.Drawing.Bitmap
            Get
                Return Bild("SoftwareOrdner")
            End Get
        End Property

        Friend ReadOnly Property DeckblattAktualisieren() As System.Drawing.Bitmap
            Get
                Return Bild("DeckblattAktualisieren")
            End Get
        End Property

        Friend ReadOnly Property Home() As System.Drawing.Bitmap
            Get
                Return Bild("Home")
            End Get
        End Property

        Friend ReadOnly Property MidiDetails() As System.Drawing.Bitmap
            Get
                Return Bild("MidiDetails")
            End Get
        End Property

        Friend ReadOnly Property Aufnahme() As System.Drawing.Bitmap
            Get
                Return Bild("Aufnahme")
            End Get
        End Property

        Friend ReadOnly Property Abspielen() As System.Drawing.Bitmap
            Get
                Return Bild("Abspielen")
            End Get
        End Property

        Friend ReadOnly Property Schnellstarter() As System.Drawing.Bitmap
            Get
                Return Bild("Schnellstarter")
            End Get
        End Property

        Friend ReadOnly Property Stopp() As System.Drawing.Bitmap
            Get
                Return Bild("Stopp")
            End Get
        End Property

        Friend ReadOnly Property Pause() As System.Drawing.Bitmap
            Get
                Return Bild("Pause")
            End Get
        End Property

        Friend ReadOnly Property Zurueck() As System.Drawing.Bitmap
            Get
                Return Bild("Zurueck")
            End Get
        End Property

        Friend ReadOnly Property Vorwaerts() As System.Drawing.Bitmap
            Get
                Return Bild("Vorwaerts")
            End Get
        End Property

        Friend ReadOnly Property Online() As System.Drawing.Bitmap
            Get
                Return Bild("Online")
            End Get
        End Property

    End Module
End Namespace
