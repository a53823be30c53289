''' <summary>
''' Holds a user's ID, name and an integer rights value, filled by the three-argument constructor or
''' through the properties. ToString returns the name, so a list control showing these items
''' displays user names.
''' </summary>
Public Class UserItem
    Private mID As Integer
    Private mName As String
    Private mRights As Integer

    Public Sub New(ByVal intID As Integer, ByVal strName As String, ByVal intRights As Integer)
        '**********************************************
        'Description:   Overload New.
        '**********************************************
        MyBase.New()
        mID = intID
        mName = strName
        mRights = intRights
    End Sub
    ''' <summary>
    ''' A default instance has ID 0, an empty name and rights 0, so ToString returns "" instead of
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        '**********************************************
        'Description:   Default New.
        '**********************************************
        MyBase.New()
        mID = 0
        mName = ""
        mRights = 0
    End Sub

    Public Property ID() As Integer
        Get
            ID = mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    ''' <summary>
    ''' Rights is a bare Integer; this class gives it no meaning and checks no range.
    ''' </summary>
    Public Property Rights() As Integer
        Get
            Rights = mRights
        End Get
        Set(ByVal Value As Integer)
            mRights = Value
        End Set
    End Property
    
    Public Overrides Function ToString() As String
        Return (mName)
    End Function
End Class
