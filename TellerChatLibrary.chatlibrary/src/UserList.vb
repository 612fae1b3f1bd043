''' <summary>
''' Serializable bundle of two ArrayLists and a Hashtable taken from the constructor; each getter
''' returns the stored reference, uncopied, as Object, so edits through it reach this instance, and
''' the empty constructor leaves all three Nothing.
''' </summary>
<Serializable()> Public Class UserList

    Dim _loginclientname As ArrayList
    Dim _subClientnameandmcid As ArrayList

    Dim _mainclname As Hashtable
    Public Sub New()

    End Sub
    Public Sub New(ByVal loginctname As ArrayList, ByVal mname As Hashtable, ByVal scnameandid As ArrayList)
        _loginclientname = loginctname
        _subClientnameandmcid = scnameandid

        _mainclname = mname
    End Sub

    Public Function getloginClientname()

        Return _loginclientname

    End Function

    Public Function getSubClientnameandMid()

        Return _subClientnameandmcid
    End Function
    Public Function getMainClientname()

        Return _mainclname
    End Function

End Class
