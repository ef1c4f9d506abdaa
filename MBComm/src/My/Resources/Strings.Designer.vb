Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Strings

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MB_Comm.Strings", GetType(Strings).Assembly)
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
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property About() As String
            Get
                Return ResourceManager.GetString("About", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AdvancedSettings() As String
            Get
                Return ResourceManager.GetString("AdvancedSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AppTitleDeviceConnected() As String
            Get
                Return ResourceManager.GetString("AppTitleDeviceConnected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AppTitleMimicConnected() As String
            Get
                Return ResourceManager.GetString("AppTitleMimicConnected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Arabic() As String
            Get
                Return ResourceManager.GetString("Arabic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BackwardTranslation() As String
            Get
                Return ResourceManager.GetString("BackwardTranslation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BinaryCodeReceived() As String
            Get
                Return ResourceManager.GetString("BinaryCodeReceived", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BinaryCodeSend() As String
            Get
                Return ResourceManager.GetString("BinaryCodeSend", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BinaryFiles() As String
            Get
                Return ResourceManager.GetString("BinaryFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Brazilian() As String
            Get
                Return ResourceManager.GetString("Brazilian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BufferSize() As String
            Get
                Return ResourceManager.GetString("BufferSize", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Canadian() As String
            Get
                Return ResourceManager.GetString("Canadian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CharacterReceived() As String
            Get
                Return ResourceManager.GetString("CharacterReceived", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CharacterSend() As String
            Get
                Return ResourceManager.GetString("CharacterSend", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChatMode() As String
            Get
                Return ResourceManager.GetString("ChatMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChatModeOff() As String
            Get
                Return ResourceManager.GetString("ChatModeOff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChatModeOn() As String
            Get
                Return ResourceManager.GetString("ChatModeOn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckDeviceAlert() As String
            Get
                Return ResourceManager.GetString("CheckDeviceAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckMimicAlert() As String
            Get
                Return ResourceManager.GetString("CheckMimicAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Chinese() As String
            Get
                Return ResourceManager.GetString("Chinese", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClearDisplayDots() As String
            Get
                Return ResourceManager.GetString("ClearDisplayDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ClearDisplayWindow() As String
            Get
                Return ResourceManager.GetString("ClearDisplayWindow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationPortSettings() As String
            Get
                Return ResourceManager.GetString("CommunicationPortSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationsErrorAlert() As String
            Get
                Return ResourceManager.GetString("CommunicationsErrorAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationSpeed() As String
            Get
                Return ResourceManager.GetString("CommunicationSpeed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationsPortSettings() As String
            Get
                Return ResourceManager.GetString("CommunicationsPortSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CommunicationTimeoutAlert() As String
            Get
                Return ResourceManager.GetString("CommunicationTimeoutAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConfirmDeleteAll() As String
            Get
                Return ResourceManager.GetString("ConfirmDeleteAll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConfirmEmbossing() As String
            Get
                Return ResourceManager.GetString("ConfirmEmbossing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConfirmEmbossingEnd() As String
            Get
                Return ResourceManager.GetString("ConfirmEmbossingEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectDevice() As String
            Get
                Return ResourceManager.GetString("ConnectDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectionFailedAlert() As String
            Get
                Return ResourceManager.GetString("ConnectionFailedAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectionFailedMimicAlert() As String
            Get
                Return ResourceManager.GetString("ConnectionFailedMimicAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectionPreferences() As String
            Get
                Return ResourceManager.GetString("ConnectionPreferences", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectMimic() As String
            Get
                Return ResourceManager.GetString("ConnectMimic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectRemoteDevice() As String
            Get
                Return ResourceManager.GetString("ConnectRemoteDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectTime() As String
            Get
                Return ResourceManager.GetString("ConnectTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ContinueText() As String
            Get
                Return ResourceManager.GetString("ContinueText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CopyrightCalvania() As String
            Get
                Return ResourceManager.GetString("CopyrightCalvania", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentVersion() As String
            Get
                Return ResourceManager.GetString("CurrentVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Czech() As String
            Get
                Return ResourceManager.GetString("Czech", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Danish() As String
            Get
                Return ResourceManager.GetString("Danish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataBitsLabel() As String
            Get
                Return ResourceManager.GetString("DataBitsLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataChecksumErrorAlert() As String
            Get
                Return ResourceManager.GetString("DataChecksumErrorAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Delete() As String
            Get
                Return ResourceManager.GetString("Delete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteAll() As String
            Get
                Return ResourceManager.GetString("DeleteAll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteAllFilesLabel() As String
            Get
                Return ResourceManager.GetString("DeleteAllFilesLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteFiles() As String
            Get
                Return ResourceManager.GetString("DeleteFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeleteSelectedFileLabel() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedFileLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Device() As String
            Get
                Return ResourceManager.GetString("Device", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceBootVersion() As String
            Get
                Return ResourceManager.GetString("DeviceBootVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceConnected() As String
            Get
                Return ResourceManager.GetString("DeviceConnected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceConnection() As String
            Get
                Return ResourceManager.GetString("DeviceConnection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceDirectoryListLabel() As String
            Get
                Return ResourceManager.GetString("DeviceDirectoryListLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceDisconnected() As String
            Get
                Return ResourceManager.GetString("DeviceDisconnected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceMemoryManagement() As String
            Get
                Return ResourceManager.GetString("DeviceMemoryManagement", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceModelUpgrade() As String
            Get
                Return ResourceManager.GetString("DeviceModelUpgrade", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceSoftwareUpgrade() As String
            Get
                Return ResourceManager.GetString("DeviceSoftwareUpgrade", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceTestVersionShort() As String
            Get
                Return ResourceManager.GetString("DeviceTestVersionShort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceUpgrade() As String
            Get
                Return ResourceManager.GetString("DeviceUpgrade", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceVersionAndSerialNumber() As String
            Get
                Return ResourceManager.GetString("DeviceVersionAndSerialNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisallowedCharactersAlert() As String
            Get
                Return ResourceManager.GetString("DisallowedCharactersAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisconnectDevice() As String
            Get
                Return ResourceManager.GetString("DisconnectDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisconnectMimic() As String
            Get
                Return ResourceManager.GetString("DisconnectMimic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisconnectRemoteDevice() As String
            Get
                Return ResourceManager.GetString("DisconnectRemoteDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Display() As String
            Get
                Return ResourceManager.GetString("Display", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayFileFromDevice() As String
            Get
                Return ResourceManager.GetString("DisplayFileFromDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayFileFromDeviceDots() As String
            Get
                Return ResourceManager.GetString("DisplayFileFromDeviceDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayFileFromMimic() As String
            Get
                Return ResourceManager.GetString("DisplayFileFromMimic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisplayFileFromMimicDots() As String
            Get
                Return ResourceManager.GetString("DisplayFileFromMimicDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadBootSoftware() As String
            Get
                Return ResourceManager.GetString("DownloadBootSoftware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadDeviceSoftware() As String
            Get
                Return ResourceManager.GetString("DownloadDeviceSoftware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadSoundFiles() As String
            Get
                Return ResourceManager.GetString("DownloadSoundFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DuplicateTagInMemoryAlert() As String
            Get
                Return ResourceManager.GetString("DuplicateTagInMemoryAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Dutch() As String
            Get
                Return ResourceManager.GetString("Dutch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EepromWritingErrorAlert() As String
            Get
                Return ResourceManager.GetString("EepromWritingErrorAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Emboss() As String
            Get
                Return ResourceManager.GetString("Emboss", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmbosserOff() As String
            Get
                Return ResourceManager.GetString("EmbosserOff", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmbosserOn() As String
            Get
                Return ResourceManager.GetString("EmbosserOn", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmbossFileDots() As String
            Get
                Return ResourceManager.GetString("EmbossFileDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmbossFileOnDevice() As String
            Get
                Return ResourceManager.GetString("EmbossFileOnDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EmbossingSettings() As String
            Get
                Return ResourceManager.GetString("EmbossingSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Encoding() As String
            Get
                Return ResourceManager.GetString("Encoding", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingArabic() As String
            Get
                Return ResourceManager.GetString("EncodingArabic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingBaltic() As String
            Get
                Return ResourceManager.GetString("EncodingBaltic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingCentralEuropean() As String
            Get
                Return ResourceManager.GetString("EncodingCentralEuropean", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingCyrillicScript() As String
            Get
                Return ResourceManager.GetString("EncodingCyrillicScript", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingGreek() As String
            Get
                Return ResourceManager.GetString("EncodingGreek", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingLanguagesArabic() As String
            Get
                Return ResourceManager.GetString("EncodingLanguagesArabic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingLanguagesBaltic() As String
            Get
                Return ResourceManager.GetString("EncodingLanguagesBaltic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingLanguagesCentralEuropean() As String
            Get
                Return ResourceManager.GetString("EncodingLanguagesCentralEuropean", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingLanguagesCyrillicScript() As String
            Get
                Return ResourceManager.GetString("EncodingLanguagesCyrillicScript", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingLanguagesGreek() As String
            Get
                Return ResourceManager.GetString("EncodingLanguagesGreek", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingLanguagesWesternEuropean() As String
            Get
                Return ResourceManager.GetString("EncodingLanguagesWesternEuropean", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EncodingWesternEuropean() As String
            Get
                Return ResourceManager.GetString("EncodingWesternEuropean", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property English() As String
            Get
                Return ResourceManager.GetString("English", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnglishAustralia() As String
            Get
                Return ResourceManager.GetString("EnglishAustralia", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnglishUK() As String
            Get
                Return ResourceManager.GetString("EnglishUK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnglishUSA() As String
            Get
                Return ResourceManager.GetString("EnglishUSA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnterFileNameForDevice() As String
            Get
                Return ResourceManager.GetString("EnterFileNameForDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorStatusLabel() As String
            Get
                Return ResourceManager.GetString("ErrorStatusLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Even() As String
            Get
                Return ResourceManager.GetString("Even", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExceptionDictionaries() As String
            Get
                Return ResourceManager.GetString("ExceptionDictionaries", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Existed() As String
            Get
                Return ResourceManager.GetString("Existed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExitApp() As String
            Get
                Return ResourceManager.GetString("ExitApp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExitProgram() As String
            Get
                Return ResourceManager.GetString("ExitProgram", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property File() As String
            Get
                Return ResourceManager.GetString("File", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileName() As String
            Get
                Return ResourceManager.GetString("FileName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileSent() As String
            Get
                Return ResourceManager.GetString("FileSent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FilesLabel() As String
            Get
                Return ResourceManager.GetString("FilesLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileTransfer() As String
            Get
                Return ResourceManager.GetString("FileTransfer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Finnish() As String
            Get
                Return ResourceManager.GetString("Finnish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FlashBufferErasing() As String
            Get
                Return ResourceManager.GetString("FlashBufferErasing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FlashMemoryWritingErrorAlert() As String
            Get
                Return ResourceManager.GetString("FlashMemoryWritingErrorAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FLIT() As String
            Get
                Return ResourceManager.GetString("FLIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FlowControl() As String
            Get
                Return ResourceManager.GetString("FlowControl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Fonts() As String
            Get
                Return ResourceManager.GetString("Fonts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardTranslation() As String
            Get
                Return ResourceManager.GetString("ForwardTranslation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardTranslationEnabled() As String
            Get
                Return ResourceManager.GetString("ForwardTranslationEnabled", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardTranslationOptions() As String
            Get
                Return ResourceManager.GetString("ForwardTranslationOptions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardWithFLIT() As String
            Get
                Return ResourceManager.GetString("ForwardWithFLIT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardWithFLITandFSH() As String
            Get
                Return ResourceManager.GetString("ForwardWithFLITandFSH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardWithFSH() As String
            Get
                Return ResourceManager.GetString("ForwardWithFSH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ForwardWithGrade2() As String
            Get
                Return ResourceManager.GetString("ForwardWithGrade2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FreeMemoryLabel() As String
            Get
                Return ResourceManager.GetString("FreeMemoryLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property French() As String
            Get
                Return ResourceManager.GetString("French", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FSH() As String
            Get
                Return ResourceManager.GetString("FSH", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property German() As String
            Get
                Return ResourceManager.GetString("German", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Greek() As String
            Get
                Return ResourceManager.GetString("Greek", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Hardware() As String
            Get
                Return ResourceManager.GetString("Hardware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Help() As String
            Get
                Return ResourceManager.GetString("Help", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HelpTopics() As String
            Get
                Return ResourceManager.GetString("HelpTopics", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HexFiles() As String
            Get
                Return ResourceManager.GetString("HexFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IncomaptibleSoundLibraryAlert() As String
            Get
                Return ResourceManager.GetString("IncomaptibleSoundLibraryAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Indonesia() As String
            Get
                Return ResourceManager.GetString("Indonesia", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InterfaceLanguage() As String
            Get
                Return ResourceManager.GetString("InterfaceLanguage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidEntryAlert() As String
            Get
                Return ResourceManager.GetString("InvalidEntryAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidFilenameAlert() As String
            Get
                Return ResourceManager.GetString("InvalidFilenameAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Italian() As String
            Get
                Return ResourceManager.GetString("Italian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Italiano() As String
            Get
                Return ResourceManager.GetString("Italiano", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Korean() As String
            Get
                Return ResourceManager.GetString("Korean", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Latvian() As String
            Get
                Return ResourceManager.GetString("Latvian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LearningSystem() As String
            Get
                Return ResourceManager.GetString("LearningSystem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenseNumber() As String
            Get
                Return ResourceManager.GetString("LicenseNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Lithuanian() As String
            Get
                Return ResourceManager.GetString("Lithuanian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Mark() As String
            Get
                Return ResourceManager.GetString("Mark", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MBComm() As String
            Get
                Return ResourceManager.GetString("MBComm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MBCommVersion() As String
            Get
                Return ResourceManager.GetString("MBCommVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MemoryWriteErrorAlert() As String
            Get
                Return ResourceManager.GetString("MemoryWriteErrorAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MimicConnected() As String
            Get
                Return ResourceManager.GetString("MimicConnected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MimicConnection() As String
            Get
                Return ResourceManager.GetString("MimicConnection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MimicDisconnected() As String
            Get
                Return ResourceManager.GetString("MimicDisconnected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MustStartWithLetterAlert() As String
            Get
                Return ResourceManager.GetString("MustStartWithLetterAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MustTypeNameAlert() As String
            Get
                Return ResourceManager.GetString("MustTypeNameAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NameTooLong15Alert() As String
            Get
                Return ResourceManager.GetString("NameTooLong15Alert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NameTooLong22Alert() As String
            Get
                Return ResourceManager.GetString("NameTooLong22Alert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NextI() As String
            Get
                Return ResourceManager.GetString("NextI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoForwardTranslation() As String
            Get
                Return ResourceManager.GetString("NoForwardTranslation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property None() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Norwegian() As String
            Get
                Return ResourceManager.GetString("Norwegian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoSpacesAllowedAlert() As String
            Get
                Return ResourceManager.GetString("NoSpacesAllowedAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Odd() As String
            Get
                Return ResourceManager.GetString("Odd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OK() As String
            Get
                Return ResourceManager.GetString("OK", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenCommunicationPortAlert() As String
            Get
                Return ResourceManager.GetString("OpenCommunicationPortAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OutOfMemoryAlert() As String
            Get
                Return ResourceManager.GetString("OutOfMemoryAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParityLabel() As String
            Get
                Return ResourceManager.GetString("ParityLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Polish() As String
            Get
                Return ResourceManager.GetString("Polish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PortNumber() As String
            Get
                Return ResourceManager.GetString("PortNumber", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Portuguese() As String
            Get
                Return ResourceManager.GetString("Portuguese", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PressOKAfterEmbossing() As String
            Get
                Return ResourceManager.GetString("PressOKAfterEmbossing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PressSendOnMimicAlert() As String
            Get
                Return ResourceManager.GetString("PressSendOnMimicAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Professional() As String
            Get
                Return ResourceManager.GetString("Professional", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RCBufferErasing() As String
            Get
                Return ResourceManager.GetString("RCBufferErasing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceiveFileFromDevice() As String
            Get
                Return ResourceManager.GetString("ReceiveFileFromDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceiveFileFromMimic() As String
            Get
                Return ResourceManager.GetString("ReceiveFileFromMimic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceiveTextFromDeviceFilePC() As String
            Get
                Return ResourceManager.GetString("ReceiveTextFromDeviceFilePC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceiveTextFromMimicFilePC() As String
            Get
                Return ResourceManager.GetString("ReceiveTextFromMimicFilePC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceivingBinaryFile() As String
            Get
                Return ResourceManager.GetString("ReceivingBinaryFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceivingTextFile() As String
            Get
                Return ResourceManager.GetString("ReceivingTextFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Rename() As String
            Get
                Return ResourceManager.GetString("Rename", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RenameFile() As String
            Get
                Return ResourceManager.GetString("RenameFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReplaceExistingFileConfirmation() As String
            Get
                Return ResourceManager.GetString("ReplaceExistingFileConfirmation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RestartApplicationAlert() As String
            Get
                Return ResourceManager.GetString("RestartApplicationAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Russian() As String
            Get
                Return ResourceManager.GetString("Russian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SafeUSBTransfer() As String
            Get
                Return ResourceManager.GetString("SafeUSBTransfer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDisplayBeforeClearing() As String
            Get
                Return ResourceManager.GetString("SaveDisplayBeforeClearing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDisplayBeforeExit() As String
            Get
                Return ResourceManager.GetString("SaveDisplayBeforeExit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDisplayDots() As String
            Get
                Return ResourceManager.GetString("SaveDisplayDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDisplayQuestion() As String
            Get
                Return ResourceManager.GetString("SaveDisplayQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveDisplayToFile() As String
            Get
                Return ResourceManager.GetString("SaveDisplayToFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveFileFromDevice() As String
            Get
                Return ResourceManager.GetString("SaveFileFromDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveFileFromDeviceDots() As String
            Get
                Return ResourceManager.GetString("SaveFileFromDeviceDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveFileFromMimic() As String
            Get
                Return ResourceManager.GetString("SaveFileFromMimic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveFileFromMimicDots() As String
            Get
                Return ResourceManager.GetString("SaveFileFromMimicDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveScreenTextToFile() As String
            Get
                Return ResourceManager.GetString("SaveScreenTextToFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectDeviceFileToDisplay() As String
            Get
                Return ResourceManager.GetString("SelectDeviceFileToDisplay", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectDeviceFileToReceive() As String
            Get
                Return ResourceManager.GetString("SelectDeviceFileToReceive", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectedFileLabel() As String
            Get
                Return ResourceManager.GetString("SelectedFileLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectI() As String
            Get
                Return ResourceManager.GetString("SelectI", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Selection() As String
            Get
                Return ResourceManager.GetString("Selection", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectLabel() As String
            Get
                Return ResourceManager.GetString("SelectLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectPCCommunicationPort() As String
            Get
                Return ResourceManager.GetString("SelectPCCommunicationPort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendFileToDevice() As String
            Get
                Return ResourceManager.GetString("SendFileToDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendFileToMimic() As String
            Get
                Return ResourceManager.GetString("SendFileToMimic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendTextFile() As String
            Get
                Return ResourceManager.GetString("SendTextFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendTextFileToDevice() As String
            Get
                Return ResourceManager.GetString("SendTextFileToDevice", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendTextFileToDeviceDots() As String
            Get
                Return ResourceManager.GetString("SendTextFileToDeviceDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendTextFileToMimic() As String
            Get
                Return ResourceManager.GetString("SendTextFileToMimic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SendTextFileToMimicDots() As String
            Get
                Return ResourceManager.GetString("SendTextFileToMimicDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SerialNumbersLabel() As String
            Get
                Return ResourceManager.GetString("SerialNumbersLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SetDefault() As String
            Get
                Return ResourceManager.GetString("SetDefault", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Settings() As String
            Get
                Return ResourceManager.GetString("Settings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SizeLabel() As String
            Get
                Return ResourceManager.GetString("SizeLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Slovenian() As String
            Get
                Return ResourceManager.GetString("Slovenian", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SoftwareVersion() As String
            Get
                Return ResourceManager.GetString("SoftwareVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SoundLibraries() As String
            Get
                Return ResourceManager.GetString("SoundLibraries", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SoundLibraryCodeSend() As String
            Get
                Return ResourceManager.GetString("SoundLibraryCodeSend", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Space() As String
            Get
                Return ResourceManager.GetString("Space", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Spanish() As String
            Get
                Return ResourceManager.GetString("Spanish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SriLanka() As String
            Get
                Return ResourceManager.GetString("SriLanka", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StatusLabel() As String
            Get
                Return ResourceManager.GetString("StatusLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StopBitsLabel() As String
            Get
                Return ResourceManager.GetString("StopBitsLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Swedish() As String
            Get
                Return ResourceManager.GetString("Swedish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchBackwardTranslation() As String
            Get
                Return ResourceManager.GetString("SwitchBackwardTranslation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchForwardForEmbossing() As String
            Get
                Return ResourceManager.GetString("SwitchForwardForEmbossing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SwitchTranslationForFileTransmission() As String
            Get
                Return ResourceManager.GetString("SwitchTranslationForFileTransmission", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TextFiles() As String
            Get
                Return ResourceManager.GetString("TextFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TogglesEmbosserHint() As String
            Get
                Return ResourceManager.GetString("TogglesEmbosserHint", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TogglesMimicHint() As String
            Get
                Return ResourceManager.GetString("TogglesMimicHint", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TogglesPortHint() As String
            Get
                Return ResourceManager.GetString("TogglesPortHint", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Tools() As String
            Get
                Return ResourceManager.GetString("Tools", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Translation() As String
            Get
                Return ResourceManager.GetString("Translation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TransmittingBinaryFile() As String
            Get
                Return ResourceManager.GetString("TransmittingBinaryFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TransmittingSoundLibraries() As String
            Get
                Return ResourceManager.GetString("TransmittingSoundLibraries", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TransmittingTextFile() As String
            Get
                Return ResourceManager.GetString("TransmittingTextFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Turkish() As String
            Get
                Return ResourceManager.GetString("Turkish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Undelete() As String
            Get
                Return ResourceManager.GetString("Undelete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UndeleteFileLabel() As String
            Get
                Return ResourceManager.GetString("UndeleteFileLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeDeviceSoftwareDots() As String
            Get
                Return ResourceManager.GetString("UpgradeDeviceSoftwareDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeDeviceSoftwareShortDots() As String
            Get
                Return ResourceManager.GetString("UpgradeDeviceSoftwareShortDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradedSuccessfullyAlert() As String
            Get
                Return ResourceManager.GetString("UpgradedSuccessfullyAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeErrorAlert() As String
            Get
                Return ResourceManager.GetString("UpgradeErrorAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeFailureAlert() As String
            Get
                Return ResourceManager.GetString("UpgradeFailureAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeModel() As String
            Get
                Return ResourceManager.GetString("UpgradeModel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeSoftware() As String
            Get
                Return ResourceManager.GetString("UpgradeSoftware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeSoundLibraryDots() As String
            Get
                Return ResourceManager.GetString("UpgradeSoundLibraryDots", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeToOlderVersionConfirmation() As String
            Get
                Return ResourceManager.GetString("UpgradeToOlderVersionConfirmation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UpgradeToSameVersionConfirmation() As String
            Get
                Return ResourceManager.GetString("UpgradeToSameVersionConfirmation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadDeviceSoftware() As String
            Get
                Return ResourceManager.GetString("UploadDeviceSoftware", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadDeviceSoftwareFile() As String
            Get
                Return ResourceManager.GetString("UploadDeviceSoftwareFile", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VersionLabel() As String
            Get
                Return ResourceManager.GetString("VersionLabel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WaitForDetectingDevicePortAlert() As String
            Get
                Return ResourceManager.GetString("WaitForDetectingDevicePortAlert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Writer() As String
            Get
                Return ResourceManager.GetString("Writer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriterPlus() As String
            Get
                Return ResourceManager.GetString("WriterPlus", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
