Imports System.Runtime.InteropServices
Module ModUpdate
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
        Return WritePrivateProfileString(appName, keyName, Encrypt(keyValue, _
           "sdfxcvdg", "9tgcv8wf"), IniFileName)
    End Function

    Public Function IniWriteString(ByVal IniFileName As String, _
             ByVal appName As String, ByVal keyName As String, _
             ByVal keyValue As String) As Boolean
        Return WritePrivateProfileString(appName, keyName, keyValue, IniFileName)
    End Function

    Public Function Encrypt( _
      ByVal text As String, _
      ByVal key As String, _
      ByVal init As String _
    ) As String
        Dim cd As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
        Dim iv() As Byte = cd.GetBytes(init)

        Dim des As System.Security.Cryptography.DESCryptoServiceProvider = _
      New System.Security.Cryptography.DESCryptoServiceProvider

        Dim enc_data() As Byte = _
          des.CreateEncryptor(cd.GetBytes(key), iv).TransformFinalBlock( _
            cd.GetBytes(text), 0, text.Length)

        Return Convert.ToBase64String(enc_data)
    End Function

    Public Function Decrypt( _
      ByVal enc_text As String, _
      ByVal key As String, _
      ByVal init As String _
    ) As String
        Dim cd As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding
        Dim iv() As Byte = cd.GetBytes(init)

        Dim enc_data() As Byte = Convert.FromBase64String(enc_text)

        Dim des As System.Security.Cryptography.DESCryptoServiceProvider = _
      New System.Security.Cryptography.DESCryptoServiceProvider

        Dim data() As Byte = _
          des.CreateDecryptor(cd.GetBytes(key), iv).TransformFinalBlock( _
            enc_data, 0, enc_data.Length)

        Return cd.GetString(data)
    End Function
End Module
