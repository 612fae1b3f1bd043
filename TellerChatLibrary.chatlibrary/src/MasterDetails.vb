''' <summary>
''' The order types that the server sends after a login, as the XML of a DataSet.
''' </summary>
<Serializable()> Public Class MasterDetails
    Private masterXml As String

    Public Sub New()

    End Sub
    Public Sub New(ByVal mdetails As String)
        masterXml = mdetails
    End Sub
    Public Function getMasterDetails() As String
        Return masterXml
    End Function
End Class
