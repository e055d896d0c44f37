Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>
''' Saves an object's public fields to an XML file and loads them back: colours as ARGB numbers,
''' images as base64 PNG and everything else as invariant text.
''' </summary>
Friend NotInheritable Class SkinStore(Of T As New)

    Friend Shared Function Load(ByVal path As String) As T
        Dim result As New T
        Dim root As XElement = XDocument.Load(path).Root
        For Each field As FieldInfo In GetType(T).GetFields()
            Dim node As XElement = root.Element(field.Name)
            If node IsNot Nothing Then
                field.SetValue(result, FromText(node.Value, field.FieldType))
            End If
        Next
        Return result
    End Function

    Friend Shared Sub Save(ByVal obj As T, ByVal path As String)
        Dim root As New XElement(GetType(T).Name)
        For Each field As FieldInfo In GetType(T).GetFields()
            root.Add(New XElement(field.Name, ToText(field.GetValue(obj))))
        Next
        root.Save(path)
    End Sub

    Private Shared Function ToText(ByVal value As Object) As String
        If TypeOf value Is Color Then
            Return CType(value, Color).ToArgb().ToString(CultureInfo.InvariantCulture)
        ElseIf TypeOf value Is Image Then
            Using stream As New MemoryStream
                CType(value, Image).Save(stream, Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(stream.ToArray())
            End Using
        End If
        Return Convert.ToString(value, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function FromText(ByVal text As String, ByVal type As Type) As Object
        If type Is GetType(Color) Then
            Return Color.FromArgb(Integer.Parse(text, CultureInfo.InvariantCulture))
        ElseIf type Is GetType(Image) Then
            If text.Length = 0 Then Return Nothing
            ' The bitmap is copied so that it does not depend on the stream after it closes.
            Using stream As New MemoryStream(Convert.FromBase64String(text)), source As Image = Image.FromStream(stream)
                Return New Bitmap(source)
            End Using
        End If
        Return Convert.ChangeType(text, type, CultureInfo.InvariantCulture)
    End Function

End Class
