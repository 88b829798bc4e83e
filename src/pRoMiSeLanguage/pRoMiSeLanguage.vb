Namespace pRoMiSeLanguage
    Public Class Language_Data
        Public Lang As String
    End Class

    ''' <summary>Reads a page's texts from a language file: Form/Section/Item elements, one attribute Lang1, Lang2, ... per language.</summary>
    Public Class pRoMiSeLanguage
        ''' <summary>
        ''' Loads the XML file again on every call and returns one entry per matching Item, in
        ''' document order; a negative itemID drops the ID filter and returns every Item of the
        ''' section.
        ''' </summary>
        Public Shared Function ListLangInfo(ByVal formID As Integer, ByVal sectionID As Integer, ByVal itemID As Integer, ByVal langID As Integer, ByVal xmlPath As String) As List(Of Language_Data)
            Dim doc As New System.Xml.XmlDocument
            Using reader As New IO.StreamReader(xmlPath)
                doc.Load(reader)
            End Using
            Dim path As String = "/Languages/Form[@ID='" & formID & "']/Section[@ID='" & sectionID & "']/Item"
            If itemID > -1 Then path &= "[@ID='" & itemID & "']"
            Dim result As New List(Of Language_Data)
            For Each item As System.Xml.XmlElement In doc.SelectNodes(path)
                ' An Item without the attribute for this language gives an empty string, since
                ' GetAttribute returns "" for a missing attribute.
                result.Add(New Language_Data With {.Lang = item.GetAttribute("Lang" & langID)})
            Next
            Return result
        End Function
    End Class
End Namespace
