Imports LogHelper
Imports System.IO
Imports System.Reflection
Imports System.Xml.Serialization

''' <summary>
''' ActivationManager is a singleton that loads activation details from a file beside this assembly.
''' It decides activation by comparing the stored key with a hash of the machine's MAC address plus
''' a salt.
''' </summary>
Public Class ActivationManager

#Region "Fields"
    Private Shared m_Instance As ActivationManager
    Private m_ActivatinInfo As ActivationDetails = New ActivationDetails()
    Private m_FileName As String = String.Empty
    ''' <summary>
    ''' IsActivatedNew throws unless both of these are non-empty. Both are also part of the hashed
    ''' input in IsActivatedVersion.
    ''' </summary>
    Public Soft_Type As String = String.Empty
    Public Version_Number As String = String.Empty
    Private m_IsTrial As Boolean
    Private m_Is30DaysTrial As Boolean
    Private m_RemainingDays As Integer
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The instance is created on first access, and its constructor reads the registration file at
    ''' that moment.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As ActivationManager
        Get
            If m_Instance Is Nothing Then
                m_Instance = New ActivationManager()
            End If
            Return m_Instance
        End Get
    End Property

    Public Property ActivationInfo() As ActivationDetails
        Get
            Return m_ActivatinInfo
        End Get
        Set(ByVal value As ActivationDetails)
            m_ActivatinInfo = value
        End Set
    End Property

    Public Property IsTrial() As Boolean
        Get
            Return m_IsTrial
        End Get
        Set(ByVal value As Boolean)
            m_IsTrial = value
        End Set
    End Property

    Public Property Is30DaysTrial() As Boolean
        Get
            Return m_Is30DaysTrial
        End Get
        Set(ByVal value As Boolean)
            m_Is30DaysTrial = value
        End Set
    End Property

    ''' <summary>
    ''' This is set only when IsActivatedNew takes the trial path. Otherwise it keeps its previous
    ''' value, which starts at 0.
    ''' </summary>
    Public ReadOnly Property RemainingDays() As Integer
        Get
            Return m_RemainingDays
        End Get
    End Property

    Private Sub New()
        ' The directory is that of the executing assembly, meaning this library, not the calling
        ' application.
        Dim pathAct As String = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
        m_FileName = Path.Combine(pathAct, Constants.REGISTRATION_INFO_FILE)
        LoadFromFile()
    End Sub

    Public Sub SaveToFile()
        Dim serializer As New XmlSerializer(GetType(ActivationDetails))
        ' StreamWriter creates or truncates the file, so the current ActivationInfo fully replaces
        ' earlier contents.
        Dim textWriter As TextWriter = New StreamWriter(m_FileName)
        serializer.Serialize(textWriter, m_ActivatinInfo)
        textWriter.Close()
    End Sub

    ''' <summary>
    ''' The file is reread on every call, and the result replaces ActivationInfo. A missing or
    ''' zero-length file leaves ActivationInfo unchanged and returns an empty string, which then
    ''' never equals a computed hash.
    ''' </summary>
    Public Function LoadFromFile() As String
        Dim key As String = String.Empty
        If System.IO.File.Exists(m_FileName) Then
            Dim fInfo As FileInfo = New FileInfo(m_FileName)
            If (fInfo.Length > 0) Then
                Dim serializer As New XmlSerializer(GetType(ActivationDetails))
                Dim fileStream As New FileStream(m_FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                m_ActivatinInfo = CType(serializer.Deserialize(fileStream), ActivationDetails)
                fileStream.Close()
                key = Util.DecryptData(m_ActivatinInfo.key, "YOUR_ENCRYPTION_KEY")
            End If
        End If
        Return key
    End Function

    Public Function IsActivated() As Boolean
        Try
            Dim key As String = LoadFromFile()
            ' The key is uppercased and the MAC lowercased, but Equals is case-sensitive, so a
            ' match needs ComputeHash to produce the key's uppercase form.
            key = key.ToUpper()
            Dim mac As String = Util.GetMacAddress.ToLower()
            Dim hash As String = Util.ComputeHash(mac + "YOUR_ACTIVATION_SALT")

            If (key.Equals(hash)) Then
                Logger.Instance.Write(LogLevel.Debug, "ActivationManager.vb", "IsActivated", "Valid serial key...")
                Return True
            End If
            Logger.Instance.Write(LogLevel.Debug, "ActivationManager.vb", "IsActivated", "InValid serial key...")
            Return False
        Catch ex As Exception
            Logger.Instance.Write(LogLevel.Error, "IsActivated", ex.Message, ex.StackTrace)
            Return False
        End Try
    End Function

    Public Function IsActivatedVersion() As Boolean
        Try
            Dim key As String = LoadFromFile()
            key = key.ToUpper()
            Dim mac As String = Util.GetMacAddress.ToLower()
            ' Unlike IsActivated, the hashed input is the MAC, then Soft_Type, then
            ' Version_Number, then the salt. A key issued for one product and version therefore
            ' fails for another.
            Dim hash As String = Util.ComputeHash(mac + Soft_Type + Version_Number + "YOUR_ACTIVATION_SALT")

            If (key.Equals(hash)) Then
                Logger.Instance.Write(LogLevel.Debug, "ActivationManager.vb", "IsActivatedVersion", "Valid serial key...")
                Return True
            End If
            Logger.Instance.Write(LogLevel.Debug, "ActivationManager.vb", "IsActivatedVersion", "InValid serial key...")
            Return False
        Catch ex As Exception
            Logger.Instance.Write(LogLevel.Error, "IsActivated", ex.Message, ex.StackTrace)
            Return False
        End Try
    End Function

    Public Function IsActivatedNew() As Boolean
        ' This check sits outside the Try, so the caller receives the exception instead of a False
        ' result.
        If [String].IsNullOrEmpty(Soft_Type) Or [String].IsNullOrEmpty(Version_Number) Then Throw New Exception("Software type OR Version number not set, Please set 'Soft_Type' and 'Version_Number' property.")

        Try
            ' The flag is reset first so that a trial result from an earlier call does not survive
            ' a later full activation or expiry.
            m_Is30DaysTrial = False
            Dim key As String = LoadFromFile()
            key = key.ToUpper()
            Dim mac As String = Util.GetMacAddress.ToLower()
            Dim hash As String = Util.ComputeHash(mac + Soft_Type + Version_Number + "YOUR_ACTIVATION_SALT")

            If (key.Equals(hash)) Then
                Logger.Instance.Write(LogLevel.Debug, "ActivationManager.vb", "IsActivatedNew", "Valid serial key...")
                Return True
            End If
            Logger.Instance.Write(LogLevel.Debug, "ActivationManager.vb", "IsActivatedNew", "InValid serial key...")
            Dim v As Version = Assembly.GetCallingAssembly().GetName().Version
            Dim strVersion As String = v.Major.ToString() & "." & v.Minor.ToString() & "." & v.Build.ToString()

            ' IsExpired also returns False when it fails, so an error there leads into trial mode.
            If Not RegistryHelper.IsExpired(Soft_Type, strVersion) Then
                Logger.Instance.Write(LogLevel.Debug, "ActivationManager.cs", "IsActivatedNew", "Not expired- running in trial mode")
                m_RemainingDays = RegistryHelper.RemainingDays
                m_Is30DaysTrial = True
                Return True
            End If
            Logger.Instance.Write(LogLevel.Debug, "ActivationManager.cs", "IsActivatedNew", "30 days expired- running in demostration mode")
            Return False
        Catch ex As Exception
            Logger.Instance.Write(LogLevel.Error, "ActivationManager.cs", "IsActivatedNew", ex.Message, ex.StackTrace)
            Return False
        End Try
    End Function


#End Region
End Class
