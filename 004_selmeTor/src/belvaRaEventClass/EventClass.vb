' Records events as an integer ID with a from date and a to date, and collects them in a Visual
' Basic Collection inside EventClass. Add creates the collection on first use and appends a new
' EventID. ListOfEvents exposes the collection directly and can also replace it.
Namespace belvaRaEventClass
    <Serializable()> _
    Public Class EventID
        Private mID As Integer
        Private mFromDate As Date
        Private mToDate As Date

        ''' <summary>
        ''' No check is made that the from date comes before the to date.
        ''' </summary>
        Public Sub New(ByVal intID As Integer, ByVal datFromDate As Date, ByVal datToDate As Date)
            MyBase.New()
            mID = intID
            mFromDate = datFromDate
            mToDate = datToDate
        End Sub

        Property ID() As Integer
            Get
                Return mID
            End Get
            Set(ByVal Value As Integer)
                mID = Value
            End Set
        End Property


        Property FromDate() As Date
            Get
                Return mFromDate
            End Get
            Set(ByVal Value As Date)
                mFromDate = Value
            End Set
        End Property


        Property ToDate() As Date
            Get
                Return mToDate
            End Get
            Set(ByVal Value As Date)
                mToDate = Value
            End Set
        End Property


    End Class

    <Serializable()> _
    Public Class EventClass
        ''' <summary>
        ''' Stays Nothing until the first Add or a set through ListOfEvents, so reading the property
        ''' before then returns Nothing.
        ''' </summary>
        Private mListOfEvents As Collection

        ''' <summary>
        ''' A new collection is made on the first call, and each Add appends one event to the
        ''' list.
        ''' </summary>
        Public Sub Add(ByVal intID As Integer, ByVal datFromDate As Date, ByVal datToDate As Date)
            If mListOfEvents Is Nothing Then mListOfEvents = New Collection  'creates the collection
            Dim listTemp As EventID
            Try
                mListOfEvents.Add(New EventID(intID, datFromDate, datToDate))
                ' Every call writes all stored IDs to the console, so the output grows with the
                ' list. If the collection holds an item that is not an EventID, this loop's
                ' conversion fails and the message box shows the error.
                For Each listTemp In mListOfEvents
                    Console.WriteLine(listTemp.ID)
                Next


            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "General Error")

            End Try
        End Sub


        ''' <summary>
        ''' The setter swaps in the caller's collection, and later calls to Add append to it. Items
        ''' in a Collection are indexed from 1.
        ''' </summary>
        Property ListOfEvents() As Collection
            Get
                Return mListOfEvents
            End Get
            Set(ByVal Value As Collection)
                mListOfEvents = Value
            End Set
        End Property


    End Class
End Namespace
