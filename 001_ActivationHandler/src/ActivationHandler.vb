Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports LogHelper

''' <summary>
''' EncryptUtil keeps one shared RSA provider for the whole process. Initialize must run before
''' Encrypt, or Encrypt uses the provider's own generated key instead of the loaded public key.
''' </summary>
Public Class EncryptUtil
    Private Shared RSA As RSACryptoServiceProvider = New RSACryptoServiceProvider()
    Private Shared ChunkSizeToEncrypt As Integer = 100
    Public Shared Sub Initialize(ByVal publicKeyPath As String)
        Dim publicKeyText As String = File.ReadAllText(publicKeyPath)
        ' FromXmlString replaces the provider's key with the parameters in the XML file. A file
        ' holding only public parameters is enough for Encrypt.
        RSA.FromXmlString(publicKeyText)
    End Sub
    Public Shared Function Encrypt(ByVal dataToEncrypt As Byte()) As Byte()
        ' False selects PKCS#1 v1.5 padding rather than OAEP. The whole array is encrypted in one
        ' call, so its length must not exceed the key size in bytes minus 11.
        Dim EncryptedByteArrayChunk As Byte() = RSA.Encrypt(dataToEncrypt, False)
        Return EncryptedByteArrayChunk
    End Function
End Class
Public Class HttpDataTransfer
    ''' <summary>
    ''' Each byte becomes two uppercase hex digits, so 10 gives "0A" and 255 gives "FF". An empty
    ''' array gives an empty string.
    ''' </summary>
    Public Shared Function ToHexEncodedString(ByVal data As Byte()) As String
        Dim ret As StringBuilder = New StringBuilder()
        Dim b As Byte
        For Each b In data

            Dim dum As String = Convert.ToString(b, 16).ToUpper()

            ' Convert.ToString(b, 16) drops the leading zero for values below 16, so one is added
            ' back to keep every byte two characters wide.
            If (dum.Length = 1) Then
                dum = "0" + dum
            End If

            ret.Append(dum)

        Next 'b

        Return ret.ToString()
    End Function

    ''' <summary>
    ''' Reverses ToHexEncodedString by reading two characters per byte. Integer division drops an
    ''' odd trailing character, so "0AF" yields the single byte 10. An empty string yields an empty
    ''' array, and a non-hex pair throws.
    ''' </summary>
    Public Shared Function FromHexEncodedString(ByVal stringData As String) As Byte()
        Dim ret(stringData.Length \ 2 - 1) As Byte

        For i As Integer = 0 To ret.Length - 1
            ret(i) = Convert.ToByte(stringData.Substring(i * 2, 2), 16)
        Next 'i

        Return ret
    End Function
    ''' <summary>
    ''' Joins the parameters with "&amp;" into a form-encoded body and posts it. It returns the
    ''' response text only for 200 OK; other outcomes and any exception, which is logged, return an
    ''' empty string.
    ''' </summary>
    Function SendHTTPPostRequest(ByVal url As String, ByVal parameters As List(Of Parameter)) As String
        Dim returnValue As String = String.Empty
        Try
            Dim request As HttpWebRequest = HttpWebRequest.Create(url)

            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"

            Dim sb As StringBuilder = New StringBuilder()
            For Each iter As Parameter In parameters
                If sb.Length > 0 Then
                    sb.Append("&" + iter.ToString())
                Else
                    sb.Append("" + iter.ToString())
                End If
            Next

            ' This is a character count. It matches the bytes StreamWriter sends in UTF-8 only
            ' while every character is ASCII.
            request.ContentLength = sb.Length

            ' Disposing the writer flushes and closes the request stream, which must happen before
            ' GetResponse is called.
            Using writer As StreamWriter = New StreamWriter(request.GetRequestStream())
                writer.Write(sb)
            End Using
            Using response As HttpWebResponse = request.GetResponse()
                ' GetResponse throws for error statuses, so this check only turns other non-error
                ' codes, such as 201, into an empty result.
                If response.StatusCode = HttpStatusCode.OK Then
                    Using reader As StreamReader = New StreamReader(response.GetResponseStream())

                        returnValue = reader.ReadToEnd
                    End Using
                End If
            End Using
        Catch ex As Exception
            Logger.Instance.Write(LogLevel.Error, "HttpDataTransfer.cs", "ProcessHTTPPostRequest", ex.Message, ex.StackTrace)
        End Try

        Return returnValue
    End Function

End Class
