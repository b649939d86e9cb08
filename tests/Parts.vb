' The tests share the proxy and licence files, the filechck table and environment variables, so
' they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Public Module Parts

  ''' <summary>
  ''' A clsProductActivation of part 001 (DrareTra) or 002 (ControlActivation), called late-bound so
  ''' that one test serves both.
  ''' </summary>
  Public Function Create(ByVal pPart As String) As Object
    If pPart = "001" Then
      Return New DrareTra.clsProductActivation
    End If
    Return New ControlActivation.clsProductActivation
  End Function

  ''' <summary>
  ''' Where the parts keep their proxy and licence files.
  ''' </summary>
  Public Function AppFile(ByVal pName As String) As String
    Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pName)
  End Function

End Module
