Option Strict On
Option Explicit On

<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings()),Settings)
    
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
    
    Public Shared ReadOnly Property [Default]() As Settings
        Get
            
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("English - en")>  _
    Public Property DefaultEPUBLanguage() As String
        Get
            Return CType(Me("DefaultEPUBLanguage"),String)
        End Get
        Set
            Me("DefaultEPUBLanguage") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
    Public Property DefaultSplit() As String
        Get
            Return CType(Me("DefaultSplit"),String)
        End Get
        Set
            Me("DefaultSplit") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property OverwriteEPUB() As Boolean
        Get
            Return CType(Me("OverwriteEPUB"),Boolean)
        End Get
        Set
            Me("OverwriteEPUB") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property VerboseMessages() As Boolean
        Get
            Return CType(Me("VerboseMessages"),Boolean)
        End Get
        Set
            Me("VerboseMessages") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ShowStartScreen() As Boolean
        Get
            Return CType(Me("ShowStartScreen"),Boolean)
        End Get
        Set
            Me("ShowStartScreen") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("English")>  _
    Public Property InterfaceLanguage() As String
        Get
            Return CType(Me("InterfaceLanguage"),String)
        End Get
        Set
            Me("InterfaceLanguage") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property Advanced() As Boolean
        Get
            Return CType(Me("Advanced"),Boolean)
        End Get
        Set
            Me("Advanced") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property LastWordFolder() As String
        Get
            Return CType(Me("LastWordFolder"),String)
        End Get
        Set
            Me("LastWordFolder") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property LastTargetFolder() As String
        Get
            Return CType(Me("LastTargetFolder"),String)
        End Get
        Set
            Me("LastTargetFolder") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property LastImagesFolder() As String
        Get
            Return CType(Me("LastImagesFolder"),String)
        End Get
        Set
            Me("LastImagesFolder") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property ConversionCounterFiles() As Integer
        Get
            Return CType(Me("ConversionCounterFiles"),Integer)
        End Get
        Set
            Me("ConversionCounterFiles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property ConversionCounterPages() As Integer
        Get
            Return CType(Me("ConversionCounterPages"),Integer)
        End Get
        Set
            Me("ConversionCounterPages") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("wordtoepub.css")>  _
    Public Property DefaultCSS() As String
        Get
            Return CType(Me("DefaultCSS"),String)
        End Get
        Set
            Me("DefaultCSS") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property DefaultInsertPageNumber() As Boolean
        Get
            Return CType(Me("DefaultInsertPageNumber"),Boolean)
        End Get
        Set
            Me("DefaultInsertPageNumber") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("This EPUB file was created with the Fabrikam Group WordToEPUB tool. www.fabrikam.e"& _ 
        "xample")>  _
    Public Property DefaultCoverAlt() As String
        Get
            Return CType(Me("DefaultCoverAlt"),String)
        End Get
        Set
            Me("DefaultCoverAlt") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property CheckForUpdates() As Boolean
        Get
            Return CType(Me("CheckForUpdates"),Boolean)
        End Get
        Set
            Me("CheckForUpdates") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property CheckNewVersionLaterThan() As String
        Get
            Return CType(Me("CheckNewVersionLaterThan"),String)
        End Get
        Set
            Me("CheckNewVersionLaterThan") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DefaultGenerateInlineTOC() As Boolean
        Get
            Return CType(Me("DefaultGenerateInlineTOC"),Boolean)
        End Get
        Set
            Me("DefaultGenerateInlineTOC") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property DefaultDeleteWordTOC() As Boolean
        Get
            Return CType(Me("DefaultDeleteWordTOC"),Boolean)
        End Get
        Set
            Me("DefaultDeleteWordTOC") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DefaultEPUBDirectionRTL() As Boolean
        Get
            Return CType(Me("DefaultEPUBDirectionRTL"),Boolean)
        End Get
        Set
            Me("DefaultEPUBDirectionRTL") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property DefaultEPUBPublisher() As String
        Get
            Return CType(Me("DefaultEPUBPublisher"),String)
        End Get
        Set
            Me("DefaultEPUBPublisher") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Table of Contents")>  _
    Public Property Title() As String
        Get
            Return CType(Me("Title"),String)
        End Get
        Set
            Me("Title") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property DefaultCoverImage() As String
        Get
            Return CType(Me("DefaultCoverImage"),String)
        End Get
        Set
            Me("DefaultCoverImage") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("UseTitleAndAuthor")>  _
    Public Property DefaultCoverImageOption() As String
        Get
            Return CType(Me("DefaultCoverImageOption"),String)
        End Get
        Set
            Me("DefaultCoverImageOption") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PageNumberPrefix() As String
        Get
            Return CType(Me("PageNumberPrefix"),String)
        End Get
        Set
            Me("PageNumberPrefix") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ReplaceSpaceInEPUBFilename() As Boolean
        Get
            Return CType(Me("ReplaceSpaceInEPUBFilename"),Boolean)
        End Get
        Set
            Me("ReplaceSpaceInEPUBFilename") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property LastVersionRun() As String
        Get
            Return CType(Me("LastVersionRun"),String)
        End Get
        Set
            Me("LastVersionRun") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property DefaultEPUBRights() As String
        Get
            Return CType(Me("DefaultEPUBRights"),String)
        End Get
        Set
            Me("DefaultEPUBRights") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property FormatXHTML() As Boolean
        Get
            Return CType(Me("FormatXHTML"),Boolean)
        End Get
        Set
            Me("FormatXHTML") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Word")>  _
    Public Property DefaultPageNumbersFrom() As String
        Get
            Return CType(Me("DefaultPageNumbersFrom"),String)
        End Get
        Set
            Me("DefaultPageNumbersFrom") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property LaunchCount() As Integer
        Get
            Return CType(Me("LaunchCount"),Integer)
        End Get
        Set
            Me("LaunchCount") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("MathML")>  _
    Public Property EPUBMathStyle() As String
        Get
            Return CType(Me("EPUBMathStyle"),String)
        End Get
        Set
            Me("EPUBMathStyle") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathToEPUBchecker() As String
        Get
            Return CType(Me("PathToEPUBchecker"),String)
        End Get
        Set
            Me("PathToEPUBchecker") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathToAce() As String
        Get
            Return CType(Me("PathToAce"),String)
        End Get
        Set
            Me("PathToAce") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathToThorium() As String
        Get
            Return CType(Me("PathToThorium"),String)
        End Get
        Set
            Me("PathToThorium") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property QAWizard() As Boolean
        Get
            Return CType(Me("QAWizard"),Boolean)
        End Get
        Set
            Me("QAWizard") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property OfferSigil() As Boolean
        Get
            Return CType(Me("OfferSigil"),Boolean)
        End Get
        Set
            Me("OfferSigil") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathToSigil() As String
        Get
            Return CType(Me("PathToSigil"),String)
        End Get
        Set
            Me("PathToSigil") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PageNumberSuffix() As String
        Get
            Return CType(Me("PageNumberSuffix"),String)
        End Get
        Set
            Me("PageNumberSuffix") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DefaultVisiblePageNumbers() As Boolean
        Get
            Return CType(Me("DefaultVisiblePageNumbers"),Boolean)
        End Get
        Set
            Me("DefaultVisiblePageNumbers") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DefaultAddMetadataPage() As Boolean
        Get
            Return CType(Me("DefaultAddMetadataPage"),Boolean)
        End Get
        Set
            Me("DefaultAddMetadataPage") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("PRINT PAGE ")>  _
    Public Property PgNumMarked() As String
        Get
            Return CType(Me("PgNumMarked"),String)
        End Get
        Set
            Me("PgNumMarked") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DefaultIncludeTitlePageInline() As Boolean
        Get
            Return CType(Me("DefaultIncludeTitlePageInline"),Boolean)
        End Get
        Set
            Me("DefaultIncludeTitlePageInline") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property MapParaStyleToParaClass() As String
        Get
            Return CType(Me("MapParaStyleToParaClass"),String)
        End Get
        Set
            Me("MapParaStyleToParaClass") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property MapCharStyleToSpanClass() As String
        Get
            Return CType(Me("MapCharStyleToSpanClass"),String)
        End Get
        Set
            Me("MapCharStyleToSpanClass") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property DetectLanguageChanges() As Boolean
        Get
            Return CType(Me("DetectLanguageChanges"),Boolean)
        End Get
        Set
            Me("DetectLanguageChanges") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property BetaVersions() As Boolean
        Get
            Return CType(Me("BetaVersions"),Boolean)
        End Get
        Set
            Me("BetaVersions") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property OfferOtherFormats() As Boolean
        Get
            Return CType(Me("OfferOtherFormats"),Boolean)
        End Get
        Set
            Me("OfferOtherFormats") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property HTMLSelfContained() As Boolean
        Get
            Return CType(Me("HTMLSelfContained"),Boolean)
        End Get
        Set
            Me("HTMLSelfContained") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property HTMLTOC() As Boolean
        Get
            Return CType(Me("HTMLTOC"),Boolean)
        End Get
        Set
            Me("HTMLTOC") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("@begin details@")>  _
    Public Property tagDetailsBegin() As String
        Get
            Return CType(Me("tagDetailsBegin"),String)
        End Get
        Set
            Me("tagDetailsBegin") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("@end details@")>  _
    Public Property tagDetailsEnd() As String
        Get
            Return CType(Me("tagDetailsEnd"),String)
        End Get
        Set
            Me("tagDetailsEnd") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("@begin aside@")>  _
    Public Property tagAsideBegin() As String
        Get
            Return CType(Me("tagAsideBegin"),String)
        End Get
        Set
            Me("tagAsideBegin") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("@end aside@")>  _
    Public Property tagAsideEnd() As String
        Get
            Return CType(Me("tagAsideEnd"),String)
        End Get
        Set
            Me("tagAsideEnd") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
    Public Property DefaultTOCDepth() As String
        Get
            Return CType(Me("DefaultTOCDepth"),String)
        End Get
        Set
            Me("DefaultTOCDepth") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("LTR")>  _
    Public Property DefaultTextDirection() As String
        Get
            Return CType(Me("DefaultTextDirection"),String)
        End Get
        Set
            Me("DefaultTextDirection") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("justified")>  _
    Public Property DefaultTextJustification() As String
        Get
            Return CType(Me("DefaultTextJustification"),String)
        End Get
        Set
            Me("DefaultTextJustification") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("None")>  _
    Public Property DefaultEmbedFont() As String
        Get
            Return CType(Me("DefaultEmbedFont"),String)
        End Get
        Set
            Me("DefaultEmbedFont") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("FromStylesheet")>  _
    Public Property DefaultStyleMode() As String
        Get
            Return CType(Me("DefaultStyleMode"),String)
        End Get
        Set
            Me("DefaultStyleMode") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("@hr@")>  _
    Public Property tagHrMarker() As String
        Get
            Return CType(Me("tagHrMarker"),String)
        End Get
        Set
            Me("tagHrMarker") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property LastCoverBackgroundImage() As String
        Get
            Return CType(Me("LastCoverBackgroundImage"),String)
        End Get
        Set
            Me("LastCoverBackgroundImage") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Left")>  _
    Public Property LastCoverTextJustification() As String
        Get
            Return CType(Me("LastCoverTextJustification"),String)
        End Get
        Set
            Me("LastCoverTextJustification") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Full")>  _
    Public Property LastCoverTextPosition() As String
        Get
            Return CType(Me("LastCoverTextPosition"),String)
        End Get
        Set
            Me("LastCoverTextPosition") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#004080")>  _
    Public Property LastCoverTextColor() As String
        Get
            Return CType(Me("LastCoverTextColor"),String)
        End Get
        Set
            Me("LastCoverTextColor") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Calibri")>  _
    Public Property LastCoverTextFont() As String
        Get
            Return CType(Me("LastCoverTextFont"),String)
        End Get
        Set
            Me("LastCoverTextFont") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#F0F8FF")>  _
    Public Property LastCoverBackgroundColor() As String
        Get
            Return CType(Me("LastCoverBackgroundColor"),String)
        End Get
        Set
            Me("LastCoverBackgroundColor") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Image")>  _
    Public Property LastCoverImageOrColor() As String
        Get
            Return CType(Me("LastCoverImageOrColor"),String)
        End Get
        Set
            Me("LastCoverImageOrColor") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property DefaultIndentFirstLine() As Boolean
        Get
            Return CType(Me("DefaultIndentFirstLine"),Boolean)
        End Get
        Set
            Me("DefaultIndentFirstLine") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property CleanWordXML() As Boolean
        Get
            Return CType(Me("CleanWordXML"),Boolean)
        End Get
        Set
            Me("CleanWordXML") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Grid")>  _
    Public Property DefaultTableStyle() As String
        Get
            Return CType(Me("DefaultTableStyle"),String)
        End Get
        Set
            Me("DefaultTableStyle") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property OfferMobiFormat() As Boolean
        Get
            Return CType(Me("OfferMobiFormat"),Boolean)
        End Get
        Set
            Me("OfferMobiFormat") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property SaveConversionMessages() As Boolean
        Get
            Return CType(Me("SaveConversionMessages"),Boolean)
        End Get
        Set
            Me("SaveConversionMessages") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property convertAllImagesToJPG() As String
        Get
            Return CType(Me("convertAllImagesToJPG"),String)
        End Get
        Set
            Me("convertAllImagesToJPG") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("@landmark@")>  _
    Public Property tagLandmarkMarker() As String
        Get
            Return CType(Me("tagLandmarkMarker"),String)
        End Get
        Set
            Me("tagLandmarkMarker") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Auto")>  _
    Public Property LastCoverText1Size() As String
        Get
            Return CType(Me("LastCoverText1Size"),String)
        End Get
        Set
            Me("LastCoverText1Size") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Auto")>  _
    Public Property LastCoverText2Size() As String
        Get
            Return CType(Me("LastCoverText2Size"),String)
        End Get
        Set
            Me("LastCoverText2Size") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property UseSourceAsDefaultOutputFolder() As Boolean
        Get
            Return CType(Me("UseSourceAsDefaultOutputFolder"),Boolean)
        End Get
        Set
            Me("UseSourceAsDefaultOutputFolder") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property DefaultEPUBSource() As String
        Get
            Return CType(Me("DefaultEPUBSource"),String)
        End Get
        Set
            Me("DefaultEPUBSource") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property DefaultEPUBA11ySummary() As String
        Get
            Return CType(Me("DefaultEPUBA11ySummary"),String)
        End Get
        Set
            Me("DefaultEPUBA11ySummary") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property IncludeTextColors() As Boolean
        Get
            Return CType(Me("IncludeTextColors"),Boolean)
        End Get
        Set
            Me("IncludeTextColors") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property WarningsAlert() As Boolean
        Get
            Return CType(Me("WarningsAlert"),Boolean)
        End Get
        Set
            Me("WarningsAlert") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("JPG")>  _
    Public Property DefaultImageConversionType() As String
        Get
            Return CType(Me("DefaultImageConversionType"),String)
        End Get
        Set
            Me("DefaultImageConversionType") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DefaultOriginalImageDimensions() As Boolean
        Get
            Return CType(Me("DefaultOriginalImageDimensions"),Boolean)
        End Get
        Set
            Me("DefaultOriginalImageDimensions") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property HTMLMathJax() As Boolean
        Get
            Return CType(Me("HTMLMathJax"),Boolean)
        End Get
        Set
            Me("HTMLMathJax") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property UpdateFeedURL() As String
        Get
            Return CType(Me("UpdateFeedURL"),String)
        End Get
        Set
            Me("UpdateFeedURL") = value
        End Set
    End Property
End Class
