' Gates an application on an encoded license file: it finds the file, decides whether it holds an
' offline (sectioned) or online license, pulls record fields through
' ActivationModule.LoadLicenseData or SyncLicenseData, and turns them into a CReturn outcome.
' Evaluation use is tracked by appending run-date lines to the file. Those dates, the
' evaluation-day limit and the lock flags are re-read from the file and checked against today.
' Almost all configuration lives in shared ActivationModule fields: ErrorCaption, ActivationEmail,
' BaseDirectory, PrimaryFilePath, LogPath, IsLogged, AutoClose, IsFinalResult, MaxRetries and
' ErrorCode. Any method here may read or overwrite them. Callers set paths and names first
' (BuildLicensePath, SetDefaultPath, the write-only properties), then load a record, and only then
' query IsLicensed, ValidateLicense or ActivateLicense.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources

''' <summary>
''' Each instance keeps its own record fields, but most settings pass straight through to shared
''' ActivationModule members. Two instances therefore see each other's names, paths and flags.
''' </summary>
Public Class LicenseManager

#Region "Fields"
    ''' <summary>
    ''' Evaluation-day limit parsed by ReadEvalSettings. IsWithinEvalPeriod compares each run date's
    ''' age against it, keeping ages from 0 up to one less than this value.
    ''' </summary>
    Private _evalDays As Short
    ''' <summary>
    ''' Filled ByRef by ComputeDateDifference in CheckRunDates from the first run date, then used to
    ''' derive MaxRetries. LoadLicenseData resets it to 0.
    ''' </summary>
    Private _daysUsed As Short
    ''' <summary>
    ''' Set True while ReadEvalSettings meets the evaluation-days line and cleared by the other
    ''' marker line. Its final value is copied to ActivationModule.LogEnabled.
    ''' </summary>
    Private _evalFlag As Boolean
    ''' <summary>
    ''' One-based array. ReadEvalSettings increments the count before ReDim Preserve, so slot 0 is
    ''' never filled; the first date lands in index 1 of a two-element array.
    ''' </summary>
    Private _runDates() As String
    ''' <summary>
    ''' Count of run dates held in _runDates. ReadEvalSettings stops adding at 25000, and at that
    ''' count CheckRunDates and AllRunDatesPassed both return False. Only LoadLicenseData resets it,
    ''' so repeated ReadEvalSettings calls keep appending.
    ''' </summary>
    Private _runDateCount As Short
    ''' <summary>
    ''' Only ever set to True, by MarkLocked and by ReadEvalSettings. Once set, ValidateLicense and
    ''' ActivateLicense skip the run-date checks for the rest of this instance's life.
    ''' </summary>
    Private _isLocked As Boolean
    ''' <summary>
    ''' The first non-empty value wins, whether it comes from SetCustomerName or from the customer
    ''' line ReadEvalSettings finds. ResolveLicenseState returns 5 while it is still empty.
    ''' </summary>
    Private _customerName As String
    ''' <summary>
    ''' Copied from ActivationModule.ErrorCaption in ActivateLicense. LogRunDate passes it as the
    ''' key when writing a run date to an offline license.
    ''' </summary>
    Private _activationName As String
    Private _activationKey As String
    ''' <summary>
    ''' The first non-empty path wins. ValidateLicense and ActivateLicense replay it through
    ''' SetDefaultPath inside their loops.
    ''' </summary>
    Private _defaultPath As String
    Public ProductName As String
    ''' <summary>
    ''' Built by BuildLicensePath as directory plus separator plus LogFileName. ReadEvalSettings,
    ''' IsOfflineLicense and LogRunDate use this path. ReadLicenseContent and the record loads use
    ''' ActivationModule.PrimaryFilePath instead.
    ''' </summary>
    Private _licenseFilePath As String
    ''' <summary>
    ''' The mode string from the last loaded record. It is compared against the PayloadStore mode
    ''' constants (aky, akm, akn, ako, akp) throughout, and passed to ActivationModule.ParseResult
    ''' to form the CReturn.
    ''' </summary>
    Private _licenseMode As String
    Private _ownerDisplayName As String
    Private _ownerAddress As String
    Private _authCode As String
    Private _referenceNumber As String
    Private _licenseOwner As String
    Private _licenseState As String
    Private _licenseCompany As String
    Private _activationMail As String
    Private _notesText As String
    Private _contactNumber As String
    Private _accountCode As String
    ''' <summary>
    ''' Raw date text from the record. IsLicensed and TrialStart run it through
    ''' ActivationModule.ParseLocalizedDate, but GetDaysRemaining parses it with CDate directly.
    ''' </summary>
    Private _trialStart As String
    ''' <summary>
    ''' Raw expiry text. Every non-empty check parses it with ParseLocalizedDate and compares date
    ''' parts only, so time of day never matters.
    ''' </summary>
    Private _expiryDate As String
    ''' <summary>
    ''' Filled lazily by MachineCode from PayloadStore when empty. Any record load overwrites it
    ''' with the stored value.
    ''' </summary>
    Private _machineCode As String
    Private _hardwareCode As String
    Private _displayLabel As String
    Private _supportLink As String
    ''' <summary>
    ''' Appended to the text shown by ShowMessage. MapCharacters, BuildCode, ReadLicenseField and
    ''' RegisterMachine overwrite it.
    ''' </summary>
    Private _lastMessage As String
    Private _extraSettings As New Dictionary(Of String, String)
    Private _registrationForm As LicenseRegistrationForm
    Private _culture As Short
    Private _productId As String = PayloadStore.Һ()
    Private _pendingText As String = ""
    Private _pendingPath As String = ""
    Private _messagesEnabled As Boolean = True
    ''' <summary>
    ''' Key/value pairs merged from each loaded record. A key already present keeps its first value,
    ''' and the map is never cleared, so later loads only add new keys.
    ''' </summary>
    Private _extraValueMap As New Dictionary(Of String, String)
    Private _moduleKeys As New List(Of String)
    Private _moduleValues As New List(Of String)
    ''' <summary>
    ''' Created once with the instance, before any Culture setter can run. The resource base name
    ''' therefore comes from the _culture value at construction, and changing Culture later does not
    ''' rebuild this manager.
    ''' </summary>
    Public ResourceStrings As ResourceManager = New ResourceManager(CStr(IIf(Culture = 1041, PayloadStore.Ћ(), PayloadStore.Џ())), Assembly.GetExecutingAssembly())
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised when the host application should refresh its license state
    ''' </summary>
    Public Event RefreshRequested As RefreshHandler
#End Region

#Region "Properties"
    ''' <summary>
    ''' Plain pass-through to the shared ActivationModule.CompanyName, which ResetDefaults sets in
    ''' the constructor.
    ''' </summary>
    Public Property DefaultKey() As Object
        Get
            Return ActivationModule.CompanyName
        End Get
        Set(ByVal value As Object)
            ActivationModule.CompanyName = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Empty values are ignored, so the PrimaryFileName default from ResetDefaults stays in place.
    ''' With Option Strict Off the Object is compared as a string, so Nothing also counts as empty.
    ''' </summary>
    Public Property ServerUrl() As Object
        Get
            Return ActivationModule.PrimaryFileName
        End Get
        Set(ByVal value As Object)
            If value <> "" Then
                ActivationModule.PrimaryFileName = CStr(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as ServerUrl: an empty or Nothing value leaves the SecondaryFileName default
    ''' unchanged.
    ''' </summary>
    Public Property ServerPath() As Object
        Get
            Return ActivationModule.SecondaryFileName
        End Get
        Set(ByVal value As Object)
            If value <> "" Then
                ActivationModule.SecondaryFileName = CStr(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter only replaces a name that is already non-empty. It takes effect once
    ''' ResetDefaults has stored one. BuildLicensePath appends this name to the data directory.
    ''' </summary>
    Public Property LicenseFileName() As Object
        Get
            Return ActivationModule.LogFileName
        End Get
        Set(ByVal value As Object)
            If ActivationModule.LogFileName <> "" Then
                ActivationModule.LogFileName = CStr(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the shared list that ParseModules clears and refills. Assigning a new list here
    ''' swaps the list for every user of ActivationModule.PendingMessages.
    ''' </summary>
    Public Property ModuleNames() As List(Of String)
        Get
            Return ActivationModule.PendingMessages
        End Get
        Set(ByVal value As List(Of String))
            ActivationModule.PendingMessages = value
        End Set
    End Property

    Public Property ExtraSettings() As Dictionary(Of String, String)
        Get
            Return _extraSettings
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _extraSettings = value
        End Set
    End Property

    ''' <summary>
    ''' ApplicationTitle is used as the caption of every message box in this class, and as the
    ''' prefix of error captions.
    ''' </summary>
    Public WriteOnly Property ApplicationName() As Object
        Set(ByVal value As Object)
            ActivationModule.ApplicationTitle = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Despite the name, this sets ActivationModule.ErrorCaption. For offline licenses that value
    ''' names the file section to read and acts as the customer key in ActivateLicense and
    ''' ReadEvalSettings.
    ''' </summary>
    Public WriteOnly Property UserId() As Object
        Set(ByVal value As Object)
            ActivationModule.ErrorCaption = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Stores into ActivationModule.SupportPhone. RunRegistration passes that value as the customer
    ''' key when it reloads the record.
    ''' </summary>
    Public WriteOnly Property ProductTitle() As Object
        Set(ByVal value As Object)
            ActivationModule.SupportPhone = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Stores into ActivationModule.ProductCode. RunRegistration passes that value as the
    ''' activation code when it reloads the record.
    ''' </summary>
    Public WriteOnly Property ProductEdition() As Object
        Set(ByVal value As Object)
            ActivationModule.ProductCode = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Stores into ActivationModule.ActivationEmail, which the offline path passes as the
    ''' activation code to SyncLicenseData.
    ''' </summary>
    Public WriteOnly Property UserEmail() As Object
        Set(ByVal value As Object)
            ActivationModule.ActivationEmail = CStr(value)
        End Set
    End Property

    Public WriteOnly Property UserCompany() As Object
        Set(ByVal value As Object)
            ActivationModule.Manufacturer = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Sets the shared log path that every WriteLogEntry call in this class writes to.
    ''' </summary>
    Public WriteOnly Property ErrorLogPath() As Object
        Set(ByVal value As Object)
            ActivationModule.LogPath = CStr(value)
        End Set
    End Property

    Public ReadOnly Property ActivationKey() As String
        Get
            Return _activationKey
        End Get
    End Property

    Public ReadOnly Property LicenseMode() As String
        Get
            Return _licenseMode
        End Get
    End Property

    Public ReadOnly Property OwnerDisplayName() As String
        Get
            Return _ownerDisplayName
        End Get
    End Property

    Public ReadOnly Property OwnerAddress() As String
        Get
            Return _ownerAddress
        End Get
    End Property

    ''' <summary>
    ''' Reading this property has side effects. ReadEvalSettings re-parses the file, appends run
    ''' dates, may lock, and overwrites ErrorCode. CheckRunDates may set MaxRetries and write a new
    ''' run date. The later checks override earlier ones, so the expiry-date check has the final
    ''' say.
    ''' </summary>
    Public ReadOnly Property IsLicensed() As Boolean
        Get
            _evalDays = ReadEvalSettings()
            ActivationModule.ErrorCode = _evalDays
            Dim result As Boolean
            ' When IsLogged is already True the result is True. Otherwise CheckRunDates runs: a
            ' False answer gives True, and a True answer gives whatever IsLogged now holds.
            If ActivationModule.IsLogged = False Then
                If CheckRunDates() Then
                    If ActivationModule.IsLogged = False Then
                        result = False
                    Else
                        result = True
                    End If
                Else
                    result = True
                End If
            Else
                result = True
            End If
            ' Records in the aky or akm modes start from False, though the trial and expiry checks
            ' below can still change it.
            If _licenseMode = PayloadStore.aky() Or _licenseMode = PayloadStore.akm() Then
                result = False
            End If
            ' A non-empty trial date that ActivationModule.IsExpiredDate reports as expired forces
            ' True in any mode.
            If String.IsNullOrEmpty(_trialStart) = False AndAlso ActivationModule.IsExpiredDate(_trialStart) = True Then
                result = True
            End If
            ' The akp mode needs a trial date. Without one the result is False; with an expired
            ' one it is True.
            If _licenseMode = PayloadStore.akp() Then
                If String.IsNullOrEmpty(_trialStart) = False Then
                    If ActivationModule.IsExpiredDate(_trialStart) = True Then
                        result = True
                    End If
                Else
                    result = False
                End If
            End If
            ' An expiry strictly after today forces False. For example, with an expiry of the
            ' 12th, the 11th gives False, while the 12th or later keeps the earlier result.
            If _expiryDate <> "" Then
                Dim expiry As Date = CDate(ActivationModule.ParseLocalizedDate(_expiryDate))
                If Date.Compare(Date.Now.Date, expiry.Date) < 0 Then
                    result = False
                End If
            End If
            Return result
        End Get
    End Property

    Public ReadOnly Property NotesText() As String
        Get
            Return _notesText
        End Get
    End Property

    Public ReadOnly Property ContactNumber() As String
        Get
            Return _contactNumber
        End Get
    End Property

    Public ReadOnly Property AccountCode() As String
        Get
            Return _accountCode
        End Get
    End Property

    ''' <summary>
    ''' Starts False. The mode test below can only set False again, so the result becomes True only
    ''' when an expiry text exists and ActivationModule.IsDateValid accepts it.
    ''' </summary>
    Public ReadOnly Property IsEvaluationValid() As Boolean
        Get
            Dim result As Boolean
            If _licenseMode = PayloadStore.aky() Or _licenseMode = PayloadStore.akm() Then
                result = False
            End If
            If String.IsNullOrEmpty(_expiryDate) = False AndAlso ActivationModule.IsDateValid(_expiryDate) = True Then
                result = True
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' The PayloadStore value is fetched only while the cached field is empty. A record load that
    ''' stores an empty code makes the next read fetch it again.
    ''' </summary>
    Public ReadOnly Property MachineCode() As String
        Get
            If _machineCode = "" Then
                _machineCode = PayloadStore.bkn()
            End If
            Return _machineCode
        End Get
    End Property

    ''' <summary>
    ''' Returns the trial date after ActivationModule.ParseLocalizedDate, not the raw stored text.
    ''' </summary>
    Public ReadOnly Property TrialStart() As String
        Get
            Return ActivationModule.ParseLocalizedDate(_trialStart)
        End Get
    End Property

    ''' <summary>
    ''' Same lazy pattern as MachineCode, cached in _hardwareCode until a record load replaces it.
    ''' </summary>
    Public ReadOnly Property HardwareCode() As String
        Get
            If _hardwareCode = "" Then
                _hardwareCode = PayloadStore.bkm()
            End If
            Return _hardwareCode
        End Get
    End Property

    ''' <summary>
    ''' Returns the expiry after ParseLocalizedDate. GetDaysSinceExpiry parses this text a second
    ''' time.
    ''' </summary>
    Public ReadOnly Property ExpiryText() As String
        Get
            Return ActivationModule.ParseLocalizedDate(_expiryDate)
        End Get
    End Property

    Public ReadOnly Property ReferenceNumber() As String
        Get
            Return _referenceNumber
        End Get
    End Property

    Public ReadOnly Property DisplayLabel() As String
        Get
            Return _displayLabel
        End Get
    End Property

    Public ReadOnly Property SupportLink() As String
        Get
            Return _supportLink
        End Get
    End Property

    ''' <summary>
    ''' Only two mode groups are evaluated; any other mode returns False. In each group the mode
    ''' field (read from the ErrorCaption section for offline files) must equal PayloadStore.bkl
    ''' ignoring case. The result is then the negation of IsLicenseExpired for aky/akm, or of
    ''' IsSubscriptionActive for akn/ako/akp.
    ''' </summary>
    Public ReadOnly Property IsUpgradeRequired() As Boolean
        Get
            Dim result As Boolean
            If _licenseMode = PayloadStore.aky() Or _licenseMode = PayloadStore.akm() Then
                Dim modeField As String = ""
                ' IsOfflineLicense re-reads and decodes the license file on every call. This
                ' branch may read it several times per property access.
                If IsOfflineLicense() Then
                    modeField = GetModeField(ActivationModule.ErrorCaption)
                Else
                    modeField = GetModeField("")
                End If
                ' A mode field that does not match leaves the result at its default of False.
                If String.Equals(modeField, PayloadStore.bkl(), StringComparison.InvariantCultureIgnoreCase) Then
                    If IsOfflineLicense() Then
                        If IsLicenseExpired(ActivationModule.ErrorCaption) Then
                            result = False
                        Else
                            result = True
                        End If
                    ElseIf IsLicenseExpired("") Then
                        result = False
                    Else
                        result = True
                    End If
                End If
            ElseIf _licenseMode = PayloadStore.akn() Or _licenseMode = PayloadStore.ako() Or _licenseMode = PayloadStore.akp() Then
                Dim subscriptionField As String = ""
                If IsOfflineLicense() Then
                    subscriptionField = GetModeField(ActivationModule.ErrorCaption)
                Else
                    subscriptionField = GetModeField("")
                End If
                If String.Equals(subscriptionField, PayloadStore.bkl(), StringComparison.InvariantCultureIgnoreCase) Then
                    If IsOfflineLicense() Then
                        If IsSubscriptionActive(ActivationModule.ErrorCaption) Then
                            result = False
                        Else
                            result = True
                        End If
                    ElseIf IsSubscriptionActive("") Then
                        result = False
                    Else
                        result = True
                    End If
                End If
            End If
            Return result
        End Get
    End Property

    Public ReadOnly Property ExtraValueMap() As Dictionary(Of String, String)
        Get
            Return _extraValueMap
        End Get
    End Property

    ''' <summary>
    ''' True only when an expiry exists and falls strictly after today. An expiry dated today or
    ''' earlier, or no expiry at all, gives False; with today the 10th, an expiry of the 11th gives
    ''' True.
    ''' </summary>
    Public ReadOnly Property HasExpiry() As Boolean
        Get
            Dim result As Boolean
            If String.IsNullOrEmpty(_expiryDate) = False Then
                Dim expiry As Date = CDate(ActivationModule.ParseLocalizedDate(_expiryDate))
                If Date.Compare(Date.Now.Date, expiry.Date) < 0 Then
                    result = True
                Else
                    result = False
                End If
            Else
                result = False
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Checked by RunRegistration: the value 1041 makes it pass ResourceStrings to CheckLicense
    ''' instead of Nothing.
    ''' </summary>
    Public Property Culture() As Short
        Get
            Return _culture
        End Get
        Set(ByVal value As Short)
            _culture = value
        End Set
    End Property

    ''' <summary>
    ''' When False, ValidateLicense and ActivateLicense still log their failures but skip the
    ''' message box.
    ''' </summary>
    Public WriteOnly Property MessagesEnabled() As Boolean
        Set(ByVal value As Boolean)
            _messagesEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Used when ReadEvalSettings finds the lock marker line. Nothing in this class clears the flag
    ''' afterwards.
    ''' </summary>
    Private Sub MarkLocked()
        _isLocked = True
    End Sub

    ''' <summary>
    ''' Puts the shared flags and file names back to their PayloadStore defaults. It also sets
    ''' AutoClose to False, which the While loops in ValidateLicense and ActivateLicense test.
    ''' </summary>
    Private Sub ResetDefaults()
        ActivationModule.AutoClose = False
        ActivationModule.CompanyName = PayloadStore.bkh()
        ActivationModule.PrimaryFileName = PayloadStore.bki()
        ActivationModule.SecondaryFileName = PayloadStore.bkj()
        ActivationModule.LogFileName = PayloadStore.bkk()
    End Sub
