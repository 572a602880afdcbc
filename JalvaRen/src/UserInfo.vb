''' <summary>
''' Session details for one user. IsHost starts True until the caller sets it.
''' </summary>
Public Class UserInfo
    Public UserName As String
    Public IsHost As Boolean = True
    Public MeetID As Int32
    Public chatGroupID As Int32 = 0
    Dim osInfo As String = "Windows"
    Dim fpInfo As String = "10.3.181"
    Dim browserInfo As String = "Fluorine FX client"
    Public chatGroupPass As String
    Public dsKey As String
    Public edge As String
    Public phpsession As String
    Public Permissions As PermissionsObj
    ''' <summary>
    ''' OS, FPVersion and Browser return fixed strings; nothing in this class changes them.
    ''' </summary>
    Public ReadOnly Property OS() As String
        Get
            Return osInfo
        End Get
    End Property
    Public ReadOnly Property FPVersion() As String
        Get
            Return fpInfo
        End Get
    End Property
    Public ReadOnly Property Browser() As String
        Get
            Return browserInfo
        End Get
    End Property

    ''' <summary>
    ''' Only UserName is set here; every other field keeps its default until assigned.
    ''' </summary>
    Public Sub New(ByVal name As String)
        UserName = name
    End Sub

    Public ConnType As String
    Public ConnPort As Integer
End Class
