''' <summary>
''' Holds one client's details as a serializable record. The constructor fills all ten fields at
''' once and the getters only read them back; there are no setters, so an instance keeps the values
''' it was built with.
''' </summary>
<Serializable()> Public Class SubClientData
    Private _Clientname As String
    Private _address As String
    Private _phone As String
    Private _EmailId As String
    Private _Role As String
    Private _Status As String
    Private _UserName As String
    Private _password As String
    Private _type As String
    ''' <summary>
    ''' The only field that is not a String; every other value is held as a String.
    ''' </summary>
    Private _clientid As Integer
   
    ''Constructor with initalization methods
    Public Sub New(ByVal cntname As String, ByVal [add] As String, ByVal ph As String, ByVal eid As String, ByVal rol As String, ByVal sts As String, ByVal usrname As String, ByVal pwd As String, ByVal tpe As String, ByVal id As Integer)
        ' Arguments arrive in the order name, address, phone, email, role, status, user name,
        ' password, type, id. The assignments below run in a different order, but each field is
        ' set exactly once.
        _Clientname = cntname
        _address = [add]
        _EmailId = eid
        _Role = rol
        _Status = sts
        _UserName = usrname
        _password = pwd
        _phone = ph
        _type = tpe
        _clientid = id
    End Sub
    

    ''' <summary>
    ''' These getters declare no return type, so they return Object. Callers must convert, for
    ''' example getClientId to Integer.
    ''' </summary>
    Public Function getClientName()
        Return _Clientname
    End Function

    Public Function getAddress()
        Return _address
    End Function

    Public Function getPhone()
        Return _phone
    End Function

    Public Function getEmailID()
        Return _EmailId
    End Function

    Public Function getRole()
        Return _Role
    End Function

    Public Function getStatus()
        Return _Status
    End Function

    Public Function getUserName()
        Return _UserName
    End Function

    Public Function getPassword()
        Return _password
    End Function

    ''' <summary>
    ''' Returns the single value passed in as tpe.
    ''' </summary>
    Public Function getTypes()
        Return _type

    End Function

    ''' <summary>
    ''' Returns the Integer boxed as Object.
    ''' </summary>
    Public Function getClientId()
        Return _clientid
    End Function
   


End Class
