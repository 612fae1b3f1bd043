''' <summary>
''' Serializable class with no members, so an instance carries nothing but its type.
''' </summary>
<Serializable()> Public Class UserListResponse

End Class
