Partial Public Class FrmWordToEPUB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The words the EPUB itself shows (landmarks, page labels and so on), by primary language
    ''' subtag and then by key. English must hold every key; the other languages may lack some.
    ''' </summary>
    Private Shared ReadOnly localDocumentStrings As New Dictionary(Of String, Dictionary(Of String, String)) From {
        {"en", New Dictionary(Of String, String) From {
            {"page", "Page"}, {"pagelist", "Page list"}, {"landmarks", "Landmarks"}, {"cover", "Cover"},
            {"titlepage", "Title page"}, {"tableOfContentsTitle", "Table of Contents"},
            {"startofcontent", "Start of content"}, {"aside", "Aside"}}},
        {"fr", New Dictionary(Of String, String) From {
            {"page", "Page"}, {"pagelist", "Liste des pages"}, {"landmarks", "Repères"}, {"cover", "Couverture"},
            {"titlepage", "Page de titre"}, {"tableOfContentsTitle", "Table des matières"},
            {"startofcontent", "Début du contenu"}, {"aside", "Encadré"}}},
        {"es", New Dictionary(Of String, String) From {
            {"page", "Página"}, {"pagelist", "Lista de páginas"}, {"landmarks", "Puntos de referencia"}, {"cover", "Cubierta"},
            {"titlepage", "Portada"}, {"tableOfContentsTitle", "Índice"},
            {"startofcontent", "Inicio del contenido"}, {"aside", "Recuadro"}}},
        {"de", New Dictionary(Of String, String) From {
            {"page", "Seite"}, {"pagelist", "Seitenliste"}, {"landmarks", "Orientierungspunkte"}, {"cover", "Umschlag"},
            {"titlepage", "Titelseite"}, {"tableOfContentsTitle", "Inhaltsverzeichnis"},
            {"startofcontent", "Beginn des Inhalts"}, {"aside", "Infokasten"}}}
    }

    ''' <summary>
    ''' The text for key in the document's language, looked up by the primary subtag ("fr-ca"
    ''' uses "fr"). When that language has no text for the key the English text is used and
    ''' missingLocalStrings is set, so the conversion warns that some English may be included.
    ''' An empty language code counts as English; a key English lacks is returned as it is.
    ''' </summary>
    Public Function LocalDocumentText(ByVal languageCode As String, ByVal key As String) As String
        Dim language As String = SharedCode.JustTwoLanguageLetters(languageCode)
        If language = "" Then language = "en"

        Dim languageStrings As Dictionary(Of String, String) = Nothing
        Dim thisText As String = Nothing
        If localDocumentStrings.TryGetValue(language, languageStrings) AndAlso languageStrings.TryGetValue(key, thisText) Then
            Return thisText
        End If

        If language <> "en" Then
            If missingLocalStrings = False Then logger.Debug("No local text for " & key & " in language " & languageCode)
            missingLocalStrings = True
        End If
        If localDocumentStrings("en").TryGetValue(key, thisText) Then
            Return thisText
        End If
        logger.Debug("No text at all for " & key)
        Return key
    End Function

End Class
