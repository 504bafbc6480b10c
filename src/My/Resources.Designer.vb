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

        Friend ReadOnly Property wri12() As System.Drawing.Bitmap
            Get
                Return Bild("wri12")
            End Get
        End Property

        Friend ReadOnly Property t___I256() As System.Drawing.Bitmap
            Get
                Return Bild("t___I256")
            End Get
        End Property

        Friend ReadOnly Property ICO3999() As System.Drawing.Bitmap
            Get
                Return Bild("ICO3999")
            End Get
        End Property

        Friend ReadOnly Property ICO326() As System.Drawing.Bitmap
            Get
                Return Bild("ICO326")
            End Get
        End Property

        Friend ReadOnly Property _2___I172() As System.Drawing.Bitmap
            Get
                Return Bild("_2___I172")
            End Get
        End Property

        Friend ReadOnly Property ICO3897() As System.Drawing.Bitmap
            Get
                Return Bild("ICO3897")
            End Get
        End Property

        Friend ReadOnly Property Home() As System.Drawing.Bitmap
            Get
                Return Bild("Home")
            End Get
        End Property

        Friend ReadOnly Property _175() As System.Drawing.Bitmap
            Get
                Return Bild("_175")
            End Get
        End Property

        Friend ReadOnly Property _1978() As System.Drawing.Bitmap
            Get
                Return Bild("_1978")
            End Get
        End Property

        Friend ReadOnly Property _1977() As System.Drawing.Bitmap
            Get
                Return Bild("_1977")
            End Get
        End Property

        Friend ReadOnly Property _502() As System.Drawing.Bitmap
            Get
                Return Bild("_502")
            End Get
        End Property

        Friend ReadOnly Property _1981() As System.Drawing.Bitmap
            Get
                Return Bild("_1981")
            End Get
        End Property

        Friend ReadOnly Property _1979() As System.Drawing.Bitmap
            Get
                Return Bild("_1979")
            End Get
        End Property

        Friend ReadOnly Property E___I428() As System.Drawing.Bitmap
            Get
                Return Bild("E___I428")
            End Get
        End Property

        Friend ReadOnly Property E___I431() As System.Drawing.Bitmap
            Get
                Return Bild("E___I431")
            End Get
        End Property

        Friend ReadOnly Property _891() As System.Drawing.Bitmap
            Get
                Return Bild("_891")
            End Get
        End Property

    End Module
End Namespace
