''' <summary>
''' The user's registration details and encrypted serial, kept in the registration file.
''' </summary>
Public Class ActivationDetails
    Public key As String
    Public CompanyName As String
    Public FullName As String
    Public Address As String
    Public Telephone As String
    Public Fax As String
    Public Email As String
    Public ModuleID As String
    Public TransactionID As String
    Public MachineID As String
End Class