#End Region

    ''' <summary>
    ''' Every new instance resets the shared ActivationModule defaults, including those an earlier
    ''' instance had configured.
    ''' </summary>
    Public Sub New()
        ResetDefaults()
    End Sub

#Region "Public Function"
    ''' <summary>
    ''' Only the first call, or the first name ReadEvalSettings found, takes effect; later calls are
    ''' ignored while _customerName is non-empty. isByPassInternetCheck is not read.
    ''' </summary>
    Public Sub SetCustomerName(ByVal customerName As String, Optional ByRef isByPassInternetCheck As Boolean = False)
        If _customerName = "" Then
            _customerName = customerName
        End If
    End Sub

    ''' <summary>
    ''' The stored default path is kept from the first call. BuildNumber is updated on every call,
    ''' using PayloadStore.bkg when the argument is empty.
    ''' </summary>
    Public Sub SetDefaultPath(ByVal defaultPath As String)
        If _defaultPath = "" Then
            _defaultPath = defaultPath
        End If
        If defaultPath = "" Then
            ActivationModule.BuildNumber = PayloadStore.bkg()
        Else
            ActivationModule.BuildNumber = defaultPath
        End If
    End Sub

    ''' <summary>
    ''' Set application data path
    ''' </summary>
    ''' <param name="strAppDataPath">String application data</param>
    Public Sub BuildLicensePath(ByVal strAppDataPath As String)
        ' Empty or Nothing input changes nothing, so the previous _licenseFilePath and
        ' BaseDirectory stay in force.
        If String.IsNullOrEmpty(strAppDataPath) = False Then
            ' The separator is added only when the directory lacks it, so the paths never hold it
            ' twice. ProductName then gets a different suffix (bkf or aqd) in each case.
            If strAppDataPath.EndsWith(PayloadStore.anq()) = False Then
                _licenseFilePath = strAppDataPath + PayloadStore.anq() + ActivationModule.LogFileName
                ActivationModule.ProductName = strAppDataPath + PayloadStore.bkf()
            Else
                _licenseFilePath = strAppDataPath + ActivationModule.LogFileName
                ActivationModule.ProductName = strAppDataPath + PayloadStore.aqd()
            End If
            ' Later calls such as IsOfflineLicense and GetLicenseResult pass this back into
            ' BuildLicensePath, keeping _licenseFilePath in step with the directory.
            ActivationModule.BaseDirectory = strAppDataPath
        End If
    End Sub

    ''' <summary>
    ''' The short overload passes empty old and new data paths, False for the upgrade-account flag
    ''' and Nothing for all three callbacks.
    ''' </summary>
    Public Sub ShowRegisterDialog(ByVal oGui As Object, ByVal isUpdateVersion As Boolean, ByVal strNewBuildid As Object, ByVal strUpgradeVersion As String, ByVal strDataFilePath As String, ByVal dataFolderPath As Short)
        ' The form receives this manager as its first argument, so it can call back into this
        ' instance while the modal dialog is open.
        Dim frmUpdateInitial As New b.UpgradeForm(Me, isUpdateVersion, strNewBuildid, strUpgradeVersion, strDataFilePath, "", "", False, Nothing, Nothing, Nothing, dataFolderPath)
        frmUpdateInitial.ShowDialog(oGui)
        frmUpdateInitial = Nothing
    End Sub

    ''' <summary>
    ''' Full overload: the three delegates reach the upgrade form, which can report a data-path
    ''' change, an activation and an upgrade offer through them.
    ''' </summary>
    Public Sub ShowRegisterDialog(ByVal oGui As Object, ByVal isUpdateVersion As Boolean, ByVal strNewBuildid As Object, ByVal strUpgradeVersion As String, ByVal strDataFilePath As String, ByVal strOldAppDataPath As String, ByVal strNewAppDataPath As String, ByVal blnCanUpgradeAcc As Boolean, ByVal appDataDirChanged As AppDataPathChangedHandler, ByVal licenseActivated As LicenseActivatedHandler, ByVal upgradeModule As UpgradeAvailableHandler, ByVal dataFolderPath As Short)
        Dim frmUpdateInitial As New b.UpgradeForm(Me, isUpdateVersion, strNewBuildid, strUpgradeVersion, strDataFilePath, strOldAppDataPath, strNewAppDataPath, blnCanUpgradeAcc, appDataDirChanged, licenseActivated, upgradeModule, dataFolderPath)
        frmUpdateInitial.ShowDialog(oGui)
        frmUpdateInitial = Nothing
    End Sub

    ''' <summary>
    ''' The first LicenseRegistrationForm created is replaced unused by the second. Close is called
    ''' only after an OK result; other results are left to ShowDialog's own handling.
    ''' </summary>
    Public Sub ShowRegistrationForm()
        Dim dialogOutcome As DialogResult
        Dim frmReg As New LicenseRegistrationForm
        frmReg = New LicenseRegistrationForm
        dialogOutcome = frmReg.ShowDialog()
        If dialogOutcome = DialogResult.OK Then
            frmReg.Close()
        End If
    End Sub

    ''' <summary>
    ''' Modes 1 and 2 copy a subset of the record into the ByRef outputs and leave this instance's
    ''' fields alone. Any other mode copies the record into the fields and resets the run-date and
    ''' logged state. Failures are logged and swallowed, so fields assigned before the exception
    ''' keep their new values.
    ''' </summary>
    Public Sub LoadLicenseData(ByVal mode As Short, ByVal appName As String, ByVal filePath As String, ByVal customerKey As String, ByVal activationCode As String, Optional ByRef registeredKey As String = "", Optional ByRef keyPrefix As String = "", Optional ByRef versionText As String = "", Optional ByRef licenseType As String = "", Optional ByRef statusCode As Short = 0, Optional ByRef machineText As String = "")
        Dim recStatus As Short
        Dim recModuleKeys, recModuleValues As List(Of String)
        Dim recOwner As String = String.Empty
        Dim recState As String = String.Empty
        Dim recCustomerKey As String = String.Empty
        Dim recCompany As String = String.Empty
        Dim recKeyPrefix As String = String.Empty
        Dim recVersion As String = String.Empty
        Dim recMode As String = String.Empty
        Dim recDisplayName As String = String.Empty
        Dim recAddress As String = String.Empty
        Dim recNotes As String = String.Empty
        Dim recActivationKey As String = String.Empty
        Dim recContact As String = String.Empty
        Dim recAuth As String = String.Empty
        Dim recAccount As String = String.Empty
        Dim recTrialStart As String = String.Empty
        Dim recMachineName As String = String.Empty
        Dim recExpiry As String = String.Empty
        Dim recMachineCode As String = String.Empty
        Dim recHardware As String = String.Empty
        Dim recReference As String = String.Empty
        recModuleKeys = New List(Of String)
        recModuleValues = New List(Of String)
        Try
            Dim moduleCount, index As Integer
            ' An offline file is read through SyncLicenseData using the shared ErrorCaption and
            ' ActivationEmail. In that case customerKey and activationCode are not used.
            If IsOfflineLicense() Then
                ActivationModule.SyncLicenseData(appName, PayloadStore.Ә(), filePath, ActivationModule.ErrorCaption, ActivationModule.ActivationEmail,
                                                 recOwner, recState, recCustomerKey, recCompany, recKeyPrefix, recVersion, recMode, recDisplayName, recAddress, recStatus,
                                                 recNotes, recActivationKey, recContact, recAuth, recAccount, recTrialStart, recMachineName, recExpiry, recMachineCode, recHardware,
                                                 recModuleKeys, recModuleValues, recReference)
            Else
                ActivationModule.LoadLicenseData(appName, PayloadStore.Ә(), filePath, customerKey, activationCode,
                                                 recOwner, recState, recCustomerKey, recCompany, recKeyPrefix, recVersion, recMode, recDisplayName, recAddress, recStatus,
                                                 recNotes, recActivationKey, recContact, recAuth, recAccount, recTrialStart, recMachineName, recExpiry, recMachineCode, recHardware,
                                                 recModuleKeys, recModuleValues, recReference)
            End If
            ' Modes 1 and 2 report machineText and statusCode to the caller. The field branch also
            ' hands back machineText.
            If mode = 1 Or mode = 2 Then
                registeredKey = recCustomerKey
                keyPrefix = recKeyPrefix
                versionText = recVersion
                licenseType = recMode
                machineText = recMachineName
                statusCode = recStatus
            Else
                _licenseOwner = recOwner
                _licenseState = recState
                _licenseCompany = recCompany
                _licenseMode = recMode
                _ownerDisplayName = recDisplayName
                _ownerAddress = recAddress
                ' The record's status goes to the shared ErrorCode. IsLicensed and ValidateLicense
                ' later overwrite it with the evaluation-day count.
                ActivationModule.ErrorCode = recStatus
                _notesText = recNotes
                _activationKey = recActivationKey
                _contactNumber = recContact
                _authCode = recAuth
                _accountCode = recAccount
                _trialStart = recTrialStart
                machineText = recMachineName
                _expiryDate = recExpiry
                _machineCode = recMachineCode
                _hardwareCode = recHardware
                _moduleValues = recModuleValues
                _moduleKeys = recModuleKeys
                _referenceNumber = recReference
                ' Clearing IsLogged, the run-date count and the days used means the next
                ' ReadEvalSettings rebuilds _runDates from the file instead of appending to stale
                ' entries.
                ActivationModule.IsLogged = False
                _runDateCount = 0
                _daysUsed = 0
                moduleCount = 0
                ' Keys and values are paired by index only when both lists have the same length.
                ' With 3 keys and 2 values nothing is merged.
                If _moduleValues.Count = recModuleKeys.Count Then
                    moduleCount = _moduleValues.Count
                    For index = 0 To moduleCount - 1
                        ' The first value seen for a key is kept, so reloading an updated record
                        ' cannot change a value already in the map.
                        If Not _extraValueMap.ContainsKey(recModuleKeys(index).ToString()) Then
                            _extraValueMap.Add(recModuleKeys(index).ToString(), recModuleValues(index).ToString())
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Err.Number is the Visual Basic error number for the caught exception. The
            ' PayloadStore strings label the log source and the failing routine.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bke())
        Finally
            recOwner = Nothing
            recState = Nothing
            recCustomerKey = Nothing
            recCompany = Nothing
            recKeyPrefix = Nothing
            recVersion = Nothing
            recMode = Nothing
            recDisplayName = Nothing
            recAddress = Nothing
            recStatus = 0
            recNotes = Nothing
            recActivationKey = Nothing
            recContact = Nothing
            recAuth = Nothing
            recAccount = Nothing
            recTrialStart = Nothing
            recMachineName = Nothing
            recExpiry = Nothing
            recMachineCode = Nothing
            recHardware = Nothing
            recReference = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Raise the refresh event
    ''' </summary>
    Public Sub RaiseRefresh()
        ' Raises RefreshRequested synchronously on the caller's thread. Handlers run before this
        ' method returns.
        RaiseEvent RefreshRequested()
    End Sub

    ''' <summary>
    ''' Retrieves the available modules from the license file
    ''' </summary>
    Public Sub ParseModules(ByVal licensePath As String)
        Dim shrCount, shrModuleCount As Short
        Dim arrExtensions As String()
        ' The licensePath argument is not used. Content always comes from ReadLicenseContent,
        ' which reads ActivationModule.PrimaryFilePath.
        Dim strLicenseData() As String = ReadLicenseContent().Split(CChar(ActivationModule.LineBreak))
        Dim strBaseProduct As String
        For shrModuleCount = CShort(strLicenseData.GetLowerBound(0)) To CShort(strLicenseData.GetUpperBound(0))
            strBaseProduct = strLicenseData(shrModuleCount)
            ' The first line containing the bkd marker whose text after position 12 is non-empty
            ' wins. A marker line shorter than 12 characters makes Substring throw, and with no
            ' handler here the exception reaches the caller.
            If strBaseProduct.Contains(PayloadStore.bkd()) = True Then
                strBaseProduct = strBaseProduct.Substring(12, strBaseProduct.Length - 12)
                If strBaseProduct <> "" Then
                    ' Comma-separated items replace the shared PendingMessages list in order.
                    ' Spaces around commas are kept as part of each item.
                    arrExtensions = strBaseProduct.Split(","c)
                    ActivationModule.PendingMessages.Clear()
                    For shrCount = CShort(arrExtensions.GetLowerBound(0)) To CShort(arrExtensions.GetUpperBound(0))
                        ActivationModule.PendingMessages.Add(arrExtensions(shrCount))
                    Next
                    Exit For
                End If
            End If
        Next
    End Sub
