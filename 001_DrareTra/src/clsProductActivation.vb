''' <summary>
''' Wraps the exports of filechck.dll. Each n-prefixed wrapper turns a load failure, any other
''' exception, or a bad return code into an ApplicationException whose text comes from FormatError,
''' so callers handle one exception type. Module fields cache the last values read so the read-only
''' properties can report them between calls. Proxy and licence settings are kept in two text files
''' under mApplicationPath.
''' </summary>
Public Class clsProductActivation


    ' This source code contains all of the available functions in the Activation Control
    ' All return codes are defined in the SDK manual.  Both near complete and full code
    ' in the Visual Basic programming language are available for the activation control,
    ' and will work exactly the same in C, C++, C#, VB, Delphi, Visual Fox Pro and other Active-X
    ' compatible languages.
    '
    ' This basic code includes error checking code to allow you to more fully understand all
    ' of the potential error conditions for each function call.
    '
    ' This code should only give you an idea of how to call each function.
    '
    ' We strongly recommend that you send back the actual error message returned by each function
    ' call, to allow you to better diagnose end-user problems.



    '     These module level values are from the three random numbers generated when
    '     you have activation enabled, that are specific for your company
    Private mConstantX As Int32 = 0
    Private mConstantY As Int32 = 0
    Private mConstantZ As Int32 = 0
    '     The Customer ID is 5 digits long and is not as unique as the three constants
    '     that are generated automatically with the activation control, but
    '     if the combination of three constants and a similar CustomerID and ProductID
    '     numbers produce a license number that can be used with any activation control, you
    '     know that you have an invalid combination and have to generate a new set of
    '     random numbers from the activation vendor.
    Private mCustomerID As Int32 = 0
    '     The product ID is also five digits long and for software development, it
    '     is strongly recommended that this number be different for each of your
    '     products. This allows the original version number to be changed in
    '     the product to test whether a license can be made for the new product
    '     without affecting the original product while the new product is still
    '     under development.
    Private mProductID As Int32 = 0


    '     These are private variables that are used locally to store Activation
    '     values between method calls.  Their values are also available via Public Readonly
    '     properties
    Private mLicenseStatus As String = "None"
    Private mLicenseSummary As String = ""
    Private mLicensePeriod As Int32 = 0
    Private mPeriodType As String = ""
    Private mLicenseNumber As String
    Private mComputerID As String
    Private mInstallationID As String
    Private mVersion As String
    Private mPortNumber As Int32 = 0
    Private mProxyPort As String = ""
    Private mProxyUsername As String = ""
    Private mProxyPassword As String = ""
    Private mExpiryDate As Date
    Private mUses As Int32
    ''' <summary>
    ''' Starting host for the URL properties; nGetHostName replaces it with the library's value.
    ''' </summary>
    Private mHostName As String = "www.internetactivation.com"

    ''' <summary>
    ''' Both files live under mApplicationPath.
    ''' </summary>
    Private Const PROXYFILE As String = "ProxySettings.txt"
    Private Const LICENSEFILE As String = "License.txt"

    Public Event FlagError(ByVal ErrMessage As String)

    ' ==========================================================
    ' ==========================================================
    ' BEGIN VB.NET SECTION IMPORT DLLS FUNCTIONS 
    ' ==========================================================
    ' ==========================================================

    Public Declare Function AuditLicense Lib "filechck.dll" (ByRef parmValue As Int32) As Int32
    Public Declare Function DisplayInstallationID Lib "filechck.dll" (ByVal parmInstallationID As System.Text.StringBuilder) As Int32
    Public Declare Function EnterAuthenticationInformation Lib "filechck.dll" (ByVal parmProxyUsername As System.Text.StringBuilder, ByVal parmProxyPassword As System.Text.StringBuilder) As Int32
    Public Declare Function ExportLicense Lib "filechck.dll" (ByVal parmLicenseNumber As String, ByVal parmReturnCode As System.Text.StringBuilder) As Int32
    Public Declare Function GetActivationMethod Lib "filechck.dll" () As Int32
    Public Declare Function GetComputerID Lib "filechck.dll" (ByVal parmComputerID As System.Text.StringBuilder) As Int32
    Public Declare Function GetHostName Lib "filechck.dll" (ByVal parmHostName As System.Text.StringBuilder) As Int32
    Public Declare Function InstallLicense Lib "filechck.dll" (ByVal parmUnlockCode As String) As Int32
    Public Declare Function InternetActivate Lib "filechck.dll" (ByVal parmLicenseCode As String, ByVal parmProxyPort As System.Text.StringBuilder, ByVal parmPortNumber As Int32) As Int32
    Public Declare Function RemoveLicense Lib "filechck.dll" (ByVal parmRemovalCode As System.Text.StringBuilder) As Int32
    Public Declare Function ReturnLicense Lib "filechck.dll" (ByVal parmLicenseCode As String, ByVal parmProxyPort As System.Text.StringBuilder, ByVal parmPortNumber As Int32) As Int32
    Public Declare Function ReturnVersion Lib "filechck.dll" () As Int32
    Public Declare Function UsesLicenseCertificate Lib "filechck.dll" () As Int32
    Public Declare Function ViewExpirationDate Lib "filechck.dll" (ByRef parmMonth As Int32, ByRef parmDay As Int32, ByRef parmYear As Int32) As Int32
    ''' <summary>
    ''' Two overloads of one export. The wrappers call the no-argument form only when the control
    ''' version starts with 4, and the ByRef form only when it starts with 5.
    ''' </summary>
    Public Declare Function ViewUses Lib "filechck.dll" () As Int32
    Public Declare Function ViewUses Lib "filechck.dll" (ByRef parmUsesNum As Int32) As Int32

    ' ==========================================================
    ' ==========================================================
    ' END VB.NET SECTION IMPORT DLLS FUNCTIONS
    ' ==========================================================
    ' ==========================================================

    ' ==========================================================
    ' ==========================================================
    ' BEGIN VB.NET SECTION CONSTANTS
    ' ==========================================================
    ' ==========================================================


#Region "Program Return Codes from SDK"

    ''' <summary>
    ''' Return codes: 0 is success and negative values are failures, each mapped to a setting text
    ''' by nErrorMessage. They are declared Int16 and compared against Int32 results by widening.
    ''' </summary>
    Public Const CPROT_OK As Int16 = 0
    Public Const CPROT_PRODUCT_AUTHORIZED As Int16 = 10000
    Public Const CPROT_MISSING_PARM As Int16 = -1
    Public Const CPROT_BAD_PARM As Int16 = -2
    Public Const CPROT_BAD_UNLOCK_CODE As Int16 = -3
    Public Const CPROT_PRODUCT_NOT_AUTHORIZED As Int16 = -4
    Public Const CPROT_DEMO_EXPIRED As Int16 = -5
    Public Const CPROT_EVAL_USES_EXPIRED As Int16 = -6
    Public Const CPROT_LEASE_EXPIRED As Int16 = -7
    Public Const CPROT_USES_EXHAUSED As Int16 = -8
    Public Const CPROT_OPEN_DRIVE_FAILURE As Int16 = -9
    Public Const CPROT_CANNOT_FIND_HARD_DRIVE As Int16 = -10
    Public Const CPROT_SERVICE_INSTALL_FAILED As Int16 = -11
    Public Const CPROT_SERVICE_FAILURE As Int16 = -12
    Public Const CPROT_HARDDRIVE_READ_FAILURE As Int16 = -13
    Public Const CPROT_HARDDRIVE_WRITE_FAILURE As Int16 = -14
    Public Const CPROT_NO_ROOM_FOR_ENTRY As Int16 = -15
    Public Const CPROT_FIND_ENTRY_FAILURE As Int16 = -16
    Public Const CPROT_INTERNET_DLL_NOT_PRESENT As Int16 = -17
    Public Const CPROT_CANNOT_LOAD_INTERNET_DLL As Int16 = -18
    Public Const CPROT_ERROR_GETTING_UNLOCKING_CODE As Int16 = -19
    Public Const CPROT_INVALID_LICENSE_NUMBER As Int16 = -20
    Public Const CPROT_INVALID_INSTALLATION_ID As Int16 = -21
    Public Const CPROT_WRONG_LICENSE_NUMBER As Int16 = -22
    Public Const CPROT_LICENSE_NUMBER_ALREADY_USED As Int16 = -23
    Public Const CPROT_CANNOT_ACCESS_WEB_SITE As Int16 = -24
    Public Const CPROT_CONCURRENT_USERS_EXCEEDED As Int16 = -25
    Public Const CPROT_UNABLE_TO_READ_FROM_MEDIA As Int16 = -26
    Public Const CPROT_UNABLE_TO_WRITE_TO_MEDIA As Int16 = -27
    Public Const CPROT_INVALID_MEDIA_DATA As Int16 = -28
    Public Const CPROT_LICENSE_ALREADY_INSTALLED As Int16 = -29
    Public Const CPROT_UNKNOWN_ERROR As Int16 = -30
    Public Const CPROT_INAPPROPRIATE_FUNCTION_CALL As Int16 = -31
    Public Const CPROT_LICENSE_ALREADY_RETURNED As Int16 = -32
    Public Const CPROT_DLL_NOT_CUSTOMIZED As Int16 = -33
    Public Const CPROT_UNDEFINED_LICENSE_CONDITION As Int16 = -34
    Public Const CPROT_SUBTRACTION_AMOUNT_GREATER_THAN_USES As Int16 = -35
    Public Const CPROT_USER_IS_CHANGING_DATE As Int16 = -36
    Public Const CPROT_NO_DRIVE_PRESENT As Int16 = -37
    Public Const CPROT_NOT_INITIALIZED As Int16 = -38
    Public Const CPROT_DLLNT_MISSING As Int16 = -39
    Public Const CPROT_DLL9X_MISSING As Int16 = -40
    Public Const CPROT_USBDLL9X_MISSING As Int16 = -41
    Public Const CPROT_ASTDLL_MISSING As Int16 = -53
    Public Const CPROT_ASTDLL_VERSION_NOT_CURRENT As Int16 = -54
    Public Const CPROT_WRITE_DOES_NOT_VERIFY As Int16 = -55
    Public Const CPROT_UNABLE_VERIFY_WRITE As Int16 = -56
    Public Const CPROT_FUNCTION_NOT_ALLOWED As Int16 = -59
    Public Const CPROT_SERVICE_MISSING As Int16 = -63
    Public Const CPROT_ERROR_GETTING_DISK_SPECIFICATIONS As Int16 = -64
    Public Const CPROT_SERVICE_VERSION_NOT_CURRENT As Int16 = -65
    Public Const CPROT_CANNOT_CONNECT_TO_INTERNET As Int16 = -68
    Public Const CPROT_LICENSE_NUMBER_NOT_AUTHORIZED As Int16 = -69
    Public Const CPROT_ERROR_GETTING_REMOVAL_CODE As Int16 = -70
    Public Const CPROT_VMWARE_ENVIRONMENT As Int16 = -71
    Public Const CPROT_VPC_ENVIRONMENT As Int16 = -72
    Public Const CPROT_CUSTOMER_REGISTRATION_REQUIRED As Int16 = -73
    Public Const CPROT_PROBLEM_WITH_INTERNET_CONNECTION As Int16 = -74
    Public Const CPROT_CANNOT_CONNECT_TO_WEB_SITE As Int16 = -75
    Public Const CPROT_SOCKET_ERROR_1 As Int16 = -76
    Public Const CPROT_SOCKET_ERROR_2 As Int16 = -77
    Public Const CPROT_CANNOT_SEND_DATA As Int16 = -78
    Public Const CPROT_CANNOT_RECEIVE_DATA As Int16 = -79
    Public Const CPROT_LICENSE_READ_FAILURE As Int16 = -80
    Public Const CPROT_LICENSE_WRITE_FAILURE As Int16 = -81
    Public Const CPROT_MEDIA_INITIALIZED_ON_DRIVE_A As Int16 = -82
    Public Const CPROT_NO_INTERNAL_HARD_DRIVES_FOUND As Int16 = -83
    Public Const CPROT_WRONG_COMPUTER As Int16 = -84
    Public Const CPROT_DLLNT_VERSION_NOT_CURRENT As Int16 = -85
    Public Const CPROT_TABLE_ERROR As Int16 = -86
    Public Const CPROT_WIN98_OR_ME As Int16 = -87
    Public Const CPROT_DEMO_TIME_EXPIRED As Int16 = -88
    Public Const CPROT_USER_CHANGING_TIME As Int16 = -89
    Public Const CPROT_RETURNED_DATA_ERROR As Int16 = -98
    Public Const CPROT_COMPUTER_IS_BACKDATED As Int16 = -99
    Public Const CPROT_INTERNET_CONNECTION_REQUIRED As Int16 = -100
    Public Const CPROT_LICENSE_ACTIVATED_ON_DIFFERENT_COMPUTER As Int16 = -101
    Public Const CPROT_UNLOCK_KEY_NOT_ALLOWED As Int16 = -102
    Public Const CPROT_MOVE_LICENSE_NOT_ALLOWED As Int16 = -103
    Public Const CPROT_DRIVE_DOES_NOT_READ_RELIABLY As Int16 = -107
    Public Const CPROT_INSUFFICIENT_PERMISSIONS As Int16 = -108
    Public Const CPROT_RAM_FAILURE As Int16 = -109
    Public Const CPROT_REGISTER_TRIAL_ERROR As Int16 = -110
    Public Const CPROT_TM_ERROR As Int16 = -111
    Public Const CPROT_CHECK_REGISTRATION_ERROR As Int16 = -112
    Public Const CPROT_TRANSMISSION_ERROR As Int16 = -113
    Public Const CPROT_LICENSE_TABLE_ALTERED1 As Int16 = -114
    Public Const CPROT_LICENSE_TABLE_ALTERED2 As Int16 = -115
    Public Const CPROT_LICENSE_TABLE_ALTERED3 As Int16 = -116
    Public Const CPROT_LICENSE_MUST_BE_REACTIVATED As Int16 = -117

#End Region

#Region "Status Codes from SDK"

    ''' <summary>
    ''' Status codes written through the AuditLicense argument. They are a separate number space
    ''' from the return codes above: 0 here means never authorized, while 0 as a return code means
    ''' success.
    ''' </summary>
    Public Const CPROT_NEVER_AUTHORIZED As Int16 = 0
    Public Const CPROT_NOT_AUTHORIZED As Int16 = 1
    Public Const CPROT_UNLIMITED_USAGE As Int16 = 2
    Public Const CPROT_LEASE_PERIOD_LIMITED As Int16 = 3
    Public Const CPROT_AUTHORIZED_USES_LIMITED As Int16 = 4
    Public Const CPROT_DEMO_DAYS_LIMITED As Int16 = 5
    Public Const CPROT_DEMO_USES_LIMITED As Int16 = 6
    Public Const CPROT_DEMO_USES_DAYS_LIMITED As Int16 = 7
    Public Const CPROT_LIMITED_NETWORK_LICENSES As Int16 = 8
    Public Const CPROT_DEMO_DAYS_EXPIRED As Int16 = 9
    Public Const CPROT_DEMO_USES_EXPIRED As Int16 = 10
    Public Const CPROT_LEASE_PERIOD_EXPIRED As Int16 = 11
    Public Const CPROT_AUTHORIZED_USES_EXPIRED As Int16 = 12
    Public Const CPROT_LEASE_USES_LIMITED As Int16 = 13
    Public Const CPROT_LEASE_OR_USES_RETURNED_TO_SERVER As Int16 = 14
    Public Const CPROT_DEMO_MINUTES_LIMITED As Int16 = 15
    Public Const CPROT_DEMO_MINUTES_IN_USE As Int16 = 16
    Public Const CPROT_DEMO_MINUTES_EXPIRED As Int16 = 17
    Public Const CPROT_LICENSE_REMOVED As Int16 = 20

