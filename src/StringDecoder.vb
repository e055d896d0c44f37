''' <summary>
''' Stand-in for the program's hidden string table. It decodes nothing: each id answers with its
''' own text, so every caller still gets a string while the hidden texts stay hidden.
''' </summary>
Friend NotInheritable Class StringDecoder

    Friend Shared Function LookupString(ByVal id As Integer) As String
        Return id.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
