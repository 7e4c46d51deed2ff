Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Resource

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Save_as_EPUB.Resource", GetType(Resource).Assembly)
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
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property BoxAbout_BoxAbout_Load_About_WordToEPUB_version_() As String
            Get
                Return ResourceManager.GetString("BoxAbout_BoxAbout_Load_About_WordToEPUB_version_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BoxAbout_BoxAbout_Load_Total_files_converted_To_EPUB__() As String
            Get
                Return ResourceManager.GetString("BoxAbout_BoxAbout_Load_Total_files_converted_To_EPUB__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BoxAbout_BoxAbout_Load_Total_pages_converted_to_EPUB__() As String
            Get
                Return ResourceManager.GetString("BoxAbout_BoxAbout_Load_Total_pages_converted_to_EPUB__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConversionChoices_AdjustDialog_Advanced() As String
            Get
                Return ResourceManager.GetString("ConversionChoices_AdjustDialog_Advanced", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConversionChoices_AdjustDialog_Simple() As String
            Get
                Return ResourceManager.GetString("ConversionChoices_AdjustDialog_Simple", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConversionChoices_BtnBrowseCoverImage_Click_Select_a_cover_image() As String
            Get
                Return ResourceManager.GetString("ConversionChoices_BtnBrowseCoverImage_Click_Select_a_cover_image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConversionChoices_Form2_Load_Converting_document__() As String
            Get
                Return ResourceManager.GetString("ConversionChoices_Form2_Load_Converting_document__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertToLocalFilePath_File_could_not_be_found_in_any_OneDrive_folders() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertToLocalFilePath_File_could_not_be_found_in_any_OneDrive_folders", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Cancelled_by_user() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Cancelled_by_user", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Cooking_your_EPUB_with_Pandoc() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Cooking_your_EPUB_with_Pandoc", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Deleted_Word_table_of_contents() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Deleted_Word_table_of_contents", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Described_images___0___decorative_images___1___missing_alt_text___2_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Described_images___0___decorative_images___1___missing_alt_text___2_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Failed_at_the_metadata_writing_stage_with_error_code__() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Failed_at_the_metadata_writing_stage_with_error_code__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Failed_to_copy_the_Word_document_to_the_temporary_folder() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Failed_to_copy_the_Word_document_to_the_temporary_folder", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Fettle_operation_failed() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Fettle_operation_failed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Finished_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Finished_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Generating_cover_image() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Generating_cover_image", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Generating_metadata_for_the_EPUB() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Generating_metadata_for_the_EPUB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Inline_shapes_detected__() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Inline_shapes_detected__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Language_detection__disabled_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Language_detection__disabled_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Looking_for_any_shapes_and_text_boxes() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Looking_for_any_shapes_and_text_boxes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Looking_for_existing_table_of_contents() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Looking_for_existing_table_of_contents", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Making_a_safe_copy_of_your_document() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Making_a_safe_copy_of_your_document", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Marking_the_pages() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Marking_the_pages", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Maths_found__() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Maths_found__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_No_inline_shapes_detected() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_No_inline_shapes_detected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_No_shapes_textboxes_detected() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_No_shapes_textboxes_detected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Opening_a_copy_of_the_document() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Opening_a_copy_of_the_document", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Pages_detected_in_document__() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Pages_detected_in_document__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Pandoc_operation_failed() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Pandoc_operation_failed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Repaginating_the_document() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Repaginating_the_document", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Saving_the_prepared_Word_document() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Saving_the_prepared_Word_document", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Shapes_textboxes_detected__() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Shapes_textboxes_detected__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Shapes_textboxes_detected___0_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Shapes_textboxes_detected___0_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Starting() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Starting", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Starting_a_fresh_copy_of_Word() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Starting_a_fresh_copy_of_Word", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Target_file_already_exists_with_many_versions() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Target_file_already_exists_with_many_versions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Unable_to_delete_existing_EPUB_with_same_name() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Unable_to_delete_existing_EPUB_with_same_name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Upgrading_the_EPUB_with_your_choices() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Upgrading_the_EPUB_with_your_choices", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_User_choices_dialog() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_User_choices_dialog", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_ConvertWordToEPUB_Warning__there_was_an_issue_working_with_Word__() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_ConvertWordToEPUB_Warning__there_was_an_issue_working_with_Word__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_CopyWordDocumentToTemp_Deleting_a_previous_instance_of_the_temporary_file() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_CopyWordDocumentToTemp_Deleting_a_previous_instance_of_the_temporary_file", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_CopyWordDocumentToTemp_Error_when_deleting_temporary_file_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_CopyWordDocumentToTemp_Error_when_deleting_temporary_file_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_CopyWordDocumentToTemp_File_copy_success() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_CopyWordDocumentToTemp_File_copy_success", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_CopyWordDocumentToTemp_The_filename_appears_not_to_end_with__docx() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_CopyWordDocumentToTemp_The_filename_appears_not_to_end_with__docx", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_CopyWordDocumentToTemp_Unable_to_delete_a_previous_instance_of_the_temporary_file_before_copying() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_CopyWordDocumentToTemp_Unable_to_delete_a_previous_instance_of_the_temporary_file_before_copying", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_FettleEpub_EPUB_packaged_up_again() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_FettleEpub_EPUB_packaged_up_again", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_FettleEpub_Error_substituting_the_CSS() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_FettleEpub_Error_substituting_the_CSS", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_FettleEpub_Selected_CSS_file_has_been_applied() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_FettleEpub_Selected_CSS_file_has_been_applied", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown__in_the_folder_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown__in_the_folder_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown__pages_has_been_converted_to_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown__pages_has_been_converted_to_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown_Now_converting__() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown_Now_converting__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown_Processing_file__1_____2_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown_Processing_file__1_____2_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown_Select_the_Word_file_or_files_to_convert() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown_Select_the_Word_file_or_files_to_convert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown_Successfully_converted__0__documents_into_EPUB__which_was_a_total_of__1__pages_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown_Successfully_converted__0__documents_into_EPUB__which_was_a_total_of__1__pages_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown_The_Word_document_of_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown_The_Word_document_of_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown_Where_do_you_want_the_EPUB_files_to_be_saved_() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown_Where_do_you_want_the_EPUB_files_to_be_saved_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_Save_as_EPUB_Shown_Word_files____docx____docx() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_Save_as_EPUB_Shown_Word_files____docx____docx", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FrmSaveAsEPUB_SaveAs_Save_as_EPUB_filename() As String
            Get
                Return ResourceManager.GetString("FrmSaveAsEPUB_SaveAs_Save_as_EPUB_filename", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property frmSettings_AddRemoveAddIn_Sorry__unable_to_configure_AddIn_due_to_missing_file_s__() As String
            Get
                Return ResourceManager.GetString("frmSettings_AddRemoveAddIn_Sorry__unable_to_configure_AddIn_due_to_missing_file_s__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property frmSettings_BtnCheckUpdatesNow_Click_() As String
            Get
                Return ResourceManager.GetString("frmSettings_BtnCheckUpdatesNow_Click_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property frmSettings_BtnCheckUpdatesNow_Click_Unable_to_check_for_latest_version__please_try_later() As String
            Get
                Return ResourceManager.GetString("frmSettings_BtnCheckUpdatesNow_Click_Unable_to_check_for_latest_version__please_try_later", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property frmSettings_BtnCheckUpdatesNow_Click_You_are_currently_using_version_() As String
            Get
                Return ResourceManager.GetString("frmSettings_BtnCheckUpdatesNow_Click_You_are_currently_using_version_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property frmSettings_BtnCheckUpdatesNow_Click_You_are_up_to_date_() As String
            Get
                Return ResourceManager.GetString("frmSettings_BtnCheckUpdatesNow_Click_You_are_up_to_date_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Updater_GetPandocVersion_Error_launching_pandoc__() As String
            Get
                Return ResourceManager.GetString("Updater_GetPandocVersion_Error_launching_pandoc__", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Updater_LoadPreviewOfReleaseNotes_Error_downloading_the_release_notes__please_try_later() As String
            Get
                Return ResourceManager.GetString("Updater_LoadPreviewOfReleaseNotes_Error_downloading_the_release_notes__please_try_later", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Updater_UpdateSoftware_Error_downloading_the_update__please_try_later() As String
            Get
                Return ResourceManager.GetString("Updater_UpdateSoftware_Error_downloading_the_update__please_try_later", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
