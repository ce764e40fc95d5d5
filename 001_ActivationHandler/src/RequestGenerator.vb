' Builds form parameter lists and posts them to the activation server at ServerURL through
' HttpDataTransfer. The authentication request sends only a command code and an encrypted token,
' then turns the server's reply into a Boolean. The serial request reads customer and machine
' details from the shared ActivationManager.Instance.ActivationInfo and returns the server's reply
' unparsed. ServerURL must be set before either request is sent.
Imports ActivationHandler.HttpDataTransfer
Imports System.Text
Imports LogHelper

Public Class RequestGenerator


    ''' <summary>
    ''' Both request methods post to this address, so it must be set before either of them is
    ''' called.
    ''' </summary>
    Private m_ServerURl As String

    Public Property ServerURL() As String
        Get
            Return m_ServerURl
        End Get
        Set(ByVal value As String)
            m_ServerURl = value
        End Set
    End Property

    Public Function SendAuthenticateRequest() As Boolean


        Dim isAuth As Boolean = False

        ' The token's UTF-8 bytes go through EncryptUtil.Encrypt and are then Base64-encoded, so
        ' the binary output can travel as a text form value.
        Dim str As String = Convert.ToBase64String(EncryptUtil.Encrypt(Encoding.UTF8.GetBytes(Constants.AUTH_TOKEN)))
        Dim params As List(Of Parameter) = New List(Of Parameter)
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_COMMAND_CODE, .Value = Constants.COMMAND_AUTH})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_AUTH_TOKEN, .Value = str})

        Dim ht As HttpDataTransfer = New HttpDataTransfer()
        ' The reply decides the result: an exact RESPONSE_SUCCESS gives True, and RESPONSE_BLOCKED
        ' shows a message and gives False. An empty or any other reply also gives False.
        Dim response As String = ht.SendHTTPPostRequest(ServerURL, params)
        ' For auth request response will contain only Success or failure
        If response.Length > 0 Then
            Logger.Instance.Write(LogLevel.INFO, "RequestGenerator.cs", "SendAuthenticateRequest", "Response received for Authentication request:" & response)
            ' String.Equals is an ordinal, case-sensitive match, so a reply with different casing
            ' or extra whitespace counts as failure.
            If response.Equals(Constants.RESPONSE_SUCCESS) Then
                isAuth = True
            ElseIf response.Equals(Constants.RESPONSE_BLOCKED) Then

                ' The blocked case returns False, just like any other failure, so callers can only
                ' tell it apart through this modal message.
                MessageBox.Show("Client is blocked. Please try after some time.", My.Settings.SoftwareName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return isAuth
            End If

        End If

        Return isAuth



    End Function

    Public Function SendGetSerialRequest() As String


        Dim isAuth As Boolean = False

        ' The transaction ID is the only field encrypted here. The name, address, contact and ID
        ' fields below are sent as they are stored in ActivationInfo.
        Dim str As String = Convert.ToBase64String(EncryptUtil.Encrypt(Encoding.UTF8.GetBytes(ActivationManager.Instance.ActivationInfo.TransactionID)))
        Dim params As List(Of Parameter) = New List(Of Parameter)
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_COMMAND_CODE, .Value = Constants.COMMAND_GET_SERIAL})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_FULL_NAME, .Value = ActivationManager.Instance.ActivationInfo.FullName})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_ADDRESS, .Value = ActivationManager.Instance.ActivationInfo.Address})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_EMAIL, .Value = ActivationManager.Instance.ActivationInfo.Email})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_TELEPHONE, .Value = ActivationManager.Instance.ActivationInfo.Telephone})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_FAX, .Value = ActivationManager.Instance.ActivationInfo.Fax})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_COMPANY_NAME, .Value = ActivationManager.Instance.ActivationInfo.CompanyName})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_PG_TRANSACTION_ID, .Value = str})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_MODULE_ID, .Value = ActivationManager.Instance.ActivationInfo.ModuleID})
        params.Add(New Parameter() With {.Name = Constants.REQ_PARAM_MACHINE_ID, .Value = ActivationManager.Instance.ActivationInfo.MachineID})


        Dim ht As HttpDataTransfer = New HttpDataTransfer()
        ' The reply is returned unparsed, so the caller must interpret it, including an empty
        ' reply.
        Dim response As String = ht.SendHTTPPostRequest(ServerURL, params)

        Return response

    End Function


End Class
