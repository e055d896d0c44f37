''' <summary>
''' A skin file: what SaveSkin writes and LoadSkin reads back, through SkinStore.
''' </summary>
Public NotInheritable Class Ruler
    Public Name As String
    Public SkinEnabled As Boolean
    Public LineBoxes As Color
    Public LineTicksAndSides As Color
    Public Numbers As Color
    Public LineLength As Color
    Public LineMeasuring As Color
    Public LineMidpoint As Color
    Public LineThirds As Color
    Public LineGoldenRatio As Color
    Public TransparencyColour As Color
    Public Tiled As Boolean
    Public HorizontalRotation As Integer
    Public VerticalRotation As Integer
    Public HorizontalBackground As Image
    Public VerticalBackground As Image
    Public BackgroundImageFileName As String
    Public Opacity As Single
End Class
