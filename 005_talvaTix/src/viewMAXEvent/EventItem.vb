' A serializable data holder for one room's display. It carries the room's identity and texts, the
' template to render with, and up to three text lines with a time span for the current entry. It
' holds the same lines and span for the following entry, plus logo image bytes. Every property
' simply reads or writes its private backing field, with no validation or change notification.
Namespace viewMAXEvent
''' <summary>
''' Serializers that work on fields, such as BinaryFormatter, copy the private m-fields below, so
''' renaming a field changes the serialized form.
''' </summary>
<System.Serializable()> Public Class EventItem

    ''' <summary>
    ''' Unset integers stay 0, strings and the logo stay Nothing, and dates hold Date's default
    ''' value. A consumer therefore cannot tell an unset value from a real zero or default.
    ''' </summary>
    Private mID As Integer
    Private mRoomID As Integer
    Private mTemplateID As Integer
    Private mRoomName As String
    Private mRoomText As String
    Private mRoomSymbol As String
    Private mDisplayText1 As String
    Private mDisplayText2 As String
    Private mDisplayText3 As String
    ''' <summary>
    ''' These bound the current entry shown by DisplayText1 to DisplayText3. Nothing checks that
    ''' From precedes To.
    ''' </summary>
    Private mDateTimeFrom As Date
    Private mDateTimeTo As Date
    ''' <summary>
    ''' The Next fields repeat the shape of the current entry for the one that follows it.
    ''' </summary>
    Private mNextDisplayText1 As String
    Private mNextDisplayText2 As String
    Private mNextDisplayText3 As String
    Private mNextDateTimeFrom As Date
    Private mNextDateTimeTo As Date
    Private mLogo As Byte()

    Public Property ID As Integer
        Get
            Return mID
        End Get
        Set(value As Integer)
            mID = value
        End Set
    End Property

    Public Property RoomID As Integer
        Get
            Return mRoomID
        End Get
        Set(value As Integer)
            mRoomID = value
        End Set
    End Property

    Public Property TemplateID As Integer
        Get
            Return mTemplateID
        End Get
        Set(value As Integer)
            mTemplateID = value
        End Set
    End Property

    Public Property RoomName As String
        Get
            Return mRoomName
        End Get
        Set(value As String)
            mRoomName = value
        End Set
    End Property

    Public Property RoomText As String
        Get
            Return mRoomText
        End Get
        Set(value As String)
            mRoomText = value
        End Set
    End Property

    Public Property RoomSymbol As String
        Get
            Return mRoomSymbol
        End Get
        Set(value As String)
            mRoomSymbol = value
        End Set
    End Property

    Public Property DisplayText1 As String
        Get
            Return mDisplayText1
        End Get
        Set(value As String)
            mDisplayText1 = value
        End Set
    End Property

    Public Property DisplayText2 As String
        Get
            Return mDisplayText2
        End Get
        Set(value As String)
            mDisplayText2 = value
        End Set
    End Property

    Public Property DisplayText3 As String
        Get
            Return mDisplayText3
        End Get
        Set(value As String)
            mDisplayText3 = value
        End Set
    End Property

    Public Property DateTimeFrom As Date
        Get
            Return mDateTimeFrom
        End Get
        Set(value As Date)
            mDateTimeFrom = value
        End Set
    End Property

    Public Property DateTimeTo As Date
        Get
            Return mDateTimeTo
        End Get
        Set(value As Date)
            mDateTimeTo = value
        End Set
    End Property

    Public Property NextDisplayText1 As String
        Get
            Return mNextDisplayText1
        End Get
        Set(value As String)
            mNextDisplayText1 = value
        End Set
    End Property

    Public Property NextDisplayText2 As String
        Get
            Return mNextDisplayText2
        End Get
        Set(value As String)
            mNextDisplayText2 = value
        End Set
    End Property

    Public Property NextDisplayText3 As String
        Get
            Return mNextDisplayText3
        End Get
        Set(value As String)
            mNextDisplayText3 = value
        End Set
    End Property

    Public Property NextDateTimeFrom As Date
        Get
            Return mNextDateTimeFrom
        End Get
        Set(value As Date)
            mNextDateTimeFrom = value
        End Set
    End Property

    Public Property NextDateTimeTo As Date
        Get
            Return mNextDateTimeTo
        End Get
        Set(value As Date)
            mNextDateTimeTo = value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter pass the array reference itself, so changes made through a returned
    ''' array also alter this item's logo.
    ''' </summary>
    Public Property Logo As Byte()
        Get
            Return mLogo
        End Get
        Set(value As Byte())
            mLogo = value
        End Set
    End Property

End Class
End Namespace
