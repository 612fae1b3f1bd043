''' <summary>
''' Values that the upload, retrieve and receive windows share, and two small helpers they call.
''' </summary>
Module Configuration
    ''' <summary>
    ''' True while an upload runs; thumbnail presses and folder changes are ignored then.
    ''' </summary>
    Public processstart As Boolean
    ''' <summary>
    ''' The original paths of the thumbnails picked in the upload window, and their cached copies.
    ''' </summary>
    Public orgselectedarr As New ArrayList
    Public selectedarr As New ArrayList
    ''' <summary>
    ''' The JPEG quality of the chosen compression level (radh, radm, radl or the Ratio window).
    ''' </summary>
    Public ratiovalue As Integer
    Public selectall As Boolean
    Public Lastimagename As String
    Public selectimg As String
    Public openfileflg As Boolean
    ''' <summary>
    ''' The order types from the server's MasterDetails; table 0 has typename and photoid.
    ''' </summary>
    Public masterdataset As DataSet

    Public Sub syncfilecopy(ByVal source As String, ByVal target As String)
        System.IO.File.Copy(source, target, True)
    End Sub

    ''' <summary>
    ''' True when the point lies in the rectangle, edges included.
    ''' </summary>
    Public Function IsInsideRect(ByVal x As Integer, ByVal y As Integer, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer) As Boolean
        Return x >= left AndAlso x <= left + width AndAlso y >= top AndAlso y <= top + height
    End Function
End Module
