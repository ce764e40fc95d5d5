''' <summary>
''' Holds the fixed strings that the activation code shares. These are the registration and public
''' key file names, which are combined with the assembly's directory, and the module ID and auth
''' token sent to the server. It also holds the command codes and form field names of the POST
''' requests, and the response codes the server sends back.
''' </summary>
Public NotInheritable Class Constants
    Public Const REGISTRATION_INFO_FILE As String = "Registration.xml"
    Public Const PUBLIC_KEY_FILE As String = "PublicKey.xml"
    Public Const MODULE_ID As String = "FBI"
    Public Const AUTH_TOKEN As String = "AKPS-CLIENT-AUTH"

    ''' <summary>
    ''' The tests send AUTH first and GET_SERIAL after it.
    ''' </summary>
    Public Const COMMAND_AUTH As String = "AUTH"
    Public Const COMMAND_GET_SERIAL As String = "GET_SERIAL"

    Public Const REQ_PARAM_COMMAND_CODE As String = "CommandCode"
    Public Const REQ_PARAM_AUTH_TOKEN As String = "AuthToken"
    Public Const REQ_PARAM_FULL_NAME As String = "FullName"
    Public Const REQ_PARAM_ADDRESS As String = "Address"
    Public Const REQ_PARAM_EMAIL As String = "Email"
    Public Const REQ_PARAM_TELEPHONE As String = "Telephone"
    Public Const REQ_PARAM_FAX As String = "Fax"
    Public Const REQ_PARAM_COMPANY_NAME As String = "CompanyName"
    Public Const REQ_PARAM_PG_TRANSACTION_ID As String = "PGTransactionID"
    Public Const REQ_PARAM_MODULE_ID As String = "ModuleID"
    Public Const REQ_PARAM_MACHINE_ID As String = "MachineID"

    ''' <summary>
    ''' SendGetSerialRequest returns one of these strings. An unpaid transaction ID gets
    ''' INVALID_PAYMENT.
    ''' </summary>
    Public Const RESPONSE_SUCCESS As String = "SUCCESS"
    Public Const RESPONSE_BLOCKED As String = "BLOCKED"
    Public Const RESPONSE_INVALID_PAYMENT As String = "INVALID_PAYMENT"
End Class
