' Defines the record type filled by the Protel and Bankett readers and a typed list of them.
' GeneralXMLItem holds string fields together with start and end dates and times stored as
' DateTime, which the readers assign from formatted strings that VB converts.
' GeneralXMLItemCollection wraps CollectionBase's inner list with typed access, copying and
' removal. Its lookups compare item references, because GeneralXMLItem defines no equality of its
' own.
Imports System.Collections.Generic
Imports System.Collections

Namespace XMLItems

    <Serializable()> _
      Public Class GeneralXMLItem

        Private mValue As String
        Private mID As Integer
        Private mEventID As String
        Private mEventName As String
        Private mCompany As String
        Private mBookName As String
        Private mDoorCard As String
        Private mStartDate As DateTime
        Private mStartTime As DateTime
        Private mEndDate As DateTime
        Private mEndTime As DateTime
        Private mRoomName As String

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
        Public Property Company() As String
            Get
                Return mCompany
            End Get
            Set(ByVal Value As String)
                mCompany = Value
            End Set
        End Property

        Public Property BookName() As String
            Get
                Return mBookName
            End Get
            Set(ByVal Value As String)
                mBookName = Value
            End Set
        End Property

        Public Property DoorCard() As String
            Get
                Return mDoorCard
            End Get
            Set(ByVal Value As String)
                mDoorCard = Value
            End Set
        End Property

        ''' <summary>
        ''' The readers assign a string in the ####-##-## layout here, and VB converts it to
        ''' DateTime on assignment.
        ''' </summary>
        Public Property StartDate() As DateTime
            Get
                Return mStartDate
            End Get
            Set(ByVal Value As DateTime)
                mStartDate = Value
            End Set
        End Property
        ''' <summary>
        ''' Receives a string cut to its first five characters by the reader, so its date part does
        ''' not come from StartDate.
        ''' </summary>
        Public Property StartTime() As DateTime
            Get
                Return mStartTime
            End Get
            Set(ByVal Value As DateTime)
                mStartTime = Value
            End Set
        End Property
        Public Property EndDate() As DateTime
            Get
                Return mEndDate
            End Get
            Set(ByVal Value As DateTime)
                mEndDate = Value
            End Set
        End Property
        Public Property EndTime() As DateTime
            Get
                Return mEndTime
            End Get
            Set(ByVal Value As DateTime)
                mEndTime = Value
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

    End Class

    <Serializable()> _
      Public Class GeneralXMLItemCollection
        Inherits CollectionBase
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Copies item references, so the new collection shares the same GeneralXMLItem objects as
        ''' value.
        ''' </summary>
        Public Sub New(ByVal value As GeneralXMLItemCollection)
            Me.AddRange(value)
        End Sub
        ''' <summary>
        ''' An index outside 0 to Count - 1 makes the inner list throw. The getter casts the stored
        ''' object back to GeneralXMLItem.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As GeneralXMLItem
            Get
                Return CType(Me.List(index), GeneralXMLItem)
            End Get
            Set(ByVal Value As GeneralXMLItem)
                Me.List(index) = Value
            End Set
        End Property

        Public Sub AddRange(ByVal value As GeneralXMLItemCollection)
            Dim index As Integer = 0
            While index < value.Count
                Me.Add(value(index))
                index += 1
            End While
        End Sub

        ''' <summary>
        ''' Returns the zero-based position at which the item was stored.
        ''' </summary>
        Public Function Add(ByVal value As GeneralXMLItem) As Integer
            Return (Me.List.Add(value))
        End Function

        ''' <summary>
        ''' Equals is reference identity for GeneralXMLItem, so only the same instance is found, not
        ''' one with equal values.
        ''' </summary>
        Public Function Contains(ByVal value As GeneralXMLItem) As Boolean
            Return (Me.List.Contains(value))
        End Function

        Public Function ItemCount() As Integer
            Return (Me.Count)
        End Function

        Public Function IndexOf(ByVal value As GeneralXMLItem) As Integer
            Return (Me.List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As GeneralXMLItem)
            Me.List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As GeneralXMLItem)
            Me.List.Remove(value)
        End Sub
        ''' <summary>
        ''' The loop bound is fixed when the loop starts, and each pass drops the current last item.
        ''' For two items it removes index 1, then index 0.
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
