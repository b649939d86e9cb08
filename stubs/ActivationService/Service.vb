''' <summary>
''' Stand-in for the vendor's activation and registration web service, which cannot be had here. It
''' answers SOAP 1.1 requests for the ten operations of the RenleRex client on
''' http://localhost:PORT/ECOSYSTEM/ControlActivation.asmx (port 8085 unless given on the command
''' line). Like the server it stands for when it refuses, every operation answers "FAIL"; an
''' operation it does not know gets a SOAP fault.
''' </summary>
Public Module Service

  Private Const SOAP As String = "http://schemas.xmlsoap.org/soap/envelope/"

  Private ReadOnly Operations As String() = {"CheckRegistration", "GetRegDefinition", "LoadTrialNotes", "GetTrialRegDefinition", "CheckUserName", "TrialRegActivate", "RegisterExisting", "RegActivate", "GetComboData", "GetTrialComboData"}

  Public Sub Main(ByVal args As String())
    Dim lPort As Integer = If(args.Length > 0, CInt(args(0)), 8085)
    Start(lPort)
    Console.WriteLine("Activation service stand-in on http://localhost:" & lPort & "/ECOSYSTEM/ControlActivation.asmx")
    Threading.Thread.Sleep(Threading.Timeout.Infinite)
  End Sub

  ''' <summary>
  ''' Listens on the port and answers on a background thread until the listener is stopped.
  ''' </summary>
  Public Function Start(ByVal pPort As Integer) As Net.HttpListener
    Dim lListener As New Net.HttpListener
    lListener.Prefixes.Add("http://localhost:" & pPort & "/ECOSYSTEM/")
    lListener.Start()
    Dim lThread As New Threading.Thread(Sub() Serve(lListener))
    lThread.IsBackground = True
    lThread.Start()
    Return lListener
  End Function

  Private Sub Serve(ByVal pListener As Net.HttpListener)
    Do
      Dim lContext As Net.HttpListenerContext
      Try
        lContext = pListener.GetContext()
      Catch ex As Exception
        Exit Sub
      End Try
      Dim lReply As String = Answer(lContext.Request)
      lContext.Response.StatusCode = If(lReply.Contains("<soap:Fault>"), 500, 200)
      lContext.Response.ContentType = "text/xml; charset=utf-8"
      Dim lBytes As Byte() = Text.Encoding.UTF8.GetBytes(lReply)
      lContext.Response.OutputStream.Write(lBytes, 0, lBytes.Length)
      lContext.Response.Close()
    Loop
  End Sub

  ' The operation is the first element in the SOAP body.
  Private Function Answer(ByVal pRequest As Net.HttpListenerRequest) As String
    Dim lOperation As String
    Try
      Dim lRequest As New Xml.XmlDocument
      lRequest.Load(pRequest.InputStream)
      Dim lNames As New Xml.XmlNamespaceManager(lRequest.NameTable)
      lNames.AddNamespace("soap", SOAP)
      lOperation = lRequest.SelectSingleNode("/soap:Envelope/soap:Body/*", lNames).LocalName
    Catch ex As Exception
      Return Fault("The request is not a SOAP message.")
    End Try

    If Not pRequest.Url.AbsolutePath.EndsWith("/ControlActivation.asmx") OrElse Array.IndexOf(Operations, lOperation) < 0 Then
      Return Fault("Unknown operation: " & lOperation)
    End If
    Return Envelope("<" & lOperation & "Response xmlns=""http://tempuri.org/""><" & lOperation & "Result>FAIL</" & lOperation & "Result></" & lOperation & "Response>")
  End Function

  Private Function Fault(ByVal pText As String) As String
    Return Envelope("<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & pText & "</faultstring></soap:Fault>")
  End Function

  Private Function Envelope(ByVal pBody As String) As String
    Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SOAP & """><soap:Body>" & pBody & "</soap:Body></soap:Envelope>"
  End Function

End Module
