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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("EPUBToWord.Resources", GetType(Resources).Assembly)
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

        Public ReadOnly Property AboutEPUBToWord() As String
            Get
                Return ResourceManager.GetString("AboutEPUBToWord", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AboutEPUBToWordTitle() As String
            Get
                Return ResourceManager.GetString("AboutEPUBToWordTitle", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property AWordDocumentOfThatNameAlreadyExists() As String
            Get
                Return ResourceManager.GetString("AWordDocumentOfThatNameAlreadyExists", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ConvertedWordDocuments() As String
            Get
                Return ResourceManager.GetString("ConvertedWordDocuments", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Converting0To1() As String
            Get
                Return ResourceManager.GetString("Converting0To1", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property CouldNotFindPandocAt() As String
            Get
                Return ResourceManager.GetString("CouldNotFindPandocAt", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property EPUBToWordCreateWordDocumentsFromEPUBs() As String
            Get
                Return ResourceManager.GetString("EPUBToWordCreateWordDocumentsFromEPUBs", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ErrorMessages() As String
            Get
                Return ResourceManager.GetString("ErrorMessages", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property ErrorsWhenConverting() As String
            Get
                Return ResourceManager.GetString("ErrorsWhenConverting", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property MultipleEPUBFilesSelected() As String
            Get
                Return ResourceManager.GetString("MultipleEPUBFilesSelected", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property PleaseChooseAnEPUBFileToConvert() As String
            Get
                Return ResourceManager.GetString("PleaseChooseAnEPUBFileToConvert", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property SelectTheEPUBFileToConvert() As String
            Get
                Return ResourceManager.GetString("SelectTheEPUBFileToConvert", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Step1guidance() As String
            Get
                Return ResourceManager.GetString("Step1guidance", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property Step2guidance() As String
            Get
                Return ResourceManager.GetString("Step2guidance", resourceCulture)
            End Get
        End Property

        Public ReadOnly Property YourEPUBHasBeenConvertedToAWordDocument() As String
            Get
                Return ResourceManager.GetString("YourEPUBHasBeenConvertedToAWordDocument", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
