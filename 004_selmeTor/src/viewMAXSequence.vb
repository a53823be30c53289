''' <summary>
''' The slides of a slideshow task in frmDirectDisplayAccess: name and image of each, in order.
''' </summary>
Namespace viewMAXSequence

    Public Class SequenceItems
        Public Name As String = ""
        Public Bitmap As Image
    End Class

    Public Class SequenceCollection
        Inherits List(Of SequenceItems)

        ''' <summary>
        ''' Removes the slide at the given position.
        ''' </summary>
        Public Overloads Sub Remove(ByVal index As Integer)
            RemoveAt(index)
        End Sub
    End Class

End Namespace
