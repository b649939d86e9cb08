''' <summary>
''' Values shared by the whole part. Compiled into both parts (001 links this file).
''' </summary>
Module modVar

  ''' <summary>
  ''' Folder of the running application, without a trailing separator; the proxy file and the
  ''' licence file live there.
  ''' </summary>
  Public mApplicationPath As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)

  ''' <summary>
  ''' Host of the system's web proxy for an outside address, or "Not Specified" when there is none.
  ''' </summary>
  Public Function GetProxyServerName() As String
    Dim lProxy As Uri = GetSystemProxy()
    If lProxy Is Nothing Then
      Return "Not Specified"
    End If
    Return lProxy.Host
  End Function

  ''' <summary>
  ''' Port of the system's web proxy as text, or "Not Specified" when there is none.
  ''' </summary>
  Public Function GetProxyServerPort() As String
    Dim lProxy As Uri = GetSystemProxy()
    If lProxy Is Nothing Then
      Return "Not Specified"
    End If
    Return lProxy.Port.ToString
  End Function

  ' Windows' Internet settings, or Mono's http_proxy variable. A proxy that gives back the
  ' address itself means the address is reached directly.
  Private Function GetSystemProxy() As Uri
    Dim lTarget As New Uri("http://www.example.com/")
    Dim lProxy As Uri = System.Net.WebRequest.GetSystemWebProxy().GetProxy(lTarget)
    If lProxy Is Nothing OrElse lProxy = lTarget Then
      Return Nothing
    End If
    Return lProxy
  End Function

End Module
