Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml
Imports W = DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml.CustomProperties
Imports DocumentFormat.OpenXml.VariantTypes

Partial Module SharedCode

#Region "Custom property name matches"

    Partial Friend NotInheritable Class CustomPropertyNameMatch
        Public PropertyName As String

        ''' <summary>
        ''' Name match for custom document properties: true when the name equals PropertyName. The cast throws
        ''' for any element that is not a CustomDocumentProperty.
        ''' </summary>
        Friend Function IsMatch(p As OpenXmlElement) As Boolean
            Return CType(p, CustomDocumentProperty).Name.Value = PropertyName
        End Function
    End Class

    Friend NotInheritable Class SecondCustomPropertyNameMatch
        Public PropertyName As String

        ''' <summary>
        ''' Same name match as CustomPropertyNameMatch.IsMatch.
        ''' </summary>
        Friend Function IsMatch(p As OpenXmlElement) As Boolean
            Return CType(p, CustomDocumentProperty).Name.Value = PropertyName
        End Function
    End Class
#End Region
End Module
