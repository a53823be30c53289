' Parses event listings from XML into typed item collections for three feeds. Each reader class
' has two entry points that build an XmlTextReader, one from a location string and one from markup
' text. Both hand that reader to the class's XML2Value, which empties the caller's collection,
' walks the nodes in one forward pass and refills it. FidelioV8XMLReader takes values from child
' elements inside each row, while the Protel and Bankett readers take every value from attributes
' on the row element itself. On any exception the reader is closed, a message is logged through
' frmMain and Nothing is returned.
Imports System.IO
Imports System.Xml
Imports System.Collections.Generic

Namespace ViewMAXXML
    Public Class FidelioV8XMLReader


        ''' <summary>
        ''' The String constructor of XmlTextReader treats xmlMarkup as a URL or file path to load,
        ''' not as XML text. On success the returned collection is the same instance that was passed
        ''' in.
        ''' </summary>
        Public Shared Function GetCCMValue(ByVal xmlMarkup As String, ByVal elementName As String, ByVal attributeName As String, ByVal FidelioV8Items As XMLItems.FidelioV8ItemCollection) As XMLItems.FidelioV8ItemCollection
            Dim xmlReader As New XmlTextReader(xmlMarkup)
            FidelioV8Items = XML2Value(xmlReader, elementName, attributeName, FidelioV8Items)
            Return (FidelioV8Items)

        End Function
        Public Shared Function GetCCMValueFromStringReader(ByVal xmlMarkup As String, ByVal elementName As String, ByVal attributeName As String, ByVal FidelioV8Items As XMLItems.FidelioV8ItemCollection) As XMLItems.FidelioV8ItemCollection

            ' Wrapping the text in a StringReader makes the reader parse xmlMarkup itself as the
            ' document.
            Dim xmlReader As New XmlTextReader(New StringReader(xmlMarkup))
            FidelioV8Items = XML2Value(xmlReader, elementName, attributeName, FidelioV8Items)

            Return (FidelioV8Items)
        End Function


        
        ''' <summary>
        ''' A row start tag opens a new item. Each child whose tag equals elementName, compared
        ''' case-sensitively, and whose name attribute matches a known key fills one property from
        ''' its text. The row end tag then adds the item.
        ''' </summary>
        Public Shared Function XML2Value(ByVal xmlReader As XmlTextReader, ByVal elementName As String, ByVal attributeName As String, ByVal FidelioV8Items As XMLItems.FidelioV8ItemCollection) As XMLItems.FidelioV8ItemCollection
            Dim currentFidelioV8Item As XMLItems.FidelioV8Item = Nothing
            Dim currentName As String = Nothing
            ' Whitespace-only nodes are skipped, so every Read lands on a markup node. With no
            ' resolver, external DTDs and entities are not fetched.
            xmlReader.WhitespaceHandling = WhitespaceHandling.None
            xmlReader.XmlResolver = Nothing
            ' The caller's collection is emptied and refilled in place. After a failure it still
            ' holds the rows completed before the error, even though Nothing is returned.
            FidelioV8Items.Clear()
            Try
                While xmlReader.Read()
                    ' Items are added only at the row end tag, so a self-closing row, which yields
                    ' no EndElement node, creates an item that is never added. Contains compares
                    ' references, because FidelioV8Item does not override Equals.
                    If (xmlReader.NodeType = XmlNodeType.EndElement) AndAlso (xmlReader.Name.ToLower() = "row") Then
                        If (Not FidelioV8Items.Contains(currentFidelioV8Item)) Then
                            FidelioV8Items.Add((currentFidelioV8Item))
                        End If
                    End If
                    If xmlReader.NodeType = XmlNodeType.Element Then
                        If xmlReader.Name.ToLower() = "row" Then
                            currentFidelioV8Item = New XMLItems.FidelioV8Item()
                        End If
                    End If
                    If (xmlReader.NodeType = XmlNodeType.Element) Then
                        If xmlReader.Name = elementName Then
                            ' The name attribute is trimmed and lower-cased, so a name of "
                            ' EventID " selects the eventid branch. An element with no name
                            ' attribute makes ToLower throw, which leads to the Catch path.
                            currentName = Trim(xmlReader.GetAttribute("name").ToLower())
                            ' If a matching element comes before the first row, there is no item
                            ' to fill yet, so the assignment throws and Nothing is returned.
                            If currentName = "eventid" Then
                                ' ReadString returns the element's text and leaves the reader on
                                ' its end tag, so the loop's next Read moves past that end tag.
                                currentFidelioV8Item.EventID = xmlReader.ReadString()
                            End If
                            If currentName = "eventname" Then
                                currentFidelioV8Item.EventName = xmlReader.ReadString()
                            End If
                            ' The DateTime properties receive a String here, which VB converts
                            ' implicitly. Text that cannot be read as a date throws and is handled
                            ' by the Catch block.
                            If currentName = "eventstartdate" Then
                                currentFidelioV8Item.EventStartDate = xmlReader.ReadString()
                            End If
                            If currentName = "eventstarttime" Then
                                currentFidelioV8Item.EventStartTime = xmlReader.ReadString()
                            End If
                            If currentName = "eventenddate" Then
                                currentFidelioV8Item.EventEndDate = xmlReader.ReadString()
                            End If
                            If currentName = "eventendtime" Then
                                currentFidelioV8Item.EventEndTime = xmlReader.ReadString()
                            End If
                            If currentName = "eventinfoboard" Then
                                currentFidelioV8Item.InfoBoard = xmlReader.ReadString()
                            End If
                            If currentName = "eventprofilename" Then
                                currentFidelioV8Item.ProfileName = xmlReader.ReadString()
                            End If
                            If currentName = "eventroomname" Then
                                currentFidelioV8Item.RoomName = xmlReader.ReadString()
                            End If
                            If currentName = "timestamp" Then
                                currentFidelioV8Item.TimeStamp = xmlReader.ReadString()
                            End If

                        End If
                    End If
                End While

                xmlReader.Close()
                Return (FidelioV8Items)
            Catch ex As Exception
                xmlReader.Close()
                frmMain.LogMessage("XML Data error - not convertable")
                ' Callers must test for Nothing, because a failure does not return the partly
                ' filled collection.
                Return Nothing
            End Try
        End Function

    End Class
