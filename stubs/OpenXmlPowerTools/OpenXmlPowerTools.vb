' Small replacement for the two OpenXmlPowerTools members SaveasEPUB uses (the library is not
' served by any registry): the XML of a package part, and the outline level of a paragraph style.
' Compiled into SaveasEPUB by its project file.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Xml
Imports DocumentFormat.OpenXml.Packaging

Namespace Global.OpenXmlPowerTools

    Public Module PtOpenXmlExtensions

        ''' <summary>
        ''' The part's XML, read once and kept on the part as an annotation.
        ''' </summary>
        <Extension()>
        Public Function GetXDocument(part As OpenXmlPart) As XDocument
            Dim partXDocument As XDocument = part.Annotation(Of XDocument)()
            If partXDocument Is Nothing Then
                Using partStream As Stream = part.GetStream(), reader As XmlReader = XmlReader.Create(partStream)
                    partXDocument = XDocument.Load(reader)
                End Using
                part.AddAnnotation(partXDocument)
            End If
            Return partXDocument
        End Function
    End Module

    Public NotInheritable Class OpenXmlPowerToolsUtilities

        ''' <summary>
        ''' The outline level (w:outlineLvl, "0" for the top level) of a paragraph style, taken from
        ''' the style itself or else from the styles it is based on; "" when none of them has one.
        ''' </summary>
        Public Shared Function GetEffectiveHeadingLevel(stylesPart As StyleDefinitionsPart, styleId As String) As String
            Dim w As XNamespace = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
            Dim styles As XElement = stylesPart.GetXDocument().Root
            Dim seen As New List(Of String)
            Do While styleId <> "" AndAlso Not seen.Contains(styleId)
                seen.Add(styleId)
                Dim id As String = styleId
                Dim style As XElement = styles.Elements(w + "style").FirstOrDefault(Function(s) CStr(s.Attribute(w + "styleId")) = id)
                If style Is Nothing Then Exit Do
                Dim outlineLvl As XElement = style.Elements(w + "pPr").Elements(w + "outlineLvl").FirstOrDefault()
                If outlineLvl IsNot Nothing Then Return CStr(outlineLvl.Attribute(w + "val"))
                styleId = CStr(style.Elements(w + "basedOn").Attributes(w + "val").FirstOrDefault())
            Loop
            Return ""
        End Function
    End Class

End Namespace
