''' <summary>
''' The login request that a client sends first; the server answers SeverResponseCheckLogin.
''' </summary>
<Serializable()> Public Class ClientRequestCheckLogin
    Private loginID As String
    Private password As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal lid As String, ByVal pwd As String)
        loginID = lid
        password = pwd
    End Sub
    Public Function getLoginID() As String
        Return loginID
    End Function
    Public Function getPassword() As String
        Return password
    End Function
End Class
