''' <summary>
''' The program's images. Their art is missing, so each is a blank placeholder of a ruler's
''' proportions, built into the program from Resources/.
''' </summary>
Friend Module ImageResources

    Friend ReadOnly Property Grid As Bitmap
        Get
            Return LoadImage("Grid")
        End Get
    End Property

    Friend ReadOnly Property External As Bitmap
        Get
            Return LoadImage("External")
        End Get
    End Property

    Friend ReadOnly Property Media As Bitmap
        Get
            Return LoadImage("Media")
        End Get
    End Property

    Friend ReadOnly Property Trying As Bitmap
        Get
            Return LoadImage("Trying")
        End Get
    End Property

    Private Function LoadImage(ByVal name As String) As Bitmap
        Using stream As IO.Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("galvorix." & name & ".png"), source As Image = Image.FromStream(stream)
            Return New Bitmap(source)
        End Using
    End Function

End Module
