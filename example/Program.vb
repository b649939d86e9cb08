''' <summary>
''' Starts both parts as a host program would: the licence state of each clsProductActivation, an
''' internet activation with the key given on the command line, then the registration check of the
''' activation web service.
''' </summary>
Module Program

  Sub Main(ByVal args As String())
    Dim lKey As String = If(args.Length > 0, args(0), "")

    Dim pa As New DrareTra.clsProductActivation
    Run("DrareTra", pa, lKey)
    Run("ControlActivation", New ControlActivation.clsProductActivation, lKey)

    ' The activation web service is the one that nGetHostName named.
    Dim lClient As New DrareTra.RenleRex.ControlActivation
    lClient.Url = pa.WebServiceURL
    Dim lDone As New Threading.ManualResetEvent(False)
    AddHandler lClient.CheckRegistrationCompleted, Sub(sender, e)
                                                     Console.WriteLine("CheckRegistration: " & If(e.Error Is Nothing, e.Result, e.Error.Message))
                                                     lDone.Set()
                                                   End Sub
    lClient.CheckRegistrationAsync(lKey)
    lDone.WaitOne()
  End Sub

  ' pa is either part's clsProductActivation: both have the same members.
  Private Sub Run(ByVal pPart As String, ByVal pa As Object, ByVal pKey As String)
    Dim lComputerID As String = "", lInstallationID As String = "", lStatus As Integer = 0

    Console.WriteLine("== " & pPart)
    Show("nReturnVersion", Function() pa.nReturnVersion() & ", Version " & pa.Version)
    Show("nGetHostName", Function() pa.nGetHostName() & ", HostName " & pa.HostName & ", WebServiceURL " & pa.WebServiceURL)
    Show("nGetComputerID", Function() pa.nGetComputerID(lComputerID) & ", " & lComputerID)
    Show("nDisplayInstallationID", Function() pa.nDisplayInstallationID(lInstallationID) & ", " & lInstallationID)
    Show("nAuditLicense", Function() pa.nAuditLicense(lStatus) & ", status " & lStatus & ", LicenseStatus " & pa.LicenseStatus & _
      ", LicenseSummary " & pa.LicenseSummary & ", PeriodType " & pa.PeriodType & ", LicensePeriod " & pa.LicensePeriod & _
      ", ExpiryDate " & Format(pa.ExpiryDate, "yyyy-MM-dd"))
    Show("nInternetActivate", Function() pa.nInternetActivate(pKey))
  End Sub

  ' A wrapper's ApplicationException is printed as its message, and the example goes on.
  Private Sub Show(ByVal pLabel As String, ByVal pStep As Func(Of Object))
    Try
      Console.WriteLine(pLabel & ": " & pStep().ToString)
    Catch ex As ApplicationException
      Console.WriteLine(pLabel & ": " & ex.Message)
    End Try
  End Sub

End Module
