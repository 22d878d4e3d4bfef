' Encrypts ASCII text with a Rijndael transform into Base64 and decrypts such Base64 back into
' text, using one key and one IV kept in shared fields for the whole process. Encryption generates
' a missing key (256-bit) or IV through CreateKeyOrIV. Decryption never generates them, so it
' succeeds only after an encryption in the same process or after the key and IV were set through
' the properties. Any failure in either path gives an empty string, not an exception.
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text


Public Class Verschluesselung
    Private Shared RijndaelManagedKey As Byte()
    Private Shared RijndaelManagedIV As Byte() = Nothing

    ''' <summary>
    ''' Get returns the stored array itself, not a copy. Setting Nothing makes the next encryption
    ''' generate a fresh key, after which earlier ciphertexts no longer decrypt.
    ''' </summary>
    Public Shared Property ReturnKey As Byte()
        Get
            Return RijndaelManagedKey
        End Get
        Set(value As Byte())
            RijndaelManagedKey = value
        End Set
    End Property

    Public Shared Property ReturnIV As Byte()
        Get
            Return RijndaelManagedIV
        End Get
        Set(value As Byte())
            RijndaelManagedIV = value
        End Set
    End Property

    ''' <param name="Index">
    ''' 0 - encrypt string
    ''' 1 - decrypt string  
    ''' </param>
    ''' <param name="Source">
    ''' Encrypt  - ASCIIString
    ''' Decrypt  - Base64 string  
    ''' </param>
    ''' <returns>Return  EncryptString or DecryptString</returns>
    Public Shared Function EncryptDecryptString(ByVal Index As Integer, ByVal Source As String) As String
        Select Case Index
            Case 0 'Encrypt
                If String.IsNullOrEmpty(Source) Then Return String.Empty
                Dim RetVal As String = String.Empty
                ' ASCII encoding turns any non-ASCII character into '?', so such characters come
                ' back as '?' after decryption.
                Dim buff As Byte() = ASCIIEncoding.ASCII.GetBytes(Source)
                Dim enc As Byte() = New Byte() {}
                Try
                    Dim encStream As New MemoryStream(buff.Length)
                    Dim AESCryptoService As New RijndaelManaged
                    ' On the first call both fields are Nothing, so a 32-byte key and a 16-byte IV
                    ' are generated here. Later calls reuse them unchanged.
                    CreateKeyOrIV(0, AESCryptoService)
                    CreateKeyOrIV(1, AESCryptoService)
                    If (RijndaelManagedKey Is Nothing) OrElse (RijndaelManagedIV Is Nothing) Then
                        Throw New NullReferenceException("Error")
                    End If
                    Dim aesEncryptor As ICryptoTransform = AESCryptoService.CreateEncryptor(DirectCast(RijndaelManagedKey.Clone(), Byte()), DirectCast(RijndaelManagedIV.Clone(), Byte()))
                    Dim cs As New CryptoStream(encStream, aesEncryptor, CryptoStreamMode.Write)
                    cs.Write(buff, 0, buff.Length)
                    ' Adds padding up to a full 16-byte block, e.g. 20 text bytes become 32 cipher
                    ' bytes, which give 44 Base64 characters.
                    cs.FlushFinalBlock()
                    enc = encStream.ToArray()
                    encStream.Close()
                    cs.Close()
                    aesEncryptor.Dispose()
                    AESCryptoService.Clear()
                    RetVal = Convert.ToBase64String(enc)
                Catch ex As Exception

                End Try
                Return RetVal
            Case 1 'Decrypt
                If String.IsNullOrEmpty(Source) Then Return String.Empty
                Dim RetVal As String = ""
                Try
                    Dim enc As Byte() = Convert.FromBase64String(Source)
                    ' New Byte(n) holds n+1 elements. Plaintext is never longer than its padded
                    ' ciphertext, so this one buffer always holds it: 32 cipher bytes give 33
                    ' slots, of which 20 are filled.
                    Dim dec() As Byte = New Byte(enc.Length) {} '+ 1 
                    Dim AESCryptoService As New RijndaelManaged
                    Dim decStream As MemoryStream = New MemoryStream(enc)
                    If (RijndaelManagedKey Is Nothing) OrElse (RijndaelManagedIV Is Nothing) Then
                        Throw New NullReferenceException("Error")
                    End If
                    Dim aesDecryptor As ICryptoTransform = AESCryptoService.CreateDecryptor(DirectCast(RijndaelManagedKey.Clone(), Byte()), DirectCast(RijndaelManagedIV.Clone(), Byte()))
                    Dim cs As New CryptoStream(decStream, aesDecryptor, CryptoStreamMode.Read)
                    Dim total As Integer = 0
                    Dim n As Integer = cs.Read(dec, 0, dec.Length)
                    ' Read may return fewer bytes than asked, so the loop reads until it returns
                    ' 0, and total counts only the bytes actually decrypted.
                    While n > 0
                        total += n
                        n = cs.Read(dec, total, dec.Length - total)
                    End While
                    decStream.Close()
                    cs.Close()
                    aesDecryptor.Dispose()
                    AESCryptoService.Clear()
                    RetVal = ASCIIEncoding.ASCII.GetString(dec, 0, total)
                Catch ex As Exception

                End Try
                Return RetVal
            Case Else
                Return String.Empty
        End Select
    End Function

    Private Shared Sub CreateKeyOrIV(ByVal Index As Integer, ByVal ri As RijndaelManaged)
        ' Captures the fields before any generation, so the Nothing checks below see the state
        ' from before this call.
        Dim RijndaelManagedProp_Key = RijndaelManagedKey
        Dim RijndaelManagedProp_iv = RijndaelManagedIV

        Select Case Index
            Case 0
                If RijndaelManagedProp_Key Is Nothing Then
                    ' The key size is set before GenerateKey so that the generated key is 32 bytes
                    ' rather than the transform's default size.
                    ri.KeySize = 256
                    With ri
                        .GenerateKey()
                        RijndaelManagedKey = .Key
                    End With
                End If
            Case 1
                With ri
                    If RijndaelManagedProp_iv Is Nothing Then
                        .GenerateIV()
                        RijndaelManagedIV = .IV
                    End If
                End With
        End Select

    End Sub
End Class
