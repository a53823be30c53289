''' <summary>
''' Carries one terminal's label, ID, IP, login, password and three integers for horizontal,
''' vertical and rotate. The full constructor fills every field, the shorter ones fill only the
''' label and ID, and each property reads or writes its field directly. ToString returns the label,
''' so controls that show items by calling ToString display it.
''' </summary>
Public Class TerminalDetails
    Private mID As Integer
    Private mHorizontal As Integer
    Private mVerticaL As Integer
    Private mRotate As Integer
    Private mValue As String
    Private mIP As String
    Private mLogin As String
    Private mPassword As String

    Public Sub New(ByVal strValue As String, ByVal intID As Integer, ByVal strIP As String, ByVal strLogin As String, ByVal strPassword As String, ByVal intHorizontal As Integer, ByVal intVertical As Integer, ByVal intRotate As Integer)
        '**********************************************
        'Description:   Overload New.
        '**********************************************
        MyBase.New()
        mValue = strValue
        mID = intID
        mIP = strIP
        mLogin = strLogin
        mPassword = strPassword
        mHorizontal = intHorizontal
        mVerticaL = intVertical
        mRotate = intRotate
    End Sub
    ''' <summary>
    ''' Sets only label and ID; IP, Login and Password stay Nothing, and Horizontal, Vertical and
    ''' Rotate stay 0.
    ''' </summary>
    Public Sub New(ByVal strValue As String, ByVal intID As Integer)
        '**********************************************
        'Description:   Overload New.
        '**********************************************
        MyBase.New()
        mValue = strValue
        mID = intID
    End Sub

    ''' <summary>
    ''' Setting the label to "" rather than leaving it Nothing means ToString returns an empty
    ''' string on a default instance; the other strings remain Nothing.
    ''' </summary>
    Public Sub New()
        '**********************************************
        'Description:   Default New.
        '**********************************************
        MyBase.New()
        mValue = ""
        mID = 0
    End Sub

    Public Property ID() As Integer
        Get
            ' Assigning to the property name sets the getter's return value, the older Visual
            ' Basic alternative to Return.
            ID = mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Public Property Value() As String
        Get
            Value = mValue
        End Get
        Set(ByVal Value As String)
            mValue = Value
        End Set
    End Property

    Public Property IP() As String
        Get
            IP = mIP
        End Get
        Set(ByVal Value As String)
            mIP = Value
        End Set
    End Property
    Public Property Login() As String
        Get
            Login = mLogin
        End Get
        Set(ByVal Value As String)
            mLogin = Value
        End Set
    End Property
    Public Property Password() As String
        Get
            Password = mPassword
        End Get
        Set(ByVal Value As String)
            mPassword = Value
        End Set
    End Property
    Public Property Horizontal() As Integer
        Get
            Horizontal = mHorizontal
        End Get
        Set(ByVal Value As Integer)
            mHorizontal = Value
        End Set
    End Property
    Public Property Vertical() As Integer
        Get
            Vertical = mVerticaL
        End Get
        Set(ByVal Value As Integer)
            mVerticaL = Value
        End Set
    End Property

    Public Property Rotate() As Integer
        Get
            Rotate = mRotate
        End Get
        Set(ByVal Value As Integer)
            mRotate = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns the label only, so two terminals with the same label look identical in a list even
    ''' when their IDs differ.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return (mValue)
    End Function


End Class
