Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml
Imports W = DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml.CustomProperties
Imports DocumentFormat.OpenXml.VariantTypes

Partial Module SharedCode

#Region "AppVersion"

    Partial Friend NotInheritable Class v
        Public cv As String

        ''' <summary>
        ''' Name match for custom document properties: true when the name equals cv. The cast throws
        ''' for any element that is not a CustomDocumentProperty.
        ''' </summary>
        Friend Function cw(p As OpenXmlElement) As Boolean
            Return CType(p, CustomDocumentProperty).Name.Value = cv
        End Function
    End Class

    Friend NotInheritable Class x
        Public cx As String

        ''' <summary>
        ''' Same name match as cw, but against cx.
        ''' </summary>
        Friend Function cy(p As OpenXmlElement) As Boolean
            Return CType(p, CustomDocumentProperty).Name.Value = cx
        End Function
    End Class
#End Region
End Module
