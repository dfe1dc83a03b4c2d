Namespace My.Resources

    ' The images that the forms name, from the project's Resources.resx (blank placeholder art).
    Partial Friend Module Resources

        ''' <summary>
        ''' Serves five bitmaps from one shared ResourceManager over the "Families.Resources"
        ''' resources in this module's assembly. Each property fetches its entry by name with
        ''' resourceCulture and casts it to Bitmap.
        ''' </summary>
        Private ReadOnly formImages As New Global.System.Resources.ResourceManager("Families.Resources", GetType(Resources).Assembly)

        ''' <summary>
        ''' The lookup uses only the quoted key, so renaming a property leaves lookup unchanged,
        ''' while renaming the resx entry needs the key updated.
        ''' </summary>
        Friend ReadOnly Property back() As Global.System.Drawing.Bitmap
            Get
                ' GetObject returns Nothing for an unknown key, and CType passes that through as
                ' Nothing. An entry of another type throws InvalidCastException.
                Return CType(formImages.GetObject("back", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Sankaran() As Global.System.Drawing.Bitmap
            Get
                Return CType(formImages.GetObject("Sankaran", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Miasmsignored1() As Global.System.Drawing.Bitmap
            Get
                Return CType(formImages.GetObject("Miasmsignored1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RemedyAnalysis() As Global.System.Drawing.Bitmap
            Get
                Return CType(formImages.GetObject("RemedyAnalysis", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ignoremiasms() As Global.System.Drawing.Bitmap
            Get
                Return CType(formImages.GetObject("Ignoremiasms", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
