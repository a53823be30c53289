''' <summary>
''' Pairs a display string with an integer ID and an optional extra integer, and exposes only the
''' string through ToString.
''' </summary>
Public Class DisplayItem

    Dim mID As Integer
    Dim mValue As String
    Dim mParameter As Integer

    Public Sub New(ByVal strValue As String, ByVal intID As Integer, ByVal intParameter As Integer)
        mValue = strValue
        mID = intID
        mParameter = intParameter
    End Sub

    ''' <summary>
    ''' Parameter keeps its default of 0.
    ''' </summary>
    Sub New(ByVal strValue As String, ByVal intID As Integer)
        MyBase.New()
        mValue = strValue
        mID = intID
    End Sub

    ''' <summary>
    ''' Starts with empty text, ID 0 and Parameter 0.
    ''' </summary>
    Sub New()
        MyBase.New()
        mValue = ""
        mID = 0
    End Sub




    Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property


    Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal Value As String)
            mValue = Value
        End Set
    End Property


    Property Parameter() As Integer
        Get
            Return mParameter
        End Get
        Set(ByVal Value As Integer)
            mParameter = Value
        End Set
    End Property


    Public Overrides Function ToString() As String
        ' List controls that display items through ToString show only this text, so the ID travels
        ' with the item without being shown.
        Return mValue
    End Function


End Class
