' Defines a serializable record for one interface entry and a typed collection of such records.
' The collection derives from CollectionBase and wraps its untyped List with members that take and
' return viewMAXInterfaceItems, while storage, counting and index checks come from the base class.
' AddRange and the copy constructor append another collection's items in index order, sharing the
' same item objects. Contains, IndexOf and Remove compare items by reference, because the record
' type does not override Equals. RemoveAll empties the list from the end.
Namespace viewMAXInterface
''' <summary>
''' Plain record with one field per property and no constructor or logic, so every value starts at
''' its type default until assigned.
''' </summary>
<Serializable()> Public Class viewMAXInterfaceItems
    Private mID As Integer
    Private mCCMID As Integer
    Private mInterfaceID As String
    Private mRoomID As Integer
    Private mCheckSum As Integer
    Private mRoomName As String
    Private mPublishingType As Integer
    ''' <summary>
    ''' Date fields hold the Date type's default value until set; nothing here checks that
    ''' DateTimeFrom is earlier than DateTimeTo.
    ''' </summary>
    Private mDateCreated As Date
    Private mDateTimeFrom As Date
    Private mDateTimeTo As Date
    Private mCustomerName As String
    Private mDisplayText As String
    Private mNotes1 As String
    Private mNotes2 As String
    Private mNotes3 As String
    Private mRemark As String
    Private mStatus As String
    Private mTimeStamp As String
    ''' <summary>
    ''' The setter stores a reference to the caller's Image; the record neither copies nor disposes
    ''' it.
    ''' </summary>
    Private mIcon As System.Drawing.Image


    Public Property ID() As Integer
        Get
            ID = mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Public Property CCMID() As Integer
        Get
            CCMID = mCCMID
        End Get
        Set(ByVal Value As Integer)
            mCCMID = Value
        End Set
    End Property

    Public Property InterfaceID() As String
        Get
            InterfaceID = mInterfaceID
        End Get
        Set(ByVal Value As String)
            mInterfaceID = Value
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

    Public Property CheckSum() As Integer
        Get
            CheckSum = mCheckSum
        End Get
        Set(ByVal Value As Integer)
            mCheckSum = Value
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
    Public Property PublishingType() As Integer
        Get
            PublishingType = mPublishingType
        End Get
        Set(ByVal Value As Integer)
            mPublishingType = Value
        End Set
    End Property

    Public Property DateCreated() As Date
        Get
            DateCreated = mDateCreated
        End Get
        Set(ByVal Value As Date)
            mDateCreated = Value
        End Set
    End Property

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

    Public Property CustomerName() As String
        Get
            CustomerName = mCustomerName
        End Get
        Set(ByVal Value As String)
            mCustomerName = Value
        End Set
    End Property

    Public Property DisplayText() As String
        Get
            DisplayText = mDisplayText
        End Get
        Set(ByVal Value As String)
            mDisplayText = Value
        End Set
    End Property

    Public Property Icon() As System.Drawing.Image
        Get
            Icon = mIcon
        End Get
        Set(ByVal Value As System.Drawing.Image)
            mIcon = Value
        End Set
    End Property
    Public Property Notes1() As String
        Get
            Notes1 = mNotes1
        End Get
        Set(ByVal Value As String)
            mNotes1 = Value
        End Set
    End Property

    Public Property Notes2() As String
        Get
            Notes2 = mNotes2
        End Get
        Set(ByVal Value As String)
            mNotes2 = Value
        End Set
    End Property

    Public Property Notes3() As String
        Get
            Notes3 = mNotes3
        End Get
        Set(ByVal Value As String)
            mNotes3 = Value
        End Set
    End Property

    Public Property Remark() As String
        Get
            Remark = mRemark
        End Get
        Set(ByVal Value As String)
            mRemark = Value
        End Set
    End Property
    Public Property Status() As String
        Get
            Status = mStatus
        End Get
        Set(ByVal Value As String)
            mStatus = Value
        End Set
    End Property
    Public Property TimeStamp() As String
        Get
            TimeStamp = mTimeStamp
        End Get
        Set(ByVal Value As String)
            mTimeStamp = Value
        End Set
    End Property

    