#End Region

#Region "Return Value Constants"

    Public Const CPROT_RETURN_TRUE As String = "SUCCESS"
    Public Const CPROT_RETURN_FALSE As String = "FAIL"

#End Region

    ' ==========================================================
    ' ==========================================================
    ' END OF SECTION =====  CONSTANTS
    ' ==========================================================
    ' ==========================================================

    ' ==========================================================
    ' ==========================================================
    ' BEGIN VB.NET SECTION PROPERTY PROCEDURES
    ' ==========================================================
    ' ==========================================================

    ' common code
#Region "   Properties "

    ''' <summary>
    ''' All URL properties are built from mHostName over plain http. They change after nGetHostName
    ''' and are left with no host if that call fails.
    ''' </summary>
    Public ReadOnly Property ActivateURL() As String
        Get
            Return "http://" & mHostName
        End Get
    End Property

    Public ReadOnly Property ComputerID() As String
        Get
            Return mComputerID
        End Get
    End Property

    Public Property Constant_X() As Int32
        Get
            Return mConstantX
        End Get
        Set(ByVal Value As Int32)
            mConstantX = Value
        End Set
    End Property

    Public Property Constant_Y() As Int32
        Get
            Return mConstantY
        End Get
        Set(ByVal Value As Int32)
            mConstantY = Value
        End Set
    End Property

    Public Property Constant_Z() As Int32
        Get
            Return mConstantZ
        End Get
        Set(ByVal Value As Int32)
            mConstantZ = Value
        End Set
    End Property

    Public Property CustomerID() As Int32
        Get
            Return mCustomerID
        End Get
        Set(ByVal Value As Int32)
            mCustomerID = Value
        End Set
    End Property

    Public ReadOnly Property DeactivateURL() As String
        Get
            Return "http://" & mHostName & "/ECOSYSTEM/ActivationServer/tiactivate/deactivate.aspx"
        End Get
    End Property

    ''' <summary>
    ''' Keeps Date's default value until a call reads a date with all parts positive, and keeps the
    ''' last such date afterwards.
    ''' </summary>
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

    Public ReadOnly Property InstallationID() As String
        Get
            Return mInstallationID
        End Get
    End Property

    ''' <summary>
    ''' Holds days left for date-limited statuses, or the uses count for statuses 4 and 6;
    ''' PeriodType says which.
    ''' </summary>
    Public ReadOnly Property LicensePeriod() As Int32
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

    ''' <summary>
    ''' One of None, Activated, Evaluation-Ok, Evaluation-Expired, Deactivated or Indeterminate, set
    ''' by nAuditLicense.
    ''' </summary>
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

    ''' <summary>
    ''' A value above 0 sends activation and return through the proxy named by ProxyPort; 0, the
    ''' default, connects directly.
    ''' </summary>
    Public Property PortNumber() As Int32
        Get
            Return mPortNumber
        End Get
        Set(ByVal Value As Int32)
            mPortNumber = Value
        End Set
    End Property

    Public Property ProductID() As Int32
        Get
            Return mProductID
        End Get
        Set(ByVal Value As Int32)
            mProductID = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the server part read by ReadProxyFile or GetExistingProxy, while PortNumber holds its
    ''' port.
    ''' </summary>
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
            Return "http://" & mHostName & "/ECOSYSTEM/activationserver/tiactivate/checkreg.aspx"
        End Get
    End Property

    Public ReadOnly Property Uses() As Int32
        Get
            Return mUses
        End Get
    End Property

    ''' <summary>
    ''' Empty until nReturnVersion has run; afterwards it holds the first three digits dotted, e.g.
    ''' "5.9.3".
    ''' </summary>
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

    ' ==========================================================
    ' ==========================================================
    ' END VB.NET SECTION PROPERTY PROCEDURES
    ' ==========================================================
    ' ==========================================================


    ' ==========================================================
    ' ==========================================================
    ' BEGIN VB.NET SECTION FUNCTIONS
    ' ==========================================================
    ' ==========================================================


