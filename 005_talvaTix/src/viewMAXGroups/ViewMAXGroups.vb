' Holds booking-style records, each with an ID, room name, text and symbol, three display texts, a
' from/to time span, a marker and a direction, plus a typed list of those records built on
' CollectionBase. Callers fill GroupItems through their properties and place them in a
' GroupCollection, which stores them in the inherited List and exposes typed add, insert, lookup
' and removal. No state is shared beyond that list.
Namespace viewMAXGroups
#Region " Group Class "
    ''' <summary>
    ''' Every field is an Integer, String or DateTime, so the Serializable attribute lets formatters
    ''' write out a whole record.
    ''' </summary>
    <System.Serializable()> _
    Public Class GroupItems

#Region "Group Item Properties"
        Private mID As Integer
        Public Property ID() As Integer
            Get
                Return mID
            End Get
            Set(ByVal Value As Integer)
                mID = Value
            End Set
        End Property

        Private mRoomName As String
        Public Property RoomName() As String
            Get
                Return mRoomName
            End Get
            Set(ByVal Value As String)
                mRoomName = Value
            End Set
        End Property

        Private mRoomText As String
        Public Property RoomText() As String
            Get
                Return mRoomText
            End Get
            Set(ByVal Value As String)
                mRoomText = Value
            End Set
        End Property

        Private mRoomSymbol As String
        Public Property RoomSymbol() As String
            Get
                Return mRoomSymbol
            End Get
            Set(ByVal Value As String)
                mRoomSymbol = Value
            End Set
        End Property

        Private mDisplayText1 As String
        Public Property DisplayText1() As String
            Get
                Return mDisplayText1
            End Get
            Set(ByVal Value As String)
                mDisplayText1 = Value
            End Set
        End Property

        Private mDisplayText2 As String
        Public Property DisplayText2() As String
            Get
                Return mDisplayText2
            End Get
            Set(ByVal Value As String)
                mDisplayText2 = Value
            End Set
        End Property

        Private mDisplayText3 As String
        Public Property DisplayText3() As String
            Get
                Return mDisplayText3
            End Get
            Set(ByVal Value As String)
                mDisplayText3 = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing links this value to DateTimeTo, so an unset time stays DateTime.MinValue and
        ''' From may come after To.
        ''' </summary>
        Private mDateTimeFrom As DateTime
        Public Property DateTimeFrom() As DateTime
            Get
                Return mDateTimeFrom
            End Get
            Set(ByVal Value As DateTime)
                mDateTimeFrom = Value
            End Set
        End Property

        Private mDateTimeTo As DateTime
        Public Property DateTimeTo() As DateTime
            Get
                Return mDateTimeTo
            End Get
            Set(ByVal Value As DateTime)
                mDateTimeTo = Value
            End Set
        End Property

        Private mMarker As String
        Public Property Marker() As String
            Get
                Return mMarker
            End Get
            Set(ByVal Value As String)
                mMarker = Value
            End Set
        End Property

        Private mDirection As String
        Public Property Direction() As String
            Get
                Return mDirection
            End Get
            Set(ByVal Value As String)
                mDirection = Value
            End Set
        End Property
#End Region

    End Class 'End Class GroupItems
#End Region

#Region " GroupCollection Class "
    ''' <summary>
    ''' Also marked Serializable, so a filled collection can be serialized along with its items.
    ''' </summary>
    <System.Serializable()> _
    Public Class GroupCollection
        Inherits System.Collections.CollectionBase

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' value must not be Nothing, because AddRange reads its Count at once.
        ''' </summary>
        Public Sub New(ByVal value As GroupCollection)
            MyBase.New()
            AddRange(value)
        End Sub

        ''' <summary>
        ''' The index must lie between 0 and Count - 1, or the underlying list throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As GroupItems
            Get
                Return CType(List(index), GroupItems)
            End Get
            Set(ByVal Value As GroupItems)
                List(index) = Value
            End Set
        End Property

        ''' <summary>
        ''' The loop bound is taken once at the start, so passing the collection itself ends: a
        ''' collection of 2 items loops over 0 to 1 and ends with 4 entries. The same item objects
        ''' are added, not copies.
        ''' </summary>
        Public Sub AddRange(ByVal value As GroupCollection)
            Dim i As Integer
            For i = 0 To value.Count - 1
                Add(value(i))
            Next
        End Sub

        ''' <summary>
        ''' Returns the new item's position, for example 0 when the collection was empty.
        ''' </summary>
        Public Function Add(ByVal value As GroupItems) As Integer
            Return (List.Add(value))
        End Function

        ''' <summary>
        ''' GroupItems does not override Equals, so Contains, IndexOf and Remove match only the same
        ''' object, not one with equal fields. IndexOf gives -1 when there is no match.
        ''' </summary>
        Public Function Contains(ByVal value As GroupItems) As Boolean
            Return (List.Contains(value))
        End Function

        ''' <summary>
        ''' Gives the same number as the inherited Count.
        ''' </summary>
        Public Function ItemCount() As Integer
            Return (List.Count)
        End Function

        Public Function IndexOf(ByVal value As GroupItems) As Integer
            Return (List.IndexOf(value))
        End Function

        ''' <summary>
        ''' index may equal Count, which appends the item.
        ''' </summary>
        Public Sub Insert(ByVal index As Integer, ByVal value As GroupItems)
            List.Insert(index, value)
        End Sub

        ''' <summary>
        ''' An item not in the list makes the underlying list throw ArgumentException.
        ''' </summary>
        Public Sub Remove(ByVal value As GroupItems)
            List.Remove(value)
        End Sub

        ''' <summary>
        ''' Each pass removes the current last element, so 3 items go as RemoveAt(2), then 1, then
        ''' 0, and nothing has to shift. An empty collection skips the loop.
        ''' </summary>
        Public Sub RemoveAll()
            Dim i As Integer
            If Count > 0 Then
                For i = 0 To (ItemCount() - 1)
                    List.RemoveAt((Count - 1))
                Next
            End If
        End Sub
    End Class
#End Region
End Namespace
