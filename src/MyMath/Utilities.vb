Imports System.Globalization
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.Serialization.Formatters.Binary
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace MyMath
''' <summary>
''' Helpers shared by the whole program: message boxes, files, text measuring, number formatting
''' and parsing, the random pickers the worksheets draw their values from, and small maths and
''' text functions. The project imports this module, so its members can be called bare.
''' </summary>
Public Module Utilities

    ''' <summary>
    ''' One generator for every random pick, so picks made in quick succession differ.
    ''' </summary>
    Private ReadOnly MyRandom As New Random()

#Region " Messages "

    ''' <summary>
    ''' Right-to-left reading and alignment for right-to-left cultures, otherwise none. Passed as
    ''' the last argument of MessageBox.Show.
    ''' </summary>
    Public Function GetMessageBoxOptions() As MessageBoxOptions
        If CultureInfo.CurrentUICulture.TextInfo.IsRightToLeft Then
            Return MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign
        End If
        Return CType(0, MessageBoxOptions)
    End Function

    Public Sub ShowWarningMessage(ByVal text As String)
        MessageBox.Show(text, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Sub

    Public Sub ShowInfoMessage(ByVal text As String)
        MessageBox.Show(text, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Sub

    Public Sub ShowInfoMessage(ByVal owner As IWin32Window, ByVal text As String)
        MessageBox.Show(owner, text, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Sub

    Public Sub ShowErrorMessage(ByVal text As String)
        MessageBox.Show(text, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Sub

    Public Function ShowQuestionMessageYesNo(ByVal owner As IWin32Window, ByVal text As String) As DialogResult
        Return MessageBox.Show(owner, text, My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Function

    Public Function ShowQuestionMessageYesNoCancel(ByVal owner As IWin32Window, ByVal text As String) As DialogResult
        Return MessageBox.Show(owner, text, My.Application.Info.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Function

    Public Function ShowWarningMessageYesNo(ByVal text As String) As DialogResult
        Return MessageBox.Show(text, My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, GetMessageBoxOptions())
    End Function

    ''' <summary>
    ''' Lets pending window messages run for the given time, for example so that a closed dialog
    ''' is repainted away before a long task starts.
    ''' </summary>
    Public Sub PauseForEvents(ByVal milliseconds As Integer)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While watch.ElapsedMilliseconds < milliseconds
    End Sub

    ''' <summary>
    ''' Opens the address in the user's default browser. A failure is reported, not thrown.
    ''' </summary>
    Public Sub OpenInBrowser(ByVal uri As Uri)
        If uri Is Nothing Then Throw New ArgumentNullException("uri")
        Try
            Process.Start(uri.AbsoluteUri)
        Catch ex As ComponentModel.Win32Exception
            ShowWarningMessage("The web page could not be opened. Reason: " & ex.Message)
        Catch ex As InvalidOperationException
            ShowWarningMessage("The web page could not be opened. Reason: " & ex.Message)
        End Try
    End Sub

#End Region

#Region " Objects and Files "

    ''' <summary>
    ''' Creates an object of this program's type with the given full name, for example
    ''' "ZallaLor.MathResourceStudio5.Addition", through its parameterless constructor. Returns
    ''' Nothing when no such type exists.
    ''' </summary>
    Public Function CreateInstance(ByVal fullTypeName As String) As Object
        If String.IsNullOrEmpty(fullTypeName) Then Return Nothing
        Dim theType As Type = Reflection.Assembly.GetExecutingAssembly().GetType(fullTypeName, False, True)
        If theType Is Nothing Then Return Nothing
        Return Activator.CreateInstance(theType)
    End Function

    ''' <summary>
    ''' A full copy made by serializing and deserializing, used for PrinterSettings and
    ''' PageSettings. Where the runtime cannot serialize the object (Mono's PrinterSettings), the
    ''' object's own Clone is used instead, and every public settable property is copied onto it,
    ''' since Mono's Clone drops some of them (copies, page range).
    ''' </summary>
    Public Function DeepClone(ByVal obj As Object) As Object
        If obj Is Nothing Then Return Nothing
        Using stream As New MemoryStream()
            Dim formatter As New BinaryFormatter()
            Try
                formatter.Serialize(stream, obj)
            Catch ex As Runtime.Serialization.SerializationException
                Dim cloneable As ICloneable = TryCast(obj, ICloneable)
                If cloneable Is Nothing Then Throw
                Dim copy As Object = cloneable.Clone()
                For Each member As Reflection.PropertyInfo In obj.GetType().GetProperties()
                    If member.CanRead AndAlso member.CanWrite AndAlso member.GetIndexParameters().Length = 0 Then
                        member.SetValue(copy, member.GetValue(obj, Nothing), Nothing)
                    End If
                Next
                Return copy
            End Try
            stream.Position = 0
            Return formatter.Deserialize(stream)
        End Using
    End Function

    ''' <summary>
    ''' Opens the file for reading and writing. Other programs may still read it. Returns an
    ''' empty string on success, otherwise the reason it failed, and fs is then Nothing.
    ''' </summary>
    Public Function OpenFileStreamReadWrite(ByRef fs As FileStream, ByVal filePath As String) As String
        Return OpenFileStream(fs, filePath, FileAccess.ReadWrite, FileShare.Read)
    End Function

    ''' <summary>
    ''' Opens the file for reading only. Returns an empty string on success, otherwise the reason
    ''' it failed, and fs is then Nothing.
    ''' </summary>
    Public Function OpenFileStreamReadOnly(ByRef fs As FileStream, ByVal filePath As String) As String
        Return OpenFileStream(fs, filePath, FileAccess.Read, FileShare.ReadWrite)
    End Function

    Private Function OpenFileStream(ByRef fs As FileStream, ByVal filePath As String, ByVal access As FileAccess, ByVal share As FileShare) As String
        fs = Nothing
        Try
            fs = New FileStream(filePath, FileMode.Open, access, share)
            Return String.Empty
        Catch ex As ArgumentException
            Return ex.Message
        Catch ex As IOException
            Return ex.Message
        Catch ex As UnauthorizedAccessException
            Return ex.Message
        Catch ex As NotSupportedException
            Return ex.Message
        Catch ex As Security.SecurityException
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Copies the files with the extension (for example ".vqr") from sourceDirectory into
    ''' targetDirectory. Files already in the target are kept as they are, so the user's changes
    ''' survive. A missing source folder copies nothing.
    ''' </summary>
    Public Sub PlaceFiles(ByVal sourceDirectory As String, ByVal targetDirectory As String, ByVal extension As String)
        If Not Directory.Exists(sourceDirectory) Then Exit Sub
        Try
            If Not Directory.Exists(targetDirectory) Then Directory.CreateDirectory(targetDirectory)
            For Each sourceFile As String In Directory.GetFiles(sourceDirectory, "*" & extension)
                Dim targetFile As String = Path.Combine(targetDirectory, Path.GetFileName(sourceFile))
                If Not File.Exists(targetFile) Then File.Copy(sourceFile, targetFile)
            Next
        Catch ex As IOException
            ShowWarningMessage("The default files could not be copied. Reason: " & ex.Message)
        Catch ex As UnauthorizedAccessException
            ShowWarningMessage("The default files could not be copied. Reason: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a metafile embedded in the program, by file name, for example "clockstandard.wmf".
    ''' The manifest name is the root namespace plus the file name. A missing resource throws,
    ''' since the callers draw the picture straight away.
    ''' </summary>
    Public Function GetMetaImageFromAssembly(ByVal resourceFileName As String) As Metafile
        Dim resourceName As String = "ZallaLor.MathResourceStudio5." & resourceFileName
        Using resourceStream As Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
            If resourceStream Is Nothing Then
                Throw New FileNotFoundException("The embedded picture " & resourceFileName & " was not found.", resourceName)
            End If
            ' The metafile reads from its stream for as long as it lives, so it gets its own copy.
            Dim memory As New MemoryStream()
            resourceStream.CopyTo(memory)
            memory.Position = 0
            Return New Metafile(memory)
        End Using
    End Function

#End Region

#Region " Text Measuring "

    Private _measuringTextBox As TextBox
    Private _measuringGraphics As Graphics

    ''' <summary>
    ''' A Graphics of the same kind StringUtilities measures with, so measures agree.
    ''' </summary>
    Private ReadOnly Property MeasuringGraphics() As Graphics
        Get
            If _measuringGraphics Is Nothing Then
                _measuringTextBox = New TextBox
                _measuringGraphics = _measuringTextBox.CreateGraphics()
            End If
            Return _measuringGraphics
        End Get
    End Property

    ''' <summary>
    ''' Width in pixels with a small buffer, so the text never touches what follows it.
    ''' </summary>
    Public Function GetStringWidth(ByVal text As String, ByVal font As Font) As Integer
        Return StringUtilities.GetBufferedStringWidth(text, font)
    End Function

    ''' <summary>
    ''' Width in pixels without the buffer.
    ''' </summary>
    Public Function GetStringWidthNoBuffer(ByVal text As String, ByVal font As Font) As Integer
        Return StringUtilities.GetNonBufferedStringWidth(text, font)
    End Function

    ''' <summary>
    ''' Width in pixels of the characters alone, without the padding GDI+ adds around a string.
    ''' Trailing spaces count. Rounded up, so the text always fits.
    ''' </summary>
    Public Function GetStringWidthExact(ByVal text As String, ByVal font As Font) As Integer
        If font Is Nothing OrElse String.IsNullOrEmpty(text) Then Return 0
        Using format As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
            format.FormatFlags = format.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            MeasuringGraphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Dim size As SizeF = MeasuringGraphics.MeasureString(text, font, New PointF(0, 0), format)
            Return CInt(Math.Ceiling(size.Width))
        End Using
    End Function

    ''' <summary>
    ''' Height in pixels of the text wrapped at width.
    ''' </summary>
    Public Function GetStringHeight(ByVal text As String, ByVal font As Font, ByVal width As Integer) As Integer
        Return StringUtilities.GetStringHeight(text, font, width)
    End Function

    ''' <summary>
    ''' Height in pixels of the text on one line.
    ''' </summary>
    Public Function GetSingleLineStringHeight(ByVal text As String, ByVal font As Font) As Integer
        Return StringUtilities.GetSingleLineStringHeight(text, font)
    End Function

    ''' <summary>
    ''' Wraps the text into lines no wider than width, breaking at spaces, and within a word only
    ''' when the word alone is too wide. Line breaks in the text start new lines, and an empty
    ''' paragraph gives an empty line. The array always ends with one extra empty entry, which
    ''' callers skip.
    ''' </summary>
    Public Function GetTextLines(ByVal text As String, ByVal width As Single, ByVal font As Font) As String()
        Dim lines As New List(Of String)
        If text Is Nothing Then text = String.Empty
        Dim paragraphs() As String = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
        For Each paragraph As String In paragraphs
            Dim line As String = String.Empty
            For Each word As String In paragraph.Split(" "c)
                Dim candidate As String = If(line.Length = 0, word, line & " " & word)
                If line.Length = 0 OrElse GetStringWidth(candidate, font) <= width Then
                    line = candidate
                Else
                    lines.Add(line)
                    line = word
                End If
                ' A word wider than the whole line is split where it overflows.
                Do While line.Length > 1 AndAlso GetStringWidth(line, font) > width
                    Dim fit As Integer = line.Length - 1
                    Do While fit > 1 AndAlso GetStringWidth(line.Substring(0, fit), font) > width
                        fit -= 1
                    Loop
                    lines.Add(line.Substring(0, fit))
                    line = line.Substring(fit)
                Loop
            Next
            lines.Add(line)
        Next
        lines.Add(String.Empty)
        Return lines.ToArray()
    End Function

#End Region

#Region " Number Formatting and Parsing "

    ''' <summary>
    ''' The value in the current culture's number format, with group separators and all of its
    ''' decimals (trailing zeros dropped): 1234.50 gives "1,234.5" in English.
    ''' </summary>
    Public Function NumberToCurrentCultureFormat(ByVal value As Decimal) As String
        Return value.ToString("N" & GetNumberOfDecimalPlaces(value).ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
    End Function

    Public Function NumberToCurrentCultureFormat(ByVal value As Integer) As String
        Return value.ToString("N0", CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The value as currency in the current culture, symbol included: 234 gives "$234.00" in the
    ''' United States.
    ''' </summary>
    Public Function NumberToCurrentCurrency(ByVal value As Decimal) As String
        Return value.ToString("C", CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The value with two decimals and group separators but no currency symbol, for callers that
    ''' place their own symbol.
    ''' </summary>
    Public Function NumberToCurrencyFormat(ByVal value As Decimal) As String
        Return value.ToString("N2", CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' The value in the current culture, rounded to decimalPlaces, with group separators when the
    ''' digit grouping option is on. With padding the decimals are filled with zeros up to
    ''' decimalPlaces (2.5 with 2 gives "2.50"); without it trailing zeros are left off ("2.5").
    ''' </summary>
    Public Function FormatNumber(ByVal value As Decimal, ByVal decimalPlaces As Integer, ByVal padding As Boolean) As String
        If decimalPlaces < 0 Then decimalPlaces = 0
        If padding Then
            Return value.ToString(If(FormWorkspace.AppSettings.DigitGrouping, "N", "F") & decimalPlaces.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentCulture)
        End If
        Dim pattern As String = If(FormWorkspace.AppSettings.DigitGrouping, "#,##0", "0")
        If decimalPlaces > 0 Then pattern &= "." & New String("#"c, decimalPlaces)
        Return value.ToString(pattern, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' Reads a whole number written in the invariant culture, as document files store them.
    ''' </summary>
    Public Function IntegerStringToInvariantInteger(ByVal value As String) As Integer
        Return Integer.Parse(value, NumberStyles.Integer, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reads a decimal number written in the invariant culture ("12.5"), as document files store
    ''' them.
    ''' </summary>
    Public Function DecimalStringToInvariantDecimal(ByVal value As String) As Decimal
        Return Decimal.Parse(value, NumberStyles.Number, CultureInfo.InvariantCulture)
    End Function

    Public Function GetCurrentDecimalSeparator() As Char
        Return CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator.Chars(0)
    End Function

    ''' <summary>
    ''' True when the character is the current culture's decimal separator.
    ''' </summary>
    Public Function IsDecimalSeparator(ByVal character As Char) As Boolean
        Return character = GetCurrentDecimalSeparator()
    End Function

    ''' <summary>
    ''' The number of decimals the value needs, ignoring trailing zeros: 2.50 gives 1, and 5.25 -
    ''' 1.25 = 4.00 gives 0.
    ''' </summary>
    Public Function GetNumberOfDecimalPlaces(ByVal value As Decimal) As Integer
        ' The scale is how many digits the Decimal keeps after the point. Trailing zeros among
        ' them are dropped one by one.
        Dim places As Integer = (Decimal.GetBits(value)(3) >> 16) And &HFF
        Do While places > 0
            Dim factor As Decimal = PowerOfTen(places - 1)
            If Decimal.Truncate(value * factor) <> value * factor Then Exit Do
            places -= 1
        Loop
        Return places
    End Function

    Private Function PowerOfTen(ByVal exponent As Integer) As Decimal
        Dim result As Decimal = 1D
        For i As Integer = 1 To exponent
            result *= 10D
        Next
        Return result
    End Function

    ''' <summary>
    ''' The value with its decimal point moved past its last significant decimal, as a whole
    ''' number: 12.34 gives 1234 and 7 gives 7. Use GetNumberOfDecimalPlaces for the places.
    ''' </summary>
    Public Function RemoveDecimals(ByVal value As Decimal) As Long
        Return CLng(value * PowerOfTen(GetNumberOfDecimalPlaces(value)))
    End Function

    ''' <summary>
    ''' The same value without trailing decimal zeros: 2.500 gives 2.5.
    ''' </summary>
    Public Function RemoveTrailingZerosInDecimal(ByVal value As Decimal) As Decimal
        Return Decimal.Round(value, GetNumberOfDecimalPlaces(value))
    End Function

    ''' <summary>
    ''' Drops trailing zeros after the decimal separator, and the separator when nothing is left
    ''' after it: "4.500000" gives "4.5" and "3.000" gives "3". Text without a separator is
    ''' returned unchanged.
    ''' </summary>
    Public Function RemoveTrailingDecimalZerosInString(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then Return value
        Dim separator As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim separatorIndex As Integer = value.LastIndexOf(separator, StringComparison.Ordinal)
        If separatorIndex < 0 AndAlso separator <> "." Then
            separator = "."
            separatorIndex = value.LastIndexOf(separator, StringComparison.Ordinal)
        End If
        If separatorIndex < 0 Then Return value
        Dim trimmed As String = value.TrimEnd("0"c)
        If trimmed.Length = separatorIndex + separator.Length Then trimmed = trimmed.Substring(0, separatorIndex)
        Return trimmed
    End Function

    ''' <summary>
    ''' The same as RemoveTrailingDecimalZerosInString.
    ''' </summary>
    Public Function StripTrailingDecimalZeros(ByVal value As String) As String
        Return RemoveTrailingDecimalZerosInString(value)
    End Function

#End Region

#Region " Rounding "

    ''' <summary>
    ''' Rounds down to the highest place value, keeping only the leading digit: 4567 gives 4000,
    ''' 95 gives 90, and a one-digit value is unchanged. Negative values keep their sign.
    ''' </summary>
    Public Function RoundToHighestValue(ByVal value As Long) As Long
        Return CLng(RoundToHighestValue(CDec(value)))
    End Function

    Public Function RoundToHighestValue(ByVal value As Integer) As Integer
        Return CInt(RoundToHighestValue(CDec(value)))
    End Function

    Public Function RoundToHighestValue(ByVal value As Decimal) As Decimal
        Dim whole As Decimal = Decimal.Truncate(Math.Abs(value))
        If whole < 10D Then Return Decimal.Truncate(value)
        Dim place As Decimal = 1D
        Do While whole >= place * 10D
            place *= 10D
        Loop
        Return Math.Sign(value) * Decimal.Truncate(whole / place) * place
    End Function

    ''' <summary>
    ''' The smallest whole number not below the value: 2.1 gives 3 and 2 gives 2.
    ''' </summary>
    Public Function RoundToNextWholeNumber(ByVal value As Decimal) As Integer
        Return CInt(Decimal.Ceiling(value))
    End Function

    Public Function RoundToNextWholeNumber(ByVal value As Double) As Integer
        Return CInt(Math.Ceiling(value))
    End Function

    ''' <summary>
    ''' Rounds to the given number of decimals with halves away from zero (2.5 gives 3). A
    ''' negative count rounds to tens, hundreds and so on: 1250 with -2 gives 1300.
    ''' </summary>
    Public Function RoundMidPointAwayFromZero(ByVal value As Decimal, ByVal decimalPlaces As Integer) As Decimal
        If decimalPlaces >= 0 Then
            Return Math.Round(value, decimalPlaces, MidpointRounding.AwayFromZero)
        End If
        Dim factor As Decimal = PowerOfTen(-decimalPlaces)
        Return Math.Round(value / factor, 0, MidpointRounding.AwayFromZero) * factor
    End Function

#End Region

#Region " Random Values "

    ''' <summary>
    ''' A random whole number from minValue up to but not including maxValue, as Random.Next:
    ''' GetRandomInteger(0, list.Count) is a valid index. When maxValue is not above minValue,
    ''' minValue is returned.
    ''' </summary>
    Public Function GetRandomInteger(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        If maxValue <= minValue Then Return minValue
        Return MyRandom.Next(minValue, maxValue)
    End Function

    ''' <summary>
    ''' A random whole number from 0 up to but not including maxValue.
    ''' </summary>
    Public Function GetNewRandom(ByVal maxValue As Integer) As Integer
        Return GetRandomInteger(0, maxValue)
    End Function

    ''' <summary>
    ''' A random whole number from minValue up to but not including maxValue.
    ''' </summary>
    Public Function GetNewRandom(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Return GetRandomInteger(minValue, maxValue)
    End Function

    ''' <summary>
    ''' A random index from 0 to 99, into the 100-entry arrays of the pipe-list pickers.
    ''' </summary>
    Public Function GetRandomCounter100() As Integer
        Return MyRandom.Next(0, 100)
    End Function

    ''' <summary>
    ''' A random index from 0 to 199, into the 200-entry arrays of the pipe-list pickers.
    ''' </summary>
    Public Function GetRandomCounter200() As Integer
        Return MyRandom.Next(0, 200)
    End Function

    ''' <summary>
    ''' A random index from 0 to 99, into the 100-entry arrays of GetDecimalPlaces and
    ''' GetExponents.
    ''' </summary>
    Public Function GetDecimalCounter() As Integer
        Return MyRandom.Next(0, 100)
    End Function

    ''' <summary>
    ''' A random value from low to high, both included, spread evenly over the whole range.
    ''' </summary>
    Private Function NextLong(ByVal low As Long, ByVal high As Long) As Long
        If high <= low Then Return low
        Dim span As Decimal = CDec(high) - CDec(low) + 1D
        Dim offset As Decimal = Decimal.Floor(CDec(MyRandom.NextDouble()) * span)
        If offset >= span Then offset = span - 1D
        Return CLng(CDec(low) + offset)
    End Function

    ''' <summary>
    ''' Splits low to high into ranges of numbers with the same count of digits, in ascending
    ''' order: 5 to 1234 gives 5-9, 10-99, 100-999 and 1000-1234. Negative numbers are grouped by
    ''' the digits of their size: -50 to 5 gives -50 to -10, -9 to -1 and 0-5.
    ''' </summary>
    Public Function SetRanges(ByVal low As Long, ByVal high As Long) As TCollection(Of DigitRange)
        Dim ranges As New TCollection(Of DigitRange)
        If low > high Then
            Dim swap As Long = low
            low = high
            high = swap
        End If

        ' Negative part, from the longest numbers to the shortest so the order stays ascending.
        If low < 0 Then
            Dim negativeHigh As Decimal = Math.Min(high, -1L)
            Dim digits As Integer = CStr(Math.Abs(CDec(low))).Length
            For d As Integer = digits To 1 Step -1
                Dim bucketLow As Decimal = -(PowerOfTen(d) - 1D)
                Dim bucketHigh As Decimal = -PowerOfTen(d - 1)
                AddRange(ranges, Math.Max(bucketLow, CDec(low)), Math.Min(bucketHigh, negativeHigh))
            Next
        End If

        ' Zero and positive part: 0-9, 10-99, 100-999 and so on.
        If high >= 0 Then
            Dim start As Decimal = Math.Max(low, 0L)
            Dim bucketLow As Decimal = 0D
            Dim bucketHigh As Decimal = 9D
            Do While bucketLow <= high
                AddRange(ranges, Math.Max(bucketLow, start), Math.Min(bucketHigh, CDec(high)))
                bucketLow = bucketHigh + 1D
                bucketHigh = bucketLow * 10D - 1D
            Loop
        End If

        Return ranges
    End Function

    Public Function SetRanges(ByVal low As Integer, ByVal high As Integer) As TCollection(Of DigitRange)
        Return SetRanges(CLng(low), CLng(high))
    End Function

    Private Sub AddRange(ByVal ranges As TCollection(Of DigitRange), ByVal low As Decimal, ByVal high As Decimal)
        If low > high Then Exit Sub
        Dim range As New DigitRange
        range.Min = CLng(low)
        range.Max = CLng(high)
        ranges.Add(range)
    End Sub

    ''' <summary>
    ''' A random value from low to high, both included. Normal spreads the values evenly over the
    ''' range. Balanced first picks one of the digit-length ranges from SetRanges and then a
    ''' value inside it, so short numbers come up as often as long ones.
    ''' </summary>
    Public Function GetRandomLong(ByVal low As Long, ByVal high As Long, ByVal distribution As DistributionEnumeration, ByVal ranges As TCollection(Of DigitRange)) As Long
        If high <= low Then Return low
        If distribution = DistributionEnumeration.Balanced AndAlso ranges IsNot Nothing AndAlso ranges.Count > 0 Then
            Dim range As DigitRange = ranges(MyRandom.Next(0, ranges.Count))
            Dim rangeLow As Long = Math.Max(range.Min, low)
            Dim rangeHigh As Long = Math.Min(range.Max, high)
            If rangeLow <= rangeHigh Then Return NextLong(rangeLow, rangeHigh)
        End If
        Return NextLong(low, high)
    End Function

    ''' <summary>
    ''' The Integer form of GetRandomLong: low and high are both included.
    ''' </summary>
    Public Function GetDistributedRandomInteger(ByVal low As Integer, ByVal high As Integer, ByVal distribution As DistributionEnumeration, ByVal ranges As TCollection(Of DigitRange)) As Integer
        Return CInt(GetRandomLong(low, high, distribution, ranges))
    End Function

    ''' <summary>
    ''' count values from low to high, both included, drawn with the distribution.
    ''' </summary>
    Public Function AcquireGeneratedValueArray(ByVal low As Integer, ByVal high As Integer, ByVal distribution As DistributionEnumeration, ByVal count As Integer) As Integer()
        low = CheckMinValue(low, high)
        Dim ranges As TCollection(Of DigitRange) = SetRanges(low, high)
        Dim values(Math.Max(count, 0) - 1) As Integer
        For i As Integer = 0 To values.Length - 1
            values(i) = GetDistributedRandomInteger(low, high, distribution, ranges)
        Next
        Return values
    End Function

    ''' <summary>
    ''' A value from minValue to maxValue whose root-th root is a whole number (for a square
    ''' root, 1, 4, 9, 16 ...). Balanced picks a digit-length range first, as GetRandomLong does.
    ''' When no such value lies in the range, the one nearest to it is returned.
    ''' </summary>
    Public Function GetNonFractionalRootValue(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal distribution As DistributionEnumeration, ByVal ranges As TCollection(Of DigitRange), ByVal root As Integer) As Integer
        If root < 1 Then root = 1
        minValue = CheckMinValue(minValue, maxValue)
        Dim oddRoot As Boolean = Not IsEven(root)
        Dim candidates As New List(Of Integer)
        Dim nearest As Long = 0
        Dim nearestDistance As Long = Long.MaxValue
        Dim limit As Long = CLng(Math.Floor(Math.Pow(Math.Max(Math.Abs(CDbl(minValue)), Math.Abs(CDbl(maxValue))), 1.0 / root))) + 1
        For k As Long = If(oddRoot, -limit, 0L) To limit
            Dim power As Double = Math.Pow(k, root)
            If power > Long.MaxValue OrElse power < Long.MinValue Then Continue For
            Dim value As Long = CLng(power)
            If value >= minValue AndAlso value <= maxValue Then
                candidates.Add(CInt(value))
            Else
                Dim distance As Long = If(value < minValue, minValue - value, value - maxValue)
                If distance < nearestDistance Then
                    nearestDistance = distance
                    nearest = value
                End If
            End If
        Next
        If candidates.Count = 0 Then Return CInt(Math.Max(Math.Min(nearest, Integer.MaxValue), Integer.MinValue))

        If distribution = DistributionEnumeration.Balanced AndAlso ranges IsNot Nothing AndAlso ranges.Count > 0 Then
            ' Only ranges holding at least one candidate can be picked.
            Dim groups As New List(Of List(Of Integer))
            For Each range As DigitRange In ranges
                Dim group As New List(Of Integer)
                For Each candidate As Integer In candidates
                    If candidate >= range.Min AndAlso candidate <= range.Max Then group.Add(candidate)
                Next
                If group.Count > 0 Then groups.Add(group)
            Next
            If groups.Count > 0 Then
                Dim chosen As List(Of Integer) = groups(MyRandom.Next(0, groups.Count))
                Return chosen(MyRandom.Next(0, chosen.Count))
            End If
        End If
        Return candidates(MyRandom.Next(0, candidates.Count))
    End Function

    ''' <summary>
    ''' The numbers 0 to count - 1 in random order, each once.
    ''' </summary>
    Public Function GetScrambledIntegers(ByVal count As Integer) As TCollection(Of Integer)
        Dim order() As Integer = ShuffledIndexes(count)
        Dim scrambled As New TCollection(Of Integer)
        For Each index As Integer In order
            scrambled.Add(index)
        Next
        Return scrambled
    End Function

    Private Function ShuffledIndexes(ByVal count As Integer) As Integer()
        Dim order(Math.Max(count, 0) - 1) As Integer
        For i As Integer = 0 To order.Length - 1
            order(i) = i
        Next
        For i As Integer = order.Length - 1 To 1 Step -1
            Dim j As Integer = MyRandom.Next(0, i + 1)
            Dim swap As Integer = order(i)
            order(i) = order(j)
            order(j) = swap
        Next
        Return order
    End Function

    ''' <summary>
    ''' count indexes into a pool of poolCount entries. Each index is used once before any is
    ''' repeated, and the order is random. An empty pool gives an empty list.
    ''' </summary>
    Public Function GetRandomIndexArray(ByVal poolCount As Integer, ByVal count As Integer) As ArrayList
        Dim indexes As New ArrayList
        If poolCount <= 0 Then Return indexes
        Do While indexes.Count < count
            For Each index As Integer In ShuffledIndexes(poolCount)
                If indexes.Count = count Then Exit For
                indexes.Add(index)
            Next
        Loop
        Return indexes
    End Function

    ''' <summary>
    ''' The whole numbers of a pipe-separated list such as "3|4|5|6|8". Entries that are not
    ''' whole numbers are skipped.
    ''' </summary>
    Private Function ParsePipeList(ByVal pipeList As String) As List(Of Integer)
        Dim values As New List(Of Integer)
        If pipeList Is Nothing Then Return values
        For Each entry As String In pipeList.Split("|"c)
            Dim value As Integer
            If Integer.TryParse(entry.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, value) Then values.Add(value)
        Next
        Return values
    End Function

    ''' <summary>
    ''' count values taken from the pipe list, each listed value as often as the others (give or
    ''' take one), in random order. A list with no numbers gives zeros.
    ''' </summary>
    Private Function SpreadPipeList(ByVal pipeList As String, ByVal count As Integer) As Integer()
        Dim listed As List(Of Integer) = ParsePipeList(pipeList)
        Dim values(Math.Max(count, 0) - 1) As Integer
        If listed.Count = 0 Then Return values
        ' The list is walked from a random start, so with more values listed than drawn each
        ' value still has the same chance.
        Dim start As Integer = MyRandom.Next(0, listed.Count)
        Dim order() As Integer = ShuffledIndexes(values.Length)
        For i As Integer = 0 To values.Length - 1
            values(order(i)) = listed((start + i) Mod listed.Count)
        Next
        Return values
    End Function

    ''' <summary>
    ''' count values drawn from a pipe list such as "3|4|5|6|8" (denominators, for example).
    ''' </summary>
    Public Function GetRandomIntegerArray(ByVal pipeList As String, ByVal count As Integer) As Integer()
        Return SpreadPipeList(pipeList, count)
    End Function

    ''' <summary>
    ''' count decimal-place counts drawn from a pipe list such as "0|1|2".
    ''' </summary>
    Public Function GetDecimalPlaces(ByVal pipeList As String, ByVal count As Integer) As Integer()
        Return SpreadPipeList(pipeList, count)
    End Function

    ''' <summary>
    ''' count exponents drawn from a pipe list such as "2|3".
    ''' </summary>
    Public Function GetExponents(ByVal pipeList As String, ByVal count As Integer) As Integer()
        Return SpreadPipeList(pipeList, count)
    End Function

    ''' <summary>
    ''' count multipliers drawn from a pipe list of decimal-place counts: 0 gives 1, 1 gives 0.1,
    ''' 2 gives 0.01. A whole number times the multiplier has that many decimals.
    ''' </summary>
    Public Function AcquireDecimalMultipliers(ByVal pipeList As String, ByVal count As Integer) As Decimal()
        Dim places() As Integer = SpreadPipeList(pipeList, count)
        Dim multipliers(places.Length - 1) As Decimal
        For i As Integer = 0 To places.Length - 1
            multipliers(i) = 1D / PowerOfTen(Math.Max(places(i), 0))
        Next
        Return multipliers
    End Function

#End Region

#Region " Maths "

    ''' <summary>
    ''' The same as NumberSet.CheckMinValue: a minimum above the maximum becomes the maximum.
    ''' </summary>
    Public Function CheckMinValue(ByVal min As Long, ByVal max As Long) As Long
        Return NumberSet.CheckMinValue(min, max)
    End Function

    Public Function CheckMinValue(ByVal min As Integer, ByVal max As Integer) As Integer
        Return NumberSet.CheckMinValue(min, max)
    End Function

    Public Function IsEven(ByVal value As Integer) As Boolean
        Return value Mod 2 = 0
    End Function

    Public Function IsEven(ByVal value As Decimal) As Boolean
        Return value Mod 2D = 0D
    End Function

    Public Function IsNegative(ByVal value As Integer) As Boolean
        Return value < 0
    End Function

    ''' <summary>
    ''' The value with a minus sign: 5 gives -5 and -5 stays -5.
    ''' </summary>
    Public Function MakeNegative(ByVal value As Integer) As Integer
        Return -Math.Abs(value)
    End Function

    ''' <summary>
    ''' A positive value turned negative: 10 gives -10. Zero and negative values are unchanged.
    ''' </summary>
    Public Function ChangePositiveToNegative(ByVal value As Integer) As Integer
        If value > 0 Then Return -value
        Return value
    End Function

    ''' <summary>
    ''' True when the value has a fractional part: 2.5 is fractional, 2.00 is not.
    ''' </summary>
    Public Function IsFractional(ByVal value As Decimal) As Boolean
        Return value <> Decimal.Truncate(value)
    End Function

    Public Function IsNumberPrime(ByVal value As Integer) As Boolean
        If value < 2 Then Return False
        Dim divisor As Integer = 2
        Do While CLng(divisor) * divisor <= value
            If value Mod divisor = 0 Then Return False
            divisor += 1
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The prime factors in ascending order, repeated as often as they divide: 12 gives 2, 2,
    ''' 3. A value below 2 gives just that value.
    ''' </summary>
    Public Function PrimeFactors(ByVal value As Integer) As Long()
        Dim factors As New List(Of Long)
        If value < 2 Then
            factors.Add(value)
            Return factors.ToArray()
        End If
        Dim remaining As Long = value
        Dim divisor As Long = 2
        Do While divisor * divisor <= remaining
            Do While remaining Mod divisor = 0
                factors.Add(divisor)
                remaining \= divisor
            Loop
            divisor += 1
        Loop
        If remaining > 1 Then factors.Add(remaining)
        Return factors.ToArray()
    End Function

    ''' <summary>
    ''' The factors of number in ascending order, separated by ", ". With includeOneAndNumber
    ''' the list runs from 1 to the number itself (12 gives "1, 2, 3, 4, 6, 12"); without it, 1
    ''' and the number are left out ("2, 3, 4, 6"). An empty list gives "None".
    ''' </summary>
    Public Function GetFactors(ByVal number As Integer, ByVal includeOneAndNumber As Boolean) As String
        Dim factors As New List(Of String)
        Dim first As Integer = If(includeOneAndNumber, 1, 2)
        Dim last As Integer = If(includeOneAndNumber, number, number - 1)
        For i As Integer = first To last
            If number Mod i = 0 Then factors.Add(NumberToCurrentCultureFormat(i))
        Next
        If factors.Count = 0 Then Return "None"
        Return String.Join(", ", factors.ToArray())
    End Function

    ''' <summary>
    ''' The first count multiples of number, separated by ", ": 4 and 3 give "4, 8, 12".
    ''' </summary>
    Public Function GetMultiples(ByVal number As Integer, ByVal count As Integer) As String
        Dim multiples As New List(Of String)
        For i As Integer = 1 To count
            multiples.Add(NumberToCurrentCultureFormat(number * i))
        Next
        Return String.Join(", ", multiples.ToArray())
    End Function

    ''' <summary>
    ''' A random numerator from 1 to denominator - 1 that shares no factor with the denominator,
    ''' so the fraction is already in lowest terms: 8 gives 1, 3, 5 or 7. A denominator below 2
    ''' gives 1.
    ''' </summary>
    Public Function GetNonDivisibleNumerator(ByVal denominator As Integer) As Integer
        If denominator < 2 Then Return 1
        Dim numerators As New List(Of Integer)
        For numerator As Integer = 1 To denominator - 1
            If GreatestCommonDivisor(numerator, denominator) = 1 Then numerators.Add(numerator)
        Next
        Return numerators(MyRandom.Next(0, numerators.Count))
    End Function

    Private Function GreatestCommonDivisor(ByVal a As Integer, ByVal b As Integer) As Integer
        a = Math.Abs(a)
        b = Math.Abs(b)
        Do While b <> 0
            Dim remainder As Integer = a Mod b
            a = b
            b = remainder
        Loop
        Return a
    End Function

    ''' <summary>
    ''' A sorted copy of the values, ascending or descending. The values themselves are left as
    ''' they are.
    ''' </summary>
    Public Function GetOrderedNumbers(ByVal values As TCollection(Of Decimal), ByVal ascending As Boolean) As TCollection(Of Decimal)
        Dim ordered As New TCollection(Of Decimal)
        If values Is Nothing Then Return ordered
        For Each value As Decimal In values
            ordered.Add(value)
        Next
        ordered.Sort()
        If Not ascending Then ordered.Sort(Function(x As Decimal, y As Decimal) y.CompareTo(x))
        Return ordered
    End Function

    ''' <summary>
    ''' The angle in degrees, from 0 to 180, at point 1 between the line to point 2 and the line
    ''' to point 3.
    ''' </summary>
    Public Function GetAngleBetweenLinesVect(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal x3 As Single, ByVal y3 As Single) As Double
        Dim angle1 As Double = Math.Atan2(y2 - y1, x2 - x1)
        Dim angle2 As Double = Math.Atan2(y3 - y1, x3 - x1)
        Dim degrees As Double = Math.Abs(angle1 - angle2) * 180.0 / Math.PI
        If degrees > 180.0 Then degrees = 360.0 - degrees
        Return degrees
    End Function

#End Region

#Region " Text "

    ''' <summary>
    ''' 1 gives "A", 2 "B" ... 26 "Z", then 27 "AA", 28 "AB" and so on. Numbers below 1 give an
    ''' empty string. Callers change the case as they need.
    ''' </summary>
    Public Function GetLetterForNumber(ByVal number As Integer) As String
        Dim letters As String = String.Empty
        Do While number > 0
            number -= 1
            letters = ChrW(AscW("A"c) + number Mod 26) & letters
            number \= 26
        Loop
        Return letters
    End Function

    ''' <summary>
    ''' The number in Roman numerals: 1994 gives "MCMXCIV". Thousands above 3 repeat the M, and
    ''' numbers below 1 give an empty string.
    ''' </summary>
    Public Function ConvertToRoman(ByVal number As Integer) As String
        Dim values() As Integer = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
        Dim numerals() As String = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}
        Dim roman As New Text.StringBuilder
        For i As Integer = 0 To values.Length - 1
            Do While number >= values(i)
                roman.Append(numerals(i))
                number -= values(i)
            Loop
        Next
        Return roman.ToString()
    End Function

    ''' <summary>
    ''' The sign of an operation: 0 addition, 1 subtraction, 2 multiplication, 3 division (in the
    ''' horizontal division format the user chose). Other values give an empty string.
    ''' </summary>
    Public Function GetOperand(ByVal operation As Integer) As String
        Select Case operation
            Case 0
                Return My.Resources.SymbolAddition
            Case 1
                Return My.Resources.SymbolSubtraction
            Case 2
                Return My.Resources.SymbolMultiplication
            Case 3
                Return GetHorizontalDivisionFormat()
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' The division sign chosen in the options: 0 the obelus "÷", 1 a colon, 2 a slash. Any other
    ''' setting gives the obelus, as the options dialog does.
    ''' </summary>
    Public Function GetHorizontalDivisionFormat() As String
        Select Case FormWorkspace.AppSettings.HorizontalDivisionFormat
            Case 1
                Return ":"
            Case 2
                Return "/"
            Case Else
                Return ChrW(&HF7)
        End Select
    End Function

#End Region

End Module
End Namespace
