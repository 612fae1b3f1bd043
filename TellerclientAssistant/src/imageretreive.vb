''' <summary>
''' One photo picked in the retrieve window: the name it is saved under (the rename box changes
''' it) and the resolution label shown when it was picked.
''' </summary>
Public Class imageretreive
    Public imagename As String
    Public orgreso As String
End Class
