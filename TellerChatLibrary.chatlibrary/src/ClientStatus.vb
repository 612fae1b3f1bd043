''' <summary>
''' Tells the connected clients that a contact went online (True) or offline (False).
''' </summary>
<Serializable()> Public Class ClientStatus
    Private clientID As Integer
    Private online As Boolean

    Public Sub New()

    End Sub
    Public Sub New(ByVal cid As Integer, ByVal isonline As Boolean)
        clientID = cid
        online = isonline
    End Sub
    Public Function getClientID() As Integer
        Return clientID
    End Function
    Public Function getStatus() As Boolean
        Return online
    End Function
End Class
