' Provides text helpers for labels: measuring strings in pixels, replacing date, page and mark
' tags, stripping and capitalising text, spelling numbers as English words, and filling the active
' number-word set. All four measuring functions share one Graphics object taken from a hidden
' TextBox. Each sets the rendering options it needs before measuring, because those settings
' persist from one call to the next. NumberToWords builds its words recursively, with a space
' after each word, which SmallNumToWord and GetFraction trim away.
' ProcessCurrentlyActiveNumberWordSet fills the application's active set from one of three fixed
' word lists or replaces it with a copy of an alternate set.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.Components
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization

#Region "Class StringUtilities"
Friend Module StringUtilities

#Region " Public Functions "

#Region " Strip Control Characters "
    Private MyTextBox As New TextBox
    ''' <summary>
    ''' Every measurement uses this one Graphics, so the results follow the screen resolution of the
    ''' hidden TextBox, not that of a printer.
    ''' </summary>
    Private MyGraphics As Graphics = MyTextBox.CreateGraphics

    ''' <summary>
    ''' Removes every character other than ASCII letters and digits, including spaces, punctuation
    ''' and accented letters; for example, "a-b c!" becomes "abc".
    ''' </summary>
    Public Function StripControlCharacters(ByVal value As String) As String
        ' Initializes a new instance of the System.Text.RegularExpressions.Regex class
        ' for the specified regular expression.
        Dim regEx As New System.Text.RegularExpressions.Regex("[^a-zA-Z0-9]")

        ' In a specified input string, replaces all strings that match a specified regular
        ' expression with a specified replacement string.
        Dim stripped As String = regEx.Replace(value, "")
        Return stripped
    End Function
#End Region

#Region " Get String Pixel Height (One Line) "
    ''' <summary>Returns the string height in pixels</summary>
    Public Function GetSingleLineStringHeight(ByVal strText As String, ByVal objFont As Font) As Integer
        ' Nothing in an Integer function yields 0, so a missing font gives a height of 0.
        If objFont Is Nothing Then Return Nothing 'Cannot draw string if no font is specified

        'Create the point for upper-left corner of drawing.
        Dim pnt As New PointF(0, 0)
        Dim strFormat As StringFormat
        strFormat = StringFormat.GenericDefault()
        strFormat.Alignment = StringAlignment.Near
        strFormat.LineAlignment = StringAlignment.Near
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        Dim sizef As SizeF
        Try
            ' The PointF overload gives no layout width, so no wrapping occurs and the height
            ' grows only with explicit line breaks. If an ArgumentException is caught, sizef stays
            ' empty and 0 is returned.
            sizef = MyGraphics.MeasureString(strText, objFont, pnt, strFormat)
        Catch ex As ArgumentException
            'Do nothing
        End Try

        strFormat.Dispose()
        ' CInt rounds to the nearest whole number, with halves going to the even number.
        Return CInt(sizef.Height)
    End Function
#End Region

#Region " Get String Pixel Height "
    ''' <summary>Returns the string height in pixels</summary>
    Public Function GetStringHeight(ByVal strText As String, ByVal objFont As Font, _
        ByVal intWidth As Int32) As Int32

        Dim strFormat As StringFormat
        strFormat = StringFormat.GenericDefault()
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
        MyGraphics.SmoothingMode = Drawing2D.SmoothingMode.Default

        ' intWidth is the wrapping width, so the height covers every line the text wraps onto. No
        ' font check is made here, so any exception reaches the caller.
        Dim myHeight As Int32 = CInt(MyGraphics.MeasureString(strText, objFont, intWidth, strFormat).Height)

        strFormat.Dispose()
        Return myHeight
    End Function
#End Region

