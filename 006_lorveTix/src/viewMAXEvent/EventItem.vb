' Holds one event entry's values: room identifiers and names, a template ID, three texts with a
' from/to time, a second set of three texts with its own times, and logo bytes. There is no logic;
' each property reads or writes only its own private field, returning through VB's implicit
' property-name variable. Until a property is set, Date properties hold Date.MinValue, integers
' hold 0, and strings and Logo hold Nothing.
Imports Microsoft.VisualBasic
Imports System

Namespace viewMAXEvent
''' <summary>
''' Serializable lets binary serialization write out every private field, including the logo array;
''' a field added later joins the serialized form unless it is marked NonSerialized.
''' </summary>
<Serializable()> _
Public Class EventItem

    Private mID As Integer
    Private mRoomID As Integer
    Private mTemplateID As Integer
    Private mRoomName As String
    Private mRoomText As String
    Private mDisplayText1 As String
    Private mDisplayText2 As String
    Private mDisplayText3 As String
    Private mDateTimeFrom As Date
    Private mDateTimeTo As Date
    ''' <summary>
    ''' The Next fields are independent of the current ones; nothing here ties NextDateTimeFrom to
    ''' DateTimeTo or keeps the two sets in order.
    ''' </summary>
    Private mNextDisplayText1 As String
    Private mNextDisplayText2 As String
    Private mNextDisplayText3 As String
    Private mNextDateTimeFrom As Date
    Private mNextDateTimeTo As Date
    ''' <summary>
    ''' Byte array of no fixed length; it stays Nothing until Logo is set.
    ''' </summary>
    Private mLogo() As Byte

    Public Property ID() As Integer
        Get
            ID = mID
        End Get

        Set(ByVal Value As Integer)
            mID = Value
        End Set

    End Property

    Public Property RoomID() As Integer
        Get
            RoomID = mRoomID
        End Get

        Set(ByVal Value As Integer)
            mRoomID = Value
        End Set
    End Property

    Public Property TemplateID() As Integer
        Get
            TemplateID = mTemplateID
        End Get

        Set(ByVal Value As Integer)
            mTemplateID = Value
        End Set
    End Property


    Public Property RoomName() As String
        Get
            RoomName = mRoomName
        End Get

        Set(ByVal Value As String)
            mRoomName = Value
        End Set
    End Property

    Public Property RoomText() As String
        Get
            RoomText = mRoomText
        End Get

        Set(ByVal Value As String)
            mRoomText = Value
        End Set
    End Property

    Public Property DisplayText1() As String
        Get
            DisplayText1 = mDisplayText1
        End Get

        Set(ByVal Value As String)
            mDisplayText1 = Value
        End Set
    End Property

    Public Property DisplayText2() As String
        Get
            DisplayText2 = mDisplayText2
        End Get

        Set(ByVal Value As String)
            mDisplayText2 = Value
        End Set
    End Property

    Public Property DisplayText3() As String
        Get
            DisplayText3 = mDisplayText3
        End Get

        Set(ByVal Value As String)
            mDisplayText3 = Value
        End Set
    End Property


    ''' <summary>
    ''' No check keeps DateTimeFrom earlier than DateTimeTo; callers must keep that order
    ''' themselves.
    ''' </summary>
    Public Property DateTimeFrom() As Date
        Get
            DateTimeFrom = mDateTimeFrom
        End Get

        Set(ByVal Value As Date)
            mDateTimeFrom = Value
        End Set
    End Property

    Public Property DateTimeTo() As Date
        Get
            DateTimeTo = mDateTimeTo
        End Get

        Set(ByVal Value As Date)
            mDateTimeTo = Value
        End Set
    End Property

    Public Property NextDisplayText1() As String
        Get
            NextDisplayText1 = mNextDisplayText1
        End Get

        Set(ByVal Value As String)
            mNextDisplayText1 = Value
        End Set
    End Property

    Public Property NextDisplayText2() As String
        Get
            NextDisplayText2 = mNextDisplayText2
        End Get

        Set(ByVal Value As String)
            mNextDisplayText2 = Value
        End Set
    End Property

    Public Property NextDisplayText3() As String
        Get
            NextDisplayText3 = mNextDisplayText3
        End Get

        Set(ByVal Value As String)
            mNextDisplayText3 = Value
        End Set
    End Property

    Public Property NextDateTimeFrom() As Date
        Get
            NextDateTimeFrom = mNextDateTimeFrom
        End Get

        Set(ByVal Value As Date)
            mNextDateTimeFrom = Value
        End Set
    End Property

    Public Property NextDateTimeTo() As Date
        Get
            NextDateTimeTo = mNextDateTimeTo
        End Get

        Set(ByVal Value As Date)
            mNextDateTimeTo = Value
        End Set
    End Property


    ''' <summary>
    ''' Get and Set pass the array reference itself, so changes a caller makes to the array's
    ''' contents also show in this object, and the reverse.
    ''' </summary>
    Public Property Logo() As Byte()
        Get
            Logo = mLogo
        End Get

        Set(ByVal Value As Byte())
            mLogo = Value
        End Set
    End Property


End Class
End Namespace
