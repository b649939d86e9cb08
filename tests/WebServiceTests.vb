Imports Xunit
Imports DrareTra.RenleRex

''' <summary>
''' The RenleRex client of the activation web service, against the service stand-in.
''' </summary>
Public Class WebServiceTests

  ''' <summary>
  ''' Turns the event-based async call into a blocking one. The handler stores the event arguments
  ''' and sets lDone, and the test then waits at most 30 seconds for it.
  ''' </summary>
  Private Function CheckRegistration(ByVal pClient As DrareTra.RenleRex.ControlActivation) As CheckRegistrationCompletedEventArgs
    Dim lDone As New Threading.ManualResetEvent(False)
    Dim lResult As CheckRegistrationCompletedEventArgs = Nothing
    AddHandler pClient.CheckRegistrationCompleted, Sub(sender, e)
                                                     lResult = e
                                                     lDone.Set()
                                                   End Sub
    pClient.CheckRegistrationAsync("LICENCE-KEY", "state")
    Assert.True(lDone.WaitOne(30000))
    ' The user state passed with the call must come back unchanged in the event arguments.
    Assert.Equal("state", lResult.UserState)
    Return lResult
  End Function

  <Fact>
  Public Sub AsyncCallBringsTheServiceAnswer()
    ' Disposing the listener at the end of Using makes GetContext throw, which ends the Serve
    ' loop.
    Using lService As Net.HttpListener = ActivationService.Service.Start(8085)
      Dim lResult As CheckRegistrationCompletedEventArgs = CheckRegistration(New DrareTra.RenleRex.ControlActivation)
      Assert.Null(lResult.Error)
      ' The service answers "FAIL" to every known operation.
      Assert.Equal("FAIL", lResult.Result)
    End Using
  End Sub

  <Fact>
  Public Sub WithNothingListeningTheErrorArrivesAndResultThrows()
    Dim lClient As New DrareTra.RenleRex.ControlActivation
    ' Nothing listens on port 1, so the connection fails.
    lClient.Url = "http://localhost:1/ECOSYSTEM/ControlActivation.asmx"
    Dim lResult As CheckRegistrationCompletedEventArgs = CheckRegistration(lClient)

    Assert.IsType(Of Net.WebException)(lResult.Error)
    Assert.False(lResult.Cancelled)
    ' When Error is set, reading Result throws a TargetInvocationException that wraps the error.
    Assert.Throws(Of Reflection.TargetInvocationException)(Function() lResult.Result)
  End Sub

End Class
