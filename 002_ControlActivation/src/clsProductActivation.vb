' Wraps a native licensing library, filechck.dll, in instance methods that turn its integer return
' codes into either a value or an ApplicationException whose text comes from FormatError and
' nErrorMessage. Each n-prefixed wrapper follows one pattern: some first check the library version
' through nReturnVersion, then the native entry point is called inside a Try whose Finally throws
' any collected message, and a non-success code is mapped to text from My.Settings. Results are
' cached in private fields that the read-only properties expose, so callers should read
' ComputerID, InstallationID, LicenseStatus, ExpiryDate or Uses only after the wrapper that fills
' them has run. nAuditLicense turns the library's status code into summary and status labels, and
' nInternetActivate drives online activation using the port and proxy properties. Support routines
' read and write a license file and an encrypted proxy file under mApplicationPath, and reformat
' codes for display.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Windows.Forms
Imports System.Threading
Imports ControlActivation.Encryption

''' <summary>
''' One instance holds the state of one licensing session; none of the fields are Shared, so values
''' cached by one instance's wrappers are not seen by another instance.
''' </summary>
Public Class clsProductActivation

  'Error Constants
  Public Const CPROT_OK As Short = 0

  ''' <summary>
  ''' Positive code kept apart from CPROT_OK and from the negative error range below.
  ''' </summary>
  Public Const CPROT_PRODUCT_AUTHORIZED As Short = 10000S

  ''' <summary>
  ''' Native error codes are all negative and not contiguous, with gaps such as -42 to -52;
  ''' nErrorMessage has a Case for each value declared here and returns an empty string for anything
  ''' else.
  ''' </summary>
  Public Const CPROT_MISSING_PARM As Short = -1S
  Public Const CPROT_BAD_PARM As Short = -2S
  Public Const CPROT_BAD_UNLOCK_CODE As Short = -3S
  Public Const CPROT_PRODUCT_NOT_AUTHORIZED As Short = -4S
  Public Const CPROT_DEMO_EXPIRED As Short = -5S
  Public Const CPROT_EVAL_USES_EXPIRED As Short = -6S
  Public Const CPROT_LEASE_EXPIRED As Short = -7S
  Public Const CPROT_USES_EXHAUSED As Short = -8S
  Public Const CPROT_OPEN_DRIVE_FAILURE As Short = -9S
  Public Const CPROT_CANNOT_FIND_HARD_DRIVE As Short = -10S
  Public Const CPROT_SERVICE_INSTALL_FAILED As Short = -11S
  Public Const CPROT_SERVICE_FAILURE As Short = -12S
  Public Const CPROT_HARDDRIVE_READ_FAILURE As Short = -13S
  Public Const CPROT_HARDDRIVE_WRITE_FAILURE As Short = -14S
  Public Const CPROT_NO_ROOM_FOR_ENTRY As Short = -15S
  Public Const CPROT_FIND_ENTRY_FAILURE As Short = -16S
  Public Const CPROT_INTERNET_DLL_NOT_PRESENT As Short = -17S
  Public Const CPROT_CANNOT_LOAD_INTERNET_DLL As Short = -18S
  Public Const CPROT_ERROR_GETTING_UNLOCKING_CODE As Short = -19S
  Public Const CPROT_INVALID_LICENSE_NUMBER As Short = -20S
  Public Const CPROT_INVALID_INSTALLATION_ID As Short = -21S
  Public Const CPROT_WRONG_LICENSE_NUMBER As Short = -22S
  Public Const CPROT_LICENSE_NUMBER_ALREADY_USED As Short = -23S
  Public Const CPROT_CANNOT_ACCESS_WEB_SITE As Short = -24S
  Public Const CPROT_CONCURRENT_USERS_EXCEEDED As Short = -25S
  Public Const CPROT_UNABLE_TO_READ_FROM_MEDIA As Short = -26S
  Public Const CPROT_UNABLE_TO_WRITE_TO_MEDIA As Short = -27S
  Public Const CPROT_INVALID_MEDIA_DATA As Short = -28S
  Public Const CPROT_LICENSE_ALREADY_INSTALLED As Short = -29S
  Public Const CPROT_UNKNOWN_ERROR As Short = -30S
  Public Const CPROT_INAPPROPRIATE_FUNCTION_CALL As Short = -31S
  Public Const CPROT_LICENSE_ALREADY_RETURNED As Short = -32S
  Public Const CPROT_DLL_NOT_CUSTOMIZED As Short = -33S
  Public Const CPROT_UNDEFINED_LICENSE_CONDITION As Short = -34S
  Public Const CPROT_SUBTRACTION_AMOUNT_GREATER_THAN_USES As Short = -35S
  Public Const CPROT_USER_IS_CHANGING_DATE As Short = -36S
  Public Const CPROT_NO_DRIVE_PRESENT As Short = -37S
  Public Const CPROT_NOT_INITIALIZED As Short = -38S
  Public Const CPROT_DLLNT_MISSING As Short = -39S
  Public Const CPROT_DLL9X_MISSING As Short = -40S
  Public Const CPROT_USBDLL9X_MISSING As Short = -41S
  Public Const CPROT_ASTDLL_MISSING As Short = -53S
  Public Const CPROT_ASTDLL_VERSION_NOT_CURRENT As Short = -54S
  Public Const CPROT_WRITE_DOES_NOT_VERIFY As Short = -55S
  Public Const CPROT_UNABLE_VERIFY_WRITE As Short = -56S
  Public Const CPROT_FUNCTION_NOT_ALLOWED As Short = -59S
  Public Const CPROT_SERVICE_MISSING As Short = -63S
  Public Const CPROT_ERROR_GETTING_DISK_SPECIFICATIONS As Short = -64S
  Public Const CPROT_SERVICE_VERSION_NOT_CURRENT As Short = -65S
  Public Const CPROT_CANNOT_CONNECT_TO_INTERNET As Short = -68S
  Public Const CPROT_LICENSE_NUMBER_NOT_AUTHORIZED As Short = -69S
  Public Const CPROT_ERROR_GETTING_REMOVAL_CODE As Short = -70S
  Public Const CPROT_VMWARE_ENVIRONMENT As Short = -71S
  Public Const CPROT_VPC_ENVIRONMENT As Short = -72S
  Public Const CPROT_CUSTOMER_REGISTRATION_REQUIRED As Short = -73S
  Public Const CPROT_PROBLEM_WITH_INTERNET_CONNECTION As Short = -74S
  Public Const CPROT_CANNOT_CONNECT_TO_WEB_SITE As Short = -75S
  Public Const CPROT_SOCKET_ERROR_1 As Short = -76S
  Public Const CPROT_SOCKET_ERROR_2 As Short = -77S
  Public Const CPROT_CANNOT_SEND_DATA As Short = -78S
  Public Const CPROT_CANNOT_RECEIVE_DATA As Short = -79S
  Public Const CPROT_LICENSE_READ_FAILURE As Short = -80S
  Public Const CPROT_LICENSE_WRITE_FAILURE As Short = -81S
  Public Const CPROT_MEDIA_INITIALIZED_ON_DRIVE_A As Short = -82S
  Public Const CPROT_NO_INTERNAL_HARD_DRIVES_FOUND As Short = -83S
  Public Const CPROT_WRONG_COMPUTER As Short = -84S
  Public Const CPROT_DLLNT_VERSION_NOT_CURRENT As Short = -85S
  Public Const CPROT_TABLE_ERROR As Short = -86S
  Public Const CPROT_WIN98_OR_ME As Short = -87S
  Public Const CPROT_DEMO_TIME_EXPIRED As Short = -88S
  Public Const CPROT_USER_CHANGING_TIME As Short = -89S
  Public Const CPROT_RETURNED_DATA_ERROR As Short = -98S
  Public Const CPROT_COMPUTER_IS_BACKDATED As Short = -99S
  Public Const CPROT_INTERNET_CONNECTION_REQUIRED As Short = -100S
  Public Const CPROT_LICENSE_ACTIVATED_ON_DIFFERENT_COMPUTER As Short = -101S
  Public Const CPROT_UNLOCK_KEY_NOT_ALLOWED As Short = -102S
  Public Const CPROT_MOVE_LICENSE_NOT_ALLOWED As Short = -103S
  Public Const CPROT_DRIVE_DOES_NOT_READ_RELIABLY As Short = -107S
  Public Const CPROT_INSUFFICIENT_PERMISSIONS As Short = -108S
  Public Const CPROT_RAM_FAILURE As Short = -109S
  Public Const CPROT_REGISTER_TRIAL_ERROR As Short = -110S
  Public Const CPROT_TM_ERROR As Short = -111S
  Public Const CPROT_CHECK_REGISTRATION_ERROR As Short = -112S
  Public Const CPROT_TRANSMISSION_ERROR As Short = -113S
  Public Const CPROT_LICENSE_TABLE_ALTERED1 As Short = -114S
  Public Const CPROT_LICENSE_TABLE_ALTERED2 As Short = -115S
  Public Const CPROT_LICENSE_TABLE_ALTERED3 As Short = -116S
  Public Const CPROT_LICENSE_MUST_BE_REACTIVATED As Short = -117S

  'LICENSE_STATUS Constants
  Public Const CPROT_NEVER_AUTHORIZED As Short = 0S  'PRODUCT_NOT_AUTHORIZED
  ''' <summary>
  ''' Like CPROT_NEVER_AUTHORIZED above, these are status codes that AuditLicense writes into its
  ''' ByRef argument, not return codes; nAuditLicense maps each to a summary and status label, and
  ''' values 18 and 19, which have no constant, reach its Case Else.
  ''' </summary>
  Public Const CPROT_NOT_AUTHORIZED As Short = 1S 'LICENSE_DEACTIVATED
  Public Const CPROT_UNLIMITED_USAGE As Short = 2S 'PRODUCT_AUTHORIZED
  Public Const CPROT_LEASE_PERIOD_LIMITED As Short = 3S  'PRODUCT_LEASED
  Public Const CPROT_AUTHORIZED_USES_LIMITED As Short = 4S 'PRODUCT_LIMITED_USES
  Public Const CPROT_DEMO_DAYS_LIMITED As Short = 5S  'EVALUATION_DAY_COUNT
  Public Const CPROT_DEMO_USES_LIMITED As Short = 6S  'EVALUATION_USE_COUNT
  Public Const CPROT_DEMO_USES_DAYS_LIMITED As Short = 7S 'EVALUATION_DAY_COUNT_USES_LIMITED
  Public Const CPROT_LIMITED_NETWORK_LICENSES As Short = 8S 'PLU_AUTHORIZED
  Public Const CPROT_DEMO_DAYS_EXPIRED As Short = 9S 'DAY_DEMO_EXPIRED
  Public Const CPROT_DEMO_USES_EXPIRED As Short = 10S 'USE_DEMO_EXPIRED
  Public Const CPROT_LEASE_PERIOD_EXPIRED As Short = 11S  'PRODUCT_LEASE_EXPIRED
  Public Const CPROT_AUTHORIZED_USES_EXPIRED As Short = 12S
  Public Const CPROT_LEASE_USES_LIMITED As Short = 13S
  Public Const CPROT_LEASE_OR_USES_RETURNED_TO_SERVER As Short = 14S
  Public Const CPROT_DEMO_MINUTES_LIMITED As Short = 15S
  Public Const CPROT_DEMO_MINUTES_IN_USE As Short = 16S
  Public Const CPROT_DEMO_MINUTES_EXPIRED As Short = 17S
  Public Const CPROT_LICENSE_REMOVED As Short = 20S

  Public Const CPROT_RETURN_TRUE As String = "SUCCESS"
  Public Const CPROT_RETURN_FALSE As String = "FAIL"

  Private mConstantX As Integer = 0
  Private mConstantY As Integer = 0
  Private mConstantZ As Integer = 0
  Private mCustomerID As Integer = 0
  Private mProductID As Integer = 0

  ''' <summary>
  ''' Starts as "None" and is replaced by nAuditLicense with labels such as "Activated",
  ''' "Lease-Activated" or "Evaluation-Expired".
  ''' </summary>
  Private mLicenseStatus As String = "None"
  Private mLicenseSummary As String = ""
  ''' <summary>
  ''' Holds either the days left for a date-limited license, negative once past expiry, or the
  ''' remaining uses for a use-limited one. nAuditLicense fills it in both cases.
  ''' </summary>
  Private mLicensePeriod As Integer = 0
  Private mPeriodType As String = ""
  ''' <summary>
  ''' Set by callers through LicenseNumber, and overwritten with the key after a successful
  ''' nInternetActivate or nReturnLicense.
  ''' </summary>
  Private mLicenseNumber As String

  ''' <summary>
  ''' Filled by nInternetActivate before activation so that the registration URL can carry it.
  ''' </summary>
  Private mComputerID As String
  ''' <summary>
  ''' Filled only by nDisplayInstallationID.
  ''' </summary>
  Private mInstallationID As String
  ''' <summary>
  ''' Dotted form of the library version, such as "5.9.3", rewritten by every nReturnVersion call.
  ''' </summary>
  Private mVersion As String

  ''' <summary>
  ''' Zero or less makes activation and return go without a proxy. A value above zero passes
  ''' mProxyPort and this number to the library.
  ''' </summary>
  Private mPortNumber As Integer = 0
  ''' <summary>
  ''' Text handed to the library as its proxy argument when mPortNumber is above zero; ReadProxyFile
  ''' fills it from the part of the first line after the hyphen.
  ''' </summary>
  Private mProxyPort As String = ""
  ''' <summary>
  ''' Sent to the library through nEnterAuthenticationInformation, but only when it is non-empty and
  ''' a proxy port is set.
  ''' </summary>
  Private mProxyUsername As String = ""
  Private mProxyPassword As String = ""
  ''' <summary>
  ''' Changes only when the library reports a date whose year, month and day are all positive;
  ''' otherwise it keeps its previous value, which starts as the default Date.
  ''' </summary>
  Private mExpiryDate As Date
  ''' <summary>
  ''' Last value read by either nViewUses overload.
  ''' </summary>
  Private mUses As Integer
  ''' <summary>
  ''' Host used by every URL property until nGetHostName replaces it. That method clears it first,
  ''' so it stays empty if the call fails.
  ''' </summary>
  Private mHostName As String = "www.licensing-host.example"


	#Region "........Constants................"

	''' <summary>
	''' Both names are joined to mApplicationPath with a backslash, so every file routine here works
	''' in that one folder.
	''' </summary>
	Private Const PROXYFILE As String = "ProxySettings.txt"
	Private Const LICENSEFILE As String = "License.txt"

	#End Region


	#Region "........Custom..................."

  ''' <summary>
  ''' Entry points of the native library. If the DLL cannot be found, the first call raises
  ''' DllNotFoundException, which every wrapper catches and reports with CA_FILECHCK_MISSING.
  ''' StringBuilder arguments act as output buffers whose capacity, chosen by the wrapper, bounds
  ''' what the library may write back.
  ''' </summary>
  <DllImport("filechck.dll", EntryPoint:="AuditLicense")>
  Public Shared Function AuditLicense(ByRef parmValue As Integer) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="DisplayInstallationID")>
  Public Shared Function DisplayInstallationID(ByVal parmInstallationID As System.Text.StringBuilder) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="EnterAuthenticationInformation")>
  Public Shared Function EnterAuthenticationInformation(ByVal parmProxyUsername As System.Text.StringBuilder, ByVal parmProxyPassword As System.Text.StringBuilder) As Integer
  End Function

  ''' <summary>
  ''' Takes the license number and writes a code into the builder, which nExportLicense sizes at 250
  ''' characters.
  ''' </summary>
  <DllImport("filechck.dll", EntryPoint:="ExportLicense")>
  Public Shared Function ExportLicense(ByVal parmLicenseNumber As String, ByVal parmReturnCode As System.Text.StringBuilder) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="GetActivationMethod")>
  Public Shared Function GetActivationMethod() As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="GetComputerID")>
  Public Shared Function GetComputerID(ByVal parmComputerID As StringBuilder) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="GetHostName")>
  Public Shared Function GetHostName(ByVal parmHostName As StringBuilder) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="InstallLicense")>
  Public Shared Function InstallLicense(ByVal parmUnlockCode As String) As Integer
  End Function

  ''' <summary>
  ''' Takes the key, the proxy text builder (Nothing when no proxy is used) and the port number. It
  ''' returns 0 on success, or a negative code such as -73, which nInternetActivate treats as a
  ''' request for customer registration.
  ''' </summary>
  <DllImport("filechck.dll", EntryPoint:="InternetActivate")>
  Public Shared Function InternetActivate(ByVal parmLicenseCode As String, ByVal parmProxyPort As StringBuilder, ByVal parmPortNumber As Integer) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="RemoveLicense")>
  Public Shared Function RemoveLicense(ByVal parmRemovalCode As System.Text.StringBuilder) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="ReturnLicense")>
  Public Shared Function ReturnLicense(ByVal parmLicenseCode As String, ByVal parmProxyPort As StringBuilder, ByVal parmPortNumber As Integer) As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="ReturnVersion")>
  Public Shared Function ReturnVersion() As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="UsesLicenseCertificate")>
  Public Shared Function UsesLicenseCertificate() As Integer
  End Function

  ''' <summary>
  ''' Month, day and year come back through ByRef integers; callers treat any non-positive part as
  ''' no date.
  ''' </summary>
  <DllImport("filechck.dll", EntryPoint:="ViewExpirationDate")>
  Public Shared Function ViewExpirationDate(ByRef parmMonth As Integer, ByRef parmDay As Integer, ByRef parmYear As Integer) As Integer
  End Function

  ''' <summary>
  ''' Two overloads bind the same entry point with different signatures. nViewUses chooses between
  ''' them by the leading digit of the library version.
  ''' </summary>
  <DllImport("filechck.dll", EntryPoint:="ViewUses")>
  Public Shared Function ViewUses() As Integer
  End Function

  <DllImport("filechck.dll", EntryPoint:="ViewUses")>
  Public Shared Function ViewUses(ByRef parmUsesNum As Integer) As Integer
  End Function

	#End Region

	#Region "........Procedures................"

	Public ReadOnly Property ActivateURL() As String
		Get
      Return "http://" & mHostName
		End Get
	End Property

  ''' <summary>
  ''' Stays empty until nInternetActivate runs; calling nGetComputerID on its own does not set it.
  ''' </summary>
  Public ReadOnly Property ComputerID() As String
    Get
      Return mComputerID

    End Get
  End Property


  Public Property Constant_X() As Integer
    Get
      Return mConstantX

    End Get
    Set(ByVal Value As Integer)
      mConstantX = Value

    End Set
  End Property

  Public Property Constant_Y() As Integer
    Get
      Return mConstantY

    End Get
    Set(ByVal Value As Integer)
      mConstantY = Value

    End Set
  End Property

  Public Property Constant_Z() As Integer
    Get
      Return mConstantZ

    End Get
    Set(ByVal Value As Integer)
      mConstantZ = Value

    End Set
  End Property

  Public Property CustomerID() As Integer
    Get
      Return mCustomerID

    End Get
    Set(ByVal Value As Integer)
      mCustomerID = Value

    End Set
  End Property

	Public ReadOnly Property DeactivateURL() As String
		Get
      Return "http://" & mHostName & "/ECOSYSTEM/ActivationServer/tiactivate/deactivate.aspx"
		End Get
	End Property

	Public ReadOnly Property ExpiryDate() As Date
		Get
			Return mExpiryDate
		End Get
	End Property

	Public ReadOnly Property HostName() As String
		Get
			Return mHostName
		End Get
	End Property

  ''' <summary>
  ''' Set only by nDisplayInstallationID.
  ''' </summary>
  Public ReadOnly Property InstallationID() As String
    Get
      Return mInstallationID

    End Get
  End Property

  Public ReadOnly Property LicensePeriod() As Integer
    Get
      Return mLicensePeriod

    End Get
  End Property


  Public Property LicenseNumber() As String
    Get
      Return mLicenseNumber

    End Get
    Set(ByVal Value As String)
      mLicenseNumber = Value

    End Set
  End Property

  Public ReadOnly Property LicenseStatus() As String
    Get
      Return mLicenseStatus

    End Get
  End Property

  Public ReadOnly Property LicenseSummary() As String
    Get
      Return mLicenseSummary

    End Get
  End Property

  Public ReadOnly Property PeriodType() As String
    Get
      Return mPeriodType

    End Get
  End Property

  Public Property PortNumber() As Integer
    Get
      Return mPortNumber

    End Get
    Set(ByVal Value As Integer)
      mPortNumber = Value

    End Set
  End Property

  Public Property ProductID() As Integer
    Get
      Return mProductID

    End Get
    Set(ByVal Value As Integer)
      mProductID = Value

    End Set
  End Property

  Public Property ProxyPort() As String
    Get
      Return mProxyPort

    End Get
    Set(ByVal Value As String)
      mProxyPort = Value

    End Set
  End Property

  Public Property ProxyUsername() As String
    Get
      Return mProxyUsername

    End Get
    Set(ByVal Value As String)
      mProxyUsername = Value

    End Set
  End Property

  Public Property ProxyPassword() As String
    Get
      Return mProxyPassword

    End Get
    Set(ByVal Value As String)
      mProxyPassword = Value

    End Set
  End Property

	Public ReadOnly Property RegisterURL() As String
		Get
      ' nInternetActivate uses this as the base of the registration page it opens, with SiteID and
      ' serial query values appended.
      Return "http://" & mHostName & "/ECOSYSTEM/activationserver/tiactivate/checkreg.aspx"
		End Get
	End Property

	Public ReadOnly Property Uses() As Integer
		Get
			Return mUses
		End Get
	End Property


  Public ReadOnly Property Version() As String
    Get
      Return mVersion

    End Get
  End Property

  Public ReadOnly Property WebServiceURL() As String
    Get
      Return "http://" & mHostName & "/ECOSYSTEM/ControlActivation.asmx"

    End Get
  End Property