#End Region

#Region "License records"
    ''' <summary>
    ''' Same copy rules as LoadLicenseData, but it always reads through LoadLicenseData. It also
    ''' leaves IsLogged, _runDateCount and _daysUsed untouched, so run dates already parsed stay in
    ''' place. The Short result is never assigned, so every caller gets 0.
    ''' </summary>
    Private Function LoadLicenseRecord(ByVal mode As Short, ByVal appName As String, ByVal filePath As String, ByVal customerKey As String, ByVal activationCode As String, Optional ByRef registeredKey As String = "", Optional ByRef keyPrefix As String = "", Optional ByRef versionText As String = "", Optional ByRef licenseType As String = "", Optional ByRef statusCode As Short = 0, Optional ByRef machineText As String = "") As Short
        Dim loadResult As Short
        Dim recStatus As Short
        Dim recModuleKeys, recModuleValues As List(Of String)
        Dim recOwner As String = String.Empty
        Dim recState As String = String.Empty
        Dim recCustomerKey As String = String.Empty
        Dim recCompany As String = String.Empty
        Dim recKeyPrefix As String = String.Empty
        Dim recVersion As String = String.Empty
        Dim recMode As String = String.Empty
        Dim recDisplayName As String = String.Empty
        Dim recAddress As String = String.Empty
        Dim recNotes As String = String.Empty
        Dim recActivationKey As String = String.Empty
        Dim recContact As String = String.Empty
        Dim recAuth As String = String.Empty
        Dim recAccount As String = String.Empty
        Dim recTrialStart As String = String.Empty
        Dim recMachineName As String = String.Empty
        Dim recExpiry As String = String.Empty
        Dim recMachineCode As String = String.Empty
        Dim recHardware As String = String.Empty
        Dim recReference As String = String.Empty
        recModuleKeys = New List(Of String)
        recModuleValues = New List(Of String)
        Try
            Dim moduleCount, index As Integer
            ActivationModule.LoadLicenseData(appName, PayloadStore.Ә(), filePath, customerKey, activationCode,
                                             recOwner, recState, recCustomerKey, recCompany, recKeyPrefix, recVersion, recMode, recDisplayName, recAddress, recStatus,
                                             recNotes, recActivationKey, recContact, recAuth, recAccount, recTrialStart, recMachineName, recExpiry, recMachineCode, recHardware,
                                             recModuleKeys, recModuleValues, recReference)
            ' Modes 1 and 2 only fill the ByRef outputs. The callers in this class all pass mode
            ' 3, which takes the field branch.
            If mode = 1 Or mode = 2 Then
                registeredKey = recCustomerKey
                keyPrefix = recKeyPrefix
                versionText = recVersion
                licenseType = recMode
                machineText = recMachineName
                statusCode = recStatus
            Else
                _licenseOwner = recOwner
                _licenseState = recState
                _licenseCompany = recCompany
                _licenseMode = recMode
                _ownerDisplayName = recDisplayName
                _ownerAddress = recAddress
                ActivationModule.ErrorCode = recStatus
                _notesText = recNotes
                _activationKey = recActivationKey
                _contactNumber = recContact
                _authCode = recAuth
                _accountCode = recAccount
                _trialStart = recTrialStart
                machineText = recMachineName
                _expiryDate = recExpiry
                _machineCode = recMachineCode
                _hardwareCode = recHardware
                _moduleKeys = recModuleKeys
                _moduleValues = recModuleValues
                _referenceNumber = recReference
                moduleCount = 0
                If _moduleValues.Count = recModuleKeys.Count Then
                    moduleCount = _moduleValues.Count
                    For index = 0 To moduleCount - 1
                        If Not _extraValueMap.ContainsKey(recModuleKeys(index).ToString()) Then
                            _extraValueMap.Add(recModuleKeys(index).ToString(), recModuleValues(index).ToString())
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Errors are logged under a different routine label (bkc) than LoadLicenseData uses,
            ' so the two paths can be told apart in the log.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bkc())
        Finally
            recOwner = Nothing
            recState = Nothing
            recCustomerKey = Nothing
            recCompany = Nothing
            recKeyPrefix = Nothing
            recVersion = Nothing
            recMode = Nothing
            recDisplayName = Nothing
            recAddress = Nothing
            recStatus = 0
            recNotes = Nothing
            recActivationKey = Nothing
            recContact = Nothing
            recAuth = Nothing
            recAccount = Nothing
            recTrialStart = Nothing
            recMachineName = Nothing
            recExpiry = Nothing
            recMachineCode = Nothing
            recHardware = Nothing
            recReference = Nothing
        End Try
        Return loadResult
    End Function

    ''' <summary>
    ''' Offline counterpart of LoadLicenseRecord, reading through SyncLicenseData. ActivateLicense
    ''' calls it with ErrorCaption and ActivationEmail as the key and code.
    ''' </summary>
    Private Function SyncLicenseRecord(ByVal mode As Short, ByVal appName As String, ByVal filePath As String, ByVal customerKey As String, ByVal activationCode As String, Optional ByRef registeredKey As String = "", Optional ByRef keyPrefix As String = "", Optional ByRef versionText As String = "", Optional ByRef licenseType As String = "", Optional ByRef statusCode As Short = 0, Optional ByRef machineText As String = "") As Short
        Dim syncResult As Short
        Dim recStatus As Short
        Dim recModuleKeys, recModuleValues As List(Of String)
        Dim recOwner As String = String.Empty
        Dim recState As String = String.Empty
        Dim recCustomerKey As String = String.Empty
        Dim recCompany As String = String.Empty
        Dim recKeyPrefix As String = String.Empty
        Dim recVersion As String = String.Empty
        Dim recMode As String = String.Empty
        Dim recDisplayName As String = String.Empty
        Dim recAddress As String = String.Empty
        Dim recNotes As String = String.Empty
        Dim recActivationKey As String = String.Empty
        Dim recContact As String = String.Empty
        Dim recAuth As String = String.Empty
        Dim recAccount As String = String.Empty
        Dim recTrialStart As String = String.Empty
        Dim recMachineName As String = String.Empty
        Dim recExpiry As String = String.Empty
        Dim recMachineCode As String = String.Empty
        Dim recHardware As String = String.Empty
        Dim recReference As String = String.Empty
        recModuleKeys = New List(Of String)
        recModuleValues = New List(Of String)
        Try
            Dim moduleCount, index As Integer
            ActivationModule.SyncLicenseData(appName, PayloadStore.Ә(), filePath, customerKey, activationCode,
                                             recOwner, recState, recCustomerKey, recCompany, recKeyPrefix, recVersion, recMode, recDisplayName, recAddress, recStatus,
                                             recNotes, recActivationKey, recContact, recAuth, recAccount, recTrialStart, recMachineName, recExpiry, recMachineCode, recHardware,
                                             recModuleKeys, recModuleValues, recReference)
            If mode = 1 Or mode = 2 Then
                registeredKey = recCustomerKey
                keyPrefix = recKeyPrefix
                versionText = recVersion
                licenseType = recMode
                machineText = recMachineName
                statusCode = recStatus
            Else
                _licenseOwner = recOwner
                _licenseState = recState
                ' Unlike the other loaders, the company value from an offline record is stored in
                ' _activationMail, and _licenseCompany is left as it was.
                _activationMail = recCompany
                _licenseMode = recMode
                _ownerDisplayName = recDisplayName
                _ownerAddress = recAddress
                ActivationModule.ErrorCode = recStatus
                _notesText = recNotes
                _activationKey = recActivationKey
                _contactNumber = recContact
                _authCode = recAuth
                _accountCode = recAccount
                _trialStart = recTrialStart
                machineText = recMachineName
                _expiryDate = recExpiry
                _machineCode = recMachineCode
                _hardwareCode = recHardware
                _moduleKeys = recModuleKeys
                _moduleValues = recModuleValues
                _referenceNumber = recReference
                moduleCount = 0
                If _moduleValues.Count = recModuleKeys.Count Then
                    moduleCount = _moduleValues.Count
                    For index = 0 To moduleCount - 1
                        If Not _extraValueMap.ContainsKey(recModuleKeys(index).ToString()) Then
                            _extraValueMap.Add(recModuleKeys(index).ToString(), recModuleValues(index).ToString())
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Logged under its own routine label (bkb), with the same swallow-and-continue
            ' behaviour as the other loaders.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bkb())
        Finally
            recOwner = Nothing
            recState = Nothing
            recCustomerKey = Nothing
            recCompany = Nothing
            recKeyPrefix = Nothing
            recVersion = Nothing
            recMode = Nothing
            recDisplayName = Nothing
            recAddress = Nothing
            recStatus = 0
            recNotes = Nothing
            recActivationKey = Nothing
            recContact = Nothing
            recAuth = Nothing
            recAccount = Nothing
            recTrialStart = Nothing
            recMachineName = Nothing
            recExpiry = Nothing
            recMachineCode = Nothing
            recHardware = Nothing
            recReference = Nothing
        End Try
        Return syncResult
    End Function
#End Region

#Region "Evaluation"
    ''' <summary>
    ''' Re-parses the license file at _licenseFilePath on every call. It returns the evaluation-day
    ''' count, or 0 when the file is missing, unreadable or lacks the line. It also updates
    ''' _evalFlag, _isLocked, _customerName and _runDates as it goes. LogEnabled stays False until
    ''' the whole scan completes.
    ''' </summary>
    Private Function ReadEvalSettings() As Short
        Dim evalDays As Short
        Dim lineIndex As Short
        Dim fileText As String = ""
        Dim lineText As String = ""
        Dim licenseText As String = ""
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            _evalFlag = False
            ActivationModule.LogEnabled = False
            ' A missing file returns 0 before any flag other than _evalFlag and LogEnabled
            ' changes.
            If File.Exists(_licenseFilePath) = False Then
                Return evalDays
            End If
            Try
                Dim fileSt As New FileStream(_licenseFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim strmRead As New StreamReader(fileSt)
                Dim licStr As String = strmRead.ReadToEnd()
                fileText = licStr
                strmRead.Close()
                fileSt.Close()
            Catch readError As Exception
                ' A read failure is logged without a message box and returns 0. Only errors after
                ' the read reach the outer Catch, which also shows a message.
                ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, readError.Message, PayloadStore.bga(), PayloadStore.bjv())
                Return evalDays
            End Try
            ' TransformText with 1 turns the stored file text into the plain line form that the
            ' marker searches below expect.
            licenseText = ActivationModule.TransformText(1, fileText)
            ' In an offline file the customer line may sit outside the named section, so it is
            ' picked up from the whole text before the slice.
            If IsOfflineLicense() = True Then
                lines = licenseText.Split(CChar(ActivationModule.LineBreak))
                For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                    lineText = lines(lineIndex)
                    If lineText.Contains(PayloadStore.any()) = True Then
                        ' Takes the text from position 15 up to, but not including, the last
                        ' character. A 20-character line yields characters 15 to 18.
                        lineText = lineText.Substring(15, lineText.Length - 16)
                        If Not (lineText = "") And _customerName = "" Then
                            _customerName = lineText.Trim()
                        End If
                    End If
                    lineText = ""
                Next
                lines = Nothing
                ' The slice starts after the opening marker: its index plus the length of the
                ' prefix, ErrorCaption and ajy marker, plus one. It ends at the last closing
                ' marker for the same caption. If a marker is missing, Substring throws and the
                ' outer Catch logs and shows the error.
                startIndex = licenseText.IndexOf(PayloadStore.ajw() + ActivationModule.ErrorCaption + PayloadStore.ajx()) + (PayloadStore.ajw() + ActivationModule.ErrorCaption + PayloadStore.ajy()).Length + 1
                endIndex = licenseText.LastIndexOf(PayloadStore.ajw() + ActivationModule.ErrorCaption + PayloadStore.ajz())
                licenseText = licenseText.Substring(startIndex, endIndex - startIndex)
                ' Pipe characters left at either end of the slice are removed before the text is
                ' split into lines.
                licenseText = licenseText.Trim("|"c)
            End If
            lines = licenseText.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                ' A lock marker line locks the instance whatever its value. The substring is
                ' computed but not used afterwards.
                If lineText.Contains(PayloadStore.bjw()) = True Then
                    lineText = lineText.Substring(12, lineText.Length - 13)
                    MarkLocked()
                ElseIf lineText.Contains(PayloadStore.anr()) = True Then
                    ' The evaluation-days value starts at position 20 and drops the last
                    ' character. A value matching PayloadStore.bjx (lower-cased) locks instead.
                    ' Non-numeric text makes CShort throw into the outer Catch, which shows a
                    ' message box.
                    lineText = lineText.Substring(20, lineText.Length - 21)
                    If lineText.ToLower() = PayloadStore.bjx() Then
                        _isLocked = True
                    ElseIf lineText <> "" Then
                        evalDays = CShort(lineText)
                    End If
                    _evalFlag = True
                ElseIf lineText.Contains(PayloadStore.bjy()) = True Then
                    _evalFlag = False
                ElseIf lineText.Contains(PayloadStore.any()) = True Then
                    lineText = lineText.Substring(15, lineText.Length - 16)
                    If Not (lineText = "") And _customerName = "" Then
                        _customerName = lineText.Trim()
                    End If
                ElseIf lineText.Contains(PayloadStore.bjs()) = True And _runDateCount < 25000 Then
                    _runDateCount = _runDateCount + 1
                    ReDim Preserve _runDates(_runDateCount)
                    _runDates(_runDateCount) = lineText.Substring(8, lineText.Length - 9)
                End If
                lineText = ""
            Next
            ' LogEnabled ends up True only when an evaluation-days line was seen and no later bjy
            ' line cleared it.
            ActivationModule.LogEnabled = _evalFlag
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bjz())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bka(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            fileText = Nothing
            lineText = Nothing
            lineIndex = 0
            licenseText = Nothing
            lines = Nothing
        End Try
        Return evalDays
    End Function

    ''' <summary>
    ''' Appends one run-date line, the current time in the bjr format with the invariant culture,
    ''' through the same load or sync routine used for reading. It returns True only when that write
    ''' was attempted without error. While IsFinalResult is True it writes nothing and returns
    ''' False.
    ''' </summary>
    Private Function LogRunDate() As Boolean
        Dim result As Boolean
        Dim dateVal As Date
        Dim actualDateTime As String
        Dim runEntry As String = String.Empty
        actualDateTime = String.Empty
        dateVal = Nothing
        Try
            ' ValidateLicense and ActivateLicense set IsFinalResult when the expiry lies in the
            ' future. That makes this return False, which sends CheckRunDates down its False path.
            If ActivationModule.IsFinalResult = False Then
                dateVal = Date.Now
                ' The invariant culture keeps the stored format independent of the user's regional
                ' settings, so ParseLocalizedDate can read it back the same way later.
                actualDateTime = dateVal.ToString(PayloadStore.bjr(), DateTimeFormatInfo.InvariantInfo)
                runEntry = PayloadStore.bjs() + actualDateTime + PayloadStore.ans()
                ' The offline file is written through SyncLicenseData, keyed by the ErrorCaption
                ' captured in _activationName. The online file goes through LoadLicenseData with
                ' no key.
                If IsOfflineLicense() Then
                    ActivationModule.SyncLicenseData(PayloadStore.RunLogName(), PayloadStore.ajt(), _licenseFilePath, _activationName, "",
                                                     runEntry, "", "", "", "", "", "", "", "", 0,
                                                     "", "", "", "", "", "", "", "", "", "",
                                                     Nothing, Nothing, "")
                Else
                    ActivationModule.LoadLicenseData(PayloadStore.RunLogName(), PayloadStore.ajt(), _licenseFilePath, "", "",
                                                     runEntry, "", "", "", "", "", "", "", "", 0,
                                                     "", "", "", "", "", "", "", "", "", "",
                                                     Nothing, Nothing, "")
                End If
                result = True
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bjt())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bju(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            runEntry = Nothing
            actualDateTime = Nothing
            dateVal = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns True only when there are fewer than 25000 run dates, every run date is within the
    ''' evaluation period, and LogRunDate succeeds. Along the way it sets MaxRetries, which
    ''' GetEvalCount reports. A first run date outside the period ends the check early, leaving
    ''' MaxRetries as it was.
    ''' </summary>
    Private Function CheckRunDates() As Boolean
        Dim result As Boolean
        Dim elapsedDays As Integer
        If _runDateCount < 25000 Then
            Dim intI As Short
            Dim expiry As Date
            If _runDateCount <> 0 Then
                If _runDateCount >= 1 Then
                    ' The dates are checked from index 1, matching the one-based fill in
                    ' ReadEvalSettings.
                    For intI = 1 To _runDateCount
                        If IsWithinEvalPeriod(_runDates(intI)) = False Then
                            Return result
                        End If
                    Next
                End If
                ' The days used are measured from the first recorded run date (index 1) against
                ' the PayloadStore.ҳ reference, and written ByRef into _daysUsed.
                ActivationModule.ComputeDateDifference(_runDates(1), PayloadStore.ҳ(), _daysUsed, 0, 0, 0, 0)
            End If
            If _expiryDate <> "" Then
                expiry = CDate(ActivationModule.ParseLocalizedDate(_expiryDate))
                ' For the akn, ako and akp modes the count comes from the expiry. On the expiry
                ' day it is 1, before it 0, and after it the reported day difference plus one, so
                ' 3 days gives 4.
                If _licenseMode = PayloadStore.ako() Or _licenseMode = PayloadStore.akn() Or _licenseMode = PayloadStore.akp() Then
                    If Date.Compare(Date.Now.Date, expiry.Date) = 0 Then
                        ActivationModule.MaxRetries = 1
                    ElseIf Date.Compare(Date.Now.Date, expiry.Date) < 0 Then
                        ActivationModule.MaxRetries = 0
                    Else
                        ActivationModule.ComputeDateDifference(_expiryDate, PayloadStore.ҳ(), elapsedDays, 0, 0, 0, 0)
                        ActivationModule.MaxRetries = CShort(elapsedDays + 1)
                    End If
                Else
                    ' Other modes, or records without an expiry, use days used plus one; 5 days
                    ' used gives a MaxRetries of 6.
                    ActivationModule.MaxRetries = CShort(_daysUsed + 1)
                End If
            Else
                ActivationModule.MaxRetries = CShort(_daysUsed + 1)
            End If
            ' Every successful check records this run. Calling IsLicensed or ValidateLicense
            ' therefore grows the file's run-date list.
            If LogRunDate() = False Then
                Return result
            End If
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Accepts a run date whose reported difference is from 0 to one less than _evalDays. With
    ''' _evalDays at 30, a difference of 29 passes, while 30 or -1 fails. A failing date still
    ''' triggers LogRunDate, whose result does not change the False returned.
    ''' </summary>
    Private Function IsWithinEvalPeriod(ByVal dateToCheck As String) As Boolean
        Dim decValue As Short
        Dim decValue3, decValue4 As Integer
        Dim decValue1, decValue2 As Short
        ActivationModule.ComputeDateDifference(dateToCheck, PayloadStore.ҳ(), decValue, decValue1, decValue2, decValue3, decValue4)
        Dim result As Boolean
        If decValue < _evalDays And decValue >= 0 Then
            result = True
        ElseIf LogRunDate() = False Then
        End If
        Return result
    End Function

    ''' <summary>
    ''' Lower-cases each character and appends the replacement string for the group it belongs to.
    ''' Characters outside every group add nothing. The mapped string is returned as an Object. Any
    ''' exception returns an empty string, and success or failure leaves the PayloadStore.bjq text
    ''' in _lastMessage.
    ''' </summary>
    Private Function MapCharacters(ByVal source As String) As Object
        Dim result As Object
        Dim position As Short
        Dim mapped As String = ""
        Try
            For position = 1 To CShort(source.ToString().Length)
                Dim character As String = source.ToString().Substring(position - 1, 1).ToLower()
                Select Case character
                    Case PayloadStore.bij(), PayloadStore.biq(), PayloadStore.bir()
                        mapped += PayloadStore.bis()
                    Case PayloadStore.bik(), PayloadStore.bit(), PayloadStore.bii()
                        mapped += PayloadStore.biu()
                    Case PayloadStore.bil(), PayloadStore.big(), PayloadStore.biv()
                        mapped += PayloadStore.biw()
                    Case PayloadStore.bio(), PayloadStore.bix(), PayloadStore.biy()
                        mapped += PayloadStore.biz()
                    Case PayloadStore.ъ(), PayloadStore.bja(), PayloadStore.bih()
                        mapped += PayloadStore.bjb()
                    Case PayloadStore.bim(), PayloadStore.bjc(), PayloadStore.bjd()
                        mapped += PayloadStore.bje()
                    Case PayloadStore.bin(), PayloadStore.bjf()
                        mapped += PayloadStore.bjg()
                    Case PayloadStore.bjh(), PayloadStore.bji()
                        mapped += PayloadStore.bjj()
                    Case PayloadStore.bjk(), PayloadStore.bjl()
                        mapped += PayloadStore.bjm()
                    Case PayloadStore.bjn(), PayloadStore.bjo()
                        mapped += PayloadStore.bjp()
                End Select
            Next
            result = mapped
            _lastMessage = PayloadStore.bjq()
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bjq())
            result = ""
        Finally
            mapped = Nothing
            position = 0
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Derives a digit string from the characters at positions 0, 2, 4, 6 and 8 of source. It
    ''' passes them through MapCharacters, turns each mapped digit into a PayloadStore string, and
    ''' concatenates the upper-cased character codes. The string is then rotated.
    ''' PromptLicenseUpdate compares the result with ActivationModule.UserName. Any failure returns
    ''' an empty string.
    ''' </summary>
    Private Function BuildCode(ByVal source As String) As String
        Dim result As String
        Dim position As Short
        Dim mapped As String
        Dim joined As String = ""
        mapped = ""
        Dim digits As String = ""
        Dim codeValue As Object
        Try
            Dim parts(4) As String
            ' SafeSubstring is used for each single character, so a source shorter than 9
            ' characters still gives a joined string, just a shorter one.
            parts(0) = ActivationModule.SafeSubstring(source, 0, 1)
            parts(1) = ActivationModule.SafeSubstring(source, 2, 1)
            parts(2) = ActivationModule.SafeSubstring(source, 4, 1)
            parts(3) = ActivationModule.SafeSubstring(source, 6, 1)
            parts(4) = ActivationModule.SafeSubstring(source, 8, 1)
            joined = String.Concat(parts)
            codeValue = MapCharacters(joined)
            For position = 1 To CShort(codeValue.ToString().Length)
                ' Every character MapCharacters produces must be a decimal digit. Anything else
                ' makes CShort throw, and the Catch returns an empty code.
                Select Case CShort(codeValue.ToString().Substring(position - 1, 1))
                    Case 0
                        mapped += PayloadStore.ъ()
                    Case 1
                        mapped += PayloadStore.big()
                    Case 2
                        mapped += PayloadStore.bih()
                    Case 3
                        mapped += PayloadStore.bii()
                    Case 4
                        mapped += PayloadStore.bij()
                    Case 5
                        mapped += PayloadStore.bik()
                    Case 6
                        mapped += PayloadStore.bil()
                    Case 7
                        mapped += PayloadStore.bim()
                    Case 8
                        mapped += PayloadStore.bin()
                    Case 9
                        mapped += PayloadStore.bio()
                End Select
            Next
            For position = 1 To CShort(mapped.Length)
                ' Asc gives each character's code as decimal text, so one character can add two or
                ' three digits to the string.
                digits &= Asc(mapped.Substring(position - 1, 1).ToUpper())
            Next
            ' The last digit moves to the front and the first digit is dropped, so the result is
            ' one digit shorter. "65667" becomes "7" + "566" = "7566". Fewer than two digits makes
            ' Substring throw and the code comes back empty.
            digits = digits.Substring(digits.Length - 1) + digits.Substring(1, digits.Length - 2)
            result = digits
            _lastMessage = PayloadStore.bip()
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bip())
            result = ""
        Finally
            codeValue = Nothing
            joined = Nothing
            mapped = Nothing
            digits = Nothing
            position = 0
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Shows a message box with the last message appended
    ''' </summary>
    Private Function ShowMessage(ByVal message As String, Optional ByRef caption As String = "", Optional ByRef icon As MessageBoxIcon = MessageBoxIcon.Exclamation) As Short
        ' The prefix is written back into _lastMessage itself, so each call adds another prefix.
        ' PromptLicenseUpdate clears _lastMessage just before calling, so only the given message
        ' is shown.
        If _lastMessage.Length > 0 Then
            _lastMessage = PayloadStore.bif() + _lastMessage
        End If
        Dim result As Short
        If IsNothing(icon) = True And IsNothing(caption) = True Then
            result = CShort(MessageBox.Show(message + _lastMessage))
        ElseIf IsNothing(icon) = True And IsNothing(caption) = False Then
            result = CShort(MessageBox.Show(message + _lastMessage, caption, MessageBoxButtons.OK))
        ElseIf IsNothing(icon) = False And IsNothing(caption) = True Then
            result = CShort(MessageBox.Show(message + _lastMessage, caption, MessageBoxButtons.OK, icon))
        Else
            result = CShort(MessageBox.Show(message + _lastMessage, caption, MessageBoxButtons.OK, icon))
        End If
        ' The DialogResult chosen by the user is returned as a Short.
        Return result
    End Function

    ''' <summary>
    ''' True when no run dates are recorded, or when every recorded date is today or earlier. A
    ''' single future-dated entry, or a count at the 25000 cap, gives False.
    ''' </summary>
    Private Function AllRunDatesPassed() As Boolean
        Dim result As Boolean
        If _runDateCount < 25000 Then
            If _runDateCount <> 0 AndAlso _runDateCount >= 1 Then
                For intI As Short = 1 To _runDateCount
                    If IsDatePassed(_runDates(intI)) = False Then
                        Return result
                    End If
                Next
            End If
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Compares date parts only, so a run date stamped later today still counts as passed.
    ''' </summary>
    Private Function IsDatePassed(ByVal dateToCheck As String) As Boolean
        Dim result As Boolean
        Dim checkDate As Date = CDate(ActivationModule.ParseLocalizedDate(dateToCheck))
        If Date.Compare(Date.Now.Date, checkDate.Date) >= 0 Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function
#End Region

#Region "License Check"
    ''' <summary>
    ''' Parses _trialStart with CDate directly, not with ParseLocalizedDate, and compares it with
    ''' the current time. An empty or unparseable trial date throws to the caller. A start still in
    ''' the future yields the PayloadStore.ұ-based difference plus one; otherwise the result is 0.
    ''' </summary>
    Public Function GetDaysRemaining() As Short
        Dim compareResult As Integer = 0
        compareResult = Date.Compare(Date.Now, CDate(_trialStart))
        Dim daysLeft As Short
        If compareResult < 0 Then
            ActivationModule.ComputeDateDifference(_trialStart, PayloadStore.ұ(), daysLeft, 0, 0, 0, 0)
            daysLeft = CShort(daysLeft + 1)
        Else
            daysLeft = 0
        End If
        Return daysLeft
    End Function

    ''' <summary>
    ''' Shows the registration form modally and takes the outcome ActivationModule.LastResult holds
    ''' afterwards. It then reloads the record so fields such as _licenseMode reflect the
    ''' registration. The key and code come from the values set through ProductTitle and
    ''' ProductEdition.
    ''' </summary>
    Public Function RunRegistration() As CReturn
        _registrationForm = New LicenseRegistrationForm()
        _registrationForm.ShowDialog()
        _registrationForm.Close()
        Dim result As CReturn = ActivationModule.LastResult
        Me.LoadLicenseRecord(3, PayloadStore.Һ(), ActivationModule.PrimaryFilePath, ActivationModule.SupportPhone, ActivationModule.ProductCode)
        Return result
    End Function

    ''' <summary>
    ''' With authFull the form path is taken, exactly as in the parameterless overload. Otherwise
    ''' CheckLicense runs without a form, gets ResourceStrings only when Culture is 1041, and fills
    ''' registeredText ByRef. The dayCount it returns is discarded.
    ''' </summary>
    Public Function RunRegistration(ByVal authFull As Boolean, ByVal customerKey As String, ByVal companyText As String, ByVal appText As String, ByRef registeredText As String) As CReturn
        Dim result As CReturn
        Dim dayCount As Integer
        If authFull = True Then
            _registrationForm = New LicenseRegistrationForm()
            _registrationForm.ShowDialog()
            _registrationForm.Close()
            result = ActivationModule.LastResult
            Me.LoadLicenseRecord(3, PayloadStore.Һ(), ActivationModule.PrimaryFilePath, ActivationModule.SupportPhone, ActivationModule.ProductCode)
        Else
            If _culture = 1041 Then
                ActivationModule.CheckLicense(authFull, ActivationModule.SupportPhone, ActivationModule.ProductCode, customerKey, dayCount, ResourceStrings, registeredText)
            Else
                ActivationModule.CheckLicense(authFull, ActivationModule.SupportPhone, ActivationModule.ProductCode, customerKey, dayCount, Nothing, registeredText)
            End If
            result = ActivationModule.LastResult
            ' Reloading after the check lets the manager's fields reflect what CheckLicense
            ' stored.
            Me.LoadLicenseRecord(3, PayloadStore.Һ(), ActivationModule.PrimaryFilePath, ActivationModule.SupportPhone, ActivationModule.ProductCode)
        End If
        Return result
    End Function

    ''' <summary>
    ''' ErrorCode holds the record status after a field-mode load, but IsLicensed, ValidateLicense
    ''' and ActivateLicense overwrite it with the evaluation-day count.
    ''' </summary>
    Public Function GetStatusCode() As Short
        Return ActivationModule.ErrorCode
    End Function

    ''' <summary>
    ''' Get the evaluation day count
    ''' </summary>
    Public Function GetEvalCount() As Short
        ' Returns the MaxRetries value last set by CheckRunDates, which is 0 until a check has
        ' run.
        Return ActivationModule.MaxRetries
    End Function

    ''' <summary>
    ''' Counts whole days since the expiry, plus one. An expiry 3 days ago gives 4, today gives 1,
    ''' and two days ahead gives -1. No expiry, a parse failure or a count beyond the Short range
    ''' returns 0 silently.
    ''' </summary>
    Public Function GetDaysSinceExpiry() As Short
        Dim days As Short
        Dim expiryValue As String
        Dim expiry As Date
        Try
            expiryValue = ExpiryText
            If String.IsNullOrEmpty(expiryValue) = False Then
                expiry = CDate(ActivationModule.ParseLocalizedDate(expiryValue))
                days = CShort(Date.Now.Date.Subtract(expiry).TotalDays)
                days = CShort(days + 1)
            End If
        Catch ex As Exception
        End Try
        Return days
    End Function

    Public Function GetAuthCode() As String
        Return _authCode
    End Function

    ''' <summary>
    ''' Runs the full online check and returns a CReturn. It reloads the record, sets IsFinalResult
    ''' from the expiry, and classifies the key with GetLicenseResult. Codes 3 to 6 cancel with a
    ''' message. Code 2 gives the full result. Codes 0 and 1 go through run-date evaluation. An
    ''' offline file is handed to ActivateLicense instead. Without a caption the result stays at its
    ''' default, AppCancel.
    ''' </summary>
    Public Function ValidateLicense(ByVal customerKey As String, ByVal activationCode As String, ByVal mode As Short) As CReturn
        Dim result As CReturn
        Dim buttons As MessageBoxButtons
        Dim icon As MessageBoxIcon
        Dim state As Short
        Dim message As String = ""
        If IsOfflineLicense() Then
            ' An offline file needs a caption, set through UserId, to find its section. Without
            ' one the user is told and nothing is activated.
            If String.IsNullOrEmpty(ActivationModule.ErrorCaption) Then
                If ResourceStrings IsNot Nothing Then
                    message = ResourceStrings.GetString(PayloadStore.bia()) + ActivationModule.ApplicationTitle + ResourceStrings.GetString(PayloadStore.bib())
                    buttons = MessageBoxButtons.OK
                    icon = MessageBoxIcon.Exclamation
                Else
                    message = PayloadStore.bic() + ActivationModule.ApplicationTitle + PayloadStore.bid()
                    buttons = MessageBoxButtons.OK
                    icon = MessageBoxIcon.Exclamation
                End If
                If _messagesEnabled Then
                    MessageBox.Show(message, ActivationModule.ApplicationTitle, buttons, icon)
                End If
            Else
                result = ActivateLicense(customerKey, activationCode, mode)
            End If
        Else
            ' The base directory is re-applied so that PrimaryFilePath points at the current data
            ' folder before the record is read.
            ActivationModule.SetBaseDirectory(ActivationModule.BaseDirectory)
            Me.LoadLicenseRecord(3, PayloadStore.Һ(), ActivationModule.PrimaryFilePath, customerKey, activationCode)
            Dim expiry As Date
            ' A future expiry sets IsFinalResult, which stops LogRunDate from recording runs. An
            ' expiry today or earlier leaves the flag unchanged, and no expiry clears it.
            If String.IsNullOrEmpty(_expiryDate) = False Then
                expiry = CDate(ActivationModule.ParseLocalizedDate(_expiryDate))
                If Date.Compare(Date.Now.Date, expiry.Date) < 0 Then
                    ActivationModule.IsFinalResult = True
                End If
            Else
                ActivationModule.IsFinalResult = False
            End If
            state = GetLicenseResult(customerKey, activationCode)
            ' Codes 3 to 6 are failures (read error, no mode, customer mismatch, key-prefix
            ' mismatch). Each is logged and returns AppCancel. The localized text is used only
            ' when ResourceStrings exists.
            If state = 3 Or state = 4 Or state = 5 Or state = 6 Then
                result = CReturn.AppCancel
                Select Case state
                    Case 3
                        ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhh(), PayloadStore.bga(), PayloadStore.bie())
                        If ResourceStrings IsNot Nothing Then
                            message = ResourceStrings.GetString(PayloadStore.art())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            message = PayloadStore.bhh()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                    Case 4
                        ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhj() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl(), PayloadStore.bga(), PayloadStore.bie())
                        If ResourceStrings IsNot Nothing Then
                            message = ResourceStrings.GetString(PayloadStore.ars())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            message = PayloadStore.bhj() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                    Case 5
                        ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhm() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl(), PayloadStore.bga(), PayloadStore.bie())
                        If ResourceStrings IsNot Nothing Then
                            message = ResourceStrings.GetString(PayloadStore.arr())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            message = PayloadStore.bhm() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                    Case 6
                        ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhn() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bho(), PayloadStore.bga(), PayloadStore.bie())
                        If ResourceStrings IsNot Nothing Then
                            message = ResourceStrings.GetString(PayloadStore.arq())
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        Else
                            message = PayloadStore.bhn() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bho()
                            buttons = MessageBoxButtons.OK
                            icon = MessageBoxIcon.Exclamation
                        End If
                End Select
                If _messagesEnabled Then
                    MessageBox.Show(message, ActivationModule.ApplicationTitle, buttons, icon)
                End If
            Else
                ' Published so other ActivationModule code can see which mode this check resolved.
                ActivationModule.CurrentLicenseMode = _licenseMode
                If state = 2 Then
                    result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.AppFull), CReturn)
                Else
                    ' Code 0 marks a record whose state still needs this machine registered, so
                    ' the machine name and state are written before evaluation continues.
                    If state = 0 Then
                        ActivationModule.SetBaseDirectory(ActivationModule.BaseDirectory)
                        RegisterMachine(customerKey, activationCode)
                    End If
                    ' The machine-name field read back from the record is stored as the shared
                    ' AppVersion.
                    ActivationModule.AppVersion = ReadLicenseField(customerKey, activationCode)
                    _evalDays = ReadEvalSettings()
                    ActivationModule.ErrorCode = _evalDays
                    ' A locked evaluation skips the run-date checks and goes straight to the
                    ' evaluation result.
                    If _isLocked = False Then
                        If CheckRunDates() Then
                            ' AutoClose is False on entry, so the first pass returns Appeval
                            ' unless replaying SetDefaultPath has changed it. If it has,
                            ' PromptLicenseUpdate decides: False gives AppFull and ends the loop,
                            ' while True gives AppCancel, resets AutoClose and goes around again.
                            While ActivationModule.AutoClose = False
                                If _defaultPath <> "" Then
                                    SetDefaultPath(_defaultPath)
                                End If
                                If ActivationModule.AutoClose = False Then
                                    result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.Appeval), CReturn)
                                    Exit While
                                Else
                                    If ActivationModule.AutoClose = True Then
                                        If PromptLicenseUpdate(customerKey, activationCode, ActivationModule.BaseDirectory) = False Then
                                            result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.AppFull), CReturn)
                                            Exit While
                                        Else
                                            result = CReturn.AppCancel
                                            ActivationModule.AutoClose = False
                                        End If
                                    Else
                                        result = CReturn.AppCancel
                                        Exit While
                                    End If
                                End If
                            End While
                        Else
                            ' A failed run-date check marks the session as logged, which
                            ' IsLicensed then reports as True. The loop gives AppCancel unless
                            ' AutoClose has become True and PromptLicenseUpdate returns False.
                            ActivationModule.IsLogged = True
                            While ActivationModule.AutoClose = False
                                If _defaultPath <> "" Then
                                    SetDefaultPath(_defaultPath)
                                End If
                                If ActivationModule.AutoClose = True Then
                                    If PromptLicenseUpdate(customerKey, activationCode, ActivationModule.BaseDirectory) = False Then
                                        result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.AppFull), CReturn)
                                        Exit While
                                    Else
                                        result = CReturn.AppCancel
                                        ActivationModule.AutoClose = False
                                    End If
                                Else
                                    result = CReturn.AppCancel
                                    Exit While
                                End If
                            End While
                        End If
                    Else
                        result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.Appeval), CReturn)
                    End If
                    ' Reloading after evaluation picks up anything written to the file during this
                    ' call, such as a registration or a new run date.
                    Me.LoadLicenseRecord(3, PayloadStore.Һ(), ActivationModule.PrimaryFilePath, customerKey, activationCode)
                    ' Any outcome other than AppCancel is replaced here by ParseResult for
                    ' Appeval, using the freshly reloaded mode. This includes an AppFull from
                    ' PromptLicenseUpdate.
                    If result <> CReturn.AppCancel Then
                        result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.Appeval), CReturn)
                    End If
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Classifies the stored record against the supplied key. 4 means no mode, 5 a missing or
    ''' different customer key, and 6 a missing prefix or a differing first dot-separated part of
    ''' activationCode. 2 means the aky/akm modes or the bhf state, 0 the bhd state, 1 the bhe
    ''' state, and 3 a read error. A state matching none of these leaves 0.
    ''' </summary>
    Public Function GetLicenseResult(ByVal customerKey As String, ByVal activationCode As String) As Short
        Dim result As Short
        Dim recState As String = ""
        Dim recMode, recKeyPrefix As String
        Dim recCustomerKey As String = ""
        recKeyPrefix = ""
        recMode = ""
        Dim keyParts() As String
        Try
            ' Rebuilds _licenseFilePath from the current BaseDirectory, so the record and the
            ' evaluation file refer to the same folder.
            BuildLicensePath(ActivationModule.BaseDirectory)
            ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                             "", recState, recCustomerKey, "", recKeyPrefix, "", recMode, "", "", 0,
                                             "", "", "", "", "", "", "", "", "", "",
                                             Nothing, Nothing, "")
            If recMode <> "" Then
                If recCustomerKey <> "" Then
                    If customerKey = recCustomerKey Then
                        If recKeyPrefix <> "" Then
                            ' Only the text before the first dot is compared. "ABC.123" is checked
                            ' as "ABC", and a code without a dot is compared whole.
                            keyParts = activationCode.Split("."c)
                            If keyParts.GetUpperBound(0) >= 0 Then
                                If keyParts(0) = recKeyPrefix Then
                                    ' The aky and akm modes report 2 regardless of the stored
                                    ' state.
                                    If recMode = PayloadStore.aky() Or recMode = PayloadStore.akm() Then
                                        result = 2
                                    ElseIf recState.ToLower() = PayloadStore.bhd() Then
                                        result = 0
                                    ElseIf recState.ToLower() = PayloadStore.bhe() Then
                                        result = 1
                                    ElseIf recState.ToLower() = PayloadStore.bhf() Then
                                        result = 2
                                    End If
                                Else
                                    result = 6
                                End If
                            End If
                        Else
                            result = 6
                        End If
                    Else
                        result = 5
                    End If
                Else
                    result = 5
                End If
            Else
                result = 4
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bhz())
            ' Any exception, including a Nothing activationCode reaching Split, is reported as
            ' code 3, which the callers show as a general failure.
            result = 3
        Finally
            recState = Nothing
            recCustomerKey = Nothing
            recKeyPrefix = Nothing
            recMode = Nothing
            keyParts = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns whether the caller should treat the update as still pending. False lets
    ''' ValidateLicense and ActivateLicense return AppFull, while True keeps them at AppCancel. A
    ''' missing file or a non-positive responseLength raises error 100, which the Catch logs before
    ''' returning True.
    ''' </summary>
    Public Function PromptLicenseUpdate(ByVal customerKey As String, ByVal activationCode As String, ByVal dataPath As String) As Boolean
        Dim result As Boolean
        Dim responseLength As Integer
        Dim response As String
        Dim buffer As String = String.Empty
        response = String.Empty
        Try
            BuildLicensePath(dataPath)
            ' The buffer is padded to 255 characters so the state field read into it has room
            ' before any trimming.
            buffer = buffer.PadRight(255)
            If File.Exists(ActivationModule.PrimaryFilePath) = True Then
                ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                 "", buffer, "", "", "", "", "", "", "", 0,
                                                 "", "", "", "", "", "", "", "", "", "",
                                                 Nothing, Nothing, "")
            Else
                Error 100
            End If
            If responseLength > 0 Then
                If buffer.Length > responseLength Then
                    ' The buffer is cut to responseLength when it is longer, then run through
                    ' TransformText like the rest of the file text.
                    response = ActivationModule.TransformText(1, buffer.Substring(0, responseLength))
                Else
                    response = ActivationModule.TransformText(1, buffer)
                End If
            Else
                Error 100
            End If
            ' The bhd state first registers this machine. In trial mode it then compares BuildCode
            ' of the machine field with UserName. A match writes the bhp/bhv pair and returns
            ' False; a mismatch shows a warning and returns True. Outside trial mode it returns
            ' True.
            If response.ToLower() = PayloadStore.bhd() Then
                RegisterMachine(customerKey, activationCode)
                result = True
                If ActivationModule.IsTrialMode = True Then
                    If BuildCode(ReadLicenseField(customerKey, activationCode)) = ActivationModule.UserName Then
                        ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.aju(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                         PayloadStore.bhp(), PayloadStore.bhv(), "", "", "", "", "", "", "", 0,
                                                         "", "", "", "", "", "", "", "", "", "",
                                                         Nothing, Nothing, "")
                        result = False
                    Else
                        _lastMessage = ""
                        ShowMessage(PayloadStore.bhw(), PayloadStore.bhx(), MessageBoxIcon.Exclamation)
                        result = True
                    End If
                Else
                    result = True
                End If
            ElseIf response.ToLower() = PayloadStore.bhe() Then
                If ActivationModule.IsTrialMode = True Then
                    If BuildCode(ReadLicenseField(customerKey, activationCode)) = ActivationModule.UserName Then
                        ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.aju(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                         PayloadStore.bhq(), PayloadStore.bhv(), "", "", "", "", "", "", "", 0,
                                                         "", "", "", "", "", "", "", "", "", "",
                                                         Nothing, Nothing, "")
                        result = False
                    Else
                        _lastMessage = ""
                        ShowMessage(PayloadStore.bhw(), PayloadStore.bhx(), MessageBoxIcon.Exclamation)
                        result = True
                    End If
                Else
                    result = True
                End If
            ElseIf response.ToLower() = PayloadStore.bhf() Then
                result = False
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bhy())
            result = True
        Finally
            responseLength = 0
            buffer = Nothing
            response = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the machine-name field of the stored record, read through SyncLicenseData for
    ''' offline files and LoadLicenseData otherwise. Errors return an empty string. ValidateLicense
    ''' stores the result as AppVersion, and PromptLicenseUpdate feeds it to BuildCode.
    ''' </summary>
    Public Function ReadLicenseField(ByVal customerKey As String, ByVal activationCode As String) As String
        Dim result As String
        Dim machineField As String = String.Empty
        Try
            If IsOfflineLicense() Then
                ActivationModule.SyncLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                 "", "", "", "", "", "", "", "", "", 0,
                                                 "", "", "", "", "", "", machineField, "", "", "",
                                                 Nothing, Nothing, "")
            Else
                ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                 "", "", "", "", "", "", "", "", "", 0,
                                                 "", "", "", "", "", "", machineField, "", "", "",
                                                 Nothing, Nothing, "")
            End If
            ' Clearing _lastMessage here keeps a later ShowMessage from adding text left over from
            ' an earlier call.
            _lastMessage = ""
            result = machineField
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bhu())
            result = ""
        Finally
            machineField = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Writes this computer's name into the record with the ajt operation, then writes the bhp/bhq
    ''' pair with the aju operation. Both go through SyncLicenseData for offline files and
    ''' LoadLicenseData otherwise. The result is True when both writes finish without error.
    ''' Otherwise the error is logged, a localized or default warning is shown, and the result is
    ''' False.
    ''' </summary>
    Public Function RegisterMachine(ByVal customerKey As String, ByVal activationCode As String) As Boolean
        Dim result As Boolean
        Dim machineNameIdk As String
        Try
            ' Environment.MachineName is the NetBIOS name of the local computer, so the record is
            ' tied to the host name rather than a hardware value.
            machineNameIdk = Environment.MachineName
            If IsOfflineLicense() Then
                ActivationModule.SyncLicenseData(PayloadStore.Һ(), PayloadStore.ajt(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                 "", "", "", "", "", "", "", "", "", 0,
                                                 "", "", "", "", "", "", machineNameIdk, "", "", "",
                                                 Nothing, Nothing, "")
                ActivationModule.SyncLicenseData(PayloadStore.Һ(), PayloadStore.aju(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                 PayloadStore.bhp(), PayloadStore.bhq(), "", "", "", "", "", "", "", 0,
                                                 "", "", "", "", "", "", "", "", "", "",
                                                 Nothing, Nothing, "")
            Else
                ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.ajt(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                 "", "", "", "", "", "", "", "", "", 0,
                                                 "", "", "", "", "", "", machineNameIdk, "", "", "",
                                                 Nothing, Nothing, "")
                ActivationModule.LoadLicenseData(PayloadStore.Һ(), PayloadStore.aju(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                                 PayloadStore.bhp(), PayloadStore.bhq(), "", "", "", "", "", "", "", 0,
                                                 "", "", "", "", "", "", "", "", "", "",
                                                 Nothing, Nothing, "")
            End If
            _lastMessage = ""
            result = True
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message + PayloadStore.bhr(), PayloadStore.bga(), PayloadStore.bhs())
            If ResourceStrings IsNot Nothing Then
                ShowMessage(ResourceStrings.GetString(PayloadStore.art()), PayloadStore.bht(), MessageBoxIcon.Exclamation)
            Else
                ShowMessage(PayloadStore.bhh(), PayloadStore.bht(), MessageBoxIcon.Exclamation)
            End If
            result = False
        Finally
            machineNameIdk = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Offline counterpart of ValidateLicense. It uses the shared ErrorCaption and ActivationEmail
    ''' as key and code for loading, classifying, registering and reading fields. The customerKey
    ''' and activationCode arguments are used only by PromptLicenseUpdate, and mode is not read.
    ''' </summary>
    Public Function ActivateLicense(ByVal customerKey As String, ByVal activationCode As String, ByVal mode As Short) As CReturn
        Dim result As CReturn
        Dim buttons As MessageBoxButtons
        Dim icon As MessageBoxIcon
        Dim state As Short
        Dim message As String = ""
        ' Captured before anything else so LogRunDate can key its offline writes by this caption.
        _activationName = ActivationModule.ErrorCaption
        _activationMail = ActivationModule.ActivationEmail
        ActivationModule.SetBaseDirectory(ActivationModule.BaseDirectory)
        ' Refreshes the shared PendingMessages list from the file's module line before the record
        ' is read.
        ParseModules(ActivationModule.PrimaryFilePath)
        Me.SyncLicenseRecord(3, PayloadStore.Һ(), ActivationModule.PrimaryFilePath, ActivationModule.ErrorCaption, ActivationModule.ActivationEmail)
        Dim expiry As Date
        If String.IsNullOrEmpty(_expiryDate) = False Then
            expiry = CDate(ActivationModule.ParseLocalizedDate(_expiryDate))
            If Date.Compare(Date.Now.Date, expiry.Date) < 0 Then
                ActivationModule.IsFinalResult = True
            End If
        Else
            ActivationModule.IsFinalResult = False
        End If
        ' ResolveLicenseState checks _customerName instead of the stored customer key, so
        ' SetCustomerName or a customer line in the file must have supplied one.
        state = ResolveLicenseState(ActivationModule.ErrorCaption, ActivationModule.ActivationEmail)
        If state = 3 Or state = 4 Or state = 5 Or state = 6 Then
            result = CReturn.AppCancel
            Select Case state
                Case 3
                    ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhh(), PayloadStore.bga(), PayloadStore.bhi())
                    If ResourceStrings IsNot Nothing Then
                        message = ResourceStrings.GetString(PayloadStore.art())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        message = PayloadStore.bhh()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
                Case 4
                    ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhj() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl(), PayloadStore.bga(), PayloadStore.bhi())
                    If ResourceStrings IsNot Nothing Then
                        message = ResourceStrings.GetString(PayloadStore.ars())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        message = PayloadStore.bhj() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
                Case 5
                    ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhm() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl(), PayloadStore.bga(), PayloadStore.bhi())
                    If ResourceStrings IsNot Nothing Then
                        message = ResourceStrings.GetString(PayloadStore.arr())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        message = PayloadStore.bhm() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bhl()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
                Case 6
                    ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, PayloadStore.bhn() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bho(), PayloadStore.bga(), PayloadStore.bhi())
                    If ResourceStrings IsNot Nothing Then
                        message = ResourceStrings.GetString(PayloadStore.arq())
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    Else
                        message = PayloadStore.bhn() + Environment.NewLine + PayloadStore.bhk() + Environment.NewLine + PayloadStore.bho()
                        buttons = MessageBoxButtons.OK
                        icon = MessageBoxIcon.Exclamation
                    End If
            End Select
            If _messagesEnabled Then
                MessageBox.Show(message, ActivationModule.ApplicationTitle, buttons, icon)
            End If
        Else
            ActivationModule.CurrentLicenseMode = _licenseMode
            If state = 2 Then
                result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.AppFull), CReturn)
            Else
                If state = 0 Then
                    ActivationModule.SetBaseDirectory(ActivationModule.BaseDirectory)
                    RegisterMachine(ActivationModule.ErrorCaption, ActivationModule.ActivationEmail)
                End If
                ActivationModule.AppVersion = ReadLicenseField(ActivationModule.ErrorCaption, ActivationModule.ActivationEmail)
                _evalDays = ReadEvalSettings()
                ActivationModule.ErrorCode = _evalDays
                If _isLocked = False Then
                    ' Unlike ValidateLicense, a passing run-date check explicitly clears IsLogged
                    ' before the loop.
                    If CheckRunDates() Then
                        ActivationModule.IsLogged = False
                        While ActivationModule.AutoClose = False
                            If _defaultPath <> "" Then
                                SetDefaultPath(_defaultPath)
                            End If
                            If ActivationModule.AutoClose = False Then
                                result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.Appeval), CReturn)
                                Exit While
                            Else
                                If ActivationModule.AutoClose = True Then
                                    If PromptLicenseUpdate(customerKey, activationCode, ActivationModule.BaseDirectory) = False Then
                                        result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.AppFull), CReturn)
                                        Exit While
                                    Else
                                        result = CReturn.AppCancel
                                        ActivationModule.AutoClose = False
                                    End If
                                Else
                                    result = CReturn.AppCancel
                                    Exit While
                                End If
                            End If
                        End While
                    Else
                        ActivationModule.IsLogged = True
                        While ActivationModule.AutoClose = False
                            If _defaultPath <> "" Then
                                SetDefaultPath(_defaultPath)
                            End If
                            If ActivationModule.AutoClose = True Then
                                If PromptLicenseUpdate(customerKey, activationCode, ActivationModule.BaseDirectory) = False Then
                                    result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.AppFull), CReturn)
                                    Exit While
                                Else
                                    result = CReturn.AppCancel
                                    ActivationModule.AutoClose = False
                                End If
                            Else
                                result = CReturn.AppCancel
                                Exit While
                            End If
                        End While
                    End If
                Else
                    result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.Appeval), CReturn)
                End If
                ' The reload goes through SyncLicenseRecord, so _activationMail, not
                ' _licenseCompany, receives the company value.
                Me.SyncLicenseRecord(3, PayloadStore.Һ(), ActivationModule.PrimaryFilePath, ActivationModule.ErrorCaption, ActivationModule.ActivationEmail)
                ' As in ValidateLicense, any result other than AppCancel is re-derived as the
                ' evaluation result from the reloaded mode.
                If result <> CReturn.AppCancel Then
                    result = CType(ActivationModule.ParseResult(_licenseMode, ActivationModule.CReturn.Appeval), CReturn)
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Uses the same codes as GetLicenseResult, but reads through SyncLicenseData. Where
    ''' GetLicenseResult requires a stored customer key, this requires a known _customerName. It
    ''' still compares customerKey with the stored key, so both must agree.
    ''' </summary>
    Public Function ResolveLicenseState(ByVal customerKey As String, ByVal activationCode As String) As Short
        Dim result As Short
        Dim recState As String = ""
        Dim recMode, recKeyPrefix As String
        Dim recCustomerKey As String = ""
        recKeyPrefix = ""
        recMode = ""
        Dim keyParts() As String
        Try
            BuildLicensePath(ActivationModule.BaseDirectory)
            ActivationModule.SyncLicenseData(PayloadStore.Һ(), PayloadStore.Ә(), ActivationModule.PrimaryFilePath, customerKey, activationCode,
                                             "", recState, recCustomerKey, "", recKeyPrefix, "", recMode, "", "", 0,
                                             "", "", "", "", "", "", "", "", "", "",
                                             Nothing, Nothing, "")
            If recMode <> "" Then
                ' With no customer name known, the result is 5 even when the stored key matches.
                If _customerName <> "" Then
                    If customerKey = recCustomerKey Then
                        If recKeyPrefix <> "" Then
                            keyParts = activationCode.Split("."c)
                            If keyParts.GetUpperBound(0) >= 0 Then
                                If keyParts(0) = recKeyPrefix Then
                                    If recMode = PayloadStore.aky() Or recMode = PayloadStore.akm() Then
                                        result = 2
                                    ElseIf recState.ToLower() = PayloadStore.bhd() Then
                                        result = 0
                                    ElseIf recState.ToLower() = PayloadStore.bhe() Then
                                        result = 1
                                    ElseIf recState.ToLower() = PayloadStore.bhf() Then
                                        result = 2
                                    End If
                                Else
                                    result = 6
                                End If
                            End If
                        Else
                            result = 6
                        End If
                    Else
                        result = 5
                    End If
                Else
                    result = 5
                End If
            Else
                result = 4
            End If
        Catch ex As Exception
            ' Exceptions map to code 3, and ActivateLicense treats that like GetLicenseResult's
            ' read failure.
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bhg())
            result = 3
        Finally
            recState = Nothing
            recCustomerKey = Nothing
            recKeyPrefix = Nothing
            recMode = Nothing
            keyParts = Nothing
        End Try
        Return result
    End Function
#End Region

#Region "License file"
    ''' <summary>
    ''' Decides the file type from the first line holding either marker: bgz means offline and bha
    ''' means online. A missing file, an unreadable file or a file with neither marker counts as
    ''' online. Every call rebuilds _licenseFilePath and re-reads the file.
    ''' </summary>
    Public Function IsOfflineLicense() As Boolean
        Dim result As Boolean
        Dim lineIndex As Short
        Dim decodedText, lineText As String
        Dim fileText As String = String.Empty
        lineText = String.Empty
        decodedText = String.Empty
        Dim lines() As String
        Try
            BuildLicensePath(ActivationModule.BaseDirectory)
            If File.Exists(_licenseFilePath) = False Then
                Return result
            End If
            Try
                Dim fileSt As New FileStream(_licenseFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim strmRead As New StreamReader(fileSt)
                Dim licStr As String = strmRead.ReadToEnd()
                fileText = licStr
                strmRead.Close()
                fileSt.Close()
            Catch readError As Exception
                ' A read failure is logged and treated as online, without showing a message.
                ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, readError.Message, PayloadStore.bga(), PayloadStore.bgy())
                Return result
            End Try
            decodedText = ActivationModule.TransformText(1, fileText)
            lines = decodedText.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                ' Markers are checked line by line in file order, so whichever marker appears
                ' first decides.
                If lineText.Contains(PayloadStore.bgz()) Then
                    result = True
                    Return result
                End If
                If lineText.Contains(PayloadStore.bha()) Then
                    result = False
                    Return result
                End If
                lineText = ""
            Next
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bhb())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bhc(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            fileText = Nothing
            lineText = Nothing
            lineIndex = 0
            decodedText = Nothing
            lines = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads the named section from the decoded file whether or not the license is offline. It then
    ''' returns the text after position 14 of the first bgv line with a non-empty value, or an empty
    ''' string. A missing section makes Substring throw, and the error is shown to the user.
    ''' </summary>
    Public Function GetFieldValue(ByVal fieldName As String) As String
        Dim result As String = ""
        Dim lineIndex As Short
        Dim content, lineText As String
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            content = ReadLicenseContent()
            ' The same slice rule as ReadEvalSettings: start after the opening marker built with
            ' the field name, end at the last closing marker, then trim pipes.
            startIndex = content.IndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajx()) + (PayloadStore.ajw() + fieldName + PayloadStore.ajy()).Length + 1
            endIndex = content.LastIndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajz())
            content = content.Substring(startIndex, endIndex - startIndex)
            content = content.Trim("|"c)
            lines = content.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                If lineText.Contains(PayloadStore.bgv()) Then
                    lineText = lineText.Substring(14, lineText.Length - 14)
                    If lineText <> "" Then
                        result = lineText
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgw())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgx(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            content = Nothing
            lines = Nothing
            lineIndex = 0
            lineText = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Finds the start date on ajl lines (text after position 11). There is no early exit, so the
    ''' last non-empty one wins. No date gives False. If any recorded run date lies in the future
    ''' the result is True at once. Otherwise the result is True only when today is after the start
    ''' date, so a start date of today gives False.
    ''' </summary>
    Public Function IsSubscriptionActive(Optional ByVal fieldName As String = "") As Boolean
        Dim result As Boolean
        Dim startDate As Date
        Dim found As Boolean = False
        Dim lineIndex As Short
        Dim content, lineText As String
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            content = ReadLicenseContent()
            ' The section is sliced only for offline files; an online file is searched as a whole.
            If IsOfflineLicense() Then
                startIndex = content.IndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajx()) + (PayloadStore.ajw() + fieldName + PayloadStore.ajy()).Length + 1
                endIndex = content.LastIndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajz())
                content = content.Substring(startIndex, endIndex - startIndex)
                content = content.Trim("|"c)
            End If
            lines = content.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                If lineText.Contains(PayloadStore.ajl()) Then
                    lineText = lineText.Substring(11, lineText.Length - 11)
                    If lineText <> "" Then
                        startDate = CDate(ActivationModule.ParseLocalizedDate(lineText))
                        found = True
                    End If
                End If
            Next
            If found = False Then
                Return result
            End If
            ' Evaluation settings are re-read first so AllRunDatesPassed checks the run dates
            ' currently in the file, appended to any already held.
            _evalDays = ReadEvalSettings()
            If AllRunDatesPassed() Then
                result = False
            Else
                result = True
                Return result
            End If
            If Date.Compare(Date.Now.Date, startDate.Date) > 0 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgt())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgu(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            content = Nothing
            lines = Nothing
            startDate = Nothing
            lineIndex = 0
            lineText = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Uses the same ajl line and offset as IsSubscriptionActive but returns the first non-empty
    ''' value as text, or an empty string.
    ''' </summary>
    Public Function GetUserField(Optional ByVal fieldName As String = "") As String
        Dim result As String = ""
        Dim lineIndex As Short
        Dim content, lineText As String
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            content = ReadLicenseContent()
            If IsOfflineLicense() Then
                startIndex = content.IndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajx()) + (PayloadStore.ajw() + fieldName + PayloadStore.ajy()).Length + 1
                endIndex = content.LastIndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajz())
                content = content.Substring(startIndex, endIndex - startIndex)
                content = content.Trim("|"c)
            End If
            lines = content.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                If lineText.Contains(PayloadStore.ajl()) Then
                    lineText = lineText.Substring(11, lineText.Length - 11)
                    If lineText <> "" Then
                        result = lineText
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgr())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgs(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            content = Nothing
            lines = Nothing
            lineIndex = 0
            lineText = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Looks for ake lines whose text before the last bgi equals bgm, and takes the date from
    ''' position 19. The last match wins. No date gives False, and a future run date gives True at
    ''' once. Otherwise the result is True only when today is after the date, so an expiry dated
    ''' today is not yet expired.
    ''' </summary>
    Public Function IsLicenseExpired(Optional ByVal fieldName As String = "") As Boolean
        Dim result As Boolean
        Dim expiry As Date
        Dim found As Boolean = False
        Dim lineIndex As Short
        Dim content, lineText, linePrefix As String
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            content = ReadLicenseContent()
            If IsOfflineLicense() Then
                startIndex = content.IndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajx()) + (PayloadStore.ajw() + fieldName + PayloadStore.ajy()).Length + 1
                endIndex = content.LastIndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajz())
                content = content.Substring(startIndex, endIndex - startIndex)
                content = content.Trim("|"c)
            End If
            lines = content.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                If lineText.Contains(PayloadStore.ake()) Then
                    ' A line holding the ake marker but not bgi makes LastIndexOf return -1 and
                    ' Substring throw. The Catch then shows the error and returns False.
                    linePrefix = lineText.Substring(0, lineText.LastIndexOf(PayloadStore.bgi()))
                    If linePrefix.Equals(PayloadStore.bgm()) Then
                        lineText = lineText.Substring(19, lineText.Length - 19)
                        If lineText <> "" Then
                            expiry = CDate(ActivationModule.ParseLocalizedDate(lineText))
                            found = True
                        End If
                    End If
                End If
            Next
            If found = False Then
                Return result
            End If
            _evalDays = ReadEvalSettings()
            If AllRunDatesPassed() Then
                result = False
            Else
                result = True
                Return result
            End If
            If Date.Compare(Date.Now.Date, expiry.Date) > 0 Then
                result = True
            Else
                result = False
            End If
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgp())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgq(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            content = Nothing
            lines = Nothing
            expiry = Nothing
            lineIndex = 0
            lineText = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Uses the same ake/bgm matching as IsLicenseExpired but returns the first non-empty value as
    ''' text instead of parsing it as a date.
    ''' </summary>
    Public Function GetCustomerField(Optional ByVal fieldName As String = "") As String
        Dim result As String
        Dim lineIndex As Short
        Dim content, lineText As String
        Dim linePrefix As String = ""
        result = ""
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            content = ReadLicenseContent()
            If IsOfflineLicense() Then
                startIndex = content.IndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajx()) + (PayloadStore.ajw() + fieldName + PayloadStore.ajy()).Length + 1
                endIndex = content.LastIndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajz())
                content = content.Substring(startIndex, endIndex - startIndex)
                content = content.Trim("|"c)
            End If
            lines = content.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                If lineText.Contains(PayloadStore.ake()) Then
                    linePrefix = lineText.Substring(0, lineText.LastIndexOf(PayloadStore.bgi()))
                    If linePrefix.Equals(PayloadStore.bgm()) Then
                        lineText = lineText.Substring(19, lineText.Length - 19)
                        If lineText <> "" Then
                            result = lineText
                            Exit For
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgn())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgo(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            content = Nothing
            lines = Nothing
            lineIndex = 0
            lineText = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Matches akf lines whose prefix before the last bgi equals bgj, and returns the text after
    ''' position 21 of the first non-empty match.
    ''' </summary>
    Public Function GetEmailField(Optional ByVal fieldName As String = "") As String
        Dim result As String = ""
        Dim lineIndex As Short
        Dim content, lineText, linePrefix As String
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            content = ReadLicenseContent()
            If IsOfflineLicense() Then
                startIndex = content.IndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajx()) + (PayloadStore.ajw() + fieldName + PayloadStore.ajy()).Length + 1
                endIndex = content.LastIndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajz())
                content = content.Substring(startIndex, endIndex - startIndex)
                content = content.Trim("|"c)
            End If
            lines = content.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                If lineText.Contains(PayloadStore.akf()) Then
                    linePrefix = lineText.Substring(0, lineText.LastIndexOf(PayloadStore.bgi()))
                    If linePrefix.Equals(PayloadStore.bgj()) Then
                        lineText = lineText.Substring(21, lineText.Length - 21)
                        If lineText <> "" Then
                            result = lineText
                            Exit For
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgk())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgl(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            content = Nothing
            lines = Nothing
            lineIndex = 0
            lineText = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the text after position 16 of the first bgf line with a value. IsUpgradeRequired
    ''' compares it with PayloadStore.bkl ignoring case.
    ''' </summary>
    Public Function GetModeField(Optional ByVal fieldName As String = "") As String
        Dim lineIndex As Short
        Dim result As String = ""
        Dim content, lineText As String
        Dim lines() As String
        Try
            Dim startIndex, endIndex As Integer
            content = ReadLicenseContent()
            If IsOfflineLicense() Then
                startIndex = content.IndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajx()) + (PayloadStore.ajw() + fieldName + PayloadStore.ajy()).Length + 1
                endIndex = content.LastIndexOf(PayloadStore.ajw() + fieldName + PayloadStore.ajz())
                content = content.Substring(startIndex, endIndex - startIndex)
                content = content.Trim("|"c)
            End If
            lines = content.Split(CChar(ActivationModule.LineBreak))
            For lineIndex = CShort(lines.GetLowerBound(0)) To CShort(lines.GetUpperBound(0))
                lineText = lines(lineIndex)
                If lineText.Contains(PayloadStore.bgf()) Then
                    lineText = lineText.Substring(16, lineText.Length - 16)
                    If lineText <> "" Then
                        result = lineText
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgg())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgh(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            content = Nothing
            lines = Nothing
            lineIndex = 0
            lineText = Nothing
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Signed whole days from today to the parsed date: 5 days ahead gives 5, and yesterday gives
    ''' -1. A parse failure is logged together with the offending text and returns 0.
    ''' </summary>
    Public Function GetDaysUntil(ByVal dateText As String) As Integer
        Dim days As Integer
        Dim targetDate As Date
        Try
            targetDate = CDate(ActivationModule.ParseLocalizedDate(dateText))
            Dim today As Date
            Dim targetDay As Date = targetDate.Date
            today = Date.Now
            days = CInt(targetDay.Subtract(today.Date).TotalDays)
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message + PayloadStore.bgd() + dateText, PayloadStore.bga(), PayloadStore.bge())
        End Try
        Return days
    End Function

    ''' <summary>
    ''' Reads the file at ActivationModule.PrimaryFilePath and returns it decoded with TransformText
    ''' mode 1, the same mode ReadEvalSettings and IsOfflineLicense use. A missing file returns an
    ''' empty string silently. A read error is logged, shown, and also returns an empty string.
    ''' </summary>
    Public Function ReadLicenseContent() As String
        Dim content As String = ""
        Dim decoded As String
        Try
            ' Re-applying the base directory makes PrimaryFilePath follow any BaseDirectory change
            ' since the last read.
            ActivationModule.SetBaseDirectory(ActivationModule.BaseDirectory)
            If File.Exists(ActivationModule.PrimaryFilePath) = False Then
                Return content
            End If
            Dim fileSt As FileStream = File.OpenRead(ActivationModule.PrimaryFilePath)
            Dim strmRead As New StreamReader(fileSt)
            Dim rawText As String = strmRead.ReadToEnd()
            strmRead.Close()
            fileSt.Close()
            decoded = ActivationModule.TransformText(1, rawText)
            content = decoded
        Catch ex As Exception
            ActivationModule.WriteLogEntry(ActivationModule.LogPath, Err.Number, ex.Message, PayloadStore.bga(), PayloadStore.bgb())
            MessageBox.Show(ex.Message, ActivationModule.ApplicationTitle + PayloadStore.bgc(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            decoded = Nothing
        End Try
        Return content
    End Function
#End Region

#Region "Enums and delegates"
    ''' <summary>
    ''' Sends the activated license type
    ''' </summary>
    Public Delegate Sub LicenseActivatedHandler(ByVal activatedLicenseType As CReturn, ByVal blnIsNeedToResetEvalLimit As Boolean)

    ''' <summary>
    ''' Refresh event handler
    ''' </summary>
    Public Delegate Sub RefreshHandler()

    ''' <summary>
    ''' License check return types
    ''' </summary>
    Public Enum CReturn
        ''' <summary>
        ''' AppCancel is 0, the default of an unassigned CReturn. Paths in ValidateLicense and
        ''' ActivateLicense that never set the result therefore return AppCancel.
        ''' </summary>
        AppCancel = 0
        ''' <summary>
        ''' Evaluation and full results usually pass through ActivationModule.ParseResult with the
        ''' record's mode, which can map them to one of the licence-type values below.
        ''' </summary>
        Appeval = 1
        AppFull = 2
        AppNFRLicense = 3
        AppMultiServer = 4
        AppConsultingLicense = 5
    End Enum

    ''' <summary>
    ''' App directory change event
    ''' </summary>
    ''' <param name="oldAppDataPath">old path</param>
    ''' <param name="newAppDataPath">new path</param>
    Public Delegate Sub AppDataPathChangedHandler(ByVal oldAppDataPath As String, ByVal newAppDataPath As String)

    ''' <summary>
    ''' Upgrade event
    ''' </summary>
    ''' <param name="blnCanUpgrade">Flag to determine upgrade or not</param>
    Public Delegate Sub UpgradeAvailableHandler(ByVal blnCanUpgrade As Boolean)
#End Region

End Class
