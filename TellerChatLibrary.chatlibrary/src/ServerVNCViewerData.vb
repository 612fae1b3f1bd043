''' <summary>
''' This is the data that master sends to the slave(s).
''' </summary>
<Serializable()> Public Class ServerVNCViewerData
    ''' <summary>
    ''' Constructor arguments are stored as given. The array is kept by reference, so later changes
    ''' to the caller's buffer show up in this message.
    ''' </summary>
    Private vncData() As Byte
    Private senderID As String


    Public Sub New()

    End Sub
    Public Sub New(ByVal reciid As String, ByVal vncdt() As Byte)
        vncData = vncdt
        senderID = reciid
    End Sub
    ''' <summary>
    ''' Nothing when built with the parameterless constructor.
    ''' </summary>
    Public Function getSenderID() As String
        Return senderID
    End Function
    Public Function getVncData() As Byte()
        Return vncData
    End Function


End Class
