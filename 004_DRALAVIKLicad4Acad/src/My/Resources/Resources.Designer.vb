Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DRALAVIK.Licad4Acad.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property All_parts_exported() As String
            Get
                Return ResourceManager.GetString("All_parts_exported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property An_0_Exception_occured_in_Function_1_Details() As String
            Get
                Return ResourceManager.GetString("An_0_Exception_occured_in_Function_1_Details", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property An_Error_occured_during_check_of_blocking_position_value() As String
            Get
                Return ResourceManager.GetString("An_Error_occured_during_check_of_blocking_position_value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property An_Error_occured_during_check_of_E_dim_value() As String
            Get
                Return ResourceManager.GetString("An_Error_occured_during_check_of_E_dim_value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AnX0ExceptionOccuredInFunctionX1DetailsX2X() As String
            Get
                Return ResourceManager.GetString("AnX0ExceptionOccuredInFunctionX1DetailsX2X", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AssemblyDesignedForAutoCADVersionX0XX1Plea() As String
            Get
                Return ResourceManager.GetString("AssemblyDesignedForAutoCADVersionX0XX1Plea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AssemblyX0Loaded() As String
            Get
                Return ResourceManager.GetString("AssemblyX0Loaded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ATTENTION_Support_0_defined_1_already_exists_Override() As String
            Get
                Return ResourceManager.GetString("ATTENTION_Support_0_defined_1_already_exists_Override", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Attention_This_assembly_XXX_is_a_beta_test_version() As String
            Get
                Return ResourceManager.GetString("Attention_This_assembly_XXX_is_a_beta_test_version", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block() As String
            Get
                Return ResourceManager.GetString("Block", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BlockWithTheSameNameAlreadyInTheDatabaseAn() As String
            Get
                Return ResourceManager.GetString("BlockWithTheSameNameAlreadyInTheDatabaseAn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Can_not_set_correct_block_name() As String
            Get
                Return ResourceManager.GetString("Can_not_set_correct_block_name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTAccessDataLinkManagerForPipingDataNotS() As String
            Get
                Return ResourceManager.GetString("CanTAccessDataLinkManagerForPipingDataNotS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTAccessPlantManagerPlantProjectDataNotS() As String
            Get
                Return ResourceManager.GetString("CanTAccessPlantManagerPlantProjectDataNotS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTCreateDirectoryForCommonSettingsFile() As String
            Get
                Return ResourceManager.GetString("CanTCreateDirectoryForCommonSettingsFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTCreateDirectoryForUserSettingsFile() As String
            Get
                Return ResourceManager.GetString("CanTCreateDirectoryForUserSettingsFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTOpenTheDatabaseExitingFunction() As String
            Get
                Return ResourceManager.GetString("CanTOpenTheDatabaseExitingFunction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CheckingNowPreSelectionObjectType() As String
            Get
                Return ResourceManager.GetString("CheckingNowPreSelectionObjectType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CheckingNowSelectionObjectType() As String
            Get
                Return ResourceManager.GetString("CheckingNowSelectionObjectType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClampBase() As String
            Get
                Return ResourceManager.GetString("ClampBase", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClampBaseWithHanger() As String
            Get
                Return ResourceManager.GetString("ClampBaseWithHanger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommandSupAborted3() As String
            Get
                Return ResourceManager.GetString("CommandSupAborted3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommandX0MethodX1Called() As String
            Get
                Return ResourceManager.GetString("CommandX0MethodX1Called", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property comment_sign_found_not_at_the_beginning_of_the_line() As String
            Get
                Return ResourceManager.GetString("comment_sign_found_not_at_the_beginning_of_the_line", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommonConfigurationFileDoesnTExistUsingDef() As String
            Get
                Return ResourceManager.GetString("CommonConfigurationFileDoesnTExistUsingDef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectionEstablishedStep1Of3Done() As String
            Get
                Return ResourceManager.GetString("ConnectionEstablishedStep1Of3Done", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseFileX0NotFound() As String
            Get
                Return ResourceManager.GetString("DatabaseFileX0NotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseSettingNotCorrectPleaseCheck() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingNotCorrectPleaseCheck", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseSettingNotCorrectPleaseRunCommandX() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingNotCorrectPleaseRunCommandX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseSettingNotCorrectPleaseRunCommandX1() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingNotCorrectPleaseRunCommandX1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseSettingNotCorrectPleaseRunCommandX2() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingNotCorrectPleaseRunCommandX2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseSettingNotCorrectPleaseRunCommandX3() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingNotCorrectPleaseRunCommandX3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property directory_does_not_exist() As String
            Get
                Return ResourceManager.GetString("directory_does_not_exist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_not_registered_unregistration_not_needed() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_not_registered_unregistration_not_needed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_registered_for_on_demand_load_Available_Commands() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_registered_for_on_demand_load_Available_Commands", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_registered_for_on_startup_load() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_registered_for_on_startup_load", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_registration_failed() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_registration_failed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_unregistered_for_automatically_loading() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_unregistered_for_automatically_loading", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_unregisttration_failed() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_unregisttration_failed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_XXX_loaded() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_XXX_loaded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EmptyBlockNameFound() As String
            Get
                Return ResourceManager.GetString("EmptyBlockNameFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnterCompleteL3DFilePath() As String
            Get
                Return ResourceManager.GetString("EnterCompleteL3DFilePath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Entered_PartNo_not_in_list() As String
            Get
                Return ResourceManager.GetString("Entered_PartNo_not_in_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error_during_filling_the_combobox_for_part_numbers() As String
            Get
                Return ResourceManager.GetString("Error_during_filling_the_combobox_for_part_numbers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCheckIfSupportExistFailed() As String
            Get
                Return ResourceManager.GetString("ErrorCheckIfSupportExistFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringDeletionOfSupportInLICAD() As String
            Get
                Return ResourceManager.GetString("ErrorDuringDeletionOfSupportInLICAD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringFillingTheComboboxForPartNumber() As String
            Get
                Return ResourceManager.GetString("ErrorDuringFillingTheComboboxForPartNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringFillingTheComboboxForTypeNumber() As String
            Get
                Return ResourceManager.GetString("ErrorDuringFillingTheComboboxForTypeNumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringPlugInInitialization() As String
            Get
                Return ResourceManager.GetString("ErrorDuringPlugInInitialization", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringPlugInInitialization1() As String
            Get
                Return ResourceManager.GetString("ErrorDuringPlugInInitialization1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringPlugInInitialization2() As String
            Get
                Return ResourceManager.GetString("ErrorDuringPlugInInitialization2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringSetOfVariableDimensionInfo() As String
            Get
                Return ResourceManager.GetString("ErrorDuringSetOfVariableDimensionInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonbtl8DbDoesnTExistInLICADProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonbtl8DbDoesnTExistInLICADProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonetr8DbDoesnTExistInLICADProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonetr8DbDoesnTExistInLICADProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonstr8DbDoesnTExistInLICADProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonstr8DbDoesnTExistInLICADProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonstz8DbDoesnTExistInLICADProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonstz8DbDoesnTExistInLICADProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLICADDrawingNumberHasWrongFormat() As String
            Get
                Return ResourceManager.GetString("ErrorLICADDrawingNumberHasWrongFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLICADDrawingNumberNotSpecified() As String
            Get
                Return ResourceManager.GetString("ErrorLICADDrawingNumberNotSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLICADProjectDirectoryDoesnTExist() As String
            Get
                Return ResourceManager.GetString("ErrorLICADProjectDirectoryDoesnTExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorLICADProjectDirectoryNotSpecified() As String
            Get
                Return ResourceManager.GetString("ErrorLICADProjectDirectoryNotSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorOccuredNoDataSet() As String
            Get
                Return ResourceManager.GetString("ErrorOccuredNoDataSet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileOpenDialog_L3D_FilterText() As String
            Get
                Return ResourceManager.GetString("FileOpenDialog_L3D_FilterText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0NoGeometryCreatedForPartNX1() As String
            Get
                Return ResourceManager.GetString("FunctionX0NoGeometryCreatedForPartNX1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX3() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX31() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX31", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX310() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX310", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX311() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX311", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX3111() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX3111", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX312() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX312", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX313() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX313", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX314() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX314", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX315() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX315", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX316() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX316", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX317() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX317", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX318() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX318", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX319() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX319", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX32() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX32", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX320() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX320", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX321() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX321", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX322() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX322", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX323() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX323", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX324() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX324", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX325() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX325", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX326() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX326", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX327() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX327", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX33() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX33", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX34() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX34", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX35() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX35", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX36() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX36", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX37() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX37", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX38() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX38", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX39() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX39", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0RohrIdX1NotDefined() As String
            Get
                Return ResourceManager.GetString("FunctionX0RohrIdX1NotDefined", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0SelStrX1ReturnedNoRows() As String
            Get
                Return ResourceManager.GetString("FunctionX0SelStrX1ReturnedNoRows", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Group() As String
            Get
                Return ResourceManager.GetString("Group", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HorizontalPipeButConfinoNotInRange1To5() As String
            Get
                Return ResourceManager.GetString("HorizontalPipeButConfinoNotInRange1To5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IL3EXPORT_command_called() As String
            Get
                Return ResourceManager.GetString("IL3EXPORT_command_called", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IL3PART_command_called() As String
            Get
                Return ResourceManager.GetString("IL3PART_command_called", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IL3SET_command_called() As String
            Get
                Return ResourceManager.GetString("IL3SET_command_called", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Input_value_greater_than_allowed_maximum() As String
            Get
                Return ResourceManager.GetString("Input_value_greater_than_allowed_maximum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Input_value_less_than_allowed_minimum() As String
            Get
                Return ResourceManager.GetString("Input_value_less_than_allowed_minimum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDatabaseFileName() As String
            Get
                Return ResourceManager.GetString("lblDatabaseFileName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDatabaseName() As String
            Get
                Return ResourceManager.GetString("lblDatabaseName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Licad4AcadSelectedLayerForDRALAVIKSupportsNo() As String
            Get
                Return ResourceManager.GetString("Licad4AcadSelectedLayerForDRALAVIKSupportsNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Licad4AcadSelectedLayerForDRALAVIKSupportsNo1() As String
            Get
                Return ResourceManager.GetString("Licad4AcadSelectedLayerForDRALAVIKSupportsNo1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Licad4Plant3DTheCurrentDwgFileBelongsToThe() As String
            Get
                Return ResourceManager.GetString("Licad4Plant3DTheCurrentDwgFileBelongsToThe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Licad4Plant3DTheCurrentDwgFileIsnTPartOfTh() As String
            Get
                Return ResourceManager.GetString("Licad4Plant3DTheCurrentDwgFileIsnTPartOfTh", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT() As String
            Get
                Return ResourceManager.GetString("Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT1() As String
            Get
                Return ResourceManager.GetString("Licad4Plant3DTheCurrentDwgFilesIsnTPartOfT1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LICADPlugInForAutoCADERRORX0() As String
            Get
                Return ResourceManager.GetString("LICADPlugInForAutoCADERRORX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dralavik() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dralavik", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DRALAVIKSupportSelectedOk() As String
            Get
                Return ResourceManager.GetString("DRALAVIKSupportSelectedOk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LoadingAborted() As String
            Get
                Return ResourceManager.GetString("LoadingAborted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LoggingInformationWillBeWrittenToTheFileX0() As String
            Get
                Return ResourceManager.GetString("LoggingInformationWillBeWrittenToTheFileX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MoreThanOneBlockReferenceForSupportBlockX0() As String
            Get
                Return ResourceManager.GetString("MoreThanOneBlockReferenceForSupportBlockX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MoreThanOneObjectSelectedCommandCanceled() As String
            Get
                Return ResourceManager.GetString("MoreThanOneObjectSelectedCommandCanceled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_Blocking_Position_Entered() As String
            Get
                Return ResourceManager.GetString("No_Blocking_Position_Entered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_E_dimension_entered() As String
            Get
                Return ResourceManager.GetString("No_E_dimension_entered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_geometry_elements_return_from_part_function() As String
            Get
                Return ResourceManager.GetString("No_geometry_elements_return_from_part_function", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_geometry_elements_returned_from_function_CreateLiPart_for_type_no_0() As String
            Get
                Return ResourceManager.GetString("No_geometry_elements_returned_from_function_CreateLiPart_for_type_no_0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NO_HANGER_MARK_SPECIFIED() As String
            Get
                Return ResourceManager.GetString("NO_HANGER_MARK_SPECIFIED", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_L_dimension_entered() As String
            Get
                Return ResourceManager.GetString("No_L_dimension_entered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_PartNo_in_list() As String
            Get
                Return ResourceManager.GetString("No_PartNo_in_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoHangerMarkNFoundInXDataCommandAborted() As String
            Get
                Return ResourceManager.GetString("NoHangerMarkNFoundInXDataCommandAborted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoPartsFoundAbortingL3DFileProcessing() As String
            Get
                Return ResourceManager.GetString("NoPartsFoundAbortingL3DFileProcessing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NothingSelectedCommandCanceled() As String
            Get
                Return ResourceManager.GetString("NothingSelectedCommandCanceled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ObjectEventManagerIsnTAssigned() As String
            Get
                Return ResourceManager.GetString("ObjectEventManagerIsnTAssigned", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ObjectEventManagerIsStillExisting() As String
            Get
                Return ResourceManager.GetString("ObjectEventManagerIsStillExisting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlyOneObjectAllowedInThePreSelection() As String
            Get
                Return ResourceManager.GetString("OnlyOneObjectAllowedInThePreSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlyOneObjectAllowedToSelectCommandCancele() As String
            Get
                Return ResourceManager.GetString("OnlyOneObjectAllowedToSelectCommandCancele", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlyOneObjectSelectedOk() As String
            Get
                Return ResourceManager.GetString("OnlyOneObjectSelectedOk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PickFirstSelectionFuncsErrorX0X1() As String
            Get
                Return ResourceManager.GetString("PickFirstSelectionFuncsErrorX0X1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PipeCenterPointSelection() As String
            Get
                Return ResourceManager.GetString("PipeCenterPointSelection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PipeFound() As String
            Get
                Return ResourceManager.GetString("PipeFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PipeOrientation() As String
            Get
                Return ResourceManager.GetString("PipeOrientation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PipeSlopeOutSideTheLimitsNotAHorizontalOrV() As String
            Get
                Return ResourceManager.GetString("PipeSlopeOutSideTheLimitsNotAHorizontalOrV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_display_Free() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_display_Free", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_display_Horizontal() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_display_Horizontal", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_display_on_Pipe() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_display_on_Pipe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_display_Vertical() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_display_Vertical", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_global_F() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_global_F", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_global_H() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_global_H", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_global_P() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_global_P", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_global_V() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_global_V", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_local_F() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_local_F", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_local_H() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_local_H", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_local_P() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_local_P", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PkwOpt_Keyword_local_V() As String
            Get
                Return ResourceManager.GetString("PkwOpt_Keyword_local_V", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Please_select_a_directory_first() As String
            Get
                Return ResourceManager.GetString("Please_select_a_directory_first", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseCheckManually() As String
            Get
                Return ResourceManager.GetString("PleaseCheckManually", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterPoint() As String
            Get
                Return ResourceManager.GetString("PleaseEnterPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseMakeAScreenShotOfThisMessageAndSendI() As String
            Get
                Return ResourceManager.GetString("PleaseMakeAScreenShotOfThisMessageAndSendI", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PreSelectionIsnTUsedDueToTheSelectionSetIn() As String
            Get
                Return ResourceManager.GetString("PreSelectionIsnTUsedDueToTheSelectionSetIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PreSelectionOnlyOneObjectSelectedOk() As String
            Get
                Return ResourceManager.GetString("PreSelectionOnlyOneObjectSelectedOk", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Previously_selected_layers_for_construction_are_not_in_the_current_drawing() As String
            Get
                Return ResourceManager.GetString("Previously_selected_layers_for_construction_are_not_in_the_current_drawing", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Registry_key_NotCreate() As String
            Get
                Return ResourceManager.GetString("Registry_key_NotCreate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Registry_key_NotOpenedForRead() As String
            Get
                Return ResourceManager.GetString("Registry_key_NotOpenedForRead", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Registry_key_NotOpenedForWrite() As String
            Get
                Return ResourceManager.GetString("Registry_key_NotOpenedForWrite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RegValSetError() As String
            Get
                Return ResourceManager.GetString("RegValSetError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Select_Entry_From_List() As String
            Get
                Return ResourceManager.GetString("Select_Entry_From_List", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectALISEGAPipeSupport() As String
            Get
                Return ResourceManager.GetString("SelectALISEGAPipeSupport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedObjectIsNotDRALAVIKSupportCommandAbo() As String
            Get
                Return ResourceManager.GetString("SelectedObjectIsNotDRALAVIKSupportCommandAbo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectedObjectIsNotSupportCommandAborted() As String
            Get
                Return ResourceManager.GetString("SelectedObjectIsNotSupportCommandAborted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFirstBuildingConnectionPointOrientat() As String
            Get
                Return ResourceManager.GetString("SelectFirstBuildingConnectionPointOrientat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFirstBuildingConnectionPointOrientat1() As String
            Get
                Return ResourceManager.GetString("SelectFirstBuildingConnectionPointOrientat1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFirstBuildingConnectionPointOrientat2() As String
            Get
                Return ResourceManager.GetString("SelectFirstBuildingConnectionPointOrientat2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectionWrongCommandCanceled() As String
            Get
                Return ResourceManager.GetString("SelectionWrongCommandCanceled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectSecondBuildingConnectionPoint() As String
            Get
                Return ResourceManager.GetString("SelectSecondBuildingConnectionPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTheBuildingConnectionPointOrientatio() As String
            Get
                Return ResourceManager.GetString("SelectTheBuildingConnectionPointOrientatio", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTheBuildingConnectionPointOrientatio1() As String
            Get
                Return ResourceManager.GetString("SelectTheBuildingConnectionPointOrientatio1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTheBuildingConnectionPointOrientatio2() As String
            Get
                Return ResourceManager.GetString("SelectTheBuildingConnectionPointOrientatio2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectThePipeCenterPointOrientationInXOrYA() As String
            Get
                Return ResourceManager.GetString("SelectThePipeCenterPointOrientationInXOrYA", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectThePipeCenterPointOrientationOfClamp() As String
            Get
                Return ResourceManager.GetString("SelectThePipeCenterPointOrientationOfClamp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTrapezePoint() As String
            Get
                Return ResourceManager.GetString("SelectTrapezePoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTrapezePoint1() As String
            Get
                Return ResourceManager.GetString("SelectTrapezePoint1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTrapezePoint2() As String
            Get
                Return ResourceManager.GetString("SelectTrapezePoint2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SettingLanguageToX0() As String
            Get
                Return ResourceManager.GetString("SettingLanguageToX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SettingLanguageToX01() As String
            Get
                Return ResourceManager.GetString("SettingLanguageToX01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SimpleHangerForHorizontalPipes() As String
            Get
                Return ResourceManager.GetString("SimpleHangerForHorizontalPipes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SomeBlocksWithNameX0WillNotBeDeleted() As String
            Get
                Return ResourceManager.GetString("SomeBlocksWithNameX0WillNotBeDeleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Support_0_not_imported_Deleting_of_existing_1_failed() As String
            Get
                Return ResourceManager.GetString("Support_0_not_imported_Deleting_of_existing_1_failed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Support_BlockName_not_imported() As String
            Get
                Return ResourceManager.GetString("Support_BlockName_not_imported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SupportDeletedInLICAD() As String
            Get
                Return ResourceManager.GetString("SupportDeletedInLICAD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TheCurrentDwgFilesIsnTPartOfTheCurrentPlan() As String
            Get
                Return ResourceManager.GetString("TheCurrentDwgFilesIsnTPartOfTheCurrentPlan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TrapezeWithOneBuildingConnectionPoint() As String
            Get
                Return ResourceManager.GetString("TrapezeWithOneBuildingConnectionPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TrapezeWithTwoBuildingConnectionPoints() As String
            Get
                Return ResourceManager.GetString("TrapezeWithTwoBuildingConnectionPoints", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TryToOpenDatabaseStep1Of3() As String
            Get
                Return ResourceManager.GetString("TryToOpenDatabaseStep1Of3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Typ11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ11", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ11a() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ11a", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ12", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ12a() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ12a", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ161", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ162() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ162", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ18() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ18", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ19", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ19g() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ19g", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ20_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ20_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ21() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ21", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ22() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ22", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ25", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ26() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ26", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ27() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ27", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ27_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ27_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ28() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ28", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ29_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ29_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ29_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ29_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ33() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ33", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ34() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ34", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ35() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ35", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ36() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ36", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ37() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ37", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ39() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ39", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ40", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ41() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ41", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ42() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ42", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ42_17() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ42_17", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ43() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ43", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ44() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ44", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ44_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ44_5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ45() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ45", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ46() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ46", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ48", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ49() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ49", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ51() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ51", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ52() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ52", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ53_19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ53_19", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ53_29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ53_29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ54_19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ54_19", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ54_29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ54_29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ54_39() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ54_39", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ56() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ56", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ57() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ57", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ58() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ58", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ60() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ60", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ61() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ61", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ62() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ62", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ63() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ63", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ65() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ65", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ73() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ73", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ74() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ74", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ75() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ75", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ760() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ760", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ760_org() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ760_org", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ761() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ761", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ77() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ77", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ78() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ78", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ79_17() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ79_17", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ791() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ791", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ794() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ794", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ795() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ795", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ797() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ797", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ799() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ799", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TypeOfPipeSupport() As String
            Get
                Return ResourceManager.GetString("TypeOfPipeSupport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Unknown_Type_0() As String
            Get
                Return ResourceManager.GetString("Unknown_Type_0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnknownErrorX0Occured() As String
            Get
                Return ResourceManager.GetString("UnknownErrorX0Occured", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserConfigurationFileDoesnTExistUsingDefau() As String
            Get
                Return ResourceManager.GetString("UserConfigurationFileDoesnTExistUsingDefau", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerticalPipeButConfigNo4Or5() As String
            Get
                Return ResourceManager.GetString("VerticalPipeButConfigNo4Or5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerticalPipeSupportWithConfigNoX0NotPossib() As String
            Get
                Return ResourceManager.GetString("VerticalPipeSupportWithConfigNoX0NotPossib", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerticalPipeSupportWithConfigNoX0NotPossib1() As String
            Get
                Return ResourceManager.GetString("VerticalPipeSupportWithConfigNoX0NotPossib1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WarningSupportDoesnTExistInTheLICADProject() As String
            Get
                Return ResourceManager.GetString("WarningSupportDoesnTExistInTheLICADProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property with_type_71() As String
            Get
                Return ResourceManager.GetString("with_type_71", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property with_type_72() As String
            Get
                Return ResourceManager.GetString("with_type_72", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandCalled() As String
            Get
                Return ResourceManager.GetString("X0CommandCalled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandCanceled() As String
            Get
                Return ResourceManager.GetString("X0CommandCanceled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandSupAborted1X0() As String
            Get
                Return ResourceManager.GetString("X0CommandSupAborted1X0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandSupAborted1X01() As String
            Get
                Return ResourceManager.GetString("X0CommandSupAborted1X01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandSupAborted1X02() As String
            Get
                Return ResourceManager.GetString("X0CommandSupAborted1X02", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandSupAborted2X0() As String
            Get
                Return ResourceManager.GetString("X0CommandSupAborted2X0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandSupAborted3X0() As String
            Get
                Return ResourceManager.GetString("X0CommandSupAborted3X0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0PlaceDRALAVIKPartX1() As String
            Get
                Return ResourceManager.GetString("X0PlaceDRALAVIKPartX1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0SelectedTypeOfSupportX0() As String
            Get
                Return ResourceManager.GetString("X0SelectedTypeOfSupportX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0TheEnteredConfigurationNIsInvalidAllowed() As String
            Get
                Return ResourceManager.GetString("X0TheEnteredConfigurationNIsInvalidAllowed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0X1CommandExecutedX0() As String
            Get
                Return ResourceManager.GetString("X0X1CommandExecutedX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0X1CommandExecutedX01() As String
            Get
                Return ResourceManager.GetString("X0X1CommandExecutedX01", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0X1M_DocIsNothing() As String
            Get
                Return ResourceManager.GetString("X0X1M_DocIsNothing", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
