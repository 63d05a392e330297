' Supplies the built-in subtraction word-problem templates and turns a template into finished
' problem text. Templates carry placeholders: <min>, <sub> and <dif> for the three numbers, <obj>
' for the object name, and <nm1> and <nm2> for people's names. GetProblemText fills these in a
' fixed order. Numbers come first, as numerals or words depending on the number format, then
' objects, then names, and the text is capitalized last.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports System.Text.RegularExpressions
Imports ZallaLor.MathResourceStudio5.WordProblems

Namespace WordProblems
Friend Module ProblemsSubtractionUtilities

#Region " Functions "

    Public Function GetDefaultTemplates() As TCollection(Of ProblemTemplate)
        ' Six active templates are built, and between them they ask for all three values.
        ' Templates 1, 4 and 5 give the minuend and subtrahend and ask for the difference.
        ' Template 2 gives the minuend and difference and asks for the subtrahend. Templates 3 and
        ' 6 ask for the value that <sub> would hold: template 3 gives the subtrahend and
        ' difference and asks for the minuend, and template 6 asks for <nm1>'s count, which is
        ' <min> minus <dif>.
        Dim tc As New TCollection(Of ProblemTemplate)
        Dim pt As New ProblemTemplate
        'safety problem 1  = 0
        pt.Text = "<min> <obj> are in the basket. <sub> <obj> are taken out of the basket. How many <obj> are in the basket now?"
        pt.Active = True
        tc.Add(pt)
        'problem 2
        pt = New ProblemTemplate
        pt.Text = "<min> <obj> were in the basket. Some of the <obj> were removed from the basket. Now there are <dif> <obj>. How many <obj> were removed from the basket?"
        pt.Active = True
        tc.Add(pt)
        'problem 3
        pt = New ProblemTemplate
        pt.Text = "Some <obj> were in the basket. <sub> <obj> were taken from the basket. Now there are <dif> <obj>. How many <obj> were in the basket before some of the <obj> were taken?"
        pt.Active = True
        tc.Add(pt)
        'problem 4
        pt = New ProblemTemplate
        pt.Text = "<min> <obj> are in the basket. <sub> are red and the rest are green. How many <obj> are green?"
        pt.Active = True
        tc.Add(pt)
        'problem 5
        pt = New ProblemTemplate
        pt.Text = "<nm1> has <sub> <obj>. <nm2> has <min> <obj>. How many more <obj> does <nm2> have than <nm1>?"
        pt.Active = True
        tc.Add(pt)
        'problem 6
        pt = New ProblemTemplate
        pt.Text = "<nm1> has <dif> fewer <obj> than <nm2>. <nm2> has <min> <obj>. How many <obj> does <nm1> have?"
        pt.Active = True
        tc.Add(pt)

        Return tc.Clone
    End Function


    Public Function GetSafetyProblemTemplate() As ProblemTemplate
        'safety problem 1  = 0
        Dim pt As New ProblemTemplate
        ' Has the same text as the first default template, which gives the minuend and subtrahend
        ' and asks for the difference.
        pt.Text = "<min> <obj> are in the basket. <sub> <obj> are taken out of the basket. How many <obj> are in the basket now?"
        pt.Active = True
        Return pt.Clone
    End Function


    Public Function GetProblemText( _
    ByVal value1 As Integer, _
    ByVal value2 As Integer, _
    ByVal result As Integer, _
    ByVal template As String, _
    ByVal name1 As String, _
    ByVal name2 As String, _
    ByVal singularObject As String, _
    ByVal pluralobject As String, _
    ByVal numberFormat As NumberFormatType) As String

        Dim sword1 As String = String.Empty
        Dim sword2 As String = String.Empty
        Dim swordresult As String = String.Empty
        Dim problemText As String = String.Empty

        Select Case numberFormat
            Case NumberFormatType.AllNumbersAsNumerals

                sword1 = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                sword2 = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                swordresult = MyMath.Utilities.NumberToCurrentCultureFormat(result)

            Case NumberFormatType.NumbersLessThanTenAsWords

                ' Here 9 goes to SmallNumToWord, while 10 and above are written as
                ' culture-formatted numerals.
                If value1 < 10 Then
                    sword1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    sword1 = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                End If

                If value2 < 10 Then
                    sword2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    sword2 = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                End If

                If result < 10 Then
                    swordresult = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    swordresult = MyMath.Utilities.NumberToCurrentCultureFormat(result)
                End If

            Case NumberFormatType.NumbersToTwentyAsWords

                ' The cut-off here is 21, so 20 is still written in words and 21 is written as a
                ' numeral.
                If value1 < 21 Then
                    sword1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    sword1 = MyMath.Utilities.NumberToCurrentCultureFormat(value1)
                End If

                If value2 < 21 Then
                    sword2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    sword2 = MyMath.Utilities.NumberToCurrentCultureFormat(value2)
                End If

                If result < 21 Then
                    swordresult = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    swordresult = MyMath.Utilities.NumberToCurrentCultureFormat(result)
                End If

            Case NumberFormatType.AllNumbersAsWords

                'react to number format
                If value1 < 21 Then
                    ' Values up to 20 use SmallNumToWord and larger ones use NumberToWords, so in
                    ' this format every value ends up in words.
                    sword1 = ProblemUtilities.SmallNumToWord(value1).Trim
                Else
                    sword1 = ProblemUtilities.NumberToWords(value1).Trim
                End If

                If value2 < 21 Then
                    sword2 = ProblemUtilities.SmallNumToWord(value2).Trim
                Else
                    sword2 = ProblemUtilities.NumberToWords(value2).Trim
                End If

                If result < 21 Then
                    swordresult = ProblemUtilities.SmallNumToWord(result).Trim
                Else
                    swordresult = ProblemUtilities.NumberToWords(result).Trim
                End If

        End Select

        problemText = String.Empty

        problemText = template
        ' The angle brackets have no special meaning in a regex, so each placeholder matches
        ' literally and every occurrence is replaced.
        problemText = Regex.Replace(problemText, "<min>", sword1)
        problemText = Regex.Replace(problemText, "<sub>", sword2)
        problemText = Regex.Replace(problemText, "<dif>", swordresult)

        ' Replace occurrences of "<obj>" with a singular or plural object name, depending
        ' on problem.
        problemText = ProblemUtilities.InsertObjects(problemText, singularObject, pluralobject, numberFormat)

        ' Names are inserted only after the objects, so <obj> handling works on text that still
        ' contains the name placeholders.
        problemText = Regex.Replace(problemText, "<nm1>", name1)
        problemText = Regex.Replace(problemText, "<nm2>", name2)

        ' Capitalization runs last, on the fully substituted text.
        problemText = StringUtilities.CapitalizeText(problemText)

        Return problemText

    End Function

#End Region

End Module
End Namespace