End Class

<Serializable()> Public Class viewMAXInterfaceCollection
    Inherits System.Collections.CollectionBase


    ''' <summary>
    ''' Casts the stored object back to the record type; an index outside 0 to Count - 1 makes the
    ''' base list throw ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property Item(ByVal index As Integer) As viewMAXInterfaceItems
        Get
            Return CType(List(index), viewMAXInterfaceItems)
        End Get
        Set(ByVal Value As viewMAXInterfaceItems)
            List(index) = Value
        End Set
    End Property


    Public Sub New()
        '**********************************************
        'Description:   Default New.
        '**********************************************
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copy constructor that builds a new list but fills it with the same item objects, so editing
    ''' an item through one collection shows in the other.
    ''' </summary>
    Public Sub New(ByVal value As viewMAXInterfaceCollection)
        '**********************************************
        'Description: Overload New.
        '**********************************************
        MyBase.New()
        Me.AddRange(value)
    End Sub

    ''' <summary>
    ''' Copies by index from 0 up. Visual Basic evaluates value.Count - 1 once before the loop, so
    ''' AddRange(Me) on a list of 3 items appends those 3 once and ends with 6 rather than looping
    ''' forever. An empty source adds nothing, and a Nothing source fails on value.Count.
    ''' </summary>
    Public Sub AddRange(ByVal value As viewMAXInterfaceCollection)
        '**********************************************
        'Description:   AddRange method.
        '**********************************************
        Dim i As Integer
        For i = 0 To value.Count - 1
            Me.Add(value.Item(i))
        Next i
    End Sub

    ''' <summary>
    ''' Returns the position of the new item, which equals Count before the call, for example 0 for
    ''' the first item.
    ''' </summary>
    Public Function Add(ByVal value As viewMAXInterfaceItems) As Integer
        '**********************************************
        'Description:   Add method.
        '**********************************************
        Return List.Add(value)
    End Function

    ''' <summary>
    ''' Compares stored objects with Equals. Because the record keeps Object's reference equality, a
    ''' separate instance with identical property values is not found.
    ''' </summary>
    Public Function Contains(ByVal value As viewMAXInterfaceItems) As Boolean
        '**********************************************
        'Description:   Contains method.
        '**********************************************
        Return List.Contains(value)
    End Function

    ''' <summary>
    ''' Gives the same value as Count, offered as a method.
    ''' </summary>
    Public Function ItemCount() As Integer
        '**********************************************
        'Description:   ItemCount method.
        '**********************************************
        Return Count
    End Function

    ''' <summary>
    ''' Returns the zero-based position of the first item matched by reference, or -1 when the item
    ''' is absent.
    ''' </summary>
    Public Function IndexOf(ByVal value As viewMAXInterfaceItems) As Integer
        '**********************************************
        'Description:   IndexOf method.
        '**********************************************
        Return List.IndexOf(value)
    End Function

    ''' <summary>
    ''' Index may range from 0 to Count; Count appends, and a lower value shifts later items up by
    ''' one position.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal value As viewMAXInterfaceItems)
        '**********************************************
        'Description:   Insert method.
        '**********************************************
        List.Insert(index, value)
    End Sub

    ''' <summary>
    ''' Removes only the first occurrence, matched by reference.
    ''' </summary>
    Public Sub Remove(ByVal value As viewMAXInterfaceItems)
        '**********************************************
        'Description:   Remove method.
        '**********************************************
        List.Remove(value)
    End Sub

    ''' <summary>
    ''' The loop bound comes from ItemCount once at the start, and the If skips the loop when the
    ''' list is already empty.
    ''' </summary>
    Public Sub RemoveAll()
        Dim intI As Integer
        If Me.Count > 0 Then
            For intI = 0 To ItemCount() - 1
                ' Removing the last element each time avoids the index shifts that forward removal
                ' would cause; with 3 items the passes remove positions 2, 1 and 0.
                Me.List.RemoveAt(Count - 1)
            Next
        End If
    End Sub

End Class

End Namespace
