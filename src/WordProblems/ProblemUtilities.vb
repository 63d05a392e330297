' Supplies data and text helpers for word problems: lists of object words and people's names,
' number spelling, and placeholder filling. The loaders verify a path, read the XML document and
' check its data type marker. They then walk the child elements of the first matching container
' element. When a file can't be used they fall back to built-in lists or return Nothing. The
' number helpers turn integers into words, and InsertObjects uses the active word for one to
' decide which placeholders take a singular object word.
Imports System.Xml
Imports System.Xml.XPath

Namespace WordProblems

    Friend Module ProblemUtilities

#Region " Get and Return Functions "

        ''' <summary>
        ''' Builds the object list from the file named in the application settings. An empty
        ''' verified path, an unreadable document, a file of another data type or a file yielding no
        ''' objects each return the built-in defaults, so on every path the result holds at least
        ''' one object.
        ''' </summary>
        Public Function LoadObjects() As MyCollections.TCollection(Of ProblemObject)
            Dim objects As New MyCollections.TCollection(Of ProblemObject)
            Dim iterG As XPathNodeIterator
            Dim iter As XPathNodeIterator
            Dim newObject As ProblemObject
            Dim filePath = FileUtilities.VerifyFilePath(FormWorkspace.AppSettings.ProblemObjectsFilePath)
            If filePath = String.Empty Then
                Return GetDefaultObjects()
            Else
                Dim dataDoc As New XmlDocument
                dataDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)

                If dataDoc Is Nothing Then
                    Return GetDefaultObjects()
                Else
                    Dim nav As XPathNavigator
                    nav = dataDoc.CreateNavigator
                    If Not XmlUtilities.DataFileTypeIsMatch(nav, "WordProblemObjects") Then
                        Return GetDefaultObjects()
                    Else
                        ' Only the first "Objects" element in the zallalor namespace is read, and
                        ' its child elements are the objects.
                        iterG = nav.SelectDescendants("Objects", "http://www.zallalor.com", True)
                        iterG.MoveNext()
                        iter = iterG.Current.SelectChildren(XPathNodeType.Element)
                        If iter.Count > 0 Then
                            While iter.MoveNext()
                                ' An entry that raises InvalidCastException is skipped, and
                                ' reading goes on with the next element.
                                Try
                                    newObject = New ProblemObject
                                    ' Attributes are read by position, not by name: the first
                                    ' becomes the singular word and the second the plural, so the
                                    ' data file must keep that order.
                                    iter.Current.MoveToFirstAttribute()
                                    newObject.Singular = iter.Current.Value
                                    iter.Current.MoveToNextAttribute()
                                    newObject.Plural = iter.Current.Value
                                    objects.Add(newObject)
                                Catch ex As InvalidCastException
                                End Try
                                ' Moves the navigator back from the attribute to its element so
                                ' the next MoveNext continues among the element's siblings.
                                iter.Current.MoveToParent()
                            End While
                        End If
                        If objects.Count = 0 Then
                            Return GetDefaultObjects()
                        Else
                            Return CType(objects.Clone, MyCollections.TCollection(Of ProblemObject))
                        End If
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Built-in list of seven object words, each with a singular and a plural form, in a fixed
        ''' order.
        ''' </summary>
        Public Function GetDefaultObjects() As MyCollections.TCollection(Of ProblemObject)
            Dim objects As New MyCollections.TCollection(Of ProblemObject)
            Dim newObject As ProblemObject

            newObject = New ProblemObject
            newObject.Singular = "apple"
            newObject.Plural = "apples"
            objects.Add(newObject)

            newObject = New ProblemObject
            newObject.Singular = "pear"
            newObject.Plural = "pears"
            objects.Add(newObject)

            newObject = New ProblemObject
            newObject.Singular = "ball"
            newObject.Plural = "balls"
            objects.Add(newObject)

            newObject = New ProblemObject
            newObject.Singular = "marble"
            newObject.Plural = "marbles"
            objects.Add(newObject)

            newObject = New ProblemObject
            newObject.Singular = "peach"
            newObject.Plural = "peaches"
            objects.Add(newObject)

            newObject = New ProblemObject
            newObject.Singular = "plum"
            newObject.Plural = "plums"
            objects.Add(newObject)

            newObject = New ProblemObject
            newObject.Singular = "orange"
            newObject.Plural = "oranges"
            objects.Add(newObject)

            Return CType(objects.Clone, MyCollections.TCollection(Of ProblemObject))
        End Function

        ''' <summary>
        ''' Builds a fresh single object with the same words as the first default entry, without
        ''' reading any file.
        ''' </summary>
        Public Function GetSafetyProblemObject() As ProblemObject
            Dim newObject As ProblemObject
            newObject = New ProblemObject
            newObject.Singular = "apple"
            newObject.Plural = "apples"
            Return newObject
        End Function

        ''' <summary>
        ''' Reads names from the given file, filling each one through ProblemName.ReadXml. Unlike
        ''' LoadObjects, most failures return Nothing: an empty verified path, a file of neither
        ''' accepted type, or a file yielding no names. Only an unreadable document falls back to
        ''' GetDefaultNames, so callers must handle Nothing.
        ''' </summary>
        Public Function LoadNames(ByVal filePath As String) As MyCollections.TCollection(Of ProblemName)
            filePath = FileUtilities.VerifyFilePath(filePath)
            If filePath = String.Empty Then
                Return Nothing
            Else
                Dim names As New MyCollections.TCollection(Of ProblemName)
                Dim nav As XPathNavigator
                Dim iterG As XPathNodeIterator
                Dim iter As XPathNodeIterator
                Dim newName As ProblemName
                Dim dataDoc As New XmlDocument
                Dim oldNamesFileFormat As Boolean
                dataDoc = XmlUtilities.GetNewXmlDocumentForRead(filePath)
                If dataDoc Is Nothing Then
                    Return GetDefaultNames()
                Else
                    nav = dataDoc.CreateNavigator
                    If Not XmlUtilities.DataFileTypeIsMatch(nav, "WordProblemNames") Then
                        'check for v1 older file format convert from 'shopper' to names
                        If XmlUtilities.DataFileTypeIsMatch(nav, "ShoppersCollection") Then
                            oldNamesFileFormat = True
                        Else
                            Return Nothing
                        End If
                    End If
                    ' A file of the older shoppers type keeps its entries under a Shoppers element
                    ' instead of Names, but each entry is read in the same way.
                    If oldNamesFileFormat Then
                        iterG = nav.SelectDescendants("Shoppers", "http://www.zallalor.com", True)
                    Else
                        iterG = nav.SelectDescendants("Names", "http://www.zallalor.com", True)
                    End If
                    iterG.MoveNext()
                    iter = iterG.Current.SelectChildren(XPathNodeType.Element)
                    If iter.Count > 0 Then
                        While iter.MoveNext()
                            Try
                                newName = New ProblemName
                                ' An InvalidCastException raised while reading skips only this
                                ' entry.
                                newName.ReadXml(iter)
                                names.Add(newName)
                            Catch ex As InvalidCastException
                            End Try
                            iter.Current.MoveToParent()
                        End While
                    End If
                    If names.Count = 0 Then
                        Return Nothing
                    Else
                        Return CType(names.Clone, MyCollections.TCollection(Of ProblemName))
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Built-in list of twenty names, each with a gender of "female" or "male" and marked
        ''' active; LoadNames returns it when its document can't be read.
        ''' </summary>
        Public Function GetDefaultNames() As MyCollections.TCollection(Of ProblemName)
            Dim names As New MyCollections.TCollection(Of ProblemName)
            Dim newName As ProblemName
            newName = New ProblemName
            newName.Name = "Marin"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Brian"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Amy"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Billy"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Steven"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Marcie"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Jennifer"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Jake"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Sharon"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Adam"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Jackie"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Michele"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Donald"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Allan"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Sandra"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "David"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Ellen"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Paul"
            newName.Gender = "male"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Janet"
            newName.Gender = "female"
            newName.Active = True
            names.Add(newName)

            newName = New ProblemName
            newName.Name = "Audrey"
            newName.Gender = "female"
            newName.Active = True

            names.Add(newName)

            Return CType(names.Clone, MyCollections.TCollection(Of ProblemName))
        End Function

        ''' <summary>
        ''' Each of the two Safety functions builds a fresh single name, one female and one male,
        ''' matching an entry of the default list.
        ''' </summary>
        Public Function GetSafetyProblemName1() As ProblemName
            Dim newName As ProblemName
            newName = New ProblemName
            newName.Name = "Audrey"
            newName.Gender = "female"
            newName.Active = True
            Return newName
        End Function

        Public Function GetSafetyProblemName2() As ProblemName
            Dim newName As ProblemName
            newName = New ProblemName
            newName.Name = "Paul"
            newName.Gender = "male"
            newName.Active = True
            Return newName
        End Function

        ''' <summary>
        ''' Numbers 0 to 20 are looked up by index in the active number words, so that list must
        ''' hold an entry for each index 0 through 20. The word comes back with one trailing space,
        ''' while any other number, negatives included, comes back as plain numerals with no space;
        ''' for example 25 gives "25".
        ''' </summary>
        Public Function SmallNumToWord(ByVal number As Integer) As String
            Select Case number
                Case 0 To 20
                    Return FormWorkspace.AppSettings.NumberWordsActive.Numbers(number).Word & " "
                Case Else
                    Return CStr(number)
            End Select
        End Function

        ''' <summary>
        ''' Spells out 0 to 999,999 in English from the fixed arrays below, recursing on the
        ''' hundreds and thousands parts. Every spelled result except "zero" ends with one trailing
        ''' space, and numbers outside that range are returned as numerals.
        ''' </summary>
        Public Function NumberToWords(ByVal number As Integer) As String
            Dim words1() As String
            Dim words2() As String
            Dim firstDigit As Integer

            Select Case number
                Case 0
                    Return "zero"
                Case 1 To 19
                    words1 = New String() _
                    {"one", "two", "three", "four", _
                    "five", "six", "seven", "eight", "nine", "ten", _
                    "eleven", "twelve", "thirteen", "fourteen", _
                    "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
                    ' The array starts at one, so the index is number - 1; 13 gives words1(12),
                    ' "thirteen ".
                    Return words1(number - 1) & " "
                Case 20 To 99
                    words2 = New String() _
                    {"twenty", "thirty", "forty", "fifty", _
                    "sixty", "seventy", "eighty", "ninety"}
                    ' Index of the tens word: for 47, Fix(4.7) is 4, and 4 - 2 is 2, which gives
                    ' "forty".
                    firstDigit = CInt(Fix(number / 10)) - 2
                    ' Checks the ones digit as text, which works because the number has exactly
                    ' two digits. 47 gives "forty-" plus NumberToWords(7), "forty-seven ", while
                    ' 40 gives "forty ".
                    If CStr(number).Substring(1, 1) <> "0" Then
                        Return words2(firstDigit) & "-" & NumberToWords(number Mod 10)
                    Else
                        Return words2(firstDigit) & " "
                    End If
                Case 100 To 999
                    ' Whole hundreds stop after "hundred ", so "zero" is never appended. 305 gives
                    ' "three " & "hundred " & "five ", which is "three hundred five ".
                    If number Mod 100 = 0 Then
                        Return NumberToWords(number \ 100) & "hundred "
                    End If
                    Return NumberToWords(number \ 100) & "hundred " & NumberToWords(number Mod 100)
                Case 1000 To 999999
                    ' Thousands follow the same pattern: 12045 gives "twelve thousand forty-five
                    ' ", and 12000 gives "twelve thousand ".
                    If number Mod 1000 = 0 Then
                        Return NumberToWords(number \ 1000) & "thousand "
                    End If
                    Return NumberToWords(number \ 1000) & "thousand " & NumberToWords(number Mod 1000)
                Case Else
                    Return CStr(number)
            End Select
        End Function

        ''' <summary>
        ''' Replaces each &lt;obj&gt; placeholder with the plural object word, or with the singular
        ''' word where a "one" phrase shortly precedes it. It then fixes verb agreement around
        ''' singular placeholders and the number one. numberFormat decides whether that phrase is
        ''' searched for as the numeral 1 or as the active word for one.
        ''' </summary>
        Public Function InsertObjects(ByVal text As String, ByVal singularObject As String, ByVal pluralObject As String, ByVal numberFormat As NumberFormatType) As String
            'determine number of <obj> fields
            Dim startPos As Integer
            Dim objCt As Integer
            Dim objText As String
            Dim objStartPos As Integer
            Dim objStartPosNext As Integer
            Dim idxOne As Integer
            Dim useObjectPhrase As String

            ' Counts placeholders by searching again from one character past each match until
            ' IndexOf returns -1; for example, "<obj> and <obj>" gives 2.
            Do While startPos > -1
                Try
                    startPos = text.IndexOf("<obj>", startPos)
                    If startPos <> -1 Then
                        objCt += 1
                        startPos += 1
                    End If
                Catch ex As ArgumentOutOfRangeException
                    Exit Do
                End Try
            Loop

            objText = String.Empty
            ' Only AllNumbersAsNumerals searches for the numeral. Any other format uses the
            ' trimmed word at index 1 of the active number words. Both are wrapped in spaces, so
            ' "21" or "someone" is not taken as the phrase.
            If numberFormat = NumberFormatType.AllNumbersAsNumerals Then
                useObjectPhrase = " 1 "
            Else
                useObjectPhrase = " " & FormWorkspace.AppSettings.NumberWordsActive.Numbers(1).Word.Trim & " "
            End If

            Dim pre As String = String.Empty
            Dim idxPre As Integer
            ' objStartPosNext marks the end of the previous placeholder, so each pass looks only
            ' at the stretch before the next placeholder. Swapping "<obj>" for "<sng>" keeps the
            ' text length the same, which keeps every saved position valid after the rewrite.
            For iCt As Integer = 0 To objCt - 1
                objStartPos = text.IndexOf("<obj>", objStartPosNext)
                ' Only the first stretch can find the phrase at the very start of the text, where
                ' it has no leading space. There, the phrase without its first space is tried at
                ' index 0; for example, "1 <obj> fell" finds it at 0, and the placeholder at 2
                ' becomes singular.
                If objStartPosNext = 0 Then
                    pre = useObjectPhrase.Substring(1)
                    idxPre = text.IndexOf(pre, objStartPosNext)
                    If idxPre = 0 Then
                        idxOne = idxPre
                    Else
                        idxOne = text.IndexOf(useObjectPhrase, objStartPosNext)
                    End If
                Else
                    idxOne = text.IndexOf(useObjectPhrase, objStartPosNext)
                End If
                ' The placeholder becomes singular only when the phrase starts inside the stretch
                ' and the placeholder begins less than 15 characters after it. For example, in
                ' "has 1 red <obj>" the phrase is at 3 and the placeholder at 10, and 10 < 18.
                ' "one hundred <obj>" and "one thousand <obj>" stay plural.
                If idxOne >= objStartPosNext AndAlso idxOne < objStartPos AndAlso objStartPos < idxOne + 15 AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(text.Substring(idxOne, objStartPos - idxOne), "hundred|thousand") Then
                    ' The stretch up to and including the placeholder is cut out and reinserted
                    ' with the placeholder renamed. The stretch holds only this placeholder, since
                    ' objStartPos is the first one after objStartPosNext.
                    objText = text.Substring(objStartPosNext, objStartPos + 5 - objStartPosNext)
                    objText = System.Text.RegularExpressions.Regex.Replace(objText, "<obj>", "<sng>")
                    text = text.Remove(objStartPosNext, objStartPos + 5 - objStartPosNext)
                    text = text.Insert(objStartPosNext, objText)
                End If
                ' Moves past the five characters of the placeholder just handled.
                objStartPosNext = objStartPos + 5
            Next

            'check for correct subject verb agreement
            text = System.Text.RegularExpressions.Regex.Replace(text, "<sng> were", "<sng> was")
            text = System.Text.RegularExpressions.Regex.Replace(text, "<sng> are", "<sng> is")
            ' The lookbehind leaves hyphenated or longer words ending in "one" unchanged, so
            ' "twenty-one are" and "someone are" stay as they are.
            text = System.Text.RegularExpressions.Regex.Replace(text, "(?<![-\w])one are", "one is")
            text = System.Text.RegularExpressions.Regex.Replace(text, "(?<![-\w])one were", "one was")
            ' The lookahead leaves "are one hundred" and "are one thousand" alone, since those
            ' counts are plural.
            text = System.Text.RegularExpressions.Regex.Replace(text, "are one(?! hundred| thousand)", "is one")
            ' The numeral forms need a space before the 1, so "21 are" is not changed; all of
            ' these replacements are case-sensitive.
            text = System.Text.RegularExpressions.Regex.Replace(text, " 1 are", " 1 is")
            text = System.Text.RegularExpressions.Regex.Replace(text, " 1 were", " 1 was")
            text = System.Text.RegularExpressions.Regex.Replace(text, "are 1 ", "is 1 ")

            ' Placeholders are filled only after the agreement fixes, which depend on the <sng>
            ' marker still being present. Singular placeholders take singularObject and the rest
            ' take pluralObject.
            text = System.Text.RegularExpressions.Regex.Replace(text, "<sng>", singularObject)
            text = System.Text.RegularExpressions.Regex.Replace(text, "<obj>", pluralObject)

            Return text
        End Function

#End Region

    End Module

End Namespace