#Region "Imported Dll Function 'nAuditLicense'"

    ' ==============================================================
    ' **************************************************************
    '  Function Name : nAuditLicense
    ' **************************************************************
    '  Description : Get the current license status from the
    '  Activation Control.  A call to "AuditLicense"
    '  returns the short, numerical designation.
    '
    '             0 - no license present
    '           - 1 - registered - not authorized
    '             2 - Unlimited usage
    '             3 - Timed  (00:00:00 special condition)
    '             4 - Uses   (0 special condition)
    '             5 - Evaluation - Timed
    '             6 - Evaluation - Uses
    '             7 - Evaluation - Timed/Uses depends upon OEMDLL and what was
    '                 last Registration
    '
    ' There is also a special 8th value, 'Network' which can be set for
    ' a client product only.
    '
    '                         8 - Network
    '
    '
    '  - Determine EvaluationModeOn as opposed to EvaluationTime or EvaluationUses determines
    '    if one must *check for registration.*' **************************************************************

    Public Function nAuditLicense(ByRef parmValue As Int32) As Int32
        Const cThisProcedure As String = "AuditLicense"

        ' Declare Local variables and objects
        Dim lError As System.ApplicationException
        Dim lErrorMessage As String = ""

        Dim lNextMonth As Int32
        Dim lNextDay As Int32
        Dim lNextYear As Int32

        Dim lExpiryDate As Date
        Dim lLicensePeriod As Long


        ' Local program variables
        Dim lReturnedInt As Int32 = 0
        Dim lResult As Int32
        Dim lEnglishHint As String
        Dim lStartDate As Date
        Dim lReturnValue As Int32
        '

        Try
            lReturnedInt = AuditLicense(parmValue)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                ' The Catch blocks only record text, and this Finally is the single way out on
                ' failure. A DllNotFoundException and every other exception both end up as
                ' ApplicationException with code 0 in the text, so callers cannot tell them apart
                ' by type. The same pattern is used in every wrapper below.
                lError = New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' This catches a version 5.x control

        If lReturnedInt = -84 Then
            lReturnedInt = -4
        End If
        If lReturnedInt = -86 Then
            lReturnedInt = -4
        End If

        ' Set lReturnedInt to obtain the status returned
        mLicenseSummary = ""
        ' -4 still carries a usable status in parmValue, so it is handled like success. Every
        ' other negative code goes to the Else branch and throws.
        If lReturnedInt >= 0 Or lReturnedInt = -4 Then
            Select Case parmValue
                Case CPROT_NEVER_AUTHORIZED, CPROT_NOT_AUTHORIZED
                    mLicenseSummary = My.Settings.CA_Status_No_License
                    mLicenseStatus = "None"
                Case CPROT_UNLIMITED_USAGE
                    mLicenseSummary = My.Settings.CA_Status_Unlimited_License
                    mLicenseStatus = "Activated"
                Case CPROT_LEASE_PERIOD_LIMITED
                    mLicenseSummary = My.Settings.CA_Status_Product_Leased
                    mLicenseStatus = "Activated"
                Case CPROT_AUTHORIZED_USES_LIMITED
                    mLicenseSummary = My.Settings.CA_Status_Product_Limited_Uses
                    mLicenseStatus = "Activated"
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
                    mLicenseStatus = "Evaluation-Expired"
                Case CPROT_AUTHORIZED_USES_EXPIRED
                    mLicenseSummary = My.Settings.CA_Status_Licensed_No_Uses_Left
                    mLicenseStatus = "Evaluation-Expired"
                Case CPROT_LEASE_USES_LIMITED
                    mLicenseSummary = My.Settings.CA_Status_Leased_Limited_Uses
                    mLicenseStatus = "Activated"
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
                ' Any status not listed, including 18 and 19, is reported as Indeterminate rather
                ' than thrown.
                Case Else
                    mLicenseSummary = My.Settings.CA_Status_Indeterminate
                    mLicenseStatus = "Indeterminate"
            End Select

        Else

            ' Deal with known errors at this level
            If lReturnedInt = -84 Then
                lReturnedInt = -1
            End If
            If Not lReturnedInt = 0 Then
                lEnglishHint = nErrorMessage(lReturnedInt)
                lErrorMessage = nErrorMessage(lReturnedInt)
                If lEnglishHint = "" Then
                    lErrorMessage = FormatError(cThisProcedure, lReturnedInt, "Execution Error")
                Else
                    lErrorMessage = FormatError(cThisProcedure, lReturnedInt, "Execution Error - " & lEnglishHint)
                End If
            End If
            If Not lErrorMessage = "" Then
                lError = New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End If

        ' sort out leased license
        If parmValue = CPROT_LEASE_PERIOD_LIMITED Or parmValue = CPROT_DEMO_DAYS_LIMITED Or _
            parmValue = CPROT_DEMO_USES_DAYS_LIMITED Or parmValue = CPROT_LEASE_USES_LIMITED Then
            ' Statuses 3, 5, 7 and 13 carry an expiry date. The period type is set before the date
            ' is fetched, so if the fetch throws, mPeriodType is already updated while status and
            ' period keep the values set above.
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

            ' get Expiry date
            lResult = nViewExpirationDate(lNextMonth, lNextDay, lNextYear)

            ' The result code is not read here, because nViewExpirationDate throws on any non-zero
            ' code and that exception leaves this method. A zero in any date part skips the
            ' update, so mLicensePeriod and mExpiryDate keep whatever an earlier call stored.
            If lNextYear > 0 AndAlso lNextMonth > 0 AndAlso lNextDay > 0 Then
                ' DateTime raises ArgumentOutOfRangeException for an impossible date such as month
                ' 13. It is not caught here and reaches the caller as that type, not as
                ' ApplicationException.
                lExpiryDate = New System.DateTime(lNextYear, lNextMonth, lNextDay)

                ' calculate number of days left
                lStartDate = DateAdd(DateInterval.Day, 1, Today)
                ' Days are counted from tomorrow, so the current day is not counted. If expiry is
                ' ten days after today the period is 9; expiring tomorrow gives 0 and expiring
                ' today gives -1.
                lLicensePeriod = DateDiff(DateInterval.Day, lStartDate, lExpiryDate)

                ' This overrides the Activated status set above for leased licences (statuses 3
                ' and 13). Those report Evaluation-Ok once a valid date has been read.
                mLicenseStatus = "Evaluation-Ok"
                mLicensePeriod = CInt(lLicensePeriod)
                mExpiryDate = lExpiryDate
            End If
        End If

        ' sort out Uses license
        If parmValue = CPROT_DEMO_USES_LIMITED Or parmValue = CPROT_AUTHORIZED_USES_LIMITED Then
            ' Statuses 4 and 6 are uses-limited. For them mLicensePeriod holds a uses count, not
            ' days, and mPeriodType = "Uses" tells the two apart. Status 4 is also moved from
            ' Activated to Evaluation-Ok here.
            mPeriodType = "Uses"
            mLicenseStatus = "Evaluation-Ok"
            ' check Version of Control here
            lReturnValue = 0
            ' A version failure is only recorded in lErrorMessage and is not thrown. lReturnValue
            ' stays 0, its first digit matches neither case below, and mLicensePeriod keeps its
            ' previous value.
            Try
                lReturnValue = nReturnVersion()
            Catch ex As Exception
                lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & ex.Message)
            End Try

            ' The first digit of the version picks the ViewUses export: 4 uses the no-argument
            ' form, 5 the ByRef form with a counter of 1. Any other first digit, or "-" from a
            ' negative value, leaves mLicensePeriod unchanged.
            Select Case lReturnValue.ToString.Substring(0, 1)
                Case "4"
                    mLicensePeriod = nViewUses()

                Case "5"
                    mLicensePeriod = nViewUses(1)
            End Select

        End If

        Return lReturnedInt

    End Function

