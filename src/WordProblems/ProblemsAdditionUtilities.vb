' Builds the built-in addition word-problem templates and turns one template, three numbers, two
' names and an object word pair into finished question text. Templates mark slots with <a1>, <a2>,
' <s>, <obj>, <nm1> and <nm2>. GetProblemText first renders the three numbers according to
' NumberFormatType, then fills the number slots, then the object words, then the names, and
' finally capitalizes the whole text. The module keeps no state, and each call builds new objects.
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio5.MyMath

Namespace WordProblems
Module ProblemsAdditionUtilities

    ''' <summary>
    ''' Builds seven active templates from scratch on every call and returns a clone of the list
    ''' rather than the list itself. Each template leaves one quantity out. Those with &lt;a1&gt;
    ''' and &lt;a2&gt; but no &lt;s&gt; ask for the sum. Those with &lt;s&gt; but no &lt;a2&gt; ask
    ''' for a missing addend. ProblemsAdditionValueSet.CalculateSolution relies on exactly this to
    ''' pick the answer.
    ''' </summary>
    Public Function GetDefaultTemplates() As MyCollections.TCollection(Of ProblemTemplate)
        Dim safetyTemplate1 As New ProblemTemplate
        Dim safetyTemplate2 As New ProblemTemplate
        Dim safetyTemplate3 As New ProblemTemplate
        Dim safetyTemplate4 As New ProblemTemplate
        Dim safetyTemplate5 As New ProblemTemplate
        Dim safetyTemplate6 As New ProblemTemplate
        Dim safetyTemplate7 As New ProblemTemplate
        Dim safetyTemplateList As New MyCollections.TCollection(Of ProblemTemplate)

        safetyTemplate1.Text = "<a1> <obj> are in the basket. <a2> more <obj> are put in the basket. How many <obj> are in the basket now?"
        safetyTemplate1.Active = True
        safetyTemplateList.Add(safetyTemplate1)
        safetyTemplate2.Text = "<a1> red <obj> and <a2> green <obj> are in the basket. How many <obj> are in the basket?"
        safetyTemplate2.Active = True
        safetyTemplateList.Add(safetyTemplate2)
        ' The added amount is the unknown here, so the text shows <a1> and the total <s> but never
        ' <a2>.
        safetyTemplate3.Text = "<a1> <obj> were in the basket. More <obj> were added to the basket. Now there are <s> <obj>. How many <obj> were added to the basket?"
        safetyTemplate3.Active = True
        safetyTemplateList.Add(safetyTemplate3)
        ' The starting amount is the unknown, and <a1> is the added amount, so the answer is the
        ' value held for <a2>.
        safetyTemplate4.Text = "Some <obj> were in the basket. <a1> more <obj> were added to the basket. Now there are <s> <obj>. How many <obj> were in the basket before more <obj> were added?"
        safetyTemplate4.Active = True
        safetyTemplateList.Add(safetyTemplate4)
        safetyTemplate5.Text = "<s> <obj> were in the basket. <a1> are red and the rest are green. How many <obj> are green?"
        safetyTemplate5.Active = True
        safetyTemplateList.Add(safetyTemplate5)
        safetyTemplate6.Text = "<nm1> has <a1> <obj> and <nm2> has <a2> <obj>. How many <obj> do <nm1> and <nm2> have together?"
        safetyTemplate6.Active = True
        safetyTemplateList.Add(safetyTemplate6)
        safetyTemplate7.Text = "<nm1> has <a1> more <obj> than <nm2>. <nm2> has <a2> <obj>. How many <obj> does <nm1> have?"
        safetyTemplate7.Active = True
        safetyTemplateList.Add(safetyTemplate7)

        Return CType(safetyTemplateList.Clone, MyCollections.TCollection(Of ProblemTemplate))
    End Function

    ''' <summary>
    ''' Fallback template with a fixed object word instead of &lt;obj&gt;. It has &lt;a1&gt; and
    ''' &lt;a2&gt; but no &lt;s&gt;, so it asks for the sum. The caller gets a clone, not the
    ''' instance built here.
    ''' </summary>
    Public Function GetSafetyProblemTemplate() As ProblemTemplate
        Dim problemTemplate As New ProblemTemplate
        problemTemplate.Text = "<a1> apples are on the table. <a2> more apples are put on the table. How many apples are on the table now?"
        problemTemplate.Active = True
        Return CType(problemTemplate.Clone, ProblemTemplate)
    End Function

    ''' <summary>
    ''' Renders value1, value2 and result according to numberFormat, then fills the template. With
    ''' NumbersLessThanTenAsWords, a value of 9 goes through SmallNumToWord while 10 goes through
    ''' NumberToCurrentCultureFormat. With NumbersToTwentyAsWords the cut falls between 20 and 21. A
    ''' numberFormat matching none of the cases leaves all three strings empty, so their
    ''' placeholders are simply removed.
    ''' </summary>
    Public Function GetProblemText(ByVal value1 As Integer, ByVal value2 As Integer, ByVal result As Integer, ByVal template As String, ByVal name1 As String, ByVal name2 As String, ByVal singularObject As String, ByVal pluralobject As String, ByVal numberFormat As NumberFormatType) As String
        Dim stringValue1 As String = String.Empty
        Dim stringValue2 As String = String.Empty
        Dim tempText As String = String.Empty
        Dim stringResult As String = String.Empty

        Select Case numberFormat
            Case NumberFormatType.AllNumbersAsNumerals
                stringValue1 = Utilities.NumberToCurrentCultureFormat(value1)
                stringValue2 = Utilities.NumberToCurrentCultureFormat(value2)
                stringResult = Utilities.NumberToCurrentCultureFormat(result)
            Case NumberFormatType.NumbersLessThanTenAsWords
                If value1 < 10 Then
                    stringValue1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    stringValue1 = Utilities.NumberToCurrentCultureFormat(value1)
                End If
                If value2 < 10 Then
                    stringValue2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    stringValue2 = Utilities.NumberToCurrentCultureFormat(value2)
                End If
                If result < 10 Then
                    stringResult = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    stringResult = Utilities.NumberToCurrentCultureFormat(result)
                End If
            Case NumberFormatType.NumbersToTwentyAsWords
                If value1 < 21 Then
                    stringValue1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    stringValue1 = Utilities.NumberToCurrentCultureFormat(value1)
                End If
                If value2 < 21 Then
                    stringValue2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    stringValue2 = Utilities.NumberToCurrentCultureFormat(value2)
                End If
                If result < 21 Then
                    stringResult = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    stringResult = Utilities.NumberToCurrentCultureFormat(result)
                End If
            ' Values below 21 still use SmallNumToWord, and only larger ones go through
            ' NumberToWords. Both word helpers' output is trimmed, as in the other branches.
            Case NumberFormatType.AllNumbersAsWords
                If value1 < 21 Then
                    stringValue1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    stringValue1 = ProblemUtilities.NumberToWords(value1).Trim
                End If
                If value2 < 21 Then
                    stringValue2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    stringValue2 = ProblemUtilities.NumberToWords(value2).Trim
                End If
                If result < 21 Then
                    stringResult = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    stringResult = ProblemUtilities.NumberToWords(result).Trim
                End If
        End Select

        Dim problemText As String = String.Empty
        problemText = template

        ' The patterns contain no regex metacharacters, so they match literally and every
        ' occurrence is replaced. Numbers are substituted before InsertObjects runs, so that call,
        ' which also gets numberFormat, sees text that already holds the rendered numbers.
        problemText = Regex.Replace(problemText, "<a1>", stringValue1)
        problemText = Regex.Replace(problemText, "<a2>", stringValue2)
        problemText = Regex.Replace(problemText, "<s>", stringResult)
        problemText = ProblemUtilities.InsertObjects(problemText, singularObject, pluralobject, numberFormat)
        ' Names go in after the object words and before capitalization, so CapitalizeText works on
        ' the complete text.
        problemText = Regex.Replace(problemText, "<nm1>", name1)
        problemText = Regex.Replace(problemText, "<nm2>", name2)

        problemText = StringUtilities.CapitalizeText(problemText)

        Return problemText
    End Function

End Module
End Namespace
