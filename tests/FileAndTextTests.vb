Imports Xunit

Public Class FileAndTextTests

  ''' <summary>
  ''' Each theory runs once for part 001 and once for part 002. Create returns the part as Object,
  ''' so every member call below is late-bound and resolved at run time.
  ''' </summary>
  <Theory, InlineData("001"), InlineData("002")>
  Public Sub ProxyFileKeepsServerAndEncryptedCredentials(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lHost As String = "", lPort As Integer = 0, lUser As String = "", lPassword As String = ""

    ' SaveProxyFile puts the port, a hyphen and the host on the first line. The second line holds
    ' the credentials in encrypted form, so the username must not appear in it as plain text.
    Assert.True(pa.SaveProxyFile("proxy-host.test", 8080, "alice", "pa:ss"))
    Dim lLines As String() = IO.File.ReadAllLines(AppFile("ProxySettings.txt"))
    Assert.Equal("8080-proxy-host.test", lLines(0))
    Assert.DoesNotContain("alice", lLines(1))

    Assert.True(pa.ReadProxyFile(lHost, lPort, lUser, lPassword))
    ' The password contains a colon, and it must come back whole after decryption.
    Assert.Equal({"proxy-host.test", "8080", "alice", "pa:ss"}, {lHost, lPort.ToString, lUser, lPassword})

    ' Without a username only the server line is written, and it reads back alone.
    Assert.True(pa.SaveProxyFile("other-host.test", 3128, "", ""))
    Assert.True(pa.ReadProxyFile(lHost, lPort, lUser, lPassword))
    ' Only host and port are compared here, so what ReadProxyFile leaves in lUser and lPassword
    ' without a credentials line is not checked.
    Assert.Equal({"other-host.test", "3128"}, {lHost, lPort.ToString})

    Assert.True(pa.DeleteProxyFile())
    ' DeleteProxyFile must report success and remove the file, so that later tests start without
    ' one.
    Assert.False(IO.File.Exists(AppFile("ProxySettings.txt")))
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub ProxyFileWithoutHyphenIsRefusedAndAThirdLineLeavesItWritable(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lHost As String = "", lPort As Integer = 0, lUser As String = "", lPassword As String = ""
    ' Without a hyphen the first line cannot be split into port and host, and reading must report
    ' False.
    IO.File.WriteAllText(AppFile("ProxySettings.txt"), "8080proxyhost" & vbLf)
    Try
      Assert.False(pa.ReadProxyFile(lHost, lPort, lUser, lPassword))
      IO.File.WriteAllText(AppFile("ProxySettings.txt"), "8080-proxyhost" & vbLf & "x" & vbLf & vbLf)
      ' The result of this read is not checked. The call only has to return without throwing and
      ' leave the file writable for the save that follows.
      pa.ReadProxyFile(lHost, lPort, lUser, lPassword)
      Assert.True(pa.SaveProxyFile("proxyhost", 8080, "", ""))
    Finally
      ' The file is removed even when an assertion fails, so no later test reads this malformed
      ' content.
      pa.DeleteProxyFile()
    End Try
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub WithoutProxyFileTheSystemProxyIsTaken(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lHost As String = "", lPort As Integer = 0, lUser As String = "", lPassword As String = ""
    ' With no proxy file, ReadProxyFile falls back to the system proxy, which modVar looks up
    ' through WebRequest.GetSystemWebProxy.
    pa.DeleteProxyFile()

    Environment.SetEnvironmentVariable("http_proxy", "http://system-proxy.test:3128")
    Try
      Assert.True(pa.ReadProxyFile(lHost, lPort, lUser, lPassword))
    Finally
      Environment.SetEnvironmentVariable("http_proxy", Nothing)
    End Try
    Assert.Equal("system-proxy.test", lHost)
    ' The port arrives as an Integer taken from the proxy Uri.
    Assert.Equal(3128, lPort)

    ' With no system proxy the values are left as they are.
    lHost = "kept"
    Assert.True(pa.ReadProxyFile(lHost, lPort, lUser, lPassword))
    Assert.Equal("kept", lHost)
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub LicenseFileIsWrittenReadAndDeleted(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lNumber As String = ""

    Assert.True(pa.WriteLicenseFile("1234-5678"))
    Assert.True(pa.ReadLicenseFile(lNumber))
    Assert.Equal("1234-5678", lNumber)

    Assert.True(pa.DeleteLicenseFile())
    ' Once the file is deleted, ReadLicenseFile reports False.
    Assert.False(pa.ReadLicenseFile(lNumber))
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub CodesAreSplitIntoBlocksAndJoinedAgain(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Assert.Equal("ABCD-EFGH-IJKL", pa.ReformatString("ABCDEFGHIJKL", 4S, "-"c))
    ' Worked example: ten characters in blocks of 4 give "ABCD", "EFGH" and a short tail "IJ",
    ' which is kept as it is and not padded.
    Assert.Equal("ABCD-EFGH-IJ", pa.ReformatString("ABCDEFGHIJ", 4S, "-"c))
    ' Hyphen, space and slash are all dropped as delimiters.
    Assert.Equal("ABCDEFGHIJKL", pa.RemoveDelimiters("ABCD-EFGH IJ/KL"))
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub MessagesHaveFixedWidthFields(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    ' Every argument is trimmed. The section is padded to 50 columns and the code to 5, so -4
    ' becomes "-4   ". After that come "Error" and the message, with each field following a colon.
    Assert.Equal("AuditLicense".PadRight(50) & ":-4   :Error:Execution Error - x", pa.FormatError(" AuditLicense ", -4, " Execution Error - x "))
    Assert.Equal("Install".PadRight(50) & ":0    :Key:done", pa.FormatCLResult("Install", 0, " Key ", "done "))
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub ErrorTextsComeFromTheSettings(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Assert.Equal("The unlock code is not valid.", pa.nErrorMessage(-3))
    Assert.Equal("The licence number is not authorized.", pa.nErrorMessage(-69))
    ' A code with no text in the settings gives an empty string, not an exception.
    Assert.Equal("", pa.nErrorMessage(-42))
    Assert.Equal("", pa.nErrorMessage(7))
  End Sub

  <Theory, InlineData("001"), InlineData("002")>
  Public Sub EncryptedTextDecryptsOnlyWithItsKey(ByVal pPart As String)
    Dim pa As Object = Create(pPart)
    Dim lOther As Object = Create(If(pPart = "001", "002", "001"))
    Dim lSecret As String = pa.Encrypt("user:password")

    Assert.NotEqual("user:password", lSecret)
    Assert.Equal("user:password", pa.Decrypt(lSecret))
    ' The two parts are built with different keys.
    Assert.ThrowsAny(Of Exception)(Function() lOther.Decrypt(lSecret))
    ' ThrowsAny accepts both the CryptographicException of a wrong key and the FormatException
    ' raised by text that is not Base64.
    Assert.ThrowsAny(Of Exception)(Function() pa.Decrypt("not Base64 text"))
  End Sub

End Class
