Option Strict On

Namespace Telrotix
Public Class BuddyItem
    Dim ClientID As Integer
    Dim loginID As String
    Dim companyID As Integer
    Dim companyName As String
    Dim roleID As Integer
    Dim roleName As String
    Dim status As Integer
    ''' <summary>
    ''' No member of this class assigns company, role or primary company, so their getters return 0
    ''' or Nothing.
    ''' </summary>
    Dim PrimaryCompany As Integer

    Public Sub New(ByVal ClientId As Integer, ByVal loginID As String, ByVal state As Integer)
        ' Visual Basic names ignore case, so the parameter hides the field and Me. is needed to
        ' reach it.
        Me.ClientID = ClientId
        Me.loginID = loginID
        Me.status = state
    End Sub

    Public Function GetLoginID() As String
        Return Me.loginID
    End Function

    Public Function GetCompanyName() As String
        Return Me.companyName
    End Function

    Public Function GetCompanyID() As Integer
        Return Me.companyID
    End Function

    Public Function GetRoleName() As String
        Return Me.roleName
    End Function

    Public Function GetRoleID() As Integer
        Return Me.roleID
    End Function

    Public Function GetStatus() As Integer
        Return Me.status
    End Function

    ''' <summary>
    ''' Status is the only field that can change after construction.
    ''' </summary>
    Public Sub SetStatus(ByVal state As Integer)
        Me.status = state
    End Sub

    Public Function GetClientID() As Integer
        Return Me.ClientID
    End Function

    Public Function GetPrimaryCompany() As Integer
        Return Me.PrimaryCompany
    End Function

End Class
End Namespace
