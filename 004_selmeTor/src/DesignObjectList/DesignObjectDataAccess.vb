' Turns a DesignObjectArray of labels into XML bytes and back again. SaveObjecty2ByteArrray wraps
' the labels in a DesignObjectList, whose constructor copies each label into a DesignObjectData,
' and then serializes that wrapper. LoadObjects2MemStream deserializes the same wrapper from a
' stream and calls PopulateTree to add one object per stored entry to the target array.
' DesignObjectData.ToLabel writes each stored entry back onto a label, so that structure is the
' shape of the saved data in both directions.
Imports System.Xml.Serialization
Imports System.Xml
Imports System.IO

Namespace DesignObjectList
Public Class DesignObjectDataAccess

    ''' <summary>
    ''' Returns the whole serialized document. On any failure it logs the exception, shows a message
    ''' box and returns Nothing, so callers must check for Nothing.
    ''' </summary>
    Shared Function SaveObjecty2ByteArrray(ByVal doaLabels As DesignObjectArray) As Byte()
        Try


            Dim xsDatasets As New XmlSerializer(GetType(DesignObjectList))

            Using str As New MemoryStream()
                xsDatasets.Serialize(str, New DesignObjectList(doaLabels))
                str.Position = 0
                Return str.ToArray()
            End Using

        Catch objException As Exception
            Console.WriteLine(objException.ToString())
            SaveObjecty2ByteArrray = Nothing
            MsgBox(objException.Message, MsgBoxStyle.Critical, "Error")
        End Try

    End Function

    ''' <summary>
    ''' Reading starts at the stream's current position, so the caller must rewind it first. The
    ''' target should be empty, because PopulateTree addresses new objects by the loop index. On
    ''' success both the reader and the stream are closed, so the stream can't be read again.
    ''' Failures are only written to the console.
    ''' </summary>
    Shared Sub LoadObjects2MemStream(ByVal doaTemplate As DesignObjectArray, ByVal memTemplate As System.IO.MemoryStream)
        Try

            Dim doblList As DesignObjectList

            Dim xsDatasets As New XmlSerializer(GetType(DesignObjectList))
            Dim tr As New XmlTextReader(memTemplate)
            ' With the resolver set to Nothing, the reader does not fetch external DTDs or
            ' entities that the XML refers to.
            tr.XmlResolver = Nothing
            doblList = CType(xsDatasets.Deserialize(tr), DesignObjectList)
            doblList.PopulateTree(doaTemplate)

            tr.Close()
            memTemplate.Close()

        Catch objException As Exception
            Console.WriteLine(objException.ToString())

        End Try

    End Sub


    <Serializable()> _
    Partial Public Structure DesignObjectList
        Public ObjectDates As DesignObjectData()

        ''' <summary>
        ''' Takes the data of every label of doaLabels, in list order.
        ''' </summary>
        Public Sub New(ByVal doaLabels As DesignObjectArray)
            ' An empty array gives ReDim (-1), which makes a zero-length array, so an empty list
            ' serializes with no entries.
            ReDim ObjectDates(doaLabels.Count - 1)
            For i As Integer = 0 To doaLabels.Count - 1
                ' Each element must be a Label, since DesignObjectData only has a Label
                ' constructor.
                ObjectDates(i) = New DesignObjectData(doaLabels(i))
            Next i
        End Sub

        Public Sub PopulateTree(ByVal doaLabel As DesignObjectArray)
            Try

                Dim x As Object
                Dim i As Integer

                For i = 0 To ObjectDates.Length - 1 ' add all objects to designobject array
                    ' x is a late-bound Object, so .tag is resolved at run time on whatever
                    ' AddObject returns.
                    x = doaLabel.AddObject()
                    ' This assumes the new object lands at index i, which holds only when doaLabel
                    ' was empty before the loop.
                    With doaLabel(i)
                        .Tag = x.tag
                        .Name = "Object (" & .Tag.ToString & ")"
                    End With
                    ' ToLabel runs after the lines above and sets Name and Tag again from the
                    ' stored data, so the label ends with the stored values.
                    ObjectDates(i).ToLabel(doaLabel(i), 1)
                Next i
            Catch objException As Exception
                Console.WriteLine(objException.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Works like PopulateTree but uses AddNewObject and sets no tag or name first. It returns
        ''' the array it was given, now filled, and exceptions reach the caller.
        ''' </summary>
        Public Function FillObjects(ByVal doaTemp As DesignObjectArray) As DesignObjectArray
            Dim i As Integer

            For i = 0 To ObjectDates.Length - 1
                doaTemp.AddNewObject()
                ObjectDates(i).ToLabel(doaTemp(i), 1)
            Next i

            Return doaTemp
        End Function


    End Structure


    <Serializable()> _
    Public Structure DesignObjectData
        Public Name As String
        Public Text As String
        Public Top As Integer
        Public Left As Integer
        Public Height As Integer
        Public Width As Integer
        Public AutoSize As Boolean
        Public ForeColor As Integer
        Public BackColor As Integer
        Public BorderStyle As System.Windows.Forms.BorderStyle
        Public FontSize As Integer
        Public FontName As String
        Public FontStyle As Integer
        Public TextAlign As System.Drawing.ContentAlignment
        Public Tag As Object
        Public ObjectData() As DesignObjectData


        Public Sub New(ByVal labObject As Windows.Forms.Label)
            With labObject
                Text = .Text
                Name = .Name
                Top = .Top
                Left = .Left
                Height = .Height
                Width = .Width
                AutoSize = .AutoSize
                ' Colors are kept as 32-bit ARGB integers so they serialize as plain numbers.
                ' ToLabel restores them with Color.FromArgb.
                ForeColor = .ForeColor.ToArgb
                BackColor = .BackColor.ToArgb
                BorderStyle = .BorderStyle
                FontName = .Font.Name
                ' CInt rounds the single-precision size to the nearest integer, with halves going
                ' to even, so an 8.25-point font is stored as 8 and comes back as 8.
                FontSize = CInt(.Font.Size)
                ' The style flags are stored as their combined integer; for example, Bold (1) plus
                ' Italic (2) is stored as 3.
                FontStyle = CInt(.Font.Style)
                TextAlign = .TextAlign
                If Not .Tag Is Nothing Then
                    ' Only a tag of a serializable type is kept. Otherwise Tag stays Nothing, and
                    ' ToLabel later clears the label's tag.
                    If .Tag.GetType.IsSerializable Then
                        Tag = .Tag
                    End If
                End If
            End With
        End Sub

        Public Function ToLabel(ByVal labObject As Windows.Forms.Label, ByVal intCount As String) As Windows.Forms.Label


            With labObject
                .Text = Text
                .Name = Name
                .Top = Top
                .Left = Left
                .Height = Height
                .Width = Width
                .AutoSize = AutoSize
                .ForeColor = System.Drawing.Color.FromArgb(ForeColor)
                .BackColor = System.Drawing.Color.FromArgb(BackColor)
                .BorderStyle = BorderStyle

                Dim strFontName As String = FontName
                Dim intFontSize As Integer = FontSize
                Dim intFontStyle As System.Drawing.FontStyle = CType(FontStyle, System.Drawing.FontStyle)
                ' The font is rebuilt from the name, the integer size and the style; the integer
                ' size is passed to the Single size parameter.
                Dim labNewFont As New System.Drawing.Font(strFontName, intFontSize, intFontStyle)
                .Font = labNewFont

                .TextAlign = TextAlign
                .Tag = Tag
            End With
            Return labObject
        End Function

    End Structure



End Class
End Namespace