#Region " Get String Pixel Width (No Buffer, No Right Margin)"
    ''' <summary>Returns the string width in pixels</summary>
    Public Function GetNonBufferedStringWidth(ByVal strText As String, ByVal objFont As Font) As Int32
        ' A missing font returns 0.
        If objFont Is Nothing Then Return Nothing 'Cannot draw string if no font is specified

        Dim sizef As SizeF
        Dim strFormat As StringFormat

        strFormat = StringFormat.GenericDefault()
        strFormat.FormatFlags = StringFormatFlags.NoClip
        strFormat.Alignment = StringAlignment.Near
        strFormat.LineAlignment = StringAlignment.Near
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        MyGraphics.SmoothingMode = SmoothingMode.HighQuality

        Try
            ' A layout width of 0 sets no wrapping limit, so the width is that of the longest
            ' line. If an ArgumentException is caught, the width is 0.
            sizef = MyGraphics.MeasureString(strText, objFont, 0, strFormat)
        Catch ex As ArgumentException
            'Do nothing
        End Try

        strFormat.Dispose()
        Return CInt(sizef.Width)
    End Function
#End Region

#Region " Get String Pixel Width "
    ''' <summary>Returns the string width in pixels</summary>
    Public Function GetBufferedStringWidth(ByVal strText As String, ByVal objFont As Font) As Int32
        If objFont Is Nothing Then Return Nothing 'Cannot draw string if no font is specified

        Dim sizef As SizeF
        Dim strFormat As StringFormat
        strFormat = StringFormat.GenericDefault()
        strFormat.FormatFlags = StringFormatFlags.NoClip
        strFormat.Alignment = StringAlignment.Near
        strFormat.LineAlignment = StringAlignment.Near
        MyGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        MyGraphics.SmoothingMode = SmoothingMode.HighQuality

        Try
            sizef = MyGraphics.MeasureString(strText, objFont, 0, strFormat)
        Catch ex As ArgumentException
            'Do nothing
        End Try

        strFormat.Dispose()

        'Add an extra 3.2% buffer to width
        Dim buffer As Single = sizef.Width * 0.032
        ' For example, a measured width of 100 gives a buffer of 3.2, and CInt(103.2) returns 103.
        Return CInt(sizef.Width + buffer)
    End Function
#End Region

