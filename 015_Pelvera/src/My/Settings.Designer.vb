Option Strict On
Option Explicit On

Namespace My

    ' The application settings of this library: the default addresses of the SharePoint web
    ' services. Each proxy is pointed at the site it talks to before it is called.
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Forms.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_FormsManagement_Forms() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_FormsManagement_Forms"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Lists.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_ListManagement_Lists() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_ListManagement_Lists"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/People.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_PeopleManagement_People() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_PeopleManagement_People"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Permissions.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_PermissionManagement_Permissions() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_PermissionManagement_Permissions"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/SiteData.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_SiteDataManagement_SiteData() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_SiteDataManagement_SiteData"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Sites.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_SiteManagement_Sites() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_SiteManagement_Sites"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/TaxonomyClientService.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_TaxonomyManagement_Taxonomy_x0020_web_x0020_service() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_TaxonomyManagement_Taxonomy_x0020_web_x0020_service"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Versions.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_VersionManagement_Versions() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_VersionManagement_Versions"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Webs.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_WebManagement_Webs() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_WebManagement_Webs"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/XPlicaListManagement.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_XPlicaListManagement12_SPMetadataUpdaterService() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_XPlicaListManagement12_SPMetadataUpdaterService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Views.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_ViewManagement_Views() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_ViewManagement_Views"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/UserGroup.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_UserGroupManagement_UserGroup() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_UserGroupManagement_UserGroup"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/WebPartPages.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_WebPartsManagement_WebPartPagesWebService() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_WebPartsManagement_WebPartPagesWebService"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Authentication.asmx")>  _
        Public ReadOnly Property Pelvera_Dockit_Utilities_AuthenticationManagement_Authentication() As String
            Get
                Return CType(Me("Pelvera_Dockit_Utilities_AuthenticationManagement_Authentication"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("FileProperties")>  _
        Public ReadOnly Property LogWriter_FileProps() As String
            Get
                Return CType(Me("LogWriter_FileProps"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("XmpMetadata")>  _
        Public ReadOnly Property LogWriter_XmlDoc() As String
            Get
                Return CType(Me("LogWriter_XmlDoc"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("OpenPropertySetStorage")>  _
        Public ReadOnly Property IPSStorage_Create_SRId() As String
            Get
                Return CType(Me("IPSStorage_Create_SRId"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("The property set storage could not be opened: {0} ({1})")>  _
        Public ReadOnly Property IPSStorage_Create_Message() As String
            Get
                Return CType(Me("IPSStorage_Create_Message"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Reading the custom properties failed: ")>  _
        Public ReadOnly Property IPSStorage_ReadData_Message() As String
            Get
                Return CType(Me("IPSStorage_ReadData_Message"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("OpenXmlPropertyReader")>  _
        Public ReadOnly Property OpenXmlDoc_Constructor_SRId() As String
            Get
                Return CType(Me("OpenXmlDoc_Constructor_SRId"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Reading the Open XML custom properties failed: ")>  _
        Public ReadOnly Property OpenXmlDoc_Constructor_Message() As String
            Get
                Return CType(Me("OpenXmlDoc_Constructor_Message"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("New")>  _
        Public ReadOnly Property XmlDoc_Constructor_SRId() As String
            Get
                Return CType(Me("XmlDoc_Constructor_SRId"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Reading the file failed: ")>  _
        Public ReadOnly Property XmlDoc_Constructor_Message() As String
            Get
                Return CType(Me("XmlDoc_Constructor_Message"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("GetXmlData")>  _
        Public ReadOnly Property XmlDoc_GetPropertiesXML_SRId() As String
            Get
                Return CType(Me("XmlDoc_GetPropertiesXML_SRId"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Reading a line failed: ")>  _
        Public ReadOnly Property XmlDoc_GetPropertiesXML_Message() As String
            Get
                Return CType(Me("XmlDoc_GetPropertiesXML_Message"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ExtractXmlMetaInfo")>  _
        Public ReadOnly Property XmlDoc_ExtractMetaInfo_SRId() As String
            Get
                Return CType(Me("XmlDoc_ExtractMetaInfo_SRId"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Reading the XMP packet failed: ")>  _
        Public ReadOnly Property XmlDoc_ExtractMetaInfo_Message() As String
            Get
                Return CType(Me("XmlDoc_ExtractMetaInfo_Message"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<?xpacket begin")>  _
        Public ReadOnly Property XmlDoc_CompanyDocument_tag() As String
            Get
                Return CType(Me("XmlDoc_CompanyDocument_tag"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("</x:xmpmeta>")>  _
        Public ReadOnly Property XmlDoc_CompanyDocument_endTag() As String
            Get
                Return CType(Me("XmlDoc_CompanyDocument_endTag"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("rdf:Description")>  _
        Public ReadOnly Property XmlDoc_Company_MyDocument() As String
            Get
                Return CType(Me("XmlDoc_Company_MyDocument"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MetadataDate")>  _
        Public ReadOnly Property common_FileCreated() As String
            Get
                Return CType(Me("common_FileCreated"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CreateDate")>  _
        Public ReadOnly Property common_ActualCreation() As String
            Get
                Return CType(Me("common_ActualCreation"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ModifyDate")>  _
        Public ReadOnly Property common_LastSaved() As String
            Get
                Return CType(Me("common_LastSaved"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("CreatorTool")>  _
        Public ReadOnly Property XmlDoc_CreationSoftware() As String
            Get
                Return CType(Me("XmlDoc_CreationSoftware"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}")>  _
        Public ReadOnly Property guid_FMTID_UserDefinedProperties() As String
            Get
                Return CType(Me("guid_FMTID_UserDefinedProperties"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("{0000013A-0000-0000-C000-000000000046}")>  _
        Public ReadOnly Property guid_IID_IPropertySetStorage() As String
            Get
                Return CType(Me("guid_IID_IPropertySetStorage"), String)
            End Get
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
