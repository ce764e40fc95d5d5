Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Text

Public NotInheritable Class Util
    ''' <summary>
    ''' The salt is fixed, so a password always derives the same key and IV, and data encrypted in
    ''' one run decrypts in another.
    ''' </summary>
    Private Shared ReadOnly Salt As Byte() = Encoding.ASCII.GetBytes("ActivationHandler")

    ''' <summary>
    ''' The address of the first working network card, which serves as the machine ID.
    ''' </summary>
    Public Shared Function GetMacAddress() As String
        ' Interfaces are taken in the order the system lists them, and the first one that is Up
        ' with a non-empty address wins. If none qualifies, the result is an empty string.
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            Dim address As String = nic.GetPhysicalAddress().ToString()
            If nic.OperationalStatus = OperationalStatus.Up AndAlso address.Length > 0 Then Return address
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' The upper-case hex MD5 digest of the text.
    ''' </summary>
    Public Shared Function ComputeHash(ByVal text As String) As String
        Using md5 As MD5 = MD5.Create()
            ' The digest is upper-case hex with two digits per byte, so byte 0xAB becomes "AB".
            Return HttpDataTransfer.ToHexEncodedString(md5.ComputeHash(Encoding.UTF8.GetBytes(text)))
        End Using
    End Function

    Public Shared Function EncryptData(ByVal text As String, ByVal password As String) As String
        Using aes As Aes = CreateAes(password), output As New MemoryStream()
            ' The CryptoStream is disposed before output.ToArray, which flushes the final padded
            ' block into the output.
            Using crypto As New CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write)
                Dim data As Byte() = Encoding.UTF8.GetBytes(text)
                crypto.Write(data, 0, data.Length)
            End Using
            Return Convert.ToBase64String(output.ToArray())
        End Using
    End Function

    Public Shared Function DecryptData(ByVal text As String, ByVal password As String) As String
        ' Null or empty input gives an empty string, and non-Base64 text throws in
        ' Convert.FromBase64String.
        If String.IsNullOrEmpty(text) Then Return String.Empty
        Dim data As Byte() = Convert.FromBase64String(text)
        Using aes As Aes = CreateAes(password)
            Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    Private Shared Function CreateAes(ByVal password As String) As Aes
        ' This uses PBKDF2 with 1000 iterations. The key is the first 32 derived bytes and the IV
        ' the next 16, so the order of the two GetBytes calls fixes both.
        Dim keys As New Rfc2898DeriveBytes(password, Salt, 1000)
        Dim aes As Aes = Aes.Create()
        aes.Key = keys.GetBytes(32)
        aes.IV = keys.GetBytes(16)
        Return aes
    End Function
End Class
