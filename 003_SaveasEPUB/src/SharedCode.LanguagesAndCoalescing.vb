' Works out a language tag for each text run of a Word document and either tallies characters per
' tag or wraps runs in language spans, and separately merges adjacent same-format runs inside a
' paragraph's XML. LangByRun resolves a run's tag through a chain: the run's own w:lang attribute
' for the run's script, then its run style, its paragraph style, the app-wide default paragraph
' language, and finally the styles.xml document defaults, where the Normal style can override one
' script's default. It reads the shared module members paraStyleLang, runStyleLang and
' defaultParaLang. In "analysis" mode it ranks tags by character count and writes
' FrmWordToEPUB.EPUBmetadataLanguageCode and OtherLanguages. In "markup" mode it compares each
' run's tag with that metadata code, so the value the analysis pass sets decides which runs get a
' span.
Imports DocumentFormat.OpenXml.Packaging
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports DocumentFormat.OpenXml

Partial Module SharedCode


    ''' <summary>
    ''' Walks every paragraph and run of the main document part and resolves one language tag per
    ''' non-blank run. subMode "analysis" only counts characters per tag and sets the book's main
    ''' and other languages. subMode "markup" inserts spans for runs whose tag differs from the main
    ''' language. Any other value walks the document but records nothing. The return value is True
    ''' only in markup mode, once a tagged run has been handled without an exception; otherwise it
    ''' stays Nothing.
    ''' </summary>
    Public Function LangByRun(thisMainDocumentPart As MainDocumentPart, thisStylePart As StyleDefinitionsPart, subMode As String)
        Dim normalStyleLang As String
        Dim thisParaStyleID As String
        Dim styleLangTag As String
        Dim runStyleID As String
        Dim runLangTag As String
        Dim docDefaultLang, docDefaultLangBidi, docDefaultLangEastAsia As String
        Dim result
        Dim langTagAssignment As New Dictionary(Of String, Integer)
        Dim noOfRuns As Integer
        Dim charsInRuns As Integer
        Dim langList As String

        'Get default language tag from style settings
        Try
            If Not thisStylePart Is Nothing AndAlso
                Not thisStylePart.Styles Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages.Val Is Nothing Then
                ' The document-wide Latin default comes from
                ' w:docDefaults/w:rPrDefault/w:lang/@w:val, lowercased with underscores turned
                ' into hyphens, so "en_GB" becomes "en-gb".
                docDefaultLang = thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages.Val.ToString.ToLower.Replace("_", "-")
            Else
                ' An empty Latin default also becomes the fallback for the Bidi and EastAsia
                ' defaults below.
                docDefaultLang = ""
            End If
        Catch
            FrmWordToEPUB.logger.Debug("Exception thrown when checking Latin language in default paragraph properties")
        End Try

        Try
            If Not thisStylePart Is Nothing AndAlso
                Not thisStylePart.Styles Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages.Bidi Is Nothing Then
                docDefaultLangBidi = thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages.Bidi.ToString.ToLower.Replace("_", "-")
            Else
                ' Falling back to the Latin default means a document that sets only w:val still
                ' yields a default for every script class.
                docDefaultLangBidi = docDefaultLang
            End If
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when checking Bidi language in default paragraph properties")
            docDefaultLangBidi = docDefaultLang
        End Try

        Try
            If Not thisStylePart Is Nothing AndAlso
                Not thisStylePart.Styles Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages Is Nothing AndAlso
                Not thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages.EastAsia Is Nothing Then
                docDefaultLangEastAsia = thisStylePart.Styles.DocDefaults.RunPropertiesDefault.RunPropertiesBaseStyle.Languages.EastAsia.ToString.ToLower.Replace("_", "-")
            Else
                docDefaultLangEastAsia = docDefaultLang
            End If
        Catch ex As Exception
            FrmWordToEPUB.logger.Debug("Exception thrown when checking EastAsia language in default paragraph properties")
            docDefaultLangEastAsia = docDefaultLang
        End Try

        Try
            ' paraStyleLang values carry a five-character script prefix ("lati_", "bidi_" or
            ' "east_") before the tag. The Normal style's entry replaces the styles.xml default
            ' for that one script only. A missing key leaves normalStyleLang as Nothing, and
            ' no branch matches.
            paraStyleLang.TryGetValue("Normal", normalStyleLang)
            ' Logs the raw Normal-style entry, including its script prefix.
            FrmWordToEPUB.logger.Debug(normalStyleLang)
            If Left(normalStyleLang, 5) = "lati_" Then
                docDefaultLang = normalStyleLang.Substring(5)
            ElseIf Left(normalStyleLang, 5) = "bidi_" Then
                docDefaultLangBidi = normalStyleLang.Substring(5)
            ElseIf Left(normalStyleLang, 5) = "east_" Then
                docDefaultLangEastAsia = normalStyleLang.Substring(5)
            End If
        Catch ex As Exception

        End Try

        'Identify language for each run
        Dim paraCount = 0
        ' Descendants walks all paragraphs under the document in document order, including those
        ' nested in tables.
        For Each para In thisMainDocumentPart.Document.Descendants(Of Wordprocessing.Paragraph)
            paraCount += 1
            ' Prints one progress dot per 100 paragraphs, and only when verbose messages are on.
            If paraCount Mod 100 = 0 AndAlso My.Settings.VerboseMessages Then
                AddToMessage(".")
            End If
            ' These are reset per paragraph so an unstyled paragraph does not inherit the previous
            ' paragraph's style or language. An empty thisParaStyleID later allows the app-wide
            ' default paragraph language.
            thisParaStyleID = ""
            styleLangTag = ""
            'Save the paragraph's style ID
            If Not para.ParagraphProperties Is Nothing Then
                If Not para.ParagraphProperties.ParagraphStyleId Is Nothing Then
                    ' This is the style ID from w:pStyle, which is the key used for the
                    ' paraStyleLang lookup.
                    thisParaStyleID = para.ParagraphProperties.ParagraphStyleId.Val.ToString
                End If
            End If
            ' When the style ID has no entry, TryGetValue sets styleLangTag to Nothing rather than
            ' leaving it "", which is why the paragraph-style step checks for Nothing.
            paraStyleLang.TryGetValue(thisParaStyleID, styleLangTag)
            ' Descendants also reaches runs nested inside hyperlinks and similar wrappers, not
            ' just direct children of the paragraph.
            For Each run In para.Descendants(Of Wordprocessing.Run)
                runLangTag = ""
                ' Runs holding only whitespace get no tag in either mode and do not count toward
                ' the run or character totals.
                If Trim(run.InnerText) <> "" Then
                    'Determine Unicde range
                    Dim runText = Trim(run.InnerText)
                    Dim runStyleName = ""
                    Dim runStyleLangTag = ""
                    Dim runStyleBasedOn = ""
                    Dim unicodePlane = ""
                    Dim langCode = ""
                    Dim langCodeBidi = ""
                    Dim langCodeEastAsia = ""

                    ' Script class is decided by Unicode block, and a single matching character
                    ' anywhere in the run is enough. East Asian blocks are tested first, so a run
                    ' mixing Hangul and Arabic counts as EastAsia. Text in no listed block, such
                    ' as Latin, Cyrillic, Greek, digits or punctuation, is classed Latin.
                    If Regex.IsMatch(run.InnerText, "\p{IsHangulJamo}") Or
                Regex.IsMatch(runText, "\p{IsHanunoo}") Or
                Regex.IsMatch(runText, "\p{IsHangulCompatibilityJamo}") Or
                Regex.IsMatch(runText, "\p{IsHangulSyllables}") Or
                Regex.IsMatch(runText, "\p{IsBopomofo}") Or
                Regex.IsMatch(runText, "\p{IsBopomofoExtended}") Or
                Regex.IsMatch(runText, "\p{IsHiragana}") Or
                Regex.IsMatch(runText, "\p{IsKatakana}") Or
                Regex.IsMatch(runText, "\p{IsKatakanaPhoneticExtensions}") Or
                Regex.IsMatch(runText, "\p{IsYiRadicals}") Or
                Regex.IsMatch(runText, "\p{IsYiSyllables}") Or
                Regex.IsMatch(runText, "\p{IsYijingHexagramSymbols}") Or
                Regex.IsMatch(runText, "\p{IsKatakana}") Then
                        unicodePlane = "EastAsia"

                    ElseIf Regex.IsMatch(runText, "\p{IsArabic}") Or
                    Regex.IsMatch(runText, "\p{IsArabicPresentationForms-A}") Or
                    Regex.IsMatch(runText, "\p{IsArabicPresentationForms-B}") Or
                    Regex.IsMatch(runText, "\p{IsSyriac}") Or
                    Regex.IsMatch(runText, "\p{IsThaana}") Or
                    Regex.IsMatch(runText, "\p{IsBengali}") Or
                    Regex.IsMatch(runText, "\p{IsDevanagari}") Or
                    Regex.IsMatch(runText, "\p{IsBengali}") Or
                    Regex.IsMatch(runText, "\p{IsGurmukhi}") Or
                    Regex.IsMatch(runText, "\p{IsGujarati}") Or
                    Regex.IsMatch(runText, "\p{IsOriya}") Or
                    Regex.IsMatch(runText, "\p{IsTamil}") Or
                    Regex.IsMatch(runText, "\p{IsTelugu}") Or
                    Regex.IsMatch(runText, "\p{IsKannada}") Or
                    Regex.IsMatch(runText, "\p{IsMalayalam}") Or
                    Regex.IsMatch(runText, "\p{IsSinhala}") Or
                    Regex.IsMatch(runText, "\p{IsThai}") Or
                    Regex.IsMatch(runText, "\p{IsLao}") Or
                    Regex.IsMatch(runText, "\p{IsTibetan}") Or
                    Regex.IsMatch(runText, "\p{IsMyanmar}") Or
                    Regex.IsMatch(runText, "\p{IsGeorgian}") Or
                    Regex.IsMatch(runText, "\p{IsHebrew}") Then
                        ' Indic, Southeast Asian, Tibetan and Georgian blocks are grouped with the
                        ' right-to-left scripts here, so they take the w:bidi language attribute.
                        unicodePlane = "BiDi"

                    Else
                        unicodePlane = "Latin"
                    End If

                    ' Each w:lang attribute is lowercased and cut to five characters: "en-GB"
                    ' gives "en-gb", and "sr-Latn-RS" gives "sr-la". An attribute that is absent
                    ' leaves its code "".
                    If Not run.RunProperties Is Nothing Then
                        If Not run.RunProperties.Languages Is Nothing Then
                            If Not run.RunProperties.Languages.Val Is Nothing Then
                                langCode = run.RunProperties.Languages.Val.Value.ToLower
                                If langCode <> "" AndAlso langCode.Length > 5 Then
                                    langCode = Left(langCode, 5)
                                End If
                            Else
                                langCode = ""
                            End If
                            If Not run.RunProperties.Languages.Bidi Is Nothing Then
                                langCodeBidi = run.RunProperties.Languages.Bidi.Value.ToLower
                                If langCodeBidi <> "" AndAlso langCodeBidi.Length > 5 Then
                                    langCodeBidi = Left(langCodeBidi, 5)
                                End If
                            Else
                                langCodeBidi = ""
                            End If
                            If Not run.RunProperties.Languages.EastAsia Is Nothing Then
                                langCodeEastAsia = run.RunProperties.Languages.EastAsia.Value.ToLower
                                If langCodeEastAsia <> "" AndAlso langCodeEastAsia.Length > 5 Then
                                    langCodeEastAsia = Left(langCodeEastAsia, 5)
                                End If
                            Else
                                langCodeEastAsia = ""
                            End If
                        End If
                    End If

                    ' Only the attribute that matches the detected script is used. A Latin-text
                    ' run whose w:lang sets only w:eastAsia gets no tag at this step.
                    If unicodePlane = "EastAsia" And langCodeEastAsia <> "" Then
                        runLangTag = langCodeEastAsia
                    ElseIf unicodePlane = "BiDi" And langCodeBidi <> "" Then
                        runLangTag = langCodeBidi
                    ElseIf unicodePlane = "Latin" And langCode <> "" Then
                        runLangTag = langCode
                    End If

                    'No language set for run
                    'so look for language tag from run style
                    If runLangTag = "" Then
                        If Not run.RunProperties Is Nothing Then
                            If Not run.RunProperties.RunStyle Is Nothing Then
                                ' The run style's entry in runStyleLang is used as stored, with no
                                ' script-prefix check and no stripping, unlike paragraph style
                                ' entries.
                                runStyleID = CStr(run.RunProperties.RunStyle.Val)
                                runStyleLang.TryGetValue(runStyleID, runStyleLangTag)
                                If runStyleLangTag IsNot "" Then
                                    runLangTag = runStyleLangTag
                                End If
                            End If
                        End If
                    End If

                    'No language still set for run
                    'so look for language tag from paragraph style
                    If runLangTag = "" AndAlso Not styleLangTag Is Nothing And styleLangTag IsNot "" Then
                        If unicodePlane = "EastAsia" And Left(styleLangTag, 5) = "east_" Then
                            runLangTag = styleLangTag.Substring(5)
                            FrmWordToEPUB.logger.Debug("Language applied from paragraph style: " + styleLangTag)
                        ElseIf unicodePlane = "BiDi" And Left(styleLangTag, 5) = "bidi_" Then
                            runLangTag = styleLangTag.Substring(5)
                            FrmWordToEPUB.logger.Debug("Language applied from paragraph style: " + styleLangTag)
                        ElseIf Left(styleLangTag, 5) = "lati_" Then
                            runLangTag = styleLangTag.Substring(5)
                            FrmWordToEPUB.logger.Debug("Language applied from paragraph style: " + styleLangTag)
                        End If
                    End If

                    'Check for App-Wide default paragraph language set on language tab
                    'or settings in Styles.xml as proxy for default paragraph language
                    If runLangTag = "" Then
                        If unicodePlane = "EastAsia" Then
                            If langCodeEastAsia <> "" Then
                                runLangTag = langCodeEastAsia
                            ElseIf thisParaStyleID = "" And defaultParaLang <> "" AndAlso Left(defaultParaLang, 5) = "east_" Then
                                runLangTag = defaultParaLang.Substring(5)
                            Else
                                runLangTag = docDefaultLangEastAsia
                            End If
                        ElseIf unicodePlane = "BiDi" Then
                            If langCodeBidi <> "" Then
                                runLangTag = langCodeBidi
                            ElseIf thisParaStyleID = "" And defaultParaLang <> "" AndAlso Left(defaultParaLang, 5) = "bidi_" Then
                                runLangTag = defaultParaLang.Substring(5)
                            Else
                                runLangTag = docDefaultLangBidi
                            End If
                        Else
                            If langCode <> "" Then
                                runLangTag = langCode
                            ElseIf thisParaStyleID = "" And defaultParaLang <> "" AndAlso Left(defaultParaLang, 5) = "lati_" Then
                                runLangTag = defaultParaLang.Substring(5)
                            Else
                                runLangTag = docDefaultLang
                            End If
                        End If
                    End If

                    ' The document defaults can be "", so a run may still end up untagged and is
                    ' then skipped in both modes.
                    If runLangTag <> "" Then
                        runLangTag = runLangTag.ToLower
                        ' Counts use the trimmed run text, so surrounding spaces do not add weight
                        ' to a language.
                        If subMode = "analysis" Then
                            'Count the characters found for each identified lang to analyse the doc
                            Dim thisCount As Integer
                            Try
                                If Not langTagAssignment.TryGetValue(runLangTag, thisCount) Then
                                    langTagAssignment.Add(runLangTag, runText.Length)
                                Else
                                    ' Example: runs of 12 and 30 characters tagged "fr-fr" leave
                                    ' the entry at 42.
                                    langTagAssignment.Item(runLangTag) = thisCount + runText.Length
                                End If
                                noOfRuns = noOfRuns + 1
                                charsInRuns = charsInRuns + runText.Length
                            Catch ex As Exception
                                FrmWordToEPUB.logger.Debug("Whilst trying to add langtag" + ex.Message)
                            End Try
                        ElseIf subMode = "markup" Then
                            'Mark up the specific language where necessary. i.e. differs from default lang (in the first 5 chars) 
                            If runLangTag.Length > 5 Then
                                ' In markup mode tags are cut to five characters before the
                                ' comparison, so "en-us-x" and "en-us" are treated as the same
                                ' tag.
                                runLangTag = Left(runLangTag, 5)
                            End If
                            Try
                                ' Runs whose trimmed text starts with "@@" are never wrapped,
                                ' although their tag still goes into the logged list.
                                If runLangTag <> FrmWordToEPUB.EPUBmetadataLanguageCode And Left(runText, 2) <> "@@" Then
                                    ' The same tag fills both the xml:lang and lang attributes,
                                    ' for example xml:lang="fr-fr" lang="fr-fr".
                                    InsertTag(run, "span", String.Format("xml:lang=""{0}"" lang=""{0}""", runLangTag))
                                    ' OtherLanguages is a ", "-separated list, and the Split check
                                    ' keeps each tag in it once.
                                    If Not Split(FrmWordToEPUB.OtherLanguages, ", ").Contains(runLangTag) Then
                                        If FrmWordToEPUB.OtherLanguages = "" Then
                                            FrmWordToEPUB.OtherLanguages = runLangTag
                                        Else
                                            FrmWordToEPUB.OtherLanguages += ", " + runLangTag
                                        End If
                                    End If
                                End If
                                ' langList collects every tag marked up, including ones equal to
                                ' the main language, and is used only for the closing log line.
                                If langList = "" Then
                                    langList = runLangTag
                                ElseIf Not langList.Contains(runLangTag) Then
                                    langList = langList + ", " + runLangTag
                                End If
                                ' The function returns True once at least one tagged run has been
                                ' processed without an exception.
                                result = True
                            Catch ex As Exception
                                FrmWordToEPUB.logger.Debug(ex.Message)
                            End Try
                        End If
                    End If
                End If
            Next
        Next
        If subMode = "analysis" Then
            'Lang for the doc as a whole
            Dim LangTagCountSorted As Dictionary(Of String, Integer) = (From pair In langTagAssignment Order By pair.Value Descending).ToDictionary(Function(p) p.Key, Function(p) p.Value)
            Dim allKeys As List(Of String) = LangTagCountSorted.Keys.ToList
            Dim z = 0
            For Each key In allKeys
                z = z + 1
                ' Logs each tag's share of all counted characters, for example 100 * 900 / 1000 =
                ' 90.
                FrmWordToEPUB.logger.Debug(CStr(LangTagCountSorted(key)) & " -> " & key & " " & CStr(100 * LangTagCountSorted(key) / charsInRuns))
                If z = 1 Then
                    FrmWordToEPUB.EPUBmetadataLanguageCode = key
                ElseIf z = 2 Then
                    ' The second-ranked tag replaces any earlier OtherLanguages value. When only
                    ' one tag was found, OtherLanguages is left unchanged.
                    FrmWordToEPUB.OtherLanguages = key
                Else
                    FrmWordToEPUB.OtherLanguages = FrmWordToEPUB.OtherLanguages + ", " + key
                End If
            Next
            FrmWordToEPUB.logger.Debug("Total number of runs is " + CStr(noOfRuns))
        ElseIf subMode = "markup" And langList <> "" Then
            ' The log prefixes the list with the main language, which may then appear twice.
            FrmWordToEPUB.logger.Debug("Marked up languages : " + FrmWordToEPUB.EPUBmetadataLanguageCode + ", " + langList)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Removes every {!{...}!} marker and then trims spaces. The match is non-greedy, so
    ''' "a{!{x}!}b{!{y}!}c" becomes "abc" rather than losing "b".
    ''' </summary>
    Public Function CleanText(thisText As String) As String
        Dim bookmarkPattern As New Regex("{!{(.*?)}!}", RegexOptions.IgnoreCase)
        Return Trim(bookmarkPattern.Replace(thisText, ""))
    End Function

    ''' <summary>
    ''' Merges adjacent runs of equal formatting in place. Every element child gets a group number.
    ''' Two neighbouring w:r children that each hold one w:t and nothing else but w:rPr, and have
    ''' identical w:rPr, share a group; anything else starts a new one. Children r(bold), r(bold), r(italic), w:bookmarkStart get
    ''' groups 0, 0, 1, 2, so only the first two are merged.
    ''' </summary>
    Public Function CoalesceTextInParagraph(paragraph As XmlElement) As XmlElement
        'Mono-formatted paragraphs may be broken into multiple runs by MS Word
        'So collect text within paragraphs into groups of runs with same formatting
        'Only runs holding a single w:t beside their w:rPr are merged, so no break, tab or second text is lost.
        Dim doc As XmlDocument = paragraph.OwnerDocument
        ' The namespace manager binds the prefix w to the WordprocessingML namespace so the w:
        ' names in the XPath queries resolve.
        Const wNamespace As String = "http://schemas.openxmlformats.org/wordprocessingml/2006/main"
        Dim nsManager As New XmlNamespaceManager(doc.NameTable)
        nsManager.AddNamespace("w", wNamespace)
        Dim children As XmlNodeList = paragraph.SelectNodes("child::*", nsManager)
        ' A child qualifies only if it is a w:r whose sole element other than w:rPr is a w:t. A
        ' run with w:rPr, w:t and w:br has two such elements and is never merged.
        Dim textOnly = Function(run As XmlNode) run.Name = "w:r" AndAlso run.SelectNodes("*[not(self::w:rPr)]", nsManager).Count = 1 AndAlso run.SelectSingleNode("w:t", nsManager) IsNot Nothing
        Dim coalesceGroup As New List(Of Integer)
        Dim groupNumber As Integer = 0
        Try
            ' Builds a list of group numbers parallel to children, indexed the same way. Numbers
            ' only grow, so each group is one contiguous stretch of children.
            For z = 0 To children.Count - 1
                If z = 0 Then
                    'First run so add to first group
                    coalesceGroup.Add(groupNumber)
                Else
                    'Not first run so check if text and whether formatting different from previous run 
                    If textOnly(children(z)) AndAlso textOnly(children(z - 1)) Then
                        'Text in both this and previous run
                        Dim thisFormat As XmlElement = children(z).SelectSingleNode("w:rPr", nsManager)
                        Dim prevFormat As XmlElement = children(z - 1).SelectSingleNode("w:rPr", nsManager)
                        ' AndAlso binds tighter than OrElse, so this reads as (this absent and
                        ' previous present) or (this present and previous absent).
                        If thisFormat Is Nothing AndAlso prevFormat IsNot Nothing OrElse thisFormat IsNot Nothing AndAlso prevFormat Is Nothing Then
                            'Format changed from present to absent or vice versa
                            coalesceGroup.Add(Interlocked.Increment(groupNumber))
                        ElseIf thisFormat IsNot Nothing AndAlso thisFormat.InnerXml <> prevFormat.InnerXml Then
                            'Format present in both previous and this runs but different
                            coalesceGroup.Add(Interlocked.Increment(groupNumber))
                        Else
                            'Format same so add to current group
                            coalesceGroup.Add(groupNumber)
                        End If
                    Else
                        'No text either in this or previous run so add a new group
                        coalesceGroup.Add(Interlocked.Increment(groupNumber))
                    End If
                End If
            Next

            ' IndexOf and LastIndexOf give the first and last member of group w. When these are
            ' equal, the group has one member and is left untouched.
            For w = 0 To groupNumber
                Dim groupStartIndex As Integer = coalesceGroup.IndexOf(w)
                Dim groupEndIndex As Integer = coalesceGroup.LastIndexOf(w)
                If Not groupStartIndex = groupEndIndex Then
                    'Group of runs with matching format found
                    'so combine important elements of these runs using first run as template
                    Dim combinedText As New StringBuilder
                    'Add the element(s) that need to be structurally coalesced
                    For y = groupStartIndex To groupEndIndex
                        ' Every member of a multi-run group passed the text-only test, so each has
                        ' exactly one w:t and this lookup does not return Nothing.
                        combinedText.Append(children(y).SelectSingleNode("w:t", nsManager).InnerText)
                    Next

                    'Construct the replacement run for the first of the group
                    Dim newRun As XmlElement = doc.CreateElement("w:r", wNamespace)
                    ' The merged run keeps the first run's w:rPr and the joined text: the runs hold nothing else.
                    Dim oldFmt As XmlElement = children(groupStartIndex).SelectSingleNode("child::w:rPr", nsManager)
                    If Not oldFmt Is Nothing Then
                        ' A deep clone keeps the first run's formatting, while the original w:rPr
                        ' is removed with its run below.
                        Dim fmt As XmlElement = oldFmt.CloneNode(True)
                        newRun.AppendChild(fmt)
                    End If

                    Dim wt As XmlElement = doc.CreateElement("w:t", wNamespace)
                    Dim wtText As XmlText = doc.CreateTextNode(combinedText.ToString)
                    wt.AppendChild(wtText)
                    ' Only a leading or trailing space character (Chr(32)) triggers
                    ' xml:space="preserve". Joining "Hel" and "lo " gives "Hello ", which gets the
                    ' attribute so the trailing space survives.
                    If combinedText.Length > 0 AndAlso (combinedText(0) = Chr(32) OrElse combinedText(combinedText.Length - 1) = Chr(32)) Then
                        Dim xmlSpaceAttr As XmlAttribute = doc.CreateAttribute("xml", "space", "http://www.w3.org/XML/1998/namespace")
                        xmlSpaceAttr.Value = "preserve"
                        wt.Attributes.Append(xmlSpaceAttr)
                    End If
                    newRun.AppendChild(wt)
                    'Insert newRun after final run in group
                    paragraph.InsertAfter(newRun, children(groupEndIndex))
                    'Remove other runs in group
                    For y = groupStartIndex To groupEndIndex
                        paragraph.RemoveChild(children(y))
                    Next
                End If
            Next
        Catch ex As Exception
            ' Any exception is logged and swallowed, and groups merged before the failure remain
            ' merged.
            FrmWordToEPUB.logger.Debug("Exception thrown in CoalesceTextInParagraph: " + ex.Message)
        End Try
    End Function

End Module
