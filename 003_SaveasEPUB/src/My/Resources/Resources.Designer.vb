Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Save_as_EPUB.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public ReadOnly Property AbbreviationTextDetected() As String
            Get
                Return ResourceManager.GetString("AbbreviationTextDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AboutDAISY() As String
            Get
                Return ResourceManager.GetString("AboutDAISY", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AboutHelpFileMissing() As String
            Get
                Return ResourceManager.GetString("AboutHelpFileMissing", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AboutTheDAISYConsortium() As String
            Get
                Return ResourceManager.GetString("AboutTheDAISYConsortium", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AddedLanguageMarkupIntoContent() As String
            Get
                Return ResourceManager.GetString("AddedLanguageMarkupIntoContent", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AddingEmbeddedAudio() As String
            Get
                Return ResourceManager.GetString("AddingEmbeddedAudio", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AddingEmbeddedVideo() As String
            Get
                Return ResourceManager.GetString("AddingEmbeddedVideo", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AnalyzingHeadings() As String
            Get
                Return ResourceManager.GetString("AnalyzingHeadings", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AnalyzingLanguages() As String
            Get
                Return ResourceManager.GetString("AnalyzingLanguages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property APHontPreview() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("APHontPreview", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property CheckingImages() As String
            Get
                Return ResourceManager.GetString("CheckingImages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property CitationTextDetected() As String
            Get
                Return ResourceManager.GetString("CitationTextDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property CodeTextDetected() As String
            Get
                Return ResourceManager.GetString("CodeTextDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ConvertedChartsToImages() As String
            Get
                Return ResourceManager.GetString("ConvertedChartsToImages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ConvertedDiagramsToImages() As String
            Get
                Return ResourceManager.GetString("ConvertedDiagramsToImages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ConvertingImages() As String
            Get
                Return ResourceManager.GetString("ConvertingImages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property CountingThePages() As String
            Get
                Return ResourceManager.GetString("CountingThePages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property CSSlogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("CSSlogo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property DebuggingMessagePandocExitCodeWas() As String
            Get
                Return ResourceManager.GetString("DebuggingMessagePandocExitCodeWas", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DescribedImages() As String
            Get
                Return ResourceManager.GetString("DescribedImages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Details() As String
            Get
                Return ResourceManager.GetString("Details", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DetectedCharts() As String
            Get
                Return ResourceManager.GetString("DetectedCharts", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DetectedDiagrams() As String
            Get
                Return ResourceManager.GetString("DetectedDiagrams", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DetectedMathTypeMath() As String
            Get
                Return ResourceManager.GetString("DetectedMathTypeMath", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DetectedOfficeMath() As String
            Get
                Return ResourceManager.GetString("DetectedOfficeMath", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property DetectedTextboxes() As String
            Get
                Return ResourceManager.GetString("DetectedTextboxes", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property EditEPUBWithSigil() As String
            Get
                Return ResourceManager.GetString("EditEPUBWithSigil", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ErrorLaunchingEPUBReader() As String
            Get
                Return ResourceManager.GetString("ErrorLaunchingEPUBReader", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ErrorSettingLanguageInMetadata() As String
            Get
                Return ResourceManager.GetString("ErrorSettingLanguageInMetadata", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ErrorWritingMetadataToTheWordDocumentTryAgain() As String
            Get
                Return ResourceManager.GetString("ErrorWritingMetadataToTheWordDocumentTryAgain", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property EvaluateWithAce() As String
            Get
                Return ResourceManager.GetString("EvaluateWithAce", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ExtractedMedia() As String
            Get
                Return ResourceManager.GetString("ExtractedMedia", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property FileCopyError() As String
            Get
                Return ResourceManager.GetString("FileCopyError", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property GenerateMobiVersion() As String
            Get
                Return ResourceManager.GetString("GenerateMobiVersion", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property GettingTheNamesOfHeadingStyles() As String
            Get
                Return ResourceManager.GetString("GettingTheNamesOfHeadingStyles", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property help() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("help", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property HighlightedTextDetected() As String
            Get
                Return ResourceManager.GetString("HighlightedTextDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property HTML5_logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HTML5_logo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property ImagesWithoutDescriptionsDetected() As String
            Get
                Return ResourceManager.GetString("ImagesWithoutDescriptionsDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property InformationAboutThisDigitalVersion() As String
            Get
                Return ResourceManager.GetString("InformationAboutThisDigitalVersion", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property InsertingNavigationForPage() As String
            Get
                Return ResourceManager.GetString("InsertingNavigationForPage", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property KbdTextDetected() As String
            Get
                Return ResourceManager.GetString("KbdTextDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property LanguageDetected() As String
            Get
                Return ResourceManager.GetString("LanguageDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property LanguageSetTo() As String
            Get
                Return ResourceManager.GetString("LanguageSetTo", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property LibreOfficeWriterApplicationNOTDetected() As String
            Get
                Return ResourceManager.GetString("LibreOfficeWriterApplicationNOTDetected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MakingTheHTMLFiles() As String
            Get
                Return ResourceManager.GetString("MakingTheHTMLFiles", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MalformedHyperlink() As String
            Get
                Return ResourceManager.GetString("MalformedHyperlink", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MathTypeExpressionsConverted() As String
            Get
                Return ResourceManager.GetString("MathTypeExpressionsConverted", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MathTypeSDKIsNotHappy() As String
            Get
                Return ResourceManager.GetString("MathTypeSDKIsNotHappy", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MathTypeSDKStarted() As String
            Get
                Return ResourceManager.GetString("MathTypeSDKStarted", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MergedTableCellSDetectedTheseMayNotExportWellToEPUB() As String
            Get
                Return ResourceManager.GetString("MergedTableCellSDetectedTheseMayNotExportWellToEPUB", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MissingHeading() As String
            Get
                Return ResourceManager.GetString("MissingHeading", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MultipleLanguages() As String
            Get
                Return ResourceManager.GetString("MultipleLanguages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NextButtonText() As String
            Get
                Return ResourceManager.GetString("NextButtonText", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NoPageNumbersFoundInHeadersOrFooters() As String
            Get
                Return ResourceManager.GetString("NoPageNumbersFoundInHeadersOrFooters", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NoWarnings() As String
            Get
                Return ResourceManager.GetString("NoWarnings", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NumberedHeadings() As String
            Get
                Return ResourceManager.GetString("NumberedHeadings", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property NumberOfPagesMarked() As String
            Get
                Return ResourceManager.GetString("NumberOfPagesMarked", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property OKButtonText() As String
            Get
                Return ResourceManager.GetString("OKButtonText", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property OpenFolderText() As String
            Get
                Return ResourceManager.GetString("OpenFolderText", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Pages() As String
            Get
                Return ResourceManager.GetString("Pages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property PreprocessingShapes() As String
            Get
                Return ResourceManager.GetString("PreprocessingShapes", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property PreviousButtonText() As String
            Get
                Return ResourceManager.GetString("PreviousButtonText", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ReadingMetadata() As String
            Get
                Return ResourceManager.GetString("ReadingMetadata", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ResetPreferencesToDefault() As String
            Get
                Return ResourceManager.GetString("ResetPreferencesToDefault", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property RubyAnnotations() As String
            Get
                Return ResourceManager.GetString("RubyAnnotations", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property SaveWordToEPUBPreferences() As String
            Get
                Return ResourceManager.GetString("SaveWordToEPUBPreferences", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ScreenReaderFriendly() As String
            Get
                Return ResourceManager.GetString("ScreenReaderFriendly", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property SelectABackgroundImage() As String
            Get
                Return ResourceManager.GetString("SelectABackgroundImage", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property SelectAStylesheet() As String
            Get
                Return ResourceManager.GetString("SelectAStylesheet", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property SimplifyWordMarkup() As String
            Get
                Return ResourceManager.GetString("SimplifyWordMarkup", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property StartQualityAssuranceWizard() As String
            Get
                Return ResourceManager.GetString("StartQualityAssuranceWizard", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Step1Of4ValidateTheFileWithEPUBcheck() As String
            Get
                Return ResourceManager.GetString("Step1Of4ValidateTheFileWithEPUBcheck", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Step2Of4UseAceByDAISYToCheckForCommonAccessibilityIssues() As String
            Get
                Return ResourceManager.GetString("Step2Of4UseAceByDAISYToCheckForCommonAccessibilityIssues", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Step3Of4CheckTheExperienceInAReadingApp() As String
            Get
                Return ResourceManager.GetString("Step3Of4CheckTheExperienceInAReadingApp", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Step4Of4BrowseToTheFileForAnyFurtherActions() As String
            Get
                Return ResourceManager.GetString("Step4Of4BrowseToTheFileForAnyFurtherActions", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property TargetFolderExistsWithManyVersions() As String
            Get
                Return ResourceManager.GetString("TargetFolderExistsWithManyVersions", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property TheDocumentIsEmpty() As String
            Get
                Return ResourceManager.GetString("TheDocumentIsEmpty", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property TheFilenameAppearsNotToEndWithOdt() As String
            Get
                Return ResourceManager.GetString("TheFilenameAppearsNotToEndWithOdt", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property TheMetadataHasBeenSavedToTheWordDocument() As String
            Get
                Return ResourceManager.GetString("TheMetadataHasBeenSavedToTheWordDocument", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ThisWillBeUsedNextTimeYouStartWordToEPUB() As String
            Get
                Return ResourceManager.GetString("ThisWillBeUsedNextTimeYouStartWordToEPUB", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property TimeoutAndPandocNotResponding() As String
            Get
                Return ResourceManager.GetString("TimeoutAndPandocNotResponding", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property TimeoutButPandocStillResponding() As String
            Get
                Return ResourceManager.GetString("TimeoutButPandocStillResponding", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property UnableToConvertOdtDocument() As String
            Get
                Return ResourceManager.GetString("UnableToConvertOdtDocument", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property UnableToOpenTheDocumentItMayBeCorrupt() As String
            Get
                Return ResourceManager.GetString("UnableToOpenTheDocumentItMayBeCorrupt", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property UsingThumbnail() As String
            Get
                Return ResourceManager.GetString("UsingThumbnail", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property UsingWindowsLanguage() As String
            Get
                Return ResourceManager.GetString("UsingWindowsLanguage", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningAFullyWorkingCopyOfMathTypeIsRequiredForMthTypeToMathMLConversions() As String
            Get
                Return ResourceManager.GetString("WarningAFullyWorkingCopyOfMathTypeIsRequiredForMthTypeToMathMLConversions", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningCannotConvertDiagramToImage() As String
            Get
                Return ResourceManager.GetString("WarningCannotConvertDiagramToImage", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningEnsureTheOrderOfHeadingsIsSemanticallyCorrectHeadingLevelsShouldOnlyIncreaseByOne() As String
            Get
                Return ResourceManager.GetString("WarningEnsureTheOrderOfHeadingsIsSemanticallyCorrectHeadingLevelsShouldOnlyIncreaseByO" &
                        "ne", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningErrorConvertingChart() As String
            Get
                Return ResourceManager.GetString("WarningErrorConvertingChart", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningFloatingTextboxesWereConvertedCheckTheirPositionInText() As String
            Get
                Return ResourceManager.GetString("WarningFloatingTextboxesWereConvertedCheckTheirPositionInText", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningFoundAndFixedMalformed0URLS() As String
            Get
                Return ResourceManager.GetString("WarningFoundAndFixedMalformed0URLS", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningSomeEnglishTextMayHaveBeenIncludedByWordToEPUBCanYouHelpWithTranslationsFor0() As String
            Get
              Return ResourceManager.GetString("WarningSomeEnglishTextMayHaveBeenIncludedByWordToEPUBCanYouHelpWithTranslationsFor0", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningTextboxesWereNOTConverted() As String
            Get
                Return ResourceManager.GetString("WarningTextboxesWereNOTConverted", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WarningTheEPUBFileSizeIsVeryLarge100MB() As String
            Get
                Return ResourceManager.GetString("WarningTheEPUBFileSizeIsVeryLarge100MB", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WindowTitleWordToEPUBQualityAssuranceWizard() As String
            Get
                Return ResourceManager.GetString("WindowTitleWordToEPUBQualityAssuranceWizard", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WizardButtonLaunchAce() As String
            Get
                Return ResourceManager.GetString("WizardButtonLaunchAce", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WizardButtonLaunchEpubChecker() As String
            Get
                Return ResourceManager.GetString("WizardButtonLaunchEpubChecker", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WizardButtonLaunchThoriumReader() As String
            Get
                Return ResourceManager.GetString("WizardButtonLaunchThoriumReader", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WizardButtonOpenFolder() As String
            Get
                Return ResourceManager.GetString("WizardButtonOpenFolder", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WordLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WordLogo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property WordLogo1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WordLogo1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property WordToEPUBNoHeadings() As String
            Get
                Return ResourceManager.GetString("WordToEPUBNoHeadings", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property WriterLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WriterLogo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        Public ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
