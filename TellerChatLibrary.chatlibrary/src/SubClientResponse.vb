''' <summary>
''' Serializable message-and-name pair; getmessage and getname declare no return type, so they
''' return Object, and the empty constructor leaves both Nothing.
''' </summary>
<Serializable()> Public Class SubClientResponse
    Private message As String
    Private newname As String
   
    Public Sub New(ByVal mess As String, ByVal nname As String)
        message = mess
        newname = nname
    End Sub
    Public Sub New()

    End Sub
    Public Function getmessage()
        Return message
    End Function
    Public Function getname()
        Return newname
    End Function


End Class
