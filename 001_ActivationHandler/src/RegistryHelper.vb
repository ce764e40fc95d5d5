Imports Microsoft.Win32
Imports LogHelper

''' <summary>
''' RegistryHelper keeps per-softType trial state under the current user's registry: install date,
''' expired flag and version. Each value is stored Base64-encoded.
''' </summary>
Public NotInheritable Class RegistryHelper
    Private Shared KeyName As String = "MicrosoftTemplateViewer"
    Private Shared valueInstalledDate As String = "Data1"
    Private Shared valueIsExpired As String = "Data2"
    Private Shared valueVersion As String = "Data3"
    ''' <summary>
    ''' After decoding, a stored flag counts as expired only when it exactly equals this marker.
    ''' </summary>
    Private Shared expired As String = "---"
    Private Shared notExpired As String = "-8--"

    ''' <summary>
    ''' This holds the result of the most recent IsExpired call that got past the flag check.
    ''' </summary>
    Public Shared RemainingDays As Integer

    Private Sub New()

    End Sub
    ''' <summary>
    ''' GetKey runs first and may create or reset the key. An expired flag returns True at once;
    ''' otherwise the remaining days are computed from the stored date.
    ''' </summary>
    Public Shared Function IsExpired(ByVal softType As String, Optional ByVal callerVersion As String = "") As Boolean
        Dim keyHandle As RegistryKey = Nothing
        Try
            keyHandle = GetKey(softType, callerVersion)
            Dim value As Object = keyHandle.GetValue(valueIsExpired)
            Dim strValue As String = Decrypt(value.ToString())

            If (strValue = expired) Then
                Return True
            End If

            value = keyHandle.GetValue(valueInstalledDate)
            strValue = Decrypt(value.ToString())
            ' The date is written with DateTime.ToString and read with Convert.ToDateTime, both
            ' using the current culture. A string that fails to parse lands in the Catch.
            Dim dateValue As DateTime = Convert.ToDateTime(strValue)
            ' TimeSpan.Days truncates toward zero. An install 10 days ago leaves 20; one 29.5 days
            ' ago leaves 0.5 days, which gives 0 and counts as expired.
            Dim span As TimeSpan = dateValue.AddDays(30) - DateTime.UtcNow
            RemainingDays = span.Days

            If (RemainingDays <= 0) Then
                ' The flag is persisted so that later calls return True at the first check without
                ' rereading the date.
                keyHandle.SetValue(valueIsExpired, Encrypt(expired))
                keyHandle.Flush()
                Return True
            End If
            Return False
        Catch ex As Exception
            Logger.Instance.Write(LogLevel.Error, "RegistryHelper.cs", "IsExpired", ex.Message & Environment.NewLine & ex.StackTrace)
            Return False
        Finally
            If keyHandle IsNot Nothing Then
                keyHandle.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Opens the key writable, creating it with the current UTC time, a not-expired flag and the
    ''' caller's version if it is absent. A different non-empty callerVersion resets the date and
    ''' flag, which restarts the 30 days. An empty callerVersion never changes the stored version.
    ''' </summary>
    Private Shared Function GetKey(ByVal softType As String, ByVal callerVersion As String) As RegistryKey
        Dim keyHandle As RegistryKey = Nothing
        Try
            keyHandle = Registry.CurrentUser.OpenSubKey("Software\Microsoft\" & KeyName & "\" & softType, True)

            If keyHandle Is Nothing Then
                keyHandle = Registry.CurrentUser.CreateSubKey("Software\Microsoft\" & KeyName & "\" & softType)
                keyHandle.SetValue(valueInstalledDate, Encrypt(DateTime.UtcNow.ToString()))
                keyHandle.SetValue(valueIsExpired, Encrypt(notExpired))
                keyHandle.SetValue(valueVersion, Encrypt(callerVersion))
                keyHandle.Flush()
            End If
            Dim value As Object = keyHandle.GetValue(valueVersion)
            If value Is Nothing Then
                Logger.Instance.Write(LogLevel.Debug, "RegistryHelper.cs", "GetKey", "Version tag not found :version:" & callerVersion)
                If Not [String].IsNullOrEmpty(callerVersion) Then
                    keyHandle.SetValue(valueVersion, Encrypt(callerVersion))
                    keyHandle.Flush()
                End If
            Else
                Dim strVersion As String = Decrypt(keyHandle.GetValue(valueVersion).ToString())
                If Not [String].IsNullOrEmpty(callerVersion) And strVersion <> callerVersion Then
                    Logger.Instance.Write(LogLevel.Debug, "RegistryHelper.cs", "GetKey", "old version:" & strVersion)
                    Logger.Instance.Write(LogLevel.Debug, "RegistryHelper.cs", "GetKey", "new version:" & callerVersion)
                    keyHandle.SetValue(valueInstalledDate, Encrypt(DateTime.UtcNow.ToString()))
                    keyHandle.SetValue(valueVersion, Encrypt(callerVersion))
                    keyHandle.SetValue(valueIsExpired, Encrypt(notExpired))
                    keyHandle.Flush()
                End If
            End If
            Return keyHandle
        Catch ex As Exception
            ' Any registry error returns Nothing, leaving IsExpired's handler to deal with the
            ' failed lookup.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Encodes the ASCII bytes as Base64, so any non-ASCII character is stored as "?". Decrypt
    ''' reverses this and throws on input that is not Base64.
    ''' </summary>
    Private Shared Function Encrypt(ByVal data As String) As String
        Return System.Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(data))
    End Function

    Private Shared Function Decrypt(ByVal data As String) As String
        Return System.Text.Encoding.ASCII.GetString(System.Convert.FromBase64String(data))
    End Function
End Class