#End Region

#Region "........Functions................"

  ''' <summary>
  ''' Queries the library for the license state and turns it into LicenseSummary, LicenseStatus,
  ''' PeriodType, LicensePeriod and ExpiryDate. parmValue receives the raw status code, and the
  ''' return value is the library's result, except that wrong-computer and table errors come back as
  ''' -4. Any other negative result throws. For date-limited and use-limited licenses the method
  ''' goes on to call nViewExpirationDate or a nViewUses overload, and failures there also throw.
  ''' </summary>
  Public Function nAuditLicense(ByRef parmValue As Integer) As Integer
    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer = 0 'Defaulted Success Value to zero for readability
    Dim nMonth As Integer
    Dim nDay As Integer
    ' Declared Long because DateDiff returns Long; it is narrowed to Integer when stored in
    ' mLicensePeriod.
    Dim nDaysLeft As Long
    Dim dTemp As DateTime
    Dim dTempToday As DateTime
    Dim nYear As Integer
    Dim nVersion As Integer
    Dim sVersion As String
    Dim nCLErrMessage As String
    Dim nExpirationValue As Integer

		#Region "..........Using the Custom CLASS Library................"

		' The Catch blocks only record a message, and the Finally raises it as an
		' ApplicationException, so a missing DLL or any other exception never reaches the status
		' mapping below. Every native call in this class is guarded by the same Try/Finally shape.
		Try
			nReturnValue = AuditLicense(parmValue)
		Catch ex As System.DllNotFoundException
			sErrMessage = FormatError("AuditLicense", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
		Catch ex As Exception
			sErrMessage = FormatError("AuditLicense", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
		Finally
			If Not sErrMessage = "" Then
				Throw New ApplicationException(sErrMessage)
			End If
		End Try

		#End Region

    ' Cleared so the mapping below starts from empty instead of keeping the previous audit's text.
    mLicenseSummary = ""


		#Region "..........Processing Success Conditions................"

		' Codes -84 and -86 are folded into -4 so that they go through the status mapping with
		' parmValue instead of throwing.
		If nReturnValue = CPROT_WRONG_COMPUTER Then
			nReturnValue = CPROT_PRODUCT_NOT_AUTHORIZED
    End If

    If nReturnValue = CPROT_TABLE_ERROR Then
      nReturnValue = CPROT_PRODUCT_NOT_AUTHORIZED
    End If

    ' Any non-negative result, or -4, is treated as an answer to map. For example, a result of -4
    ' with parmValue 0 gives status "None", while a result of -24 skips the mapping and throws
    ' with the text for code -24.
    If (nReturnValue >= CPROT_OK) Or (nReturnValue = CPROT_PRODUCT_NOT_AUTHORIZED) Then

			' parmValue, not the return code, decides the labels. Several codes share a label: 0
			' and 1 both give "None", and 3 and 4 both give "Lease-Activated".
			Select Case parmValue
				Case CPROT_NEVER_AUTHORIZED
					mLicenseSummary = My.Settings.CA_Status_No_License
          mLicenseStatus = "None"

				Case CPROT_NOT_AUTHORIZED
					mLicenseSummary = My.Settings.CA_Status_No_License
          mLicenseStatus = "None"

				Case CPROT_UNLIMITED_USAGE
					mLicenseSummary = My.Settings.CA_Status_Unlimited_License
          mLicenseStatus = "Activated"

				Case CPROT_LEASE_PERIOD_LIMITED
					mLicenseSummary = My.Settings.CA_Status_Product_Leased
          mLicenseStatus = "Lease-Activated"

				Case CPROT_AUTHORIZED_USES_LIMITED
					mLicenseSummary = My.Settings.CA_Status_Product_Limited_Uses
          mLicenseStatus = "Lease-Activated"

				Case CPROT_DEMO_DAYS_LIMITED, CPROT_DEMO_USES_LIMITED, CPROT_DEMO_USES_DAYS_LIMITED
          mLicenseSummary = My.Settings.CA_Status_Evaluation_Mode
          mLicenseStatus = "Evaluation-Ok"

				Case CPROT_LIMITED_NETWORK_LICENSES
					mLicenseSummary = My.Settings.CA_Status_Server_License
          mLicenseStatus = "Activated"

				Case CPROT_DEMO_DAYS_EXPIRED, CPROT_DEMO_USES_EXPIRED
          mLicenseSummary = My.Settings.CA_Status_Evaluation_Expired
          mLicenseStatus = "Evaluation-Expired"

				Case CPROT_LEASE_PERIOD_EXPIRED
					mLicenseSummary = My.Settings.CA_Status_Lease_Expired
          mLicenseStatus = "Lease-Expired"

				Case CPROT_AUTHORIZED_USES_EXPIRED
					mLicenseSummary = My.Settings.CA_Status_Licensed_No_Uses_Left
          mLicenseStatus = "Lease-Expired"

				Case CPROT_LEASE_USES_LIMITED
					mLicenseSummary = My.Settings.CA_Status_Leased_Limited_Uses
          mLicenseStatus = "Lease - Activated"

				Case CPROT_LEASE_OR_USES_RETURNED_TO_SERVER
					mLicenseSummary = My.Settings.CA_Status_License_Returned
          mLicenseStatus = "Deactivated"

				Case CPROT_DEMO_MINUTES_LIMITED, CPROT_DEMO_MINUTES_IN_USE
          mLicenseSummary = My.Settings.CA_Status_Evaluation_Mode
          mLicenseStatus = "Evaluation-Ok"

				Case CPROT_DEMO_MINUTES_EXPIRED
          mLicenseSummary = My.Settings.CA_Status_Evaluation_Minutes
          mLicenseStatus = "Evaluation-Expired"

				Case CPROT_LICENSE_REMOVED
          mLicenseSummary = My.Settings.CA_Status_License_Removed
          mLicenseStatus = "Deactivated"

				' Status codes with no Case here, such as 18 or 19, end up as "Indeterminate"
				' instead of raising an error.
				Case Else
					mLicenseSummary = My.Settings.CA_Status_Indeterminate
          mLicenseStatus = "Indeterminate"

			End Select

		Else

			' Deal With Failure on audit
			If nReturnValue <> CPROT_OK Then
				' A negative code with no Case in nErrorMessage gives an empty lookup, so only the
				' generic "Execution Error" text is used, with the code in the second field.
				nCLErrMessage = nErrorMessage(nReturnValue)
				sErrMessage = nErrorMessage(nReturnValue)
				If nCLErrMessage = "" Then
					sErrMessage = FormatError("AuditLicense", nReturnValue, "Execution Error")
				Else
					sErrMessage = FormatError("AuditLicense", nReturnValue, "Execution Error - " & nCLErrMessage)
				End If
			End If

			If sErrMessage <> "" Then
				Throw New ApplicationException(sErrMessage)
			End If

		End If

		#End Region


		#Region "..........Report License Status.........................."

		' Only these four status codes carry an expiry date. PeriodType names the kind of limit:
		' "Lease" for 3 and 13, "Trial" for 5 and "Demo" for 7.
		If (parmValue = CPROT_LEASE_PERIOD_LIMITED Or parmValue = CPROT_DEMO_DAYS_LIMITED Or parmValue = CPROT_DEMO_USES_DAYS_LIMITED Or parmValue = CPROT_LEASE_USES_LIMITED) Then

			Select Case parmValue
				Case CPROT_LEASE_PERIOD_LIMITED
					mPeriodType = "Lease"
				Case CPROT_DEMO_DAYS_LIMITED
					mPeriodType = "Trial"
				Case CPROT_DEMO_USES_DAYS_LIMITED
					mPeriodType = "Demo"
        Case CPROT_LEASE_USES_LIMITED
          mPeriodType = "Lease"
			End Select

			' This call also sets mExpiryDate when the date is valid. It throws if the library
			' call fails, which ends the audit after the labels above have already been set.
			nExpirationValue = nViewExpirationDate(nMonth, nDay, nYear)

			' A zero part means no date was reported, and New DateTime would reject a zero month
			' or day. In that case the day count is skipped and LicensePeriod keeps its earlier
			' value.
			If (nYear > 0) AndAlso (nMonth > 0) AndAlso (nDay > 0) Then
				dTemp = New DateTime(nYear, nMonth, nDay)

				' Add one day to today's date as the user can use the application on the same day that
				' is agreed to for licensing purposes.  DAYS returned example: -1
				'So DaysLeft = -1 means a leased license has expired one day ago

				dTempToday = DateAdd(DateInterval.Day, 1, Today)

				' Capture Number of Days Left to use application
				nDaysLeft = DateDiff(DateInterval.Day, dTempToday, dTemp, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
        Select Case parmValue
          Case CPROT_DEMO_DAYS_LIMITED
          Case CPROT_DEMO_USES_DAYS_LIMITED
            mLicenseStatus = "Evaluation-Ok"
        End Select

        ' Traced through the code: an expiry date ten days from today, compared with tomorrow,
        ' gives 9; an expiry date equal to today gives -1.
        mLicensePeriod = CInt(nDaysLeft)
				mExpiryDate = dTemp
			End If
		End If

		' Use-limited licenses count uses rather than days, so the period comes from the uses
		' counter instead of a date.
		If parmValue = CPROT_DEMO_USES_LIMITED Or parmValue = CPROT_AUTHORIZED_USES_LIMITED Then
			mPeriodType = "Uses"
      mLicenseStatus = "Evaluation-Ok"
			nVersion = 0

			' A failed version read is recorded here but not thrown. nVersion stays 0, its leading
			' digit "0" matches neither case below, and mLicensePeriod is left as it was.
			Try
				nVersion = nReturnVersion()
			Catch ex As Exception
				sErrMessage = FormatError("AuditLicense", 0, "Execution Error - " & ex.Message)
			End Try

			' Only the leading digit of the version matters. A 4xx library uses the no-argument
			' ViewUses and a 5xx library uses the overload with counter 1; for example, 593 gives
			' "5".
			sVersion = nVersion.ToString.Substring(0, 1)

			Select Case sVersion
				Case "4"
					mLicensePeriod = nViewUses()
				Case "5"
					mLicensePeriod = nViewUses(1)
			End Select

		End If
		#End Region

		' Callers get the possibly folded result, so -4 can come back without an exception being
		' raised.
		Return nReturnValue

  End Function


  ''' <summary>
  ''' Hands proxy credentials to the library ahead of an activation that goes through a proxy.
  ''' nInternetActivate calls it only when a port is set and the username is non-empty. It returns 0
  ''' or throws.
  ''' </summary>
  Public Function nEnterAuthenticationInformation(ByVal pProxyUsername As String, ByVal pProxyPassword As String) As Integer

    Dim nReturnValue As Integer
		Dim sErrMessage As String = ""
    Dim nCLErrMessage As String
    Dim nVersion As Integer = 0

    nVersion = nReturnVersion()

    ' For library versions below 593, the method raises the message for code -59
    ' (CPROT_FUNCTION_NOT_ALLOWED) before any native call. The same gate guards nExportLicense,
    ' nGetActivationMethod, nGetHostName and nUsesLicenseCertificate.
    If nVersion < 593 Then
      sErrMessage = FormatError("EnterAuthenticationInformation", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
      Throw New ApplicationException(sErrMessage)
    End If

		' Each builder starts with the given text and a capacity of 100; longer text makes the
		' builder grow past that capacity.
		Dim sbProxyUsername As New StringBuilder(pProxyUsername, 100)
		Dim sbProxyPassword As New StringBuilder(pProxyPassword, 100)

		#Region "..........Using the Custom CLASS Library................"

		Try
			nReturnValue = EnterAuthenticationInformation(sbProxyUsername, sbProxyPassword)
		Catch ex As System.DllNotFoundException
			sErrMessage = FormatError("EnterAuthenticationInformation", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
		Catch ex As Exception
			sErrMessage = FormatError("EnterAuthenticationInformation", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
		Finally
			If Not sErrMessage = "" Then
				Throw New ApplicationException(sErrMessage)
			End If
		End Try

		#End Region

		' Any non-zero result counts as an error here, unlike nGetActivationMethod and
		' nUsesLicenseCertificate, which treat only negative results as errors.
		If nReturnValue <> CPROT_OK Then

			nCLErrMessage = nErrorMessage(nReturnValue)
			sErrMessage = nErrorMessage(nReturnValue)
			If nCLErrMessage = "" Then
					sErrMessage = FormatError("EnterAuthenticationInformation", nReturnValue, "Execution Error")
			Else
					sErrMessage = FormatError("EnterAuthenticationInformation", nReturnValue, "Execution Error - " & nCLErrMessage)
			End If
			Throw New ApplicationException(sErrMessage)

		End If

		Return nReturnValue

  End Function


  ''' <summary>
  ''' Asks the library for an export code for the given license number and passes it back through
  ''' pReturnCode. pReturnCode is left untouched whenever the method throws.
  ''' </summary>
  Public Function nExportLicense(ByVal pLicenseNumber As String, ByRef pReturnCode As String) As Integer

    Dim nReturnValue As Integer
    Dim sErrMessage As String = ""
    Dim nCLErrMessage As String
    Dim nVersion As Integer = 0

    nVersion = nReturnVersion()

    If nVersion < 593 Then
      sErrMessage = FormatError("ExportLicense", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
      Throw New ApplicationException(sErrMessage)
    End If

    Dim sLicenseNumber As String = pLicenseNumber
    ' Empty builder with room for 250 characters to receive the code.
    Dim sbReturnCode As New StringBuilder(250)

#Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = ExportLicense(sLicenseNumber, sbReturnCode)
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("ExportLicense", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("ExportLicense", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

#End Region

    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("ExportLicense", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("ExportLicense", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)

    End If

    pReturnCode = sbReturnCode.ToString

    Return nReturnValue

  End Function


  ''' <summary>
  ''' Returns the library's activation method value unchanged when it is zero or positive; only
  ''' negative values are treated as errors.
  ''' </summary>
  Public Function nGetActivationMethod() As Integer

    Dim nReturnValue As Integer
    Dim sErrMessage As String = ""
    Dim nCLErrMessage As String

    Dim nVersion As Integer = 0

    nReturnVersion()
    nVersion = nReturnVersion()

    If nVersion < 593 Then
      sErrMessage = FormatError("GetActivationMethod", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
      Throw New ApplicationException(sErrMessage)
    End If

#Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = GetActivationMethod()
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("GetActivationMethod", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("GetActivationMethod", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

#End Region

    If nReturnValue < 0 Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("GetActivationMethod", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("GetActivationMethod", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)

    End If

    Return nReturnValue

  End Function


	''' <summary>
	''' Reads the installation identifier, passes it back through parmInstallationID and caches it
	''' for the InstallationID property.
	''' </summary>
	Public Function nDisplayInstallationID(ByRef parmInstallationID As String) As Integer

    Dim sErrMessage As String = ""
		Dim nReturnValue As Integer
    Dim nCLErrMessage As String

		' Buffer with room for 100 characters.
		Dim sbInstallationID As New StringBuilder(100)

		#Region "..........Using the Custom CLASS Library................"

		Try
			nReturnValue = DisplayInstallationID(sbInstallationID)
		Catch ex As System.DllNotFoundException
			sErrMessage = FormatError("DisplayInstallationID", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
		Catch ex As Exception
			sErrMessage = FormatError("DisplayInstallationID", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
		Finally
			If Not sErrMessage = "" Then
				Throw New ApplicationException(sErrMessage)
			End If
		End Try

		#End Region

		' Cleared before the result check, so after a failed call a caller's variable passed ByRef
		' already holds "" when the exception reaches it.
		parmInstallationID = ""

    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("DisplayInstallationID", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("DisplayInstallationID", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)

    End If

    parmInstallationID = sbInstallationID.ToString
    mInstallationID = parmInstallationID
    Return nReturnValue

	End Function

  ''' <summary>
  ''' Follows the same steps as nDisplayInstallationID but caches nothing; nInternetActivate copies
  ''' the value into mComputerID itself.
  ''' </summary>
  Public Function nGetComputerID(ByRef parmComputerID As String) As Integer

    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer
    Dim nCLErrMessage As String

    Dim sbComputerID As New StringBuilder(100)

#Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = GetComputerID(sbComputerID)
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("GetComputerID", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("GetComputerID", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

#End Region

    parmComputerID = ""

    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("GetComputerID", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("GetComputerID", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)

    End If

    parmComputerID = sbComputerID.ToString
    Return nReturnValue

  End Function

	''' <summary>
	''' Replaces mHostName with the host the library reports, which every URL property then uses.
	''' </summary>
	Public Function nGetHostName() As Integer


		Dim nReturnValue As Integer
		Dim sErrMessage As String = ""
    Dim nCLErrMessage As String

		' Cleared first, so a failed version gate or library call leaves the host empty rather
		' than restoring the default.
		mHostName = ""

    Dim nVersion As Integer = 0

    nVersion = nReturnVersion()

    If nVersion < 593 Then
      sErrMessage = FormatError("GetHostName", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
      Throw New ApplicationException(sErrMessage)
    End If

    Dim sbHostName As New StringBuilder(100)

  #Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = GetHostName(sbHostName)
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("GetHostName", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("GetHostName", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

  #End Region

    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("GetHostName", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("GetHostName", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)

    End If

    mHostName = sbHostName.ToString
    Return nReturnValue

  End Function

  ''' <summary>
  ''' Installs a license from the given unlock code, returning 0 or throwing with the mapped
  ''' message.
  ''' </summary>
  Public Function nInstallLicense(ByVal pUnlockCode As String) As Integer

    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer
    Dim nCLErrMessage As String

    #Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = InstallLicense(pUnlockCode)
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("InstallLicense", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("InstallLicense", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
    End If
    End Try

#End Region

    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("InstallLicense", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("InstallLicense", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)

    End If

    Return nReturnValue

  End Function

  ''' <summary>
  ''' Activates the key online. It first reads the computer ID into mComputerID. It then calls
  ''' InternetActivate through the configured proxy when mPortNumber is above zero, sending
  ''' credentials first if a username is set. If the answer is that customer registration is
  ''' required, it opens the registration page and polls until the answer changes. On success the
  ''' key becomes mLicenseNumber, and any non-zero final result throws.
  ''' </summary>
  Public Function nInternetActivate(ByVal pKey As String) As Integer


    Dim sErrMessage As String = ""


#Region "..........Using the Custom CLASS Library................"

    Dim mExpectCustomerRegistration As Boolean = False
    Dim nReturnValue As Integer
    Dim nFunctionValue As Integer = 0
    Dim CLcomputerID As String = ""
    Dim nCLErrMessage As String

    Try
      ' A failure to read the computer ID stops activation before any network call; the inner
      ' message is carried into the new one.
      nFunctionValue = nGetComputerID(CLcomputerID)
    Catch ex As Exception
      sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & ex.Message)
      Throw New ApplicationException(sErrMessage)
    End Try

    mComputerID = CLcomputerID

    'DoEvents process to catch the form
    Application.DoEvents()

    'Preserve Original Transfer from Caller Code
    Dim ParmProductKeyTest = pKey
    ' The proxy fields are copied once, so the first attempt and every retry in the loop below use
    ' the same settings even if the properties change during DoEvents.
    Dim sbProxyPort As New StringBuilder(mProxyPort, 100)
    Dim ParmPortNumberTest = mPortNumber
    Dim ParmProxyUsernameTest = mProxyUsername
    Dim ParmProxyPasswordTest = mProxyPassword
    nReturnValue = 0
    Dim nCL As Integer = 0

    'DoEvents process to catch the form
    Application.DoEvents()

    Try
      ' With no port set, Nothing is passed in place of the proxy builder and no credentials are
      ' sent.
      If ParmPortNumberTest > 0 Then

        If Not (ParmProxyUsernameTest = "") Then
          Try
            ' A failure here is rethrown as an ApplicationException with its text already in
            ' sErrMessage; the outer ApplicationException Catch keeps that text, and the Finally
            ' raises it.
            nCL = nEnterAuthenticationInformation(ParmProxyUsernameTest, ParmProxyPasswordTest)
          Catch ex As Exception
            sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & ex.Message)
            Throw New ApplicationException(sErrMessage)
          End Try
        End If

        nReturnValue = InternetActivate(ParmProductKeyTest, sbProxyPort, ParmPortNumberTest)
      Else
        nReturnValue = InternetActivate(ParmProductKeyTest, Nothing, ParmPortNumberTest)
      End If

    Catch ex As System.DllNotFoundException

      sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

    Catch ex As ApplicationException
      ' sErrMessage already holds the text of the failed credential step.

    Catch ex As Exception
      ' Reached only by exceptions not caught above. If this handler came before the
      ' ApplicationException one, it would overwrite the credential message with the code -30
      ' text.
      sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

#End Region

    'DoEvents process to catch the form
    Application.DoEvents()

    ' Code -73 means the server wants the customer registered first. The page is opened with the
    ' computer ID and key as the SiteID and serial values, and the flag stops the "Before" setting
    ' below from opening the page a second time.
    If nReturnValue = CPROT_CUSTOMER_REGISTRATION_REQUIRED Then
      mExpectCustomerRegistration = True
      Try
        Process.Start(RegisterURL & "?SiteID=" & mComputerID & "&serial=" & ParmProductKeyTest)

      Catch ex As Exception
        sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & My.Settings.Text_Internet_Connection_Not_Present)
        Throw New ApplicationException(sErrMessage)

      End Try

      ' Polls every two seconds while DoEvents keeps the form responsive. The loop ends only when
      ' InternetActivate returns something other than -73, or when an exception such as a
      ' credential or DLL failure is raised.
      Do While nReturnValue = CPROT_CUSTOMER_REGISTRATION_REQUIRED

        'DoEvents process to catch the form
        Application.DoEvents()

        Thread.Sleep(2000)  'Delay of 2 seconds to slow down the processor

        Try
          If ParmPortNumberTest > 0 Then

            If Not (ParmProxyUsernameTest = "") Then
              Try
                nCL = nEnterAuthenticationInformation(ParmProxyUsernameTest, ParmProxyPasswordTest)
              Catch ex As Exception
                sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & ex.Message)
                Throw New ApplicationException(sErrMessage)
              End Try
            End If

            nReturnValue = InternetActivate(ParmProductKeyTest, sbProxyPort, ParmPortNumberTest)
          Else
            nReturnValue = InternetActivate(ParmProductKeyTest, Nothing, ParmPortNumberTest)
          End If

        Catch ex As System.DllNotFoundException
          sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch ex As ApplicationException
          ' sErrMessage already holds the text of the failed credential step.

        Catch ex As Exception
          sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
          If Not sErrMessage = "" Then
            Throw New ApplicationException(sErrMessage)
          End If
        End Try


      Loop

    End If

    'DoEvents process to catch the form
    Application.DoEvents()

    ' On success the key is remembered. If the Application_Force_Registration setting is "Before"
    ' and the registration page was not already opened, it is opened now.
    If nReturnValue = CPROT_OK Then
      mLicenseNumber = pKey

      If mExpectCustomerRegistration = False And My.Settings.Application_Force_Registration = "Before" Then
        Try
          Process.Start(RegisterURL & "?SiteID=" & mComputerID & "&serial=" & ParmProductKeyTest)

        Catch
          sErrMessage = FormatError("InternetActivate", 0, "Execution Error - " & My.Settings.Text_Internet_Connection_Not_Present)
          Throw New ApplicationException(sErrMessage)

        End Try

      End If

    End If

    ' Reached with any non-zero result, which by this point cannot be -73 because the loop above
    ' has run until the answer changed.
    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("InternetActivate", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("InternetActivate", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)
    End If

    Return nReturnValue

  End Function


  ''' <summary>
  ''' Calls the library's RemoveLicense and passes the removal code back through pRemovalCode. The
  ''' buffer allows 20 characters, and the code is copied out only after a zero result.
  ''' </summary>
  Public Function nRemoveLicense(ByRef pRemovalCode As String) As Integer

    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer
    Dim nCLErrMessage As String

    Dim sbRemovalCode As New StringBuilder(20)

#Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = RemoveLicense(sbRemovalCode)
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("RemoveLicense", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("RemoveLicense", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

#End Region

    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("RemoveLicense", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("RemoveLicense", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)
    End If

    pRemovalCode = sbRemovalCode.ToString
    Return nReturnValue

  End Function

	''' <summary>
	''' Calls the library's ReturnLicense for the key, using the same proxy rule as
	''' nInternetActivate but without sending credentials or handling registration. Any non-zero
	''' result throws.
	''' </summary>
	Public Function nReturnLicense(ByVal pKey As String) As Integer

		'Define Variables
		Dim sErrMessage As String = ""
		Dim nReturnValue As Integer
    Dim nCLErrMessage As String

		'DoEvents process to catch the form
		Application.DoEvents()

		'Transfer Parameters Using Original Parameter Names
		Dim ParmProductKeyTest = pKey
		Dim sbProxyPort As New StringBuilder(mProxyPort, 100)
		Dim ParmPortNumberTest = mPortNumber

		'DoEvents process to catch the form
    Application.DoEvents()

    Try
      If ParmPortNumberTest > 0 Then
        nReturnValue = ReturnLicense(ParmProductKeyTest, sbProxyPort, ParmPortNumberTest)
      Else
        nReturnValue = ReturnLicense(ParmProductKeyTest, Nothing, ParmPortNumberTest)
      End If
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("ReturnLicense", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("ReturnLicense", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

    'DoEvents process to catch the form
    Application.DoEvents()

		If nReturnValue <> CPROT_OK Then

			nCLErrMessage = nErrorMessage(nReturnValue)
			sErrMessage = nErrorMessage(nReturnValue)
			If nCLErrMessage = "" Then
				sErrMessage = FormatError("ReturnLicense", nReturnValue, "Execution Error")
			Else
				sErrMessage = FormatError("ReturnLicense", nReturnValue, "Execution Error - " & nCLErrMessage)
			End If
			Throw New ApplicationException(sErrMessage)

		End If

    ' Stored only after a zero result, so a failed return leaves mLicenseNumber as it was.
    mLicenseNumber = ParmProductKeyTest

    Return nReturnValue

  End Function


#Region "..Utilities..."

  ''' <summary>
  ''' Reads the library version number, stores its dotted form in mVersion and returns the raw
  ''' number, which the version gates compare against 593.
  ''' </summary>
  Public Function nReturnVersion() As Integer

    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer
    Dim sReturnValue As String

#Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = ReturnVersion()
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("ReturnVersion", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("ReturnVersion", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

#End Region

    sReturnValue = nReturnValue.ToString
    ' Takes the first three digits one at a time: 593 becomes "5.9.3", and 4123 becomes "4.1.2".
    mVersion = sReturnValue.Substring(0, 1) & "." & sReturnValue.Substring(1, 1) & "." & sReturnValue.Substring(2, 1)

    Return nReturnValue

  End Function

  ''' <summary>
  ''' Returns the library's answer unchanged when it is zero or positive; negative values throw with
  ''' the mapped message.
  ''' </summary>
  Public Function nUsesLicenseCertificate() As Integer

    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer
    Dim nCLErrMessage As String
    Dim nVersion As Integer = 0

    nVersion = nReturnVersion()

    If nVersion < 593 Then
      sErrMessage = FormatError("UsesLicenseCertificate", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
      Throw New ApplicationException(sErrMessage)
    End If

#Region "..........Using the Custom CLASS Library................"

    Try
      nReturnValue = UsesLicenseCertificate()
    Catch ex As System.DllNotFoundException
      sErrMessage = FormatError("UsesLicenseCertificate", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
    Catch ex As Exception
      sErrMessage = FormatError("UsesLicenseCertificate", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
    Finally
      If Not sErrMessage = "" Then
        Throw New ApplicationException(sErrMessage)
      End If
    End Try

#End Region

    If nReturnValue < 0 Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("UsesLicenseCertificate", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("UsesLicenseCertificate", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)
    End If

    Return nReturnValue

  End Function

  ''' <summary>
  ''' Reads into locals first, so the ByRef arguments are written only after the call succeeds. If
  ''' the call throws, the caller's month, day and year keep their previous values.
  ''' </summary>
  Public Function nViewExpirationDate(ByRef parmMonth As Integer, ByRef parmDay As Integer, ByRef parmYear As Integer) As Integer

    Dim sErrMessage As String = ""
		Dim nReturnValue As Integer
		Dim nMonth As Integer
		Dim nDay As Integer
		Dim nYear As Integer
    Dim nCLErrMessage As String

    #Region "..........Using the Custom CLASS Library................"

		Try
			nReturnValue = ViewExpirationDate(nMonth, nDay, nYear)
		Catch ex As System.DllNotFoundException
			sErrMessage = FormatError("ViewExpirationDate", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
		Catch ex As Exception
			sErrMessage = FormatError("ViewExpirationDate", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
		Finally
			If Not sErrMessage = "" Then
				Throw New ApplicationException(sErrMessage)
			End If
		End Try

		#End Region

    If nReturnValue <> CPROT_OK Then

      nCLErrMessage = nErrorMessage(nReturnValue)
      sErrMessage = nErrorMessage(nReturnValue)
      If nCLErrMessage = "" Then
        sErrMessage = FormatError("ViewExpirationDate", nReturnValue, "Execution Error")
      Else
        sErrMessage = FormatError("ViewExpirationDate", nReturnValue, "Execution Error - " & nCLErrMessage)
      End If
      Throw New ApplicationException(sErrMessage)

    End If


		' mExpiryDate changes only when all three parts are positive, while zeros are still copied
		' out to the caller as they are.
		If nYear > 0 AndAlso nMonth > 0 AndAlso nDay > 0 Then
			Dim dDate As Date = New DateTime(nYear, nMonth, nDay)
			mExpiryDate = dDate
		End If

		parmMonth = nMonth
		parmDay = nDay
		parmYear = nYear

		Return nReturnValue

  End Function

  ''' <summary>
  ''' For 4xx libraries, reads the uses count through the no-argument entry point, stores it in
  ''' mUses and returns it without checking its sign.
  ''' </summary>
  Public Function nViewUses() As Integer

    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer
    Dim nVersion As Integer = 0

    ' A failed version read leaves nVersion at 0, whose digit "0" fails the check below, so the
    ' caller sees the -59 message instead of the version error.
    Try
      nVersion = nReturnVersion()
    Catch ex As Exception
      sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & ex.Message)
    End Try

    If nVersion.ToString.Substring(0, 1) <> "4" Then
      sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
      Throw New ApplicationException(sErrMessage)
    End If

    #Region "..........Using the Custom CLASS Library................"

			Try
        nReturnValue = ViewUses()
        mUses = nReturnValue
			Catch ex As System.DllNotFoundException
				sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
			Catch ex As Exception
				sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
			Finally
				If Not sErrMessage = "" Then
					Throw New ApplicationException(sErrMessage)
				End If
			End Try

    #End Region

    Return nReturnValue

  End Function

  ''' <summary>
  ''' For 5xx libraries, works like the overload above but passes pUseCounter to the library;
  ''' nAuditLicense passes 1.
  ''' </summary>
  Public Function nViewUses(ByVal pUseCounter As Integer) As Integer

    Dim sErrMessage As String = ""
    Dim nReturnValue As Integer
    Dim nVersion As Integer = 0

    Try
      nVersion = nReturnVersion()
    Catch ex As Exception
      sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & ex.Message)
    End Try

    If nVersion.ToString.Substring(0, 1) <> "5" Then
      sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
      Throw New ApplicationException(sErrMessage)
    End If

    Dim nUseCounter As Integer = pUseCounter

    #Region "..........Using the Custom CLASS Library................"

			Try
        nReturnValue = ViewUses(nUseCounter)
        mUses = nReturnValue
			Catch ex As System.DllNotFoundException
				sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)
			Catch ex As Exception
				sErrMessage = FormatError("ViewUses", 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)
			Finally
				If Not sErrMessage = "" Then
					Throw New ApplicationException(sErrMessage)
				End If
			End Try

    #End Region

    Return nReturnValue

  End Function


#End Region


#Region "....................Support Routines."

  ''' <summary>
  ''' Reverses Encrypt: the Base64 text is decrypted with the same provider and key that Encrypt
  ''' builds, giving back plain text. ReadProxyFile uses it on the credential line.
  ''' </summary>
  Public Function Decrypt(ByVal Value As String) As String
    Dim S As Symmetric = New Symmetric(Symmetric.Provider.Rijndael, True)
    Dim SecretKey As Data = New Data("ENCRYPTION-KEY-PLACEHOLDER")
    Dim EncryptedData As Data = New Data

    ' Assign encrypted data by reading Base64 encoded string
    EncryptedData.Base64 = Value

    ' Decrypt data
    Dim DecryptedData As Data = S.Decrypt(EncryptedData, SecretKey)

    Return DecryptedData.ToString  'ToString returns the default Text format

  End Function

#End Region

  ''' <summary>
  ''' Returns True both when the file was deleted and when there was no file; it returns False only
  ''' if the delete raised an exception.
  ''' </summary>
  Public Function DeleteProxyFile() As Boolean

    Dim bAns As Boolean = False

    Try
      If File.Exists(mApplicationPath & "\" & PROXYFILE) Then
        File.Delete(mApplicationPath & "\" & PROXYFILE)

      End If

    Catch ex As Exception

      Return bAns

    End Try

    bAns = True

    Return bAns

  End Function

  ''' <summary>
  ''' Returns True both when the license file was deleted and when there was none, and False only if
  ''' the delete raised an exception.
  ''' </summary>
  Public Function DeleteLicenseFile() As Boolean

    Dim bAns As Boolean = False

    Try
      If File.Exists(mApplicationPath & "\" & LICENSEFILE) Then
        File.Delete(mApplicationPath & "\" & LICENSEFILE)

      End If

    Catch ex As Exception

      Return bAns

    End Try

    bAns = True

    Return bAns

  End Function

  ''' <summary>
  ''' Produces Base64 text using the same provider and key that Decrypt builds, so the credential
  ''' line written by SaveProxyFile can be read back by ReadProxyFile.
  ''' </summary>
  Public Function Encrypt(ByVal Value As String) As String
    Dim S As Symmetric = New Symmetric(Symmetric.Provider.Rijndael, True)
    Dim SecretKey As Data = New Data("ENCRYPTION-KEY-PLACEHOLDER")
    Dim UnencryptedData As Data = New Data(Value)
    ' Encrypt data
    Dim EncryptedData As Data = S.Encrypt(UnencryptedData, SecretKey)

    ' Present encrypted data by reading back Base64 encoded string
    Encrypt = EncryptedData.ToBase64

  End Function


  ''' <summary>
  ''' Builds the text of every ApplicationException in this class as four colon-separated fields:
  ''' the section padded to 50, the code padded to 5, the word "Error" and the trimmed message. For
  ''' example, ("GetHostName", -24, "Execution Error") gives "GetHostName" plus 39 spaces, then
  ''' ":-24  :Error:Execution Error". PadRight never shortens a value that is already longer than
  ''' the pad width.
  ''' </summary>
  Public Function FormatError(ByVal pErrorSection As String, ByVal pErrorCode As Integer, ByVal pErrorMessage As String) As String

    Dim sErrorCode As String
    Dim sErrorMessage As String
    Dim sSectionError As String
    Dim sDelimiter As String = ":"

    pErrorSection = pErrorSection.Trim
    pErrorSection = pErrorSection.PadRight(50)

    sErrorCode = pErrorCode.ToString
    sErrorCode = sErrorCode.PadRight(5)

    sSectionError = "Error"
    sErrorMessage = pErrorMessage.Trim

    Return pErrorSection & sDelimiter & sErrorCode & sDelimiter & sSectionError & sDelimiter & sErrorMessage

  End Function

  ''' <summary>
  ''' Uses the same padded, colon-separated layout as FormatError, with a caller-supplied parameter
  ''' in the third field instead of the word "Error".
  ''' </summary>
  Public Function FormatCLResult(ByVal pReturnSection As String, ByVal pReturnCode As Integer, ByVal pReturnParameter As String, ByVal pReturnMessage As String) As String

    Dim sReturnCode As String
    Dim sReturnParameter As String
    Dim sReturnMessage As String
    Dim sDelimiter As String = ":"

    pReturnSection = pReturnSection.Trim
    pReturnSection = pReturnSection.PadRight(50)

    sReturnCode = pReturnCode.ToString
    sReturnCode = sReturnCode.PadRight(5)

    sReturnParameter = pReturnParameter.Trim
    sReturnMessage = pReturnMessage.Trim

    Return pReturnSection & sDelimiter & sReturnCode & sDelimiter & sReturnParameter & sDelimiter & sReturnMessage

  End Function

  ''' <summary>
  ''' Reads only the first line into parmLicenseNumber. An empty file still returns True, with
  ''' Nothing in the argument, while a file that cannot be opened returns False.
  ''' </summary>
  Public Function ReadLicenseFile(ByRef parmLicenseNumber As String) As Boolean

    Dim bAns As Boolean = False

    Try

      Dim fs As New FileStream(mApplicationPath & "\" & LICENSEFILE, FileMode.Open, FileAccess.Read)
      Dim sr As New StreamReader(fs)

      parmLicenseNumber = sr.ReadLine
      sr.Close()

    Catch ex As Exception

      Return bAns

    End Try

    bAns = True

    Return bAns

  End Function

  ''' <summary>
  ''' Uses the proxy reported by modVar when both its name and its port are something other than
  ''' "Not Specified". If either one is unspecified, the method returns True without touching the
  ''' arguments. A port that CInt cannot convert clears both arguments and returns False.
  ''' </summary>
  Public Function GetExistingProxy(ByRef pProxyPort As String, ByRef pPortNumber As Integer) As Boolean

    Try

      Dim ProxyServerName As String = modVar.GetProxyServerName()
      Dim ProxyServerPort As String = modVar.GetProxyServerPort()

      If Not ProxyServerName = "Not Specified" And Not ProxyServerPort = "Not Specified" Then
        pProxyPort = ProxyServerName
        pPortNumber = CInt(ProxyServerPort)

      End If

    Catch ex As Exception
      pProxyPort = ""
      pPortNumber = 0
      Return False

    End Try


    Return True

  End Function

  ''' <summary>
  ''' Parses the file written by SaveProxyFile: the first line holds the port and proxy text, and an
  ''' optional second line holds the encrypted credentials. If the file cannot be opened or read,
  ''' the result of GetExistingProxy is returned instead.
  ''' </summary>
  Public Function ReadProxyFile(ByRef pProxyPort As String, ByRef pPortNumber As Integer, ByRef pProxyUsername As String, ByRef pProxyPassword As String) As Boolean

    Dim sInput(1) As String
    Dim sTemp As String
    Dim nCounter As Integer = 0
    Dim nDelimiter As Integer
    Dim bAns As Boolean = False

    Try
      Dim fs As New FileStream(mApplicationPath & "\" & PROXYFILE, FileMode.Open, FileAccess.Read)
      Using sr As New StreamReader(fs)

        Do While sr.Peek >= 0
          ' The array has only two slots, so a third line would index past it, raise inside this
          ' Try and send the routine to the GetExistingProxy fallback.
          sInput(nCounter) = sr.ReadLine()
          nCounter += 1
        Loop

      End Using

    Catch ex As Exception

      bAns = GetExistingProxy(pProxyPort, pPortNumber)
      Return bAns

    End Try

    'Assume 0-1 position indicates no delimiter and intialize value for first block indicator
    nDelimiter = 0

    Try
      ' Splits at the first hyphen: "8080-proxyhost" gives port 8080 and proxy text "proxyhost". A
      ' line with no hyphen makes IndexOf return -1, so Substring throws and the method returns
      ' False. An empty file leaves sInput(0) as Nothing, which also ends in that Catch.
      nDelimiter = sInput(0).IndexOf("-")
      pPortNumber = CInt(sInput(0).Substring(0, nDelimiter))
      pProxyPort = sInput(0).Substring(nDelimiter + 1, sInput(0).Length - nDelimiter - 1)

    Catch ex As Exception

      Return bAns

    End Try

    ' The credential line is optional: SaveProxyFile writes none without a username.
    If sInput(1) = "" Then
      ' When the file had only one line, sInput(1) is still Nothing, and VB's = treats Nothing as
      ' equal to "". In that case the method returns True and leaves the username and password as
      ' the caller passed them.
      Return True
    End If

    Try
      sTemp = Decrypt(sInput(1))
      ' Splits at the first colon, so a username cannot contain one but a password can:
      ' "user:pa:ss" gives "user" and "pa:ss".
      nDelimiter = sTemp.IndexOf(":")
      pProxyUsername = sTemp.Substring(0, nDelimiter)
      pProxyPassword = sTemp.Substring(nDelimiter + 1, sTemp.Length - nDelimiter - 1)

    Catch ex As Exception

      Return bAns

    End Try

    bAns = True

    Return bAns

  End Function
  ''' <summary>
  ''' Inserts parmDelimiter between blocks of parmBlockLength characters, the display counterpart of
  ''' RemoveDelimiters. An empty string gives nMaxLoops of -1, so the loop never runs and "" is
  ''' returned.
  ''' </summary>
  Public Function ReformatString(ByVal parmString As String, ByVal parmBlockLength As Short, ByVal parmDelimiter As Char) As String

    Dim sBuilder As String = ""
    Dim nCounter As Integer = 0
    Dim nEndPositionMultiplier As Integer = 0
    Dim nMaxLoops As Integer = 0

    ' A length that is not a multiple of the block length ends in a shorter block: 10 characters in
    ' blocks of 4 give "ABCD-EFGH-IJ".
    nMaxLoops = CInt(Math.Ceiling(parmString.Length / parmBlockLength)) - 1

    For nCounter = 0 To nMaxLoops
      nEndPositionMultiplier = nCounter * parmBlockLength
      ' Math.Min trims the final block to whatever is left, so Substring never reads past the end
      ' of the string.
      sBuilder = sBuilder & parmString.Substring(nEndPositionMultiplier, Math.Min(parmBlockLength, parmString.Length - nEndPositionMultiplier))
      If Not nCounter = nMaxLoops Then
        sBuilder = sBuilder & parmDelimiter
      End If
    Next

    Return sBuilder

  End Function

  ''' <summary>
  ''' Strips spaces, slashes and hyphens, so "ABCD-EFGH IJ/KL" becomes "ABCDEFGHIJKL", which undoes
  ''' what ReformatString adds.
  ''' </summary>
  Public Function RemoveDelimiters(ByVal pCode As String) As String

    Dim sTemp As String = pCode

    sTemp = sTemp.Replace(" ", "")
    sTemp = sTemp.Replace("/", "")
    sTemp = sTemp.Replace("-", "")

    Return sTemp

  End Function

  ''' <summary>
  ''' Writes the file that ReadProxyFile parses: the port, a hyphen and the proxy text on the first
  ''' line, then the encrypted "username:password" only when a username is given. FileMode.Create
  ''' replaces any earlier file, so saving without a username also drops any stored credentials.
  ''' Returns False if the write raised an exception.
  ''' </summary>
  Public Function SaveProxyFile(ByVal pProxyPort As String, ByVal pPortNumber As Integer, ByVal pProxyUsername As String, ByVal pProxyPassword As String) As Boolean

    Dim sInput(1) As String
    Dim nCounter As Integer = 0
    Dim bAns As Boolean

    sInput(0) = pPortNumber.ToString & "-" & pProxyPort
    If Not pProxyUsername = "" Then
      sInput(1) = Encrypt(pProxyUsername.ToString & ":" & pProxyPassword.ToString)
    End If

    Try

      Dim fs As New FileStream(mApplicationPath & "\" & PROXYFILE, FileMode.Create, FileAccess.Write)
      Dim sw As New StreamWriter(fs)
      Dim sTemp As String = ""

      For nCounter = 0 To 1
        sTemp = sInput(nCounter)
        ' Empty slots are skipped, which is how the credential line is left out entirely rather
        ' than written as a blank line.
        If Not sTemp = "" Then
          sw.WriteLine(sTemp)
        End If
      Next

      sw.Close()

    Catch ex As Exception
      Return bAns

    End Try

    bAns = True

    Return bAns

  End Function

  ''' <summary>
  ''' Replaces the license file with the single line given, which ReadLicenseFile reads back.
  ''' </summary>
  Public Function WriteLicenseFile(ByVal parmLicenseNumber As String) As Boolean

    Dim bAns As Boolean = False

    Try

      Dim fs As New FileStream(mApplicationPath & "\" & LICENSEFILE, FileMode.Create, FileAccess.Write)
      Dim sw As New StreamWriter(fs)

      sw.WriteLine(parmLicenseNumber)
      sw.Close()
      bAns = True

    Catch ex As Exception
      Return bAns

    End Try

    bAns = True

    Return bAns

  End Function

  Public Event FlagError(ByVal ErrMessage As String)

  ''' <summary>
  ''' Maps a native code to its message text from My.Settings. Codes with no Case, such as -42 or
  ''' any positive value, return "", which every caller treats as the cue to use the generic
  ''' "Execution Error" text instead.
  ''' </summary>
  Public Function nErrorMessage(ByVal pErrorNumber As Integer) As String

    Dim sErrMessage As String

    Select Case pErrorNumber

      Case -1 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_1

      Case -2 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_2

      Case -3 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_3

      Case -4 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_4

      Case -5 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_5

      Case -6 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_6

      Case -7 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_7

      Case -8 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_8

      Case -9 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_9

      Case -10 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_10

      Case -11 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_11

      Case -12 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_12

      Case -13 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_13

      Case -14 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_14

      Case -15 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_15

      Case -16 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_16

      Case -17 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_17

      Case -18 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_18

      Case -19 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_19

      Case -20 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_20

      Case -21 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_21

      Case -22 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_22

      Case -23 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_23

      Case -24 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_24

      Case -25 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_25

      Case -26 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_26

      Case -27 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_27

      Case -28 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_28

      Case -29 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_29

      Case -30 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_30

      Case -31 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_31

      Case -32 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_32

      Case -33 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_33

      Case -34 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_34

      Case -35 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_35

      Case -36 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_36

      Case -37 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_37

      Case -38 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_38

      Case -39 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_39

      Case -40 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_40

      Case -41 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_41

      Case -53 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_53

      Case -54 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_54

      Case -55 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_55

      Case -56 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_56

      Case -59 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_59

      Case -63 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_63

      Case -64 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_64

      Case -65 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_65

      Case -68 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_68

      Case -69 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_69

      Case -70 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_70

      Case -71 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_71

      Case -72 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_72

      Case -73 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_73

      Case -74 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_74

      Case -75 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_75

      Case -76 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_76

      Case -77 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_77

      Case -78 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_78

      Case -79 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_79

      Case -80 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_80

      Case -81 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_81

      Case -82 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_82

      Case -83 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_83

      Case -84 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_84

      Case -85 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_85

      Case -86 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_86

      Case -87 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_87

      Case -88 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_88

      Case -89 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_89

      Case -98 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_98

      Case -99 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_99

      Case -100 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_100

      Case -101 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_101

      Case -102 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_102

      Case -103 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_103

      Case -107 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_107

      Case -108 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_108

      Case -109 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_109

      Case -110 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_110

      Case -111 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_111

      Case -112 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_112

      Case -113 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_113

      Case -114 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_114

      Case -115 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_115

      Case -116 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_116

      Case -117 : sErrMessage = My.Settings.CA_CPROT_ERROR_RETURN_CODE_117

      Case Else : sErrMessage = ""

    End Select

    Return sErrMessage

  End Function

#End Region

End Class
