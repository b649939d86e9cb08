''' <summary>
''' Symmetric encryption of the proxy credentials. Compiled into both parts (001 links this file), so
''' the root namespace makes it DrareTra.Encryption in one and ControlActivation.Encryption in the
''' other.
''' </summary>
Namespace Encryption

  Public Class Symmetric

    Public Enum Provider
      Rijndael
    End Enum

    ' Used when the caller asks for the default initialisation vector, so that text encrypted by
    ' one instance can be decrypted by another.
    Private Shared ReadOnly DefaultIV As Byte() = System.Text.Encoding.ASCII.GetBytes("@1B2c3D4e5F6g7H8")

    Private mAlgorithm As System.Security.Cryptography.SymmetricAlgorithm

    ''' <summary>
    ''' With pUseDefaultInitializationVector False, the algorithm's own random vector is kept, and
    ''' only this instance can decrypt what it encrypts.
    ''' </summary>
    Public Sub New(ByVal pProvider As Provider, ByVal pUseDefaultInitializationVector As Boolean)
      mAlgorithm = New System.Security.Cryptography.RijndaelManaged
      If pUseDefaultInitializationVector Then
        mAlgorithm.IV = DefaultIV
      End If
    End Sub

    Public Function Encrypt(ByVal pData As Data, ByVal pKey As Data) As Data
      Return Transform(pData, mAlgorithm.CreateEncryptor(KeyBytes(pKey), mAlgorithm.IV))
    End Function

    ''' <summary>
    ''' Throws a CryptographicException when the key is not the one the data was encrypted with.
    ''' </summary>
    Public Function Decrypt(ByVal pData As Data, ByVal pKey As Data) As Data
      Return Transform(pData, mAlgorithm.CreateDecryptor(KeyBytes(pKey), mAlgorithm.IV))
    End Function

    ' The key text is cut or padded with zeros to the algorithm's key size.
    Private Function KeyBytes(ByVal pKey As Data) As Byte()
      Dim lKey As Byte() = pKey.Bytes
      ReDim Preserve lKey(mAlgorithm.KeySize \ 8 - 1)
      Return lKey
    End Function

    Private Function Transform(ByVal pData As Data, ByVal pTransform As System.Security.Cryptography.ICryptoTransform) As Data
      Dim lResult As New Data
      lResult.Bytes = pTransform.TransformFinalBlock(pData.Bytes, 0, pData.Bytes.Length)
      Return lResult
    End Function

  End Class

  ''' <summary>
  ''' Bytes given as text (UTF-8) or as Base64.
  ''' </summary>
  Public Class Data

    Friend Bytes As Byte() = New Byte() {}

    Public Sub New()
    End Sub

    Public Sub New(ByVal pText As String)
      Bytes = System.Text.Encoding.UTF8.GetBytes(pText)
    End Sub

    ''' <summary>
    ''' Setting text that is not Base64 throws a FormatException.
    ''' </summary>
    Public Property Base64() As String
      Get
        Return Convert.ToBase64String(Bytes)
      End Get
      Set(ByVal Value As String)
        Bytes = Convert.FromBase64String(Value)
      End Set
    End Property

    Public Function ToBase64() As String
      Return Base64
    End Function

    Public Overrides Function ToString() As String
      Return System.Text.Encoding.UTF8.GetString(Bytes)
    End Function

  End Class

End Namespace