#End Region

#Region "Wrapper Functions"

    ' **************************************************************
    '  Function Name : EnterAuthenticationInformation
    ' **************************************************************
    '  Purpose:    function to set the web proxy username and password
    '  Supply a   username and password as strings. The username and password
    '  will be placed in the ActivationControl for use with third-party
    '  web proxy servers that require authentication in order to gain access
    '  to the Internet.
    '  if you need this functionality you will find the web proxy server username
    '   and password on your help desk website.
    '  The username and password are stored in volatile memory as is cleared when
    '  the application exits.
    '  You must call this function every time you use the ActivateOnline or ReturnOnline
    '  functions if your WebProxy requires authentication for access to the Internet
    '  parmProxyUsername = Web ProxyServer User Name
    '  parmProxyPassword = Web ProxyServer User Password
    '
    Public Function nEnterAuthenticationInformation(ByVal pProxyUsername As String, ByVal pProxyPassword As String) As Int32
        Const cThisProcedure As String = "EnterAuthenticationInformation"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32

        ' Locally decared variables and objects
        Dim lProxyPassword As System.Text.StringBuilder
        Dim lProxyUsername As System.Text.StringBuilder
        Dim lErrorMessage As String = ""
        Dim lReturnValue As Int32 = 0

        ' Validate call code version
        lReturnValue = nReturnVersion()
        ' Versions are compared as whole integers, e.g. 593 for control 5.9.3. Any lower value,
        ' such as any 4xx version, is refused with the function-not-allowed text.
        If lReturnValue < 593 Then
            ' INAPPROPRIATE FUNCTION CALL
            ' DllVersion too low for this SdkVersion
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Populate string builders with parameter values
        lProxyUsername = New System.Text.StringBuilder(pProxyUsername, 100)
        lProxyPassword = New System.Text.StringBuilder(pProxyPassword, 100)
        '
        Try
            ReturnedInt = EnterAuthenticationInformation(lProxyUsername, lProxyPassword)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nExportLicense
    ' **************************************************************
    '  Description :  used to retrieve a license from a dongle
    '                without changing the dongle serial number
    ' parmLicenseNumber = current license number which needs to be exported
    ' parmReturnCode = return code from dongle, needs to be at least 250 characters long
    Public Function nExportLicense(ByVal pLicenseNumber As String, ByRef pReturnCode As String) As Int32
        Const cThisProcedure As String = "ExportLicense"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32

        ' Locally decared variables and objects
        Dim sReturnCode As System.Text.StringBuilder
        Dim lLicenseNumber As String
        Dim lErrorMessage As String = ""
        Dim lReturnValue As Int32 = 0

        ' Validate call code version
        lReturnValue = nReturnVersion()
        If lReturnValue < 593 Then
            ' INAPPROPRIATE FUNCTION CALL
            ' DllVersion too low for this SdkVersion
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Populate local parameter variables
        lLicenseNumber = pLicenseNumber
        sReturnCode = New System.Text.StringBuilder(250)
        '
        Try
            ReturnedInt = ExportLicense(lLicenseNumber, sReturnCode)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in ExportLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        pReturnCode = sReturnCode.ToString

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nGetActivationMethod
    ' **************************************************************
    '  Description : identifies how to re/activate and return a license
    '                activation method will return value between 21 and 48 depending
    '                and can be used to identify the license parmReturnCode
    '                i.e. when we return a dongle based license and the return code representation matters
    '  call GetActivationMethod only after activation

    Public Function nGetActivationMethod() As Int32
        Const cThisProcedure As String = "GetActivationMethod"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""
        Dim lReturnValue As Int32 = 0

        ' Obtain Version
        nReturnVersion()

        ' Validate call code version
        lReturnValue = nReturnVersion()
        If lReturnValue < 593 Then
            ' INAPPROPRIATE FUNCTION CALL
            ' DllVersion too low for this SdkVersion
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        Try
            ReturnedInt = GetActivationMethod()

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in Call so handle error condition
        If ReturnedInt < 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nDisplayInstallationID
    ' **************************************************************
    '  Description : used to display the Installation ID
    '  Returns a string to the InstallationID text box and displays
    '  the unique Installation Identification Code 
    '  parmInstallationID = unique computer id
    Public Function nDisplayInstallationID(ByRef parmInstallationID As String) As Int32
        Const cThisProcedure As String = "DisplayInstallationID"
        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""

        ' Locally decared variables and objects
        Dim lInstallationID As New System.Text.StringBuilder(100)
        '
        Try
            ReturnedInt = DisplayInstallationID(lInstallationID)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' Default initialization of call parameters
        parmInstallationID = ""

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Assign passed return by reference arguments
        parmInstallationID = lInstallationID.ToString
        mInstallationID = parmInstallationID

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nGetComputerID
    ' **************************************************************
    '  Description :  This function returns the unique identification code for the Computer.
    '  All licenses are specific to the Computer on which they are installed.
    '  It is strongly suggested that you include this function for your
    '  Software End-users in order to identify the end user's computer
    '  to fax to the vendor.

    ' parmComputerID = unique computer id
    Public Function nGetComputerID(ByRef parmComputerID As String) As Int32
        Const cThisProcedure As String = "GetComputerID"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""

        ' Locally decared variables and objects
        Dim sComputerID As New System.Text.StringBuilder(100)
        '
        Try
            ReturnedInt = GetComputerID(sComputerID)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' Default initialization of call parameters
        parmComputerID = ""

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Assign passed return by reference arguments
        parmComputerID = sComputerID.ToString

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nGetHostName
    ' **************************************************************
    ' Description : Return current hostname being used by control
    '
    Public Function nGetHostName() As Int32
        Const cThisProcedure As String = "GetHostName"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""

        ' Locally decared variables and objects
        Dim lHostName As System.Text.StringBuilder
        Dim lReturnValue As Int32 = 0

        ' Initialize global variable
        mHostName = ""

        ' Validate version of Control
        lReturnValue = nReturnVersion()
        If lReturnValue < 593 Then
            ' INAPPROPRIATE FUNCTION CALL
            ' DllVersion too low for this SdkVersion
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        'Code section
        lHostName = New System.Text.StringBuilder(100)

        '
        Try
            ReturnedInt = GetHostName(lHostName)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Assign state variables
        mHostName = lHostName.ToString

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nInstallLicense
    ' **************************************************************
    '  Description : Install the license using an Unlock Code
    '  This automatically takes the text from
    '  pstrUnlockCode and sends it into the system and it automatically registers
    '  in the Activation Control.
    '  It does not require an Alt-I key as that was already put into the
    '  Activation Code text box.
    '
    Public Function nInstallLicense(ByVal pUnlockCode As String) As Int32
        Const cThisProcedure As String = "InstallLicense"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""


        '
        Try
            ReturnedInt = InstallLicense(pUnlockCode)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nInternetActivate
    ' **************************************************************
    '  Description : Activate a license using the internet
    '  take a License Number and activate it through the Internet by using
    '  the Activate function found in the Activation Control.
    '  This automatically takes the text from
    '  pKey and sends it into the system and the user is alerted to successful
    '  registration back to the Activation Control totally through the Internet.
    '  This DOES require an internet connection to succeed.

    '    Required parameters for Internet Activations
    '   parmIA = License Code obtained through the 24-hour Activation
    '     Center required for Internet Activations

    '     Optional parameters for Internet Activations
    '    parmPP = The TCP/IP Proxy Port used to gain Internet Access, optional

    '    parmPN = The TCP/IP Port Number of the Proxy Port used to do Internet
    '    Activations, optional

    '    parmPU = Proxy User Name, optional

    '    parmPW = Proxy User's Password, optional

    Public Function nInternetActivate(ByVal pKey As String) As Int32
        Const cThisProcedure As String = "InternetActivate"
        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""

        ' Actual Function Call variables
        Dim lReturnValue As Int32 = 0
        Dim lLicenseCode As String
        Dim lComputerID As String = ""
        Dim lPortNumber As Int32
        Dim lProxyPort As System.Text.StringBuilder
        Dim lProxyPassword As String
        Dim lProxyUsername As String

        ' Get unique id for this computer
        Try
            lReturnValue = nGetComputerID(lComputerID)

        Catch ex As Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & ex.Message)
            Dim lError1 As New System.ApplicationException(lErrorMessage)
            Throw lError1
        End Try
        ' This is stored only after the fetch succeeds. On failure the exception above leaves
        ' mComputerID as it was.
        mComputerID = lComputerID

        ' Set actual call parameters
        lLicenseCode = pKey
        lProxyPort = New System.Text.StringBuilder(mProxyPort, 100)
        lPortNumber = mPortNumber
        lProxyUsername = mProxyUsername
        lProxyPassword = mProxyPassword

        ' Initialise variables
        ReturnedInt = 0
        lReturnValue = 0

        '
        Try
            ' A port above 0 selects the proxy route. A port of 0 or less sends Nothing as the
            ' proxy buffer and sends no credentials. Credentials go only with a proxy and a
            ' non-empty username; an empty password is allowed.
            If lPortNumber > 0 Then
                ' proxy username
                If Not lProxyUsername = "" Then
                    Try
                        ' An error rethrown from this inner handler lands in the outer Catch
                        ' below, which keeps its text.
                        lReturnValue = nEnterAuthenticationInformation(lProxyUsername, lProxyPassword)
                    Catch ex As Exception
                        lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & ex.Message)
                        Dim lError1 As New System.ApplicationException(lErrorMessage)
                        Throw lError1
                    End Try
                End If
                ReturnedInt = InternetActivate(lLicenseCode, lProxyPort, lPortNumber)
            Else
                ReturnedInt = InternetActivate(lLicenseCode, Nothing, lPortNumber)
            End If

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _ApplicationException As System.ApplicationException
            ' lErrorMessage already holds the text of the failed credential step.

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' -73 is singled out with a fixed text and code 0 in the message, instead of the setting
        ' text nErrorMessage would give.
        If ReturnedInt = CPROT_CUSTOMER_REGISTRATION_REQUIRED Then
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - Registration Required")
            Dim lError2 As New System.ApplicationException(lErrorMessage)
            Throw lError2
        End If

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nRemoveLicense
    ' **************************************************************
    '   Description : Remove the local license from the Activation
    '  Control.
    '  This removes the license ONLY.  If you are used a serial number
    '  and have gone over-uses, it may not remove the serial number.  If
    '  you are using a USBDongle - this returns the license to the USB
    '  dongle.
    '  The RemovalCode is a number that the Activation Control provides
    '  to you which allows you to re-enter your information in the case
    '  that your computer becomes inoperable.  It is highly recommended
    '  that you obtain the removal code and keep it in a safe location.
    '  The Removal Code can only be used once to restore your License
    '  Information to the computer.  parmRemovalCode is this unique 20
    '  digit number given by the vendor when you obtain the removal code.
    '    pRemovalCode = number used to Remove the License when your computer breaks down

    Public Function nRemoveLicense(ByRef pRemovalCode As String) As Int32
        Const cThisProcedure As String = "RemoveLicense"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""

        ' Locally decared variables and objects
        Dim lRemovalCode As New System.Text.StringBuilder(20)
        '
        Try
            ReturnedInt = RemoveLicense(lRemovalCode)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Assign passed return by reference arguments
        pRemovalCode = lRemovalCode.ToString

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function


    ' **************************************************************
    '  Function Name : nReturnLicense
    ' **************************************************************
    ' Description :  This function is used to remotely return a copy
    ' of a concurrent multi-user license on a timed-out server or for
    ' a trial or leased installation.
    ' You will need to provide the exact working cording to your operating environment.
    '
    '    Required parameters
    '
    '  pKey = License Code obtained through the 24-hour Activation
    '  Center requried for Internet Activations*

    Public Function nReturnLicense(ByVal pKey As String) As Int32
        Const cThisProcedure As String = "ReturnLicense"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""

        ' Actual Function Call variables
        Dim lLicenseCode As String
        Dim lProxyPort As System.Text.StringBuilder
        Dim lPortNumber As Int32

        ' Set actual function parameters
        lLicenseCode = pKey
        lProxyPort = New System.Text.StringBuilder(mProxyPort, 100)
        lPortNumber = mPortNumber

        '
        Try
            If lPortNumber > 0 Then
                ReturnedInt = ReturnLicense(lLicenseCode, lProxyPort, lPortNumber)
            Else
                ReturnedInt = ReturnLicense(lLicenseCode, Nothing, lPortNumber)
            End If

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Process return by reference arguments
        mLicenseNumber = lLicenseCode

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nReturnVersion
    ' **************************************************************
    '   Description : Obtain the version of the Activation Control.
    '
    '   This returns the DDK and SDK version of the Activation Control.
    '   The first three numbers of the version name represent the DDK
    '   version of the control, and all three indicate the SDK version
    '   of the control.
    '
    ' **************************************************************
    Public Function nReturnVersion() As Int32
        Const cThisProcedure As String = "ReturnVersion"
        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""
        Dim lVersion As String
        '
        Try
            ReturnedInt = ReturnVersion()

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        lVersion = ReturnedInt.ToString

        ' Takes the first three digits, so 593 gives "5.9.3" and any digits after the third are
        ' left out of mVersion. A result shorter than three characters makes Substring throw
        ' ArgumentOutOfRangeException, which is not caught here.
        mVersion = lVersion.Substring(0, 1) & "." & lVersion.Substring(1, 1) & "." & lVersion.Substring(2, 1)

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nUsesLicenseCertificate
    ' **************************************************************
    '  Description : Use up one use of a license by authorizing the
    '  Activation Control to remove the Uses from the License.
    '  This increases the Serial Number Index in the Activation Control
    '  and does NOT allow you to re-run the license again if you run
    '  out of Uses.

    Public Function nUsesLicenseCertificate() As Int32
        Const cThisProcedure As String = "UsesLicenseCertificate"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""
        Dim lReturnValue As Int32 = 0


        ' Validate call code version
        lReturnValue = nReturnVersion()
        If lReturnValue < 593 Then
            ' INAPPROPRIATE FUNCTION CALL
            ' DllVersion too low for this SdkVersion
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        '
        Try
            ReturnedInt = UsesLicenseCertificate()

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If ReturnedInt < 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function


    ' **************************************************************
    '  Function Name : nViewExpirationDate
    ' **************************************************************
    '  Description : Obtain the expiration date of the license to
    '  see when it expires.

    Public Function nViewExpirationDate(ByRef parmMonth As Int32, ByRef parmDay As Int32, ByRef parmYear As Int32) As Int32
        Const cThisProcedure As String = "ViewExpirationDate"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""
        Dim lNextMonth As Int32
        Dim lNextDay As Int32
        Dim lNextYear As Int32

        Dim lExpiryDate As Date

        '
        Try
            ReturnedInt = ViewExpirationDate(lNextMonth, lNextDay, lNextYear)

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' No Error in AuditLicense so handle error conditions, Here we are looking for negative numbers
        If Not ReturnedInt = 0 Then
            ' Deal with known errors at this level
            Dim lEnglishHint As String = nErrorMessage(ReturnedInt)
            lErrorMessage = nErrorMessage(ReturnedInt)
            If lEnglishHint = "" Then
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error")
            Else
                lErrorMessage = FormatError(cThisProcedure, ReturnedInt, "Execution Error - " & lEnglishHint)
            End If

            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        If lNextYear > 0 AndAlso lNextMonth > 0 AndAlso lNextDay > 0 Then
            ' An impossible combination, such as day 31 in a 30-day month, makes DateTime throw
            ' ArgumentOutOfRangeException here. It is not caught.
            lExpiryDate = New System.DateTime(lNextYear, lNextMonth, lNextDay)

            mExpiryDate = lExpiryDate
        End If

        ' Process return by reference arguments
        parmMonth = lNextMonth
        parmDay = lNextDay
        parmYear = lNextYear

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ' **************************************************************
    '  Function Name : nViewUses
    ' **************************************************************
    '  Description : If license indicates that the Activation Control
    '  has any Uses installed, view the uses number.
    '
    '  This is an integer return value which will give the number of
    '  Uses licenses available for your use.
    '  It is important to note that this lndicates the current serial
    '  number which is being used for the Uses - maximum use.
    '  The maximum use of the license is determined by the number of
    '  entered into your Activation Control.
    '  It does NOT lndicate the number of times the license has been
    '  run, but only the count in the serial number.
    '
    Public Function nViewUses() As Int32
        Const cThisProcedure As String = "ViewUses"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""
        Dim lReturnValue As Int32 = 0

        ' Validate call code version
        Try
            lReturnValue = nReturnVersion()
        Catch ex As Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & ex.Message)
        End Try

        ' If the version call failed, lReturnValue is still 0 and this test throws the not-allowed
        ' text. The caller then sees that text, not the original load error.
        If Not lReturnValue.ToString.Substring(0, 1) = "4" Then
            ' INAPPROPRIATE FUNCTION CALL
            ' incorrect SdkVersion
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        '
        Try
            ReturnedInt = ViewUses()
            mUses = ReturnedInt

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

    ''' <summary>
    ''' Overload for controls whose version starts with 5. The counter is passed ByRef to the
    ''' library, but only the function result goes back to the caller, never the value written into
    ''' the counter.
    ''' </summary>
    Public Function nViewUses(ByVal pUseCounter As Int32) As Int32
        Const cThisProcedure As String = "ViewUses"

        ' Declare function variables and objects
        Dim ReturnedInt As Int32
        Dim lErrorMessage As String = ""
        Dim lReturnValue As Int32 = 0

        ' Actual function variables
        Dim lUsesNum As Int32

        ' Validate call code version
        Try
            lReturnValue = nReturnVersion()
        Catch ex As Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & ex.Message)
        End Try

        If Not lReturnValue.ToString.Substring(0, 1) = "5" Then
            ' INAPPROPRIATE FUNCTION CALL
            ' incorrect SdkVersion
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_59)
            Dim lError As New System.ApplicationException(lErrorMessage)
            Throw lError
        End If

        ' Assign actual function parameters
        lUsesNum = pUseCounter

        '
        Try
            ReturnedInt = ViewUses(lUsesNum)
            mUses = ReturnedInt

        Catch _DllNotFoundException As System.DllNotFoundException
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_FILECHCK_MISSING)

        Catch _Exception As System.Exception
            lErrorMessage = FormatError(cThisProcedure, 0, "Execution Error - " & My.Settings.CA_CPROT_ERROR_RETURN_CODE_30)

        Finally
            ' Open local code section handler
            If Not lErrorMessage = "" Then
                Dim lError As New System.ApplicationException(lErrorMessage)
                Throw lError
            End If
        End Try

        ' Return a valid user-defined result 
        Return ReturnedInt

    End Function

#End Region

#Region " Helper Functions For Calling Imported Functions "

    ''' <summary>
    ''' Reverses Encrypt. Value must be the Base64 text Encrypt produced with the same provider,
    ''' flag and key, or decryption fails and the exception reaches the caller; ReadProxyFile
    ''' catches it.
    ''' </summary>
    Public Function Decrypt(ByVal Value As String) As String

        Dim SymetricEncryption As New DrareTra.Encryption.Symmetric(DrareTra.Encryption.Symmetric.Provider.Rijndael, True)
        Dim SymmetricKey As New DrareTra.Encryption.Data("ENCRYPTION_KEY_PLACEHOLDER")
        Dim decryptedData As DrareTra.Encryption.Data
        Dim encryptedData As New DrareTra.Encryption.Data

        encryptedData.Base64 = Value
        decryptedData = SymetricEncryption.Decrypt(encryptedData, SymmetricKey)

        Return decryptedData.ToString

    End Function

    ''' <summary>
    ''' A missing file counts as success. False is returned only when deletion raises, such as for a
    ''' locked file or missing rights.
    ''' </summary>
    Public Function DeleteProxyFile() As Boolean
        ' Delete the Web Proxy file from the application directory - if it exists.
        ' Return a boolean value of successful deletion of the ProxyFile.
        DeleteProxyFile = False
        Try
            If IO.File.Exists(mApplicationPath & "\" & PROXYFILE) Then
                IO.File.Delete(mApplicationPath & "\" & PROXYFILE)
            End If

        Catch ex As Exception
            Exit Function
        End Try

        ' return value to indicate success
        DeleteProxyFile = True

    End Function

    ''' <summary>
    ''' As with DeleteProxyFile, a missing file counts as success.
    ''' </summary>
    Public Function DeleteLicenseFile() As Boolean
        ' Delete the License file from the application directory - if it exists.
        ' Return a boolean value of successful deletion of the LicenseFile.
        DeleteLicenseFile = False
        Try
            If IO.File.Exists(mApplicationPath & "\" & LICENSEFILE) Then
                IO.File.Delete(mApplicationPath & "\" & LICENSEFILE)
            End If

        Catch ex As Exception
            Exit Function
        End Try

        ' return value to indicate success
        DeleteLicenseFile = True

    End Function

    ''' <summary>
    ''' The output is Base64 so it fits on one line of the proxy file. Provider, flag and key must
    ''' stay identical to Decrypt, or files written earlier can no longer be read.
    ''' </summary>
    Public Function Encrypt(ByVal Value As String) As String

        Dim SymetricEncryption As New DrareTra.Encryption.Symmetric(DrareTra.Encryption.Symmetric.Provider.Rijndael, True)
        Dim symmetricKey As New DrareTra.Encryption.Data("ENCRYPTION_KEY_PLACEHOLDER")
        Dim encryptedData As DrareTra.Encryption.Data


        encryptedData = SymetricEncryption.Encrypt(New DrareTra.Encryption.Data(Value), symmetricKey)

        Return encryptedData.ToBase64

    End Function


    ' **************************************************************
    '  Function Name : FormatError
    ' **************************************************************
    '  Description : Formats error message from locally defined
    '  error variables to assume common format.
    '  ErrorSection := 50 characters long
    '      Error Code := 5 Characters
    '      Error Type := 10 Characters
    '         Message := 1-255 characters
    Public Function FormatError(ByVal pErrorSection As String, ByVal pErrorCode As Int32, ByVal pErrorMessage As String) As String
        ' Declare function variables and objects
        Dim lErrorSection As String
        Dim lErrorCode As String
        Dim lErrorType As String
        Dim lErrorMessage As String
        Dim lDelimiter As String

        ' Local program variables
        lErrorSection = pErrorSection.Trim
        lErrorCode = pErrorCode.ToString
        lErrorType = "Error"
        lErrorMessage = pErrorMessage.Trim
        lDelimiter = ":"

        ' Pad to constant length
        lErrorSection = lErrorSection.PadRight(50)
        ' Code 0 is used wherever no library code is passed on, including load failures, version
        ' refusals and the -73 case.
        lErrorCode = lErrorCode.PadRight(5)

        ' Example: ("AuditLicense", -4, "Execution Error - x") gives "AuditLicense" plus 38
        ' spaces, then ":", "-4   ", ":Error:Execution Error - x". PadRight never shortens, so a
        ' section over 50 characters or a code over 5 shifts the later fields.
        FormatError = lErrorSection & lDelimiter & lErrorCode & lDelimiter & lErrorType & lDelimiter & lErrorMessage

    End Function

    ' **************************************************************
    '  Function Name : FormatCLResult
    ' **************************************************************
    '  Description : Formats return value and messages from
    '  CON or command line output to assume common format.
    '  ReturnSection := 50 characters long
    '  ReturnCode := 5 Characters
    '  ReturnParameter := 10 Characters
    '  ReturnMessage := 1-255 characters
    Public Function FormatCLResult(ByVal pReturnSection As String, ByVal pReturnCode As Int32, ByVal pReturnParameter As String, ByVal pReturnMessage As String) As String
        ' Declare function variables and objects
        Dim lReturnSection As String
        Dim lReturnCode As String
        Dim lReturnParameter As String
        Dim lReturnMessage As String
        Dim lDelimiter As String

        ' Local program variables
        lReturnSection = pReturnSection.Trim
        lReturnCode = pReturnCode.ToString
        lReturnParameter = pReturnParameter.Trim
        lReturnMessage = pReturnMessage.Trim
        lDelimiter = ":"

        ' Pad to constant length
        lReturnSection = lReturnSection.PadRight(50)
        lReturnCode = lReturnCode.PadRight(5)

        ' Same layout as FormatError, with the parameter in place of "Error". Only section and
        ' code are padded; parameter and message are trimmed and joined as they are. None of the
        ' string arguments may be Nothing, since Trim is called on each.
        FormatCLResult = lReturnSection & lDelimiter & lReturnCode & lDelimiter & lReturnParameter & lDelimiter & lReturnMessage
        '
    End Function

    ' **************************************************************
    '  Function Name : ReadLicenseFile
    ' **************************************************************
    '  Description :  Read the license number from the License file.
    ' Returns boolean value False if File Cannot Be Read
    ' **************************************************************
    Public Function ReadLicenseFile(ByRef parmLicenseNumber As String) As Boolean
        ' Only the first line is read. An empty file sets parmLicenseNumber to Nothing and still
        ' returns True.
        ReadLicenseFile = False
        Try
            Dim oFileStream As New System.IO.FileStream(mApplicationPath & "\" & LICENSEFILE, IO.FileMode.Open, IO.FileAccess.Read)
            Dim oStreamReader As New System.IO.StreamReader(oFileStream)
            parmLicenseNumber = oStreamReader.ReadLine
            oStreamReader.Close()

        Catch ex As Exception
            Exit Function
        End Try

        ' return value to indicate success
        ReadLicenseFile = True

    End Function

    ''' <summary>
    ''' If either helper gives "Not Specified", both outputs are left unchanged and True is still
    ''' returned. A port that is not a valid Int32 makes CType throw, which clears both outputs and
    ''' returns False.
    ''' </summary>
    Public Function GetExistingProxy(ByRef pProxyPort As String, ByRef pPortNumber As Int32) As Boolean

        Try
            Dim lProxyServer As String
            Dim lProxyPort As String

            lProxyServer = GetProxyServerName()
            lProxyPort = GetProxyServerPort()

            If Not lProxyServer = "Not Specified" And Not lProxyPort = "Not Specified" Then
                pProxyPort = lProxyServer
                pPortNumber = CType(lProxyPort, Int32)
            End If

        Catch ex As Exception
            pProxyPort = ""
            pPortNumber = 0
            Return False
        End Try

        Return True

    End Function

    ' **************************************************************
    Public Function ReadProxyFile(ByRef pProxyPort As String, ByRef pPortNumber As Int32, _
    ByRef pProxyUsername As String, ByRef pProxyPassword As String) As Boolean

        ' Declare and Initialise local variables
        Dim lProxyValues(1) As String
        Dim lCount As Int32 = 0
        Dim lHyphenIndex As Int32 = 0
        Dim lColonIndex As Int32 = 0
        Dim lUsernamePassword As String

        ' Set return defaults
        ReadProxyFile = False

        ' Read proxy information from file
        Try
            Dim oFileStream As New System.IO.FileStream(mApplicationPath & "\" & PROXYFILE, IO.FileMode.Open, IO.FileAccess.Read)
            Using oStreamReader As New System.IO.StreamReader(oFileStream)

                ' The file holds at most two lines. A third line overflows lProxyValues(1), and that
                ' exception is handled like an unreadable file, which falls back to GetExistingProxy.
                Do While oStreamReader.Peek >= 0
                    lProxyValues(lCount) = oStreamReader.ReadLine
                    lCount = lCount + 1
                Loop

            End Using

        Catch ex As Exception
            ' Can't read from file, use IE settings ( if any )
            ReadProxyFile = GetExistingProxy(pProxyPort, pPortNumber)
            Exit Function
        End Try

        ' Extract proxy server details ( mandatory )
        lHyphenIndex = 0
        Try
            lHyphenIndex = lProxyValues(0).IndexOf("-")
            pPortNumber = CType(lProxyValues(0).Substring(0, lHyphenIndex), Int32)
            pProxyPort = lProxyValues(0).Substring(lHyphenIndex + 1, lProxyValues(0).Length - lHyphenIndex - 1)

        Catch ex As Exception
            Exit Function
        End Try

        ' Extract proxy username & password ( optional )
        If lProxyValues(1) = "" Then
            ReadProxyFile = True
            Exit Function
        End If
        Try
            lUsernamePassword = Decrypt(lProxyValues(1))

            lColonIndex = lUsernamePassword.IndexOf(":")
            pProxyUsername = lUsernamePassword.Substring(0, lColonIndex)
            pProxyPassword = lUsernamePassword.Substring(lColonIndex + 1, lUsernamePassword.Length - lColonIndex - 1)

        Catch ex As Exception
            Exit Function
        End Try

        ' return value to indicate success
        ReadProxyFile = True
        Exit Function

    End Function

    ' **************************************************************
    '  Function Name : ReformatString
    ' **************************************************************
    '  Description : Divides a string into blocks of BlockLength
    '  characters.
    '   parmDelimiter - placed between blocks within string
    '   Returns a string divided into BlockLength blocks
    Public Function ReformatString(ByVal parmString As String, ByVal parmBlockLength As Int16, ByVal parmDelimiter As Char) As String
        ' Initialise variables 
        Dim lNewString As String = ""
        ' upper bound of following For...Next loop
        Dim lNumBlocks As Int32 = 0
        Dim lLoopCounter As Int32 = 0
        ' pointer to position in parmString of start of next block
        Dim lPosition As Int32 = 0

        ' Calculate Upper bound of following For ...Next loop
        lNumBlocks = CInt(Math.Ceiling(parmString.Length / parmBlockLength)) - 1

        ' Example: 12 characters in blocks of 4 give 3 blocks, so "ABCDEFGHIJKL" with '-' becomes
        ' "ABCD-EFGH-IJKL"; a shorter last block is kept, so "ABCDEFGHIJ" becomes "ABCD-EFGH-IJ". An
        ' empty string gives an upper bound of -1, the loop does not run, and "" is returned.
        For lLoopCounter = 0 To lNumBlocks
            lPosition = lLoopCounter * parmBlockLength
            lNewString = lNewString & parmString.Substring(lPosition, Math.Min(parmBlockLength, parmString.Length - lPosition))
            ' add delimiter - except for last block
            If Not lLoopCounter = lNumBlocks Then
                lNewString = lNewString & parmDelimiter
            End If
        Next

        ' Return a valid user-defined result 
        Return lNewString

    End Function

    ' **************************************************************
    '  Function Name : RemoveDelimiters
    ' **************************************************************
    '  Description : Function to remove all extraneous characters
    '  from a string before processing
    Public Function RemoveDelimiters(ByVal pCode As String) As String
        ' Strips spaces, slashes and hyphens, undoing ReformatString: "ABCD-EFGH-IJKL" gives
        ' "ABCDEFGHIJKL". Other separators, such as dots or tabs, are kept.
        Dim lCode As String
        lCode = pCode

        ' remove all spaces
        lCode = lCode.Replace(" ", "")
        ' remove forward slashes
        lCode = lCode.Replace("/", "")
        ' remove hyphens
        lCode = lCode.Replace("-", "")

        Return lCode

    End Function

    ''' <summary>
    ''' Writes the layout ReadProxyFile expects: first "port-server", e.g. 8080 and "proxyhost" give
    ''' "8080-proxyhost", then the encrypted "user:password" line only when a username is given.
    ''' FileMode.Create replaces any earlier file, so saving without a username drops stored
    ''' credentials.
    ''' </summary>
    Public Function SaveProxyFile(ByVal pProxyPort As String, ByVal pPortNumber As Int32, _
    ByVal pProxyUsername As String, ByVal pProxyPassword As String) As Boolean

        ' Declare and initialise local variables
        Dim lProxyValues(1) As String
        Dim lCount As Int32 = 0
        Dim oFileStream As IO.FileStream
        Dim oStreamWriter As IO.StreamWriter
        Dim lLine As String

        ' Set return defaults
        SaveProxyFile = False

        ' store proxy information for internet activations, no encryption needed
        lProxyValues(0) = pPortNumber.ToString & "-" & pProxyPort

        ' Encrypt username & Password if they have been supplied prior to writting to disk
        If Not pProxyUsername = "" Then
            ' The password is joined even when empty, giving "user:". ReadProxyFile splits that
            ' back into the username and an empty password.
            lProxyValues(1) = Encrypt(pProxyUsername.ToString & ":" & pProxyPassword.ToString)
        End If

        Try
            oFileStream = New IO.FileStream(mApplicationPath & "\" & PROXYFILE, _
            IO.FileMode.Create, IO.FileAccess.Write)
            oStreamWriter = New IO.StreamWriter(oFileStream)

            lLine = ""
            For lCount = 0 To 1
                lLine = lProxyValues(lCount)
                ' A second line that was never set is Nothing, which VB's = treats as equal to "".
                ' It is therefore skipped rather than written as a blank line.
                If Not lLine = "" Then
                    oStreamWriter.WriteLine(lLine)
                End If
            Next lCount

            oStreamWriter.Close()

        Catch ex As Exception
            ' Cannot write to file
            Exit Function
        End Try

        ' return value to indicate success
        SaveProxyFile = True

    End Function

    ' **************************************************************
    '  Function Name : WriteLicenseFile
    ' **************************************************************
    '  Description :  Write the license number to the License file.
    ' Returns boolean value False if File Cannot Be Written

    Public Function WriteLicenseFile(ByVal parmLicenseNumber As String) As Boolean
        ' FileMode.Create replaces the file, so it holds only the last number written, as the
        ' single line ReadLicenseFile reads back.
        WriteLicenseFile = False
        Try
            Dim oFileStream As New System.IO.FileStream(mApplicationPath & "\" & LICENSEFILE, IO.FileMode.Create, IO.FileAccess.Write)
            Dim oStreamWriter As New System.IO.StreamWriter(oFileStream)
            oStreamWriter.WriteLine(parmLicenseNumber)
            oStreamWriter.Close()
            WriteLicenseFile = True

        Catch ex As Exception
            Exit Function
        End Try

        ' return value to indicate success
        WriteLicenseFile = True

    End Function


#End Region

    ' **************************************************************
    '  Function Name : nErrorMessage
    ' **************************************************************
    '  Description : Function to return description of error
    '  given  by return code from DLL call
    '  only covers commonly-used CPROT return codes
    '  but can be used as shown to convert any return code given into an error message
    Public Function nErrorMessage(ByVal pErrorNumber As Int32) As String
        Select Case pErrorNumber
            Case CPROT_MISSING_PARM
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_1
            Case CPROT_BAD_PARM
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_2
            Case CPROT_BAD_UNLOCK_CODE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_3
            Case CPROT_PRODUCT_NOT_AUTHORIZED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_4
            Case CPROT_DEMO_EXPIRED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_5
            Case CPROT_EVAL_USES_EXPIRED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_6
            Case CPROT_LEASE_EXPIRED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_7
            Case CPROT_USES_EXHAUSED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_8
            Case CPROT_OPEN_DRIVE_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_9
            Case CPROT_CANNOT_FIND_HARD_DRIVE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_10
            Case CPROT_SERVICE_INSTALL_FAILED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_11
            Case CPROT_SERVICE_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_12
            Case CPROT_HARDDRIVE_READ_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_13
            Case CPROT_HARDDRIVE_WRITE_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_14
            Case CPROT_NO_ROOM_FOR_ENTRY
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_15
            Case CPROT_FIND_ENTRY_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_16
            Case CPROT_INTERNET_DLL_NOT_PRESENT
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_17
            Case CPROT_CANNOT_LOAD_INTERNET_DLL
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_18
            Case CPROT_ERROR_GETTING_UNLOCKING_CODE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_19
            Case CPROT_INVALID_LICENSE_NUMBER
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_20
            Case CPROT_INVALID_INSTALLATION_ID
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_21
            Case CPROT_WRONG_LICENSE_NUMBER
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_22
            Case CPROT_LICENSE_NUMBER_ALREADY_USED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_23
            Case CPROT_CANNOT_ACCESS_WEB_SITE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_24
            Case CPROT_CONCURRENT_USERS_EXCEEDED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_25
            Case CPROT_UNABLE_TO_READ_FROM_MEDIA
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_26
            Case CPROT_UNABLE_TO_WRITE_TO_MEDIA
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_27
            Case CPROT_INVALID_MEDIA_DATA
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_28
            Case CPROT_LICENSE_ALREADY_INSTALLED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_29
            Case CPROT_UNKNOWN_ERROR
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_30
            Case CPROT_INAPPROPRIATE_FUNCTION_CALL
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_31
            Case CPROT_LICENSE_ALREADY_RETURNED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_32
            Case CPROT_DLL_NOT_CUSTOMIZED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_33
            Case CPROT_UNDEFINED_LICENSE_CONDITION
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_34
            Case CPROT_SUBTRACTION_AMOUNT_GREATER_THAN_USES
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_35
            Case CPROT_USER_IS_CHANGING_DATE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_36
            Case CPROT_NO_DRIVE_PRESENT
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_37
            Case CPROT_NOT_INITIALIZED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_38
            Case CPROT_DLLNT_MISSING
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_39
            Case CPROT_DLL9X_MISSING
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_40
            Case CPROT_USBDLL9X_MISSING
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_41
            Case CPROT_ASTDLL_MISSING
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_53
            Case CPROT_ASTDLL_VERSION_NOT_CURRENT
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_54
            Case CPROT_WRITE_DOES_NOT_VERIFY
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_55
            Case CPROT_UNABLE_VERIFY_WRITE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_56
            Case CPROT_FUNCTION_NOT_ALLOWED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_59
            Case CPROT_SERVICE_MISSING
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_63
            Case CPROT_ERROR_GETTING_DISK_SPECIFICATIONS
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_64
            Case CPROT_SERVICE_VERSION_NOT_CURRENT
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_65
            Case CPROT_CANNOT_CONNECT_TO_INTERNET
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_68
            Case CPROT_LICENSE_NUMBER_NOT_AUTHORIZED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_69
            Case CPROT_ERROR_GETTING_REMOVAL_CODE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_70
            Case CPROT_VMWARE_ENVIRONMENT
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_71
            Case CPROT_VPC_ENVIRONMENT
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_72
            Case CPROT_CUSTOMER_REGISTRATION_REQUIRED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_73
            Case CPROT_PROBLEM_WITH_INTERNET_CONNECTION
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_74
            Case CPROT_CANNOT_CONNECT_TO_WEB_SITE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_75
            Case CPROT_SOCKET_ERROR_1
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_76
            Case CPROT_SOCKET_ERROR_2
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_77
            Case CPROT_CANNOT_SEND_DATA
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_78
            Case CPROT_CANNOT_RECEIVE_DATA
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_79
            Case CPROT_LICENSE_READ_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_80
            Case CPROT_LICENSE_WRITE_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_81
            Case CPROT_MEDIA_INITIALIZED_ON_DRIVE_A
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_82
            Case CPROT_NO_INTERNAL_HARD_DRIVES_FOUND
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_83
            Case CPROT_WRONG_COMPUTER
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_84
            Case CPROT_DLLNT_VERSION_NOT_CURRENT
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_85
            Case CPROT_TABLE_ERROR
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_86
            Case CPROT_WIN98_OR_ME
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_87
            Case CPROT_DEMO_TIME_EXPIRED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_88
            Case CPROT_USER_CHANGING_TIME
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_89
            Case CPROT_RETURNED_DATA_ERROR
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_98
            Case CPROT_COMPUTER_IS_BACKDATED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_99
            Case CPROT_INTERNET_CONNECTION_REQUIRED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_100
            Case CPROT_LICENSE_ACTIVATED_ON_DIFFERENT_COMPUTER
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_101
            Case CPROT_UNLOCK_KEY_NOT_ALLOWED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_102
            Case CPROT_MOVE_LICENSE_NOT_ALLOWED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_103
            Case CPROT_DRIVE_DOES_NOT_READ_RELIABLY
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_107
            Case CPROT_INSUFFICIENT_PERMISSIONS
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_108
            Case CPROT_RAM_FAILURE
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_109
            Case CPROT_REGISTER_TRIAL_ERROR
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_110
            Case CPROT_TM_ERROR
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_111
            Case CPROT_CHECK_REGISTRATION_ERROR
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_112
            Case CPROT_TRANSMISSION_ERROR
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_113
            Case CPROT_LICENSE_TABLE_ALTERED1
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_114
            Case CPROT_LICENSE_TABLE_ALTERED2
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_115
            Case CPROT_LICENSE_TABLE_ALTERED3
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_116
            Case CPROT_LICENSE_MUST_BE_REACTIVATED
                Return My.Settings.CA_CPROT_ERROR_RETURN_CODE_117
            Case Else
                Return ""
        End Select


    End Function
    ' ==========================================================
    ' ==========================================================
    ' END VB.NET SECTION FUNCTIONS
    ' ==========================================================
    ' ==========================================================


End Class