#Region "PROTEL-XML - convert"
    Public Class ProtelXMLReader


        ''' <summary>
        ''' As in GetCCMValue, the String constructor reads xmlMarkup as a URL or file path.
        ''' </summary>
        Public Shared Function GetXMLValues(ByVal xmlMarkup As String, ByVal ProtelItems As XMLItems.GeneralXMLItemCollection) As XMLItems.GeneralXMLItemCollection
            Dim xmlReader As New XmlTextReader(xmlMarkup)
            ProtelItems = XML2Value(xmlReader, ProtelItems)

            Return ProtelItems
        End Function
        Public Shared Function GetXMLValueFromStringReader(ByVal xmlMarkup As String, ByVal ProtelItems As XMLItems.GeneralXMLItemCollection) As XMLItems.GeneralXMLItemCollection
            Dim xmlReader As New XmlTextReader(New StringReader(xmlMarkup))

            ProtelItems = XML2Value(xmlReader, ProtelItems)
            Return ProtelItems
        End Function
        ''' <summary>
        ''' Each row element becomes one item, filled from its attributes and added as soon as its
        ''' start tag is read. Self-closing rows are therefore included, and every row yields its
        ''' own entry. Row names match case-insensitively, while attribute names must match exactly.
        ''' </summary>
        Public Shared Function XML2Value(ByVal xmlReader As XmlTextReader, ByVal ProtelItems As XMLItems.GeneralXMLItemCollection) As XMLItems.GeneralXMLItemCollection
            Dim currentXMLItem As XMLItems.GeneralXMLItem = Nothing
            Dim currentName As String = Nothing
            Dim currentVerarbeitung As XmlTextReader = Nothing
            xmlReader.WhitespaceHandling = WhitespaceHandling.None
            xmlReader.XmlResolver = Nothing
            ProtelItems.Clear()
            ' MoveToContent runs before the Try, so an error in the prolog reaches the caller
            ' instead of the Catch block. The first Read then moves past the root, so a root
            ' element named row is never turned into an item.
            xmlReader.MoveToContent()

            Try
                While xmlReader.Read()

                    If (xmlReader.NodeType = XmlNodeType.Element) Then
                        If (xmlReader.Name.ToLower() = "row") Then
                            currentXMLItem = New XMLItems.GeneralXMLItem()
                        End If
                    End If

                    If (xmlReader.NodeType = XmlNodeType.Element) Then
                        If (xmlReader.Name.ToLower() = "row") Then

                            With currentXMLItem
                                .EventID = xmlReader.GetAttribute("Eventid")
                                .EventName = xmlReader.GetAttribute("EventName")
                                .Company = xmlReader.GetAttribute("Company")
                                .BookName = xmlReader.GetAttribute("BookName")
                                .DoorCard = xmlReader.GetAttribute("DoorCard")
                                ' CLng needs a numeric attribute. The format ####-##-## fills
                                ' digits from the right, so an eight-digit value becomes four
                                ' digits, a dash, two digits, a dash and two digits before being
                                ' converted to DateTime.
                                .StartDate = CLng(xmlReader.GetAttribute("StartDate")).ToString("####-##-##")
                                ' Remove(5, 6) keeps the first five characters and drops the next
                                ' six. The attribute must therefore have at least 11 characters or
                                ' Remove throws, and any characters past the eleventh stay
                                ' appended.
                                .StartTime = xmlReader.GetAttribute("StartTime").Remove(5, 6)
                                .EndDate = CLng(xmlReader.GetAttribute("EndDate")).ToString("####-##-##")
                                .EndTime = xmlReader.GetAttribute("EndTime").Remove(5, 6)
                                .RoomName = xmlReader.GetAttribute("Roomname")

                            End With
                            ProtelItems.Add((currentXMLItem))

                        End If

                    End If

                End While

                xmlReader.Close()
                Return ProtelItems
            Catch ex As Exception
                xmlReader.Close()

                ' The full exception goes to the console; the logged message is fixed and does not
                ' include it.
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("XML Data error - not convertable")
                Return Nothing
            End Try
        End Function

    End Class
