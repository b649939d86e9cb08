Imports Xunit

''' <summary>
''' The licence functions of both wrappers, through the filechck stand-in, each test on a new trial.
''' </summary>
Public Class LicenceTests
  Implements IDisposable

  ''' <summary>
  ''' xUnit makes a new instance for each test, so each test gets its own table path.
  ''' </summary>
  Private ReadOnly mTable As String = IO.Path.GetTempFileName()

  Public Sub New()
    ' GetTempFileName creates the file. Deleting it again means filechck finds no table, which
    ' this class treats as a new trial.
    IO.File.Delete(mTable)
    Environment.SetEnvironmentVariable("FILECHCK_TABLE", mTable)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Environment variables are process-wide, so both are cleared after every test. Otherwise a
    ' version set by one test would carry into the next.
    Environment.SetEnvironmentVariable("FILECHCK_TABLE", Nothing)
    Environment.SetEnvironmentVariable("FILECHCK_VERSION", Nothing)
    IO.File.Delete(mTable)
  End Sub

  Private Sub WriteTable(ByVal pStart As Date, ByVal pExpiry As Date, ByVal pUses As Integer, ByVal pRemoved As Integer)
    ' The table has four LF-separated lines: "start" and "expiry" dates as yyyyMMdd, then the
    ' "uses" and "removed" counts.
    IO.File.WriteAllText(mTable, String.Format("start {0:yyyyMMdd}" & vbLf & "expiry {1:yyyyMMdd}" & vbLf & "uses {2}" & vbLf & "removed {3}" & vbLf, pStart, pExpiry, pUses, pRemoved))
  End Sub

  Private Sub AssertRefused(ByVal pCall As Action, ByVal pSection As String, ByVal pCode As Integer, ByVal pText As String)
    Dim lError As ApplicationException = Assert.Throws(Of ApplicationException)(pCall)
    ' A refusal arrives as an ApplicationException laid out by FormatError. For example, -3 on
    ' InstallLicense gives "InstallLicense" padded to 50, ":-3   :Error:Execution Error - " and
    ' the text.
    Assert.Equal(pSection.PadRight(50) & ":" & pCode.ToString.PadRight(5) & ":Error:Execution Error - " & pText, lError.Message)
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub AuditOfANewTrial(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lStatus As Integer = 0

    Assert.Equal(0, pa.nAuditLicense(lStatus))
    Assert.Equal(7, lStatus)
    Assert.Equal("Evaluation-Ok", pa.LicenseStatus)
    Assert.Equal("The product runs in evaluation mode.", pa.LicenseSummary)
    Assert.Equal("Demo", pa.PeriodType)
    ' The expiry is 30 days away while LicensePeriod reads 29. The test fixes both values.
    Assert.Equal(29, pa.LicensePeriod)
    Assert.Equal(Today.AddDays(30), pa.ExpiryDate)
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub VersionAndActivationHost(ByVal pPart As String)
    Dim pa As Object = Create(pPart)

    Assert.Equal(593, pa.nReturnVersion())
    Assert.Equal("5.9.3", pa.Version)
    ' The host "localhost:8085" matches the port Service.Main uses by default, and WebServiceURL
    ' is built from it.
    Assert.Equal(0, pa.nGetHostName())
    Assert.Equal("localhost:8085", pa.HostName)
    Assert.Equal("http://localhost:8085/ECOSYSTEM/ControlActivation.asmx", pa.WebServiceURL)
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub ComputerAndInstallationIDs(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lComputerID As String = "", lInstallationID As String = ""

    Assert.Equal(0, pa.nGetComputerID(lComputerID))
    ' The computer ID is four blocks of four uppercase hex digits joined by hyphens.
    Assert.Matches("^[0-9A-F]{4}(-[0-9A-F]{4}){3}$", lComputerID)
    Assert.Equal(0, pa.nDisplayInstallationID(lInstallationID))
    Assert.NotEqual("", lInstallationID)
    ' The InstallationID property keeps the value that nDisplayInstallationID returned.
    Assert.Equal(lInstallationID, pa.InstallationID)
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub UnlockCodeIsRefused(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    AssertRefused(Sub() pa.nInstallLicense("1234-5678-9012"), "InstallLicense", -3, "The unlock code is not valid.")
    AssertRefused(Sub() pa.nInstallLicense(""), "InstallLicense", -1, "A required parameter is missing.")
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub InternetActivationIsRefusedDirectAndThroughAProxy(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    AssertRefused(Sub() pa.nInternetActivate("LICENCE-KEY"), "InternetActivate", -69, "The licence number is not authorized.")
    AssertRefused(Sub() pa.nInternetActivate(""), "InternetActivate", -1, "A required parameter is missing.")

    pa.PortNumber = 8080
    ' Setting PortNumber alone makes the call fail with -2. Once ProxyPort and the credentials are
    ' set too, the call gets back to the licence refusal.
    AssertRefused(Sub() pa.nInternetActivate("LICENCE-KEY"), "InternetActivate", -2, "A parameter is not valid.")
    pa.ProxyPort = "proxy.test"
    pa.ProxyUsername = "alice"
    pa.ProxyPassword = "secret"
    AssertRefused(Sub() pa.nInternetActivate("LICENCE-KEY"), "InternetActivate", -69, "The licence number is not authorized.")
    ' A refused activation leaves LicenseNumber as Nothing.
    Assert.Null(pa.LicenseNumber)

    ' A failed credential step is reported with its own text.
    Environment.SetEnvironmentVariable("FILECHCK_VERSION", "592")
    ' With credentials set and the library at 592, the credential step is refused first. Its whole
    ' formatted line becomes the text of the outer InternetActivate error, whose code is 0.
    AssertRefused(Sub() pa.nInternetActivate("LICENCE-KEY"), "InternetActivate", 0, "EnterAuthenticationInformation".PadRight(50) & _
      ":0    :Error:Execution Error - This function is not allowed with this version of the activation library.")
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub ReturnIsRefused(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    AssertRefused(Sub() pa.nReturnLicense("LICENCE-KEY"), "ReturnLicense", -69, "The licence number is not authorized.")
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub RemovalGivesACodeAndDeactivates(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lCode As String = "", lStatus As Integer = 0

    Assert.Equal(0, pa.nRemoveLicense(lCode))
    Assert.Matches("^[0-9]{20}$", lCode)
    Assert.Equal(-4, pa.nAuditLicense(lStatus))
    Assert.Equal("Deactivated", pa.LicenseStatus)
    Assert.Equal("The licence was removed.", pa.LicenseSummary)
    ' A second removal on a deactivated licence is refused with -4.
    AssertRefused(Sub() pa.nRemoveLicense(lCode), "RemoveLicense", -4, "The product is not authorized.")
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub ExportAndActivationMethodNeedAnActivatedLicence(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lReturnCode As String = "unchanged"
    AssertRefused(Sub() pa.nExportLicense("LICENCE-KEY", lReturnCode), "ExportLicense", -4, "The product is not authorized.")
    ' The refusal comes before the ByRef code is written, so it keeps its old value.
    Assert.Equal("unchanged", lReturnCode)
    AssertRefused(Sub() pa.nGetActivationMethod(), "GetActivationMethod", -4, "The product is not authorized.")
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub UsesExpiryAndUsesLeft(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lMonth As Integer, lDay As Integer, lYear As Integer

    Assert.Equal(9, pa.nUsesLicenseCertificate())
    Assert.Equal(9, pa.nViewUses(1))
    Assert.Equal(9, pa.Uses)
    ' The expiry comes back in three ByRef parts, which the next line rebuilds as a Date.
    Assert.Equal(0, pa.nViewExpirationDate(lMonth, lDay, lYear))
    Assert.Equal(Today.AddDays(30), New Date(lYear, lMonth, lDay))
    Assert.Equal(Today.AddDays(30), pa.ExpiryDate)
  End Sub

  ''' <summary>
  ''' Each case leaves one condition good and the other spent: 10 uses with expiry yesterday, or 0
  ''' uses with 5 days left.
  ''' </summary>
  <Theory, InlineData("001", 10, -1), InlineData("002", 10, -1), InlineData("001", 0, 5), InlineData("002", 0, 5)>
  Public Sub ExpiredOrExhaustedTrialAuditsAsExpired(ByVal pPart As String, ByVal pUses As Integer, ByVal pDaysLeft As Integer)
    Dim pa As Object = Create(pPart)
    Dim lStatus As Integer = 0
    WriteTable(Today.AddDays(-30), Today.AddDays(pDaysLeft), pUses, 0)

    Assert.Equal(-4, pa.nAuditLicense(lStatus))
    Assert.Equal("Evaluation-Expired", pa.LicenseStatus)
    Assert.Equal("The evaluation has expired.", pa.LicenseSummary)
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub AnUnreadableTableFailsTheAudit(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    IO.File.WriteAllText(mTable, "not a table")
    ' A literal 0 is passed for the ByRef status, because the call is expected to throw before any
    ' status matters.
    AssertRefused(Sub() pa.nAuditLicense(0), "AuditLicense", -80, "The licence cannot be read.")
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub LibrariesBelowVersion593RefuseTheNewerCalls(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lText As String = "This function is not allowed with this version of the activation library."
    ' 592 is below 593, so each of the five calls below must be refused with code 0.
    Environment.SetEnvironmentVariable("FILECHCK_VERSION", "592")

    AssertRefused(Sub() pa.nGetHostName(), "GetHostName", 0, lText)
    AssertRefused(Sub() pa.nUsesLicenseCertificate(), "UsesLicenseCertificate", 0, lText)
    AssertRefused(Sub() pa.nExportLicense("LICENCE-KEY", ""), "ExportLicense", 0, lText)
    AssertRefused(Sub() pa.nGetActivationMethod(), "GetActivationMethod", 0, lText)
    AssertRefused(Sub() pa.nEnterAuthenticationInformation("alice", "secret"), "EnterAuthenticationInformation", 0, lText)
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub ViewUsesFormFollowsTheMajorVersion(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lText As String = "This function is not allowed with this version of the activation library."

    ' At 593 the form of nViewUses without an argument is refused. At 480 the one-argument form is
    ' refused instead, and the form without an argument gives 10.
    AssertRefused(Sub() pa.nViewUses(), "ViewUses", 0, lText)
    Environment.SetEnvironmentVariable("FILECHCK_VERSION", "480")
    AssertRefused(Sub() pa.nViewUses(1), "ViewUses", 0, lText)
    Assert.Equal(10, pa.nViewUses())
    Assert.Equal(10, pa.Uses)
  End Sub

End Class
