Imports System.Runtime.InteropServices
''' <summary>
''' Holds the program's entry point and the helpers that write Upgrade.ini entries and turn the
''' stored password into text and back.
''' </summary>
Module ModUpdate
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for the UI thread, because some dialogs and
    ''' controls rely on COM.
    ''' </summary>
    <STAThread()> _
    Public Sub main()
        Dim dlgM As New frmUpdate
        ' ShowDialog runs the form's message loop modally, so main returns and the program ends
        ' once frmUpdate closes.
        dlgM.ShowDialog()
    End Sub

    ''' <summary>
    ''' The Win32 call writes key=value under the [appName] section of the named ini file, creating
    ''' the file or section if needed, and returns nonzero on success.
    ''' </summary>
    <DllImport("kernel32")> _
   Private Function WritePrivateProfileString(ByVal lpApplicationName As String, _
       ByVal lpKeyName As String, ByVal lpString As String, _
       ByVal lpFileName As String) As Integer
    End Function

    <DllImport("kernel32")> _
    Private Function GetPrivateProfileString(ByVal lpApplicationName As String, _
        ByVal lpKeyName As String, ByVal lpDefault As String, _
        ByVal lpReturnedString As String, ByVal nSize As Integer, _
        ByVal lpFileName As String) As Integer
    End Function

    Public Function IniWritePSW(ByVal IniFileName As String, _
         ByVal appName As String, ByVal keyName As String, _
         ByVal keyValue As String) As Boolean
        ' The nonzero Integer result becomes True. The value is stored through Protect, so whoever
        ' reads the key must pass it to Unprotect, as frmUpdate does for "pwd".
        Return WritePrivateProfileString(appName, keyName, Protect(keyValue), IniFileName)
    End Function

    Public Function IniWriteString(ByVal IniFileName As String, _
             ByVal appName As String, ByVal keyName As String, _
             ByVal keyValue As String) As Boolean
        ' The value is written exactly as given, with no transformation.
        Return WritePrivateProfileString(appName, keyName, keyValue, IniFileName)
    End Function

    ''' <summary>
    ''' Encrypts a password for the ini file with the key that the system keeps for the current user,
    ''' so that the program holds no key that opens it.
    ''' </summary>
    Public Function Protect(ByVal StrInput As String) As String
        ' Base64 keeps the binary blob on one ini line. Its "=" padding is harmless because the
        ' reader splits only at the first "=". Encoding.Default here must match the one in
        ' Unprotect, or non-ASCII characters change on the round trip.
        Return Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.Default.GetBytes(StrInput), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' Decrypts what Protect wrote; a password that an older Upgrade.ini holds in the DES form is
    ''' still read.
    ''' </summary>
    Public Function Unprotect(ByVal StrInput As String) As String
        ' Text that is not valid Base64 raises FormatException, which this Catch does not take, so
        ' it reaches the caller.
        Try
            Return System.Text.Encoding.Default.GetString(System.Security.Cryptography.ProtectedData.Unprotect(Convert.FromBase64String(StrInput), Nothing, System.Security.Cryptography.DataProtectionScope.CurrentUser))
        Catch ex As System.Security.Cryptography.CryptographicException
            ' A failure inside Decrypt is raised from within the Catch block, so it also reaches
            ' the caller.
            Return Decrypt(StrInput, "sdfxcvdg", "9tgcv8wf")
        End Try
    End Function

    ''' <summary>
    ''' DES needs an 8-byte key and an 8-byte IV, so each string must give exactly 8 bytes under
    ''' Encoding.Default, or CreateEncryptor throws.
    ''' </summary>
    Public Function Encrypt(ByVal StrInput As String, ByVal rgbKey As String, ByVal rgbIV As String) As String
        Dim bt() As Byte = System.Text.Encoding.Default.GetBytes(StrInput)

        Dim objMemory As New System.IO.MemoryStream
        Dim objDesCrypto As New System.Security.Cryptography.DESCryptoServiceProvider
        Dim objCryptoStream As New System.Security.Cryptography.CryptoStream(objMemory, objDesCrypto.CreateEncryptor(System.Text.Encoding.Default.GetBytes(rgbKey), System.Text.Encoding.Default.GetBytes(rgbIV)), System.Security.Cryptography.CryptoStreamMode.Write)
        objCryptoStream.Write(bt, 0, bt.Length)
        ' FlushFinalBlock pads and writes the last block. Without it, the tail would be missing
        ' from ToArray. With the default PKCS7 padding, a 5-byte input becomes 8 cipher bytes,
        ' which is 12 Base64 characters.
        objCryptoStream.FlushFinalBlock()
        Return Convert.ToBase64String(objMemory.ToArray())
    End Function

    '''<summary>
    '''解密函数
    ''' </summary>
    ''' <param name="StrInput">需要处理的字符串</param>
    ''' <param name="rgbKey">密钥</param>
    ''' <param name="rgbIV">向量</param>
    ''' <returns>解密后的字符串</returns>
    Public Function Decrypt(ByVal StrInput As String, ByVal rgbKey As String, ByVal rgbIV As String) As String
        Dim bt() As Byte = Convert.FromBase64String(StrInput)
        Dim objMemory As New System.IO.MemoryStream
        Dim objDesCrypto As New System.Security.Cryptography.DESCryptoServiceProvider
        ' The ciphertext is pushed through a decryptor in write mode, so the plain bytes collect
        ' in objMemory.
        Dim objCryptoStream As New System.Security.Cryptography.CryptoStream(objMemory, objDesCrypto.CreateDecryptor(System.Text.Encoding.Default.GetBytes(rgbKey), System.Text.Encoding.Default.GetBytes(rgbIV)), System.Security.Cryptography.CryptoStreamMode.Write)
        objCryptoStream.Write(bt, 0, bt.Length)
        ' Removing the padding here throws CryptographicException when the key, the IV or the data
        ' does not match.
        objCryptoStream.FlushFinalBlock()
        Return System.Text.Encoding.Default.GetString(objMemory.ToArray())
    End Function
End Module