#Region " Insert Date, Page Number, Marks "
    ''' <summary>
    ''' Determines a date, and inserts at the location specfied by the dateTag argument.
    ''' </summary>
    Public Sub InsertDate(ByVal dateFormat As String, _
                          ByVal dateTag As String, _
                          ByVal labels As XLabelCollection)

        ' Only the date part of the current time is formatted, using the current culture.
        Dim strDate As String = Now.Date.ToString(dateFormat, CultureInfo.CurrentCulture)
        For Each label As XLabel In labels
            ' dateTag is treated as a regular-expression pattern and matched case-sensitively, so
            ' any metacharacters in it take effect.
            label.Text = Regex.Replace(label.Text, dateTag, strDate)
        Next
    End Sub

    ''' <summary>
    '''Inserts the page number at the location specfied by the &lt;P&gt; tag.
    ''' </summary>
    Public Sub InsertPageNumber(ByVal pageNumber As Int32, ByVal labels As XLabelCollection)
        Dim pageTag As String = "<P>"

        For Each label As XLabel In labels
            ' With IgnoreCase, both "<P>" and "<p>" are replaced in every label.
            label.Text = Regex.Replace(label.Text, pageTag, CStr(pageNumber), _
                                        RegexOptions.IgnoreCase)
        Next
    End Sub

    ''' <summary>
    ''' Inserts the total number of possible marks at the location specfied by the &lt;M&gt; tag.
    ''' </summary>
    Public Sub InsertMarks(ByVal totalMarks As String, ByVal labels As XLabelCollection)
        Dim markTag As String = "<M>"

        For Each label As XLabel In labels
            ' totalMarks is used as a regex replacement string, so "$" sequences in it are read as
            ' substitutions.
            label.Text = Regex.Replace(label.Text, markTag, totalMarks, _
                                        RegexOptions.IgnoreCase)
        Next
    End Sub
#End Region

#Region " Strip Spaces "
    ''' <summary>
    ''' Drops only the ordinary space character, so tabs and other whitespace stay; for example, "a
    ''' b  c" becomes "abc".
    ''' </summary>
    Public Function StripSpaces(ByVal myString As String) As String
        Dim i As Int32
        Dim temp As String = String.Empty

        For i = 0 To myString.Length() - 1
            If Not myString.Substring(i, 1) = " " Then
                temp &= myString.Substring(i, 1)
            End If
        Next

        Return temp
    End Function
#End Region

#Region " Cap First Char "
    ''' <summary>
    ''' Nothing and empty strings come back unchanged. Otherwise only the first character is
    ''' upper-cased, so "hello world" becomes "Hello world".
    ''' </summary>
    Public Function CapFirstChar(ByVal text As String) As String
        'Don't attempt to work on an uninitialized variable.
        If text Is Nothing Then Return text

        'Account for empty strings.
        If text = String.Empty Then Return text

        'Capitalize first character only.
        Dim firstCharCapped As String = String.Empty
        Dim remainder As String = String.Empty

        firstCharCapped = text.Substring(0, 1).ToUpper(CultureInfo.CurrentCulture)
        remainder = text.Substring(1)

        Return firstCharCapped & remainder
    End Function
#End Region

#Region " Capitalize Text "
    ''' <summary>
    ''' Upper-cases the first character and the first non-space character after each ".", "!" or
    ''' "?". Every other character keeps its case, so "hi. there? yes" becomes "Hi. There? Yes".
    ''' </summary>
    Public Function CapitalizeText(ByVal text As String) As String
        Dim capped As String = String.Empty
        Dim temp As String = String.Empty
        Dim i As Int32
        Dim cap_next As Boolean

        For i = 0 To text.Length - 1
            temp = text.Substring(i, 1)

            If i = 0 Then
                temp = temp.ToUpper()
            ElseIf cap_next = True AndAlso temp <> " " Then
                temp = temp.ToUpper()
                cap_next = False
            End If

            If temp = "." OrElse temp = "!" Then
                cap_next = True
            ElseIf temp = "?" Then
                cap_next = True
            End If

            capped &= temp
        Next i

        Return capped
    End Function
#End Region

#Region " Convert - String "
    ''' <summary>
    ''' Only -9 to 9 go through NumberToWords. For example, 7 gives "seven", 0 gives an empty
    ''' string, negatives come back as digits such as "-3", and 12 is returned as "12".
    ''' </summary>
    Public Function SmallNumToWord(ByVal number As Int32) As String
        Select Case number
            Case -9 To 9    ' Case -9 to 9
                Return Trim(NumberToWords(number))
            Case Else       ' Do not translate other numbers
                Return number
        End Select
    End Function

    'Recursive function to convert numbers to words.
    Public Function NumberToWords(ByVal number As Int32) As String
        Select Case number

            Case 0
                ' Zero yields no words, so round numbers such as 40 or 300 end without a stray
                ' "zero".
                Return String.Empty

            Case 1 To 19: Dim singles() As String = {"one", "two", "three", "four", _
                                    "five", "six", "seven", "eight", _
                                    "nine", "ten", "eleven", "twelve", "thirteen", _
                                    "fourteen", "fifteen", "sixteen", "seventeen", _
                                    "eighteen", "nineteen"}
                ' The array starts at "one", hence number - 1; each word carries a trailing space
                ' for the next part.
                Return singles(number - 1) & " "

            Case 20 To 99 : Dim tens() As String = {"twenty", "thirty", "forty", _
                                    "fifty", "sixty", "seventy", _
                                    "eighty", "ninety"}

                'Style guidelines vary for compound hyphenated versus separated
                'numbers like twenty-one vs. twenty one. Chicago Manual of Style (14th Ed.)
                '7.75 - Hyphenate if one shorter number can serve as an adjective 
                'modifying the second.

                Dim intIndex As Int32 = Fix(number / 10) - 2
                Dim numText As String = CStr(number)
                Dim delim As String = String.Empty

                ' A non-zero units digit brings a hyphen, so 47 becomes "forty-seven ". A zero
                ' units digit brings a space, so 40 becomes "forty ".
                If numText.Substring(1, 1) <> "0" Then
                    delim = "-"
                Else
                    delim = " "
                End If

                Return tens(intIndex) & delim & NumberToWords(number Mod 10)

            ' For example, 305 gives "three " & "hundred " & "five ", that is "three hundred five
            ' ".
            Case 100 To 999 : Return NumberToWords(number \ 100) & _
                                     "hundred " & NumberToWords(number Mod 100)

            ' For example, 12345 gives "twelve thousand three hundred forty-five ".
            Case 1000 To 999999 : Return NumberToWords(number \ 1000) & _
                                  "thousand " & NumberToWords(number Mod 1000)

            ' Negative numbers and numbers of one million or more are returned as digits.
            Case Else : Return number

        End Select

    End Function

    Public Function GetFraction(ByVal numerator As Int32, _
                                              ByVal denominator As Int32, _
                                              Optional ByVal blnLeadUpperCase As Boolean = False) As String

        Dim strDenominatorName As String = String.Empty
        Dim fraction As String = String.Empty

        ' Only denominators 2 to 5 get a name; any other denominator leaves the suffix empty.
        Select Case denominator
            Case 2 : strDenominatorName = "-half"
            Case 3 : strDenominatorName = "-third"
            Case 4 : strDenominatorName = "-fourth"
            Case 5 : strDenominatorName = "-fifth"
        End Select

        If numerator > 1 Then strDenominatorName &= "s"

        fraction = Trim(NumberToWords(numerator))

        ' The Optional boolean argument prevents
        ' compatibility problems with deployed versions.
        If blnLeadUpperCase Then
            ' For example, (3, 4) gives "three-fourths", and (1, 2, True) gives "One-half".
            Return CapFirstChar(fraction) & strDenominatorName
        Else
            Return fraction & strDenominatorName
        End If
    End Function
#End Region

#Region " Number Words Enumerations "

#Region " Process Number Word Set "
    Public Sub ProcessCurrentlyActiveNumberWordSet()
        ' The active set is rebuilt from scratch as 21 entries for the numbers 0 to 20.
        FormWorkspace.AppSettings.NumberWordsActive.Numbers.Clear()

        For i As Int32 = 0 To 20
            Dim nW As New NumberWord()
            FormWorkspace.AppSettings.NumberWordsActive.Numbers.Add(nW)
        Next i

        ' For any selection not listed here, the 21 new entries keep their default Word.
        Select Case FormWorkspace.AppSettings.NumberWordsSelected
            Case NumberWordSet.English
                For i As Int32 = 0 To FormWorkspace.AppSettings.NumberWordsActive.Numbers.Count - 1
                    FormWorkspace.AppSettings.NumberWordsActive.Numbers(i).Word = _
                        GetNumberWordEnglish(i)
                Next i
            Case NumberWordSet.French
                For i As Int32 = 0 To FormWorkspace.AppSettings.NumberWordsActive.Numbers.Count - 1
                    FormWorkspace.AppSettings.NumberWordsActive.Numbers(i).Word = _
                        GetNumberWordFrench(i)
                Next i
            Case NumberWordSet.Spanish
                For i As Int32 = 0 To FormWorkspace.AppSettings.NumberWordsActive.Numbers.Count - 1
                    FormWorkspace.AppSettings.NumberWordsActive.Numbers(i).Word = _
                        GetNumberWordSpanish(i)
                Next i
            ' The alternate cases replace the whole active object with a clone, discarding the 21
            ' entries just added; because it is a copy, later edits to the active set leave the
            ' alternate unchanged.
            Case NumberWordSet.Alternate1
                ' Deep copy this set.
                FormWorkspace.AppSettings.NumberWordsActive = CType(FormWorkspace.AppSettings.NumberWordsAlternate1.Clone(), NumberWords)
            Case NumberWordSet.Alternate2
                ' Deep copy this set.
                FormWorkspace.AppSettings.NumberWordsActive = CType(FormWorkspace.AppSettings.NumberWordsAlternate2.Clone(), NumberWords)
            Case NumberWordSet.Alternate3
                ' Deep copy this set.
                FormWorkspace.AppSettings.NumberWordsActive = CType(FormWorkspace.AppSettings.NumberWordsAlternate3.Clone(), NumberWords)
        End Select
    End Sub
#End Region

#Region " Get Number Words "
#Region " GetNumberWordEnglish "
    Private Function GetNumberWordEnglish(ByVal index As Int32) As String
        Dim SingleWord() As String
        SingleWord = New String() {"zero", "one", "two", "three", _
                                    "four", "five", "six", "seven", _
                                    "eight", "nine", "ten", "eleven", "twelve", _
                                    "thirteen", "fourteen", "fifteen", "sixteen", _
                                    "seventeen", "eighteen", "nineteen", "twenty"}
        ' index must be 0 to 20 to match the 21 words; any other value throws
        ' IndexOutOfRangeException.
        Return SingleWord(index)
    End Function
#End Region

#Region " GetNumberWordFrench "
    Private Function GetNumberWordFrench(ByVal index As Int32) As String
        Dim SingleWord() As String
        SingleWord = New String() {"zéro", "un", "deux", "trois", _
                                    "quatre", "cinq", "six", "sept", _
                                    "huit", "neuf", "dix", "onze", "douze", _
                                    "treize", "quatorze", "quinze", "seize", _
                                    "dix-sept", "dix-huit", "dix-neuf", "vingt"}

        ' Same 0 to 20 range as the English list.
        Return SingleWord(index)
    End Function
#End Region

#Region "  GetNumberWordSpanish "
    Private Function GetNumberWordSpanish(ByVal index As Int32) As String
        Dim SingleWord() As String
        SingleWord = New String() {"cero", "uno", "dos", "tres", _
                                    "cuatro", "cinco", "seis", "siete", _
                                    "ocho", "nueve", "diez", "once", "doce", _
                                    "trece", "catorce", "quince", "dieciséis", _
                                    "diecisiete", "dieciocho", "diecinueve", "veinte"}

        ' Same 0 to 20 range as the English list.
        Return SingleWord(index)
    End Function
#End Region
#End Region

#End Region

#End Region

End Module
#End Region
