''' <summary>
''' Serializable pair of a login ID and a status string set at construction; getstatys returns the
''' status, and the empty constructor leaves both Nothing.
''' </summary>
<Serializable()> Public Class SeverResponseCheckLogin
    Dim loginID As String
    Dim status As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal lid As String, ByVal stat As String)
        loginID = lid
        status = stat
    End Sub


    Function getLoginID() As String
        Return loginID
    End Function
    Function getstatys() As String
        Return status
    End Function

End Class
