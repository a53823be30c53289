' Holds the event records produced by the Fidelio V8 reader and a typed list of them.
' FidelioV8Item is a plain property bag whose date and time properties are DateTime, so the
' reader's text values are converted as they are assigned. FidelioV8ItemCollection wraps
' CollectionBase's inner list and adds typed access, bulk copy and removal. Membership tests
' compare item references, because the item type defines no equality of its own.
Imports System.Collections.Generic
Imports System.Collections

Namespace XMLItems
    <Serializable()> _
    Public Class FidelioV8Item

        Private mValue As String
        Private mID As Integer
        Private mEventID As String
        Private mEventName As String
        Private mEventType As String
        Private mEventStartDate As DateTime
        Private mEventEndDate As DateTime
        Private mEventStartTime As DateTime
        Private mEventEndTime As DateTime
        Private mProfileName As String
        Private mInfoBoard As String
        Private mRoomName As String
        Private mPax As String
        Private mTimeStamp As DateTime

        Public Property EventID() As String
            Get
                Return mEventID
            End Get
            Set(ByVal Value As String)
                mEventID = Value
            End Set
        End Property

        Public Property EventName() As String
            Get
                Return mEventName
            End Get
            Set(ByVal Value As String)
                mEventName = Value
            End Set
        End Property

        Public Property EventType() As String
            Get
                Return mEventType
            End Get
            Set(ByVal Value As String)
                mEventType = Value
            End Set
        End Property


        ''' <summary>
        ''' Start and end are split into separate date and time properties, each a full DateTime, so
        ''' a time value also carries a date part of its own.
        ''' </summary>
        Public Property EventStartDate() As DateTime
            Get
                Return mEventStartDate
            End Get
            Set(ByVal Value As DateTime)
                mEventStartDate = Value
            End Set
        End Property

        Public Property EventEndDate() As DateTime
            Get
                Return mEventEndDate
            End Get
            Set(ByVal Value As DateTime)
                mEventEndDate = Value
            End Set
        End Property


        Public Property EventStartTime() As DateTime
            Get
                Return mEventStartTime
            End Get
            Set(ByVal Value As DateTime)
                mEventStartTime = Value
            End Set
        End Property

        Public Property TimeStamp() As DateTime
            Get
                Return mTimeStamp
            End Get
            Set(ByVal Value As DateTime)
                mTimeStamp = Value
            End Set
        End Property
        'End date of the event
        Public Property EventEndTime() As DateTime
            Get
                Return mEventEndTime
            End Get
            Set(ByVal Value As DateTime)
                mEventEndTime = Value
            End Set
        End Property

        Public Property ProfileName() As String
            Get
                Return mProfileName
            End Get
            Set(ByVal Value As String)
                mProfileName = Value
            End Set
        End Property

        Public Property RoomName() As String
            Get
                Return mRoomName
            End Get
            Set(ByVal Value As String)
                mRoomName = Value
            End Set
        End Property

        Public Property InfoBoard() As String
            Get
                Return mInfoBoard
            End Get
            Set(ByVal Value As String)
                mInfoBoard = Value
            End Set
        End Property
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets only the ID, the dates and the info board text, and marks EventType as "Delete".
        ''' The parameterless constructor leaves EventType as Nothing, and here the start and end
        ''' times keep DateTime's default.
        ''' </summary>
        Public Sub New(ByVal EventID As String, ByVal EventStartDate As DateTime, ByVal EventEndDate As DateTime, ByVal InfoBoard As String)
            mEventID = EventID
            mEventStartDate = EventStartDate
            mEventEndDate = EventEndDate
            mInfoBoard = InfoBoard
            mEventType = "Delete"
        End Sub

    End Class

    <Serializable()> _
    Public Class FidelioV8ItemCollection
        Inherits CollectionBase

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies item references from value, so both collections share the same FidelioV8Item
        ''' objects.
        ''' </summary>
        Public Sub New(ByVal value As FidelioV8ItemCollection)
            Me.AddRange(value)
        End Sub

        ''' <summary>
        ''' An index outside 0 to Count - 1 makes the inner list throw. The getter casts the stored
        ''' object back to FidelioV8Item.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As FidelioV8Item
            Get
                Return CType(Me.List(index), FidelioV8Item)
            End Get
            Set(ByVal Value As FidelioV8Item)
                Me.List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Appends the source items one by one through Add, keeping their order.
        ''' </summary>
        Public Sub AddRange(ByVal value As FidelioV8ItemCollection)
            Dim index As Integer = 0
            While index < value.Count
                Me.Add(value(index))
                index += 1
            End While
        End Sub

        ''' <summary>
        ''' Returns the zero-based position at which the item was stored.
        ''' </summary>
        Public Function Add(ByVal value As FidelioV8Item) As Integer
            Return (Me.List.Add(value))
        End Function

        ''' <summary>
        ''' List.Contains, IndexOf and Remove rely on Equals, which for FidelioV8Item is reference
        ''' identity. An object holding identical values is therefore not found.
        ''' </summary>
        Public Function Contains(ByVal value As FidelioV8Item) As Boolean
            Return (Me.List.Contains(value))
        End Function

        Public Function ItemCount() As Integer
            Return (Me.Count)
        End Function

        Public Function IndexOf(ByVal value As FidelioV8Item) As Integer
            Return (Me.List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As FidelioV8Item)
            Me.List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As FidelioV8Item)
            Me.List.Remove(value)
        End Sub
        ''' <summary>
        ''' ItemCount() is evaluated once when the loop starts, so the loop runs the original number
        ''' of times, each pass removing the current last item. For three items it removes indexes
        ''' 2, 1 and 0.
        ''' </summary>
        Public Sub RemoveAll()
            If (Me.Count > 0) Then

                For RowIndex As Integer = 0 To ItemCount() - 1
                    Me.List.RemoveAt(Me.Count - 1)
                Next
            End If
        End Sub
    End Class
End Namespace