#End Region
#Region " Bankett ProfiItems XML - convert"
    Public Class BankettProfiXMLReader


        Public Shared Function GetXMLValues(ByVal xmlMarkup As String, ByVal BanketProfiItems As XMLItems.GeneralXMLItemCollection) As XMLItems.GeneralXMLItemCollection
            Dim xmlReader As New XmlTextReader(xmlMarkup)
            BanketProfiItems = XML2Value(xmlReader, BanketProfiItems)

            Return BanketProfiItems
        End Function
        Public Shared Function GetXMLValueFromStringReader(ByVal xmlMarkup As String, ByVal BanketProfiItems As XMLItems.GeneralXMLItemCollection) As XMLItems.GeneralXMLItemCollection
            Dim xmlReader As New XmlTextReader(New StringReader(xmlMarkup))

            BanketProfiItems = XML2Value(xmlReader, BanketProfiItems)
            Return BanketProfiItems
        End Function
        Public Shared Function XML2Value(ByVal xmlReader As XmlTextReader, ByVal BankettProfiItems As XMLItems.GeneralXMLItemCollection) As XMLItems.GeneralXMLItemCollection
            Dim currentXMLItem As XMLItems.GeneralXMLItem = Nothing
            Dim currentName As String = Nothing
            Dim currentVerarbeitung As XmlTextReader = Nothing
            xmlReader.WhitespaceHandling = WhitespaceHandling.None
            xmlReader.XmlResolver = Nothing
            BankettProfiItems.Clear()
            xmlReader.MoveToContent()

            Try
                While xmlReader.Read()

                    If (xmlReader.NodeType = XmlNodeType.Element) Then
                        If (xmlReader.Name.ToLower() = "row") Then
                            currentXMLItem = New XMLItems.GeneralXMLItem()
                        End If
                    End If

                    If (xmlReader.NodeType = XmlNodeType.Element) Then
                        If (xmlReader.Name.ToLower() = "row") Then

                            With currentXMLItem
                                .EventID = xmlReader.GetAttribute("Eventid")
                                .EventName = xmlReader.GetAttribute("EventName")
                                .Company = xmlReader.GetAttribute("Company")
                                .BookName = xmlReader.GetAttribute("BookName")
                                .DoorCard = xmlReader.GetAttribute("DoorCard")
                                .StartDate = CLng(xmlReader.GetAttribute("StartDate")).ToString("####-##-##")
                                ' Left takes at most five characters, so shorter values pass
                                ' through whole and a missing attribute gives an empty string. The
                                ' Protel reader's Remove(5, 6), by contrast, needs at least 11
                                ' characters.
                                .StartTime = Left(xmlReader.GetAttribute("StartTime"), 5)
                                .EndDate = CLng(xmlReader.GetAttribute("EndDate")).ToString("####-##-##")
                                .EndTime = Left(xmlReader.GetAttribute("EndTime"), 5)
                                .RoomName = xmlReader.GetAttribute("Roomname")

                            End With


                            BankettProfiItems.Add((currentXMLItem))


                        End If

                    End If

                End While

                xmlReader.Close()
                Return BankettProfiItems
            Catch ex As Exception
                xmlReader.Close()
                Console.WriteLine(ex.ToString)
                frmMain.LogMessage("XML Data error - not convertable")
                Return Nothing
            End Try
        End Function

    End Class
#End Region
End Namespace
