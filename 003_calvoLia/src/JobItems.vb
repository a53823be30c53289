''' <summary>
''' Holds one job's values as a read-only record: the constructor copies all nine arguments into
''' private fields, and each property returns its field unchanged. ToString joins every field with
''' semicolons in declaration order, and JobID gives the same ID as UploadID but typed as a string.
''' </summary>
Public Class JobItems
    Private mID As Integer
    Private mJobTime As Date
    Private mProtocol As Integer
    Private mRecurrentDay As String
    Private mNote As String
    Private mType As Integer
    Private mStatus As String
    Private mCounter As Integer
    Private mTerminalID As Integer

    Public Sub New(ByVal intID As Integer, ByVal datJobTime As Date, _
    ByVal intProtocol As Integer, ByVal strRecurrentDay As String, ByVal strNote As String, _
    ByVal intType As Integer, ByVal strStatus As String, _
    ByVal intCounter As Integer, ByVal intTerminalID As Integer)
        mID = intID
        mJobTime = datJobTime
        mProtocol = intProtocol
        mRecurrentDay = strRecurrentDay
        mNote = strNote
        mType = intType
        mStatus = strStatus
        mCounter = intCounter
        mTerminalID = intTerminalID
    End Sub

    ''' <summary>
    ''' Exposes the ID passed to the constructor as intID; JobID returns the same value.
    ''' </summary>
    Public ReadOnly Property UploadID() As Integer
        Get
            UploadID = mID
        End Get
    End Property

    Public ReadOnly Property JobTime() As Date
        Get
            JobTime = mJobTime
        End Get
    End Property

    Public ReadOnly Property Protocol() As Integer
        Get
            Protocol = mProtocol
        End Get
    End Property

    Public ReadOnly Property RecurrentDay() As String
        Get
            RecurrentDay = mRecurrentDay
        End Get
    End Property

    Public ReadOnly Property Note() As String
        Get
            Note = mNote
        End Get
    End Property

    Public ReadOnly Property Type() As Integer
        Get
            Type = mType
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            Status = mStatus
        End Get
    End Property

    Public ReadOnly Property Counter() As Integer
        Get
            Counter = mCounter
        End Get
    End Property

    Public ReadOnly Property TerminalID() As Integer
        Get
            TerminalID = mTerminalID
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Values are joined with no escaping, so a semicolon inside Note or RecurrentDay shows up
        ' as an extra separator. The Date is converted to text using the current culture's format.
        ' With ID 5 and Counter 2, the text starts with "5;" and has "2" as its second-to-last
        ' field.
        ToString = mID & ";" & mJobTime & ";" & mProtocol & ";" & mRecurrentDay & ";" & mNote & ";" & mType & ";" & mStatus & ";" & mCounter & ";" & mTerminalID
    End Function

    Public Function JobID() As String
        ' The Integer is converted implicitly to a String on assignment, so an ID of 42 is
        ' returned as "42".
        JobID = mID
    End Function

End Class
