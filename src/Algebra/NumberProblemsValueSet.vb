' Builds one randomized algebra word problem and its answer from one or two seed integers, with
' the problem type chosen by a numeric index. Callers set ProblemIndex and the GeneratedValue
' properties, then call CalculateSolution. It dispatches to one private generator, which picks
' extra multipliers or offsets from the instance's System.Random (and, for the
' decreased/diminished wording, VB's Rnd). Each generator fixes the answer first and works forward
' to the numbers shown in the text, then overwrites ProblemText and ProblemSolution. WriteXml and
' ReadXml store the five properties as attributes of a valueSet element, and ReadXml depends on
' the attribute order that WriteXml emits.
Imports ZallaLor.MathResourceStudio5.MyMath
Imports System.Globalization

Namespace Algebra

    ''' <summary>
    ''' Holds one problem's inputs and outputs; generators read the public properties and write
    ''' ProblemText and ProblemSolution, so calling CalculateSolution again with the same seeds
    ''' keeps the seeded base values but can change the random multipliers and wording.
    ''' </summary>
    Public Class NumberProblemsValueSet : Implements ICloneable

        ''' <summary>
        ''' Shared by all generators for multipliers, divisors and offsets; Next(a, b) returns a
        ''' through b − 1, so Next(2, 11) yields 2–10 and Next(2, 13) yields 2–12. It is separate
        ''' from VB's Rnd, which Randomize reseeds, and a MemberwiseClone copy shares this same
        ''' instance with the original.
        ''' </summary>
        Dim myRandom As New System.Random
        ''' <summary>
        ''' Picks the generator in CalculateSolution, where 1000–1045 each map to the matching
        ''' ProblemNNNN method; it is also the first attribute ReadXml reads back.
        ''' </summary>
        Public Property ProblemIndex As Integer
        Public Property ProblemText As String = String.Empty
        ''' <summary>
        ''' First seed; every generator except Problem1015 and Problem1017 reads it, most often as
        ''' the unknown itself or as the base that gets rounded or offset into it.
        ''' </summary>
        Public Property GeneratedValue1 As Integer
        ''' <summary>
        ''' Second seed, read only by Problem1000–1003, Problem1005, Problem1018 and Problem1032;
        ''' all other generators ignore it.
        ''' </summary>
        Public Property GeneratedValue2 As Integer
        Public Property ProblemSolution As String = String.Empty


        ''' <summary>
        ''' Set the GeneratedValue properties before calling, because the chosen generator reads
        ''' them and replaces both ProblemText and ProblemSolution. Arithmetic is on Integer, so
        ''' with VB's default overflow checking very large seeds can raise OverflowException partway
        ''' through a generator.
        ''' </summary>
        Public Sub CalculateSolution()

            Select Case Me.ProblemIndex

                Case 1000
                    Problem1000()
                Case 1001
                    Problem1001()
                Case 1002
                    Problem1002()
                Case 1003
                    Problem1003()
                Case 1004
                    Problem1004()
                Case 1005
                    Problem1005()
                Case 1006
                    Problem1006()
                Case 1007
                    Problem1007()
                Case 1008
                    Problem1008()
                Case 1009
                    Problem1009()
                Case 1010
                    Problem1010()
                Case 1011
                    Problem1011()
                Case 1012
                    Problem1012()
                Case 1013
                    Problem1013()
                Case 1014
                    Problem1014()
                Case 1015
                    Problem1015()
                Case 1016
                    Problem1016()
                Case 1017
                    Problem1017()
                Case 1018
                    Problem1018()
                Case 1019
                    Problem1019()
                Case 1020
                    Problem1020()
                Case 1021
                    Problem1021()
                Case 1022
                    Problem1022()
                Case 1023
                    Problem1023()
                Case 1024
                    Problem1024()
                Case 1025
                    Problem1025()
                Case 1026
                    Problem1026()
                Case 1027
                    Problem1027()
                Case 1028
                    Problem1028()
                Case 1029
                    Problem1029()
                Case 1030
                    Problem1030()
                Case 1031
                    Problem1031()
                Case 1032
                    Problem1032()
                Case 1033
                    Problem1033()
                Case 1034
                    Problem1034()
                Case 1035
                    Problem1035()
                Case 1036
                    Problem1036()
                Case 1037
                    Problem1037()
                Case 1038
                    Problem1038()
                Case 1039
                    Problem1039()
                Case 1040
                    Problem1040()
                Case 1041
                    Problem1041()
                Case 1042
                    Problem1042()
                Case 1043
                    Problem1043()
                Case 1044
                    Problem1044()
                Case 1045
                    Problem1045()

                ' Any index outside 1000–1045, including the 0 of a freshly created object, falls
                ' back to the first problem type instead of failing.
                Case Else
                    Problem1000()

            End Select

        End Sub

        ''' <summary>
        ''' Writes one valueSet element whose five attributes come in a fixed order that ReadXml
        ''' reads back by position, so the two methods must change together. Integers use the
        ''' invariant culture so ReadXml's invariant parse round-trips them. A Nothing writer writes
        ''' nothing and is handed back as is; otherwise the same writer is returned so calls can be
        ''' chained.
        ''' </summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("problemIndex", Me.ProblemIndex.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("problemText", Me.ProblemText)
                writer.WriteAttributeString("problemSolution", Me.ProblemSolution)
                writer.WriteAttributeString("generatedValue1", Me.GeneratedValue1.ToString(CultureInfo.InvariantCulture))
                writer.WriteAttributeString("generatedValue2", Me.GeneratedValue2.ToString(CultureInfo.InvariantCulture))
                writer.WriteEndElement()
            End If
            Return writer
        End Function

        ''' <summary>
        ''' Expects iterator.Current to sit on a valueSet element as written by WriteXml. It steps
        ''' through the attributes with MoveToFirstAttribute and MoveToNextAttribute and assigns
        ''' them by position, not by name, so the order must be problemIndex, problemText,
        ''' problemSolution, generatedValue1, generatedValue2. Text and solution are restored
        ''' directly, so no CalculateSolution call is needed after reading. On return the navigator
        ''' is left on an attribute rather than the element. A Nothing iterator leaves every
        ''' property unchanged.
        ''' </summary>
        Public Sub ReadXml(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
            If Not iterator Is Nothing Then
                iterator.Current.MoveToFirstAttribute()
                Me.ProblemIndex = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.ProblemText = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.ProblemSolution = iterator.Current.Value
                iterator.Current.MoveToNextAttribute()
                Me.GeneratedValue1 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
                iterator.Current.MoveToNextAttribute()
                Me.GeneratedValue2 = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            End If
        End Sub

        ''' <summary>
        ''' MemberwiseClone makes a shallow copy: the integers are copied, the strings are shared
        ''' immutable references, and the clone uses the same myRandom instance as the original. The
        ''' TryCast succeeds because MemberwiseClone returns an object of this object's own runtime
        ''' type.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newObject As NumberProblemsValueSet = TryCast(Me.MemberwiseClone(), NumberProblemsValueSet)
            Return newObject
        End Function

        ''' <summary>
        ''' The unknown is GeneratedValue1 and the added amount is GeneratedValue2, shown through
        ''' SmallNumToWord, while the sum appears as digits. For example, 8 and 5 give a sum of 13
        ''' and the solution "8".
        ''' </summary>
        Private Sub Problem1000()
            ' A NUMBER INCREASED BY _ IS _.

            Dim myNumber As Integer
            Dim myAmountToAdd As Integer
            Dim mySum As Integer
            Dim myAmountInLetters As String = String.Empty

            Randomize()
            myNumber = Me.GeneratedValue1
            myAmountToAdd = Me.GeneratedValue2

            ' Get the sum
            mySum = myNumber + myAmountToAdd

            ' Get the number to add in terms
            myAmountInLetters = StringUtilities.SmallNumToWord(myAmountToAdd)

            ' Write the solution
            Me.ProblemText = "A number increased by " + myAmountInLetters + " is " + CType(mySum, String) + ". Find the number."
            ' The solution is the seed itself, so the generated text is always consistent whatever
            ' the sign of the seeds.
            Me.ProblemSolution = CType(myNumber, String)

        End Sub

        ''' <summary>
        ''' Works backward from the result: the unknown is subtracted amount plus difference. For
        ''' example, GeneratedValue1 = 4 and GeneratedValue2 = 9 give "A number decreased by 4 is 9"
        ''' and the solution 13.
        ''' </summary>
        Private Sub Problem1001()
            ' A number decreased/diminished by ____ is ____. Find the number.
            Dim myNum1 As Integer
            Dim myNumToSubtract As Integer
            Dim myDifference As Integer
            Dim myProblemString As String = String.Empty
            ' Rnd returns a value in [0, 1), so Int(2.0 * Rnd()) stores exactly 0 or 1 here and
            ' the If/ElseIf below always sets one of the two verbs.
            Dim myOneCode As Single          '   0=decreased --- 1=diminished

            ' Randomize reseeds VB's Rnd from the system timer, which drives the verb choice
            ' below; it has no effect on myRandom.
            Randomize()
            myNumToSubtract = Me.GeneratedValue1
            myDifference = Me.GeneratedValue2

            ' Get the sum
            myNum1 = myNumToSubtract + myDifference

            ' Define whether to use diminsged or decreased
            myOneCode = Int(2.0 * Rnd()) '  ********** 0 TO 1 *******************

            ' Write the solution
            If myOneCode = 0 Then
                myProblemString = "decreased"
            ElseIf myOneCode = 1 Then
                myProblemString = "diminished"
            End If
            Me.ProblemText = "A number " + myProblemString + " by " + CType(myNumToSubtract, String) + " is " + CType(myDifference, String) + ". Find the number."

            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' The unknown is GeneratedValue1 and the added amount is GeneratedValue2, written out in
        ''' words and capitalised because it opens the sentence. For example, 6 and 4 give a
        ''' displayed sum of 10 and the solution 6.
        ''' </summary>
        Private Sub Problem1002()
            '   A NUMBER INCREASED/MORE THAN _____ IS _____.
            Dim myNum1 As Integer
            Dim myNumToAdd As Integer
            Dim mySum As Integer
            Dim myProblemString As String = String.Empty


            Randomize()
            myNum1 = Me.GeneratedValue1
            myNumToAdd = Me.GeneratedValue2

            ' Get the sum
            mySum = myNumToAdd + myNum1

            myProblemString = Trim(StringUtilities.NumberToWords(myNumToAdd))
            myProblemString = StringUtilities.CapFirstChar(myProblemString)
            Me.ProblemText = myProblemString + " more than a number is " + CType(mySum, String) + ". What is the number?"
            Me.ProblemSolution = CType(myNum1, String)

        End Sub
        ''' <summary>
        ''' GeneratedValue1 is the displayed result and GeneratedValue2 the amount taken away, so
        ''' the unknown is their sum. For example, 7 and 3 give "(3 in words) less than a number is
        ''' 7" with the solution 10.
        ''' </summary>
        Private Sub Problem1003()
            ' _____ less than a number is _____.
            Dim myNum1 As Integer
            Dim myNumToAdd As Integer
            Dim mySum As Integer
            Dim myProblemString As String = String.Empty


            Randomize()
            mySum = Me.GeneratedValue1
            myNumToAdd = Me.GeneratedValue2

            ' Get the sum
            myNum1 = myNumToAdd + mySum


            myProblemString = Trim(StringUtilities.NumberToWords(myNumToAdd))
            myProblemString = StringUtilities.CapFirstChar(myProblemString)
            Me.ProblemText = myProblemString + " less than a number is " + CType(mySum, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub
        ''' <summary>
        ''' Rounds GeneratedValue1 toward zero to a multiple of a random denominator 2–5, so that
        ''' taking the fraction of it gives a whole number. The numerator is drawn from 1 to
        ''' denominator − 1, which keeps the fraction proper. For example, 17 with denominator 5 and
        ''' numerator 2 becomes 15, and the displayed value is 15 \ 5 × 2 = 6.
        ''' </summary>
        Private Sub Problem1004()
            '   ___ of a number is ____. Find the number.
            Dim myNum1 As Integer
            Dim myNumerator As Integer
            Dim myDenominator As Integer
            Dim myAnswer As Integer
            Dim myIterations As Integer

            Dim myFractionString As String = String.Empty


            Randomize()
            ' Retries while rounding gives 0, which happens whenever the denominator exceeds
            ' |GeneratedValue1|. For seeds 0, 1 or −1 every pass gives 0, so the cap stops the
            ' loop after 51 passes and the solution stays 0.
            While myNum1 = 0
                myDenominator = myRandom.Next(2, 6)
                myNumerator = myRandom.Next(1, myDenominator)
                myNum1 = Me.GeneratedValue1
                ' The \ operator truncates toward zero, so −17 with denominator 5 becomes −15 and
                ' the sign of the seed is kept.
                myNum1 = myNum1 \ myDenominator * myDenominator
                myAnswer = (myNum1 \ myDenominator) * myNumerator
                myIterations = myIterations + 1
                If myIterations > 50 Then Exit While
            End While


            myFractionString = StringUtilities.GetFraction(myNumerator, myDenominator, True)

            Me.ProblemText = myFractionString + " of a number is " + CType(myAnswer, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' Same backward scheme as Problem1000 with "sum of" wording. GeneratedValue2 is shown
        ''' through SmallNumToWord and the unknown is GeneratedValue1. For example, 9 and 6 show 15
        ''' and give the solution 9.
        ''' </summary>
        Private Sub Problem1005()
            ' The sum of a number and ____ is ____
            Dim myNum1 As Integer
            Dim myNumToAdd As Integer
            Dim mySum As Integer
            Dim myAmountInLetters As String = String.Empty

            Randomize()
            myNum1 = Me.GeneratedValue1
            myNumToAdd = Me.GeneratedValue2

            ' Get the sum
            mySum = myNum1 + myNumToAdd

            'Get amount in letters
            myAmountInLetters = StringUtilities.SmallNumToWord(myNumToAdd)

            ' Write the solution
            Me.ProblemText = "The sum of a number and " + myAmountInLetters + " is " + CType(mySum, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' The multiplier is 2–10. When IsNegative reports the unknown, the multiplier goes through
        ''' MakeNegative before the product is formed. For example, with an unknown of 7 and a
        ''' multiplier of 4, the text shows 28 and the solution is 7.
        ''' </summary>
        Private Sub Problem1006()
            ' The product of ____ and a number is ____.
            Dim myNum1 As Integer
            Dim myNumToMultiply As Integer
            Dim myProduct As Integer
            Dim myProblemString As String = String.Empty


            Randomize()
            myNum1 = Me.GeneratedValue1
            ' The multiplier comes from myRandom rather than the seeds, so only the unknown is
            ' fixed by GeneratedValue1.
            myNumToMultiply = myRandom.Next(2, 11)
            If MyMath.Utilities.IsNegative(myNum1) Then myNumToMultiply = MyMath.Utilities.MakeNegative(myNumToMultiply)

            ' Get the product
            myProduct = myNumToMultiply * myNum1

            'Get word
            myProblemString = Trim(StringUtilities.NumberToWords(myNumToMultiply))

            ' Write the solution
            Me.ProblemText = "The product of " + myProblemString + " and a number is " + CType(myProduct, String) + ". What is the number?"
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' Builds the dividend from the quotient so the division is exact. GeneratedValue1 is the
        ''' displayed quotient and the unknown is divisor × quotient; for example, a quotient of 6
        ''' and a divisor of 3 give the solution 18.
        ''' </summary>
        Private Sub Problem1007()
            ' The quotient of a number and ____ is ____
            Dim myNum1 As Integer
            Dim myNumToDivideBy As Integer
            Dim myQuotient As Integer
            Dim myProblemString As String = String.Empty


            Randomize()
            myQuotient = Me.GeneratedValue1
            myNumToDivideBy = myRandom.Next(2, 11)
            If MyMath.Utilities.IsNegative(myQuotient) Then myNumToDivideBy = MyMath.Utilities.MakeNegative(myNumToDivideBy)

            ' Get the product
            myNum1 = myNumToDivideBy * myQuotient

            'Get word
            myProblemString = Trim(StringUtilities.NumberToWords(myNumToDivideBy))

            ' Write the solution
            Me.ProblemText = "The quotient of a number and " + myProblemString + " is " + CType(myQuotient, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub


        ''' <summary>
        ''' Rounds GeneratedValue1 toward zero to a multiple of a multiplier 2–10. The text shows
        ''' that product and the solution is the quotient. For example, 23 with multiplier 4 gives a
        ''' quotient of 5 and the text "Four times a number is 20".
        ''' </summary>
        Private Sub Problem1008()
            ' ___ a number is ___. What is the number?
            Dim myNum1 As Integer
            Dim myNumToDivideBy As Integer
            Dim myQuotient As Integer
            Dim myProblemString As String = String.Empty
            Dim myIterations As Integer

            Randomize()

            ' Re-draws while the quotient is 0, 1 or −1 so the answer is not trivial. Small seeds
            ' such as 3 always give a trivial quotient, because 3 \ 2 = 1, 3 \ 3 = 1 and 3 \ 4 =
            ' 0, so the cap ends the loop and the trivial result is kept.
            While myQuotient = 0 Or myQuotient = 1 Or myQuotient = -1

                myNum1 = Me.GeneratedValue1

                myNumToDivideBy = myRandom.Next(2, 11)

                myQuotient = myNum1 \ myNumToDivideBy
                myNum1 = myNumToDivideBy * myQuotient

                myIterations = myIterations + 1
                If myIterations > 50 Then Exit While

            End While

            ' A multiplier of 2 reads "Twice"; other values use the capitalised word plus "
            ' times", since the phrase opens the sentence.
            Select Case myNumToDivideBy
                Case 2
                    myProblemString = "Twice"
                Case Else
                    myProblemString = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(myNumToDivideBy))) + " times"
            End Select




            Me.ProblemText = myProblemString + " a number is " + CType(myNum1, String) + ". What is the number?"
            Me.ProblemSolution = CType(myQuotient, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the smallest integer and the count is 2–4. The sum is spelled out
        ''' term by term, so three integers starting at n give 3n + 3. For example, 7 gives 24 and
        ''' the solution "7, 8, 9".
        ''' </summary>
        Private Sub Problem1009()
            ' The sum of ___ consecutive integers is ___. What are the integers?
            Dim myInteger As Integer
            Dim myNumOfIntegers As Integer
            Dim mySum As Integer
            Dim myProblemString As String = String.Empty

            Randomize()
            myInteger = Me.GeneratedValue1

            myNumOfIntegers = myRandom.Next(2, 5)

            ' Next(2, 5) yields only 2, 3 or 4, so these three cases cover every draw and
            ' ProblemSolution is always set.
            Select Case myNumOfIntegers
                Case 2
                    ' Two
                    mySum = myInteger + myInteger + 1
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 1, String)
                Case 3
                    ' Three
                    mySum = myInteger + myInteger + 1 + myInteger + 2
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 1, String) + ", " + CType(myInteger + 2, String)
                Case 4
                    ' Four
                    mySum = myInteger + myInteger + 1 + myInteger + 2 + myInteger + 3
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 1, String) + ", " + CType(myInteger + 2, String) + ", " + CType(myInteger + 3, String)
            End Select


            myProblemString = Trim(StringUtilities.NumberToWords(myNumOfIntegers))

            ' Write the solution
            Me.ProblemText = "The sum of " + myProblemString + " consecutive numbers is " + CType(mySum, String) + ". What are the numbers?"

        End Sub

        ''' <summary>
        ''' Consecutive odd numbers step by 2 from a start nudged up by one when IsEven reports the
        ''' seed. For example, a start of 7 with three numbers gives 7 + 9 + 11 = 27.
        ''' </summary>
        Private Sub Problem1010()
            ' The sum of ___ consecutive odd integers is ___. What are the integers?
            Dim myInteger As Integer
            Dim myNumOfIntegers As Integer
            Dim mySum As Integer
            Dim myProblemString As String = String.Empty



            Randomize()
            myInteger = Me.GeneratedValue1

            myNumOfIntegers = myRandom.Next(2, 5)

            ' Make sure the number is not even
            If MyMath.Utilities.IsEven(myInteger) Then myInteger = myInteger + 1


            Select Case myNumOfIntegers
                Case 2
                    ' Two
                    mySum = myInteger + myInteger + 2
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 2, String)
                Case 3
                    ' Three
                    mySum = myInteger + myInteger + 2 + myInteger + 4
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 2, String) + ", " + CType(myInteger + 4, String)
                Case 4
                    ' Four
                    mySum = myInteger + myInteger + 2 + myInteger + 4 + myInteger + 6
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 2, String) + ", " + CType(myInteger + 4, String) + ", " + CType(myInteger + 6, String)
            End Select


            myProblemString = Trim(StringUtilities.NumberToWords(myNumOfIntegers))

            ' Write the solution
            Me.ProblemText = "The sum of " + myProblemString + " consecutive odd numbers is " + CType(mySum, String) + ". Find the numbers."

        End Sub

        ''' <summary>
        ''' Mirrors Problem1010 for even numbers, again stepping by 2. For example, a seed of 5 is
        ''' moved to 6, and four numbers give 6 + 8 + 10 + 12 = 36 with the solution "6, 8, 10, 12".
        ''' </summary>
        Private Sub Problem1011()
            ' The sum of ___ consecutive even integers is ___. What are the integers?
            Dim myInteger As Integer
            Dim myNumOfIntegers As Integer
            Dim mySum As Integer
            Dim myProblemString As String = String.Empty


            Randomize()
            myInteger = Me.GeneratedValue1

            myNumOfIntegers = myRandom.Next(2, 5)

            ' Make sure the number is even
            If Not MyMath.Utilities.IsEven(myInteger) Then myInteger = myInteger + 1

            Select Case myNumOfIntegers
                Case 2
                    ' Two
                    mySum = myInteger + myInteger + 2
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 2, String)
                Case 3
                    ' Three
                    mySum = myInteger + myInteger + 2 + myInteger + 4
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 2, String) + ", " + CType(myInteger + 4, String)
                Case 4
                    ' Four
                    mySum = myInteger + myInteger + 2 + myInteger + 4 + myInteger + 6
                    Me.ProblemSolution = CType(myInteger, String) + ", " + CType(myInteger + 2, String) + ", " + CType(myInteger + 4, String) + ", " + CType(myInteger + 6, String)
            End Select


            myProblemString = Trim(StringUtilities.NumberToWords(myNumOfIntegers))

            ' Write the solution
            Me.ProblemText = "The sum of " + myProblemString + " consecutive even numbers is " + CType(mySum, String) + ". What are the numbers?"

        End Sub

        ''' <summary>
        ''' The unknown is twice GeneratedValue1, rounded toward zero to a multiple of a denominator
        ''' 2–5. The fraction of it minus a random amount is the displayed result. For example, a
        ''' seed of 7 gives 14; with fraction 2/3 that becomes 12, and 2/3 of 12 is 8. An amount of
        ''' 3 then shows "…decreased by 3 is 5" with the solution 12.
        ''' </summary>
        Private Sub Problem1012()
            ' ___ of a number ____ by _____ is ____.
            Dim myNum1 As Integer
            Dim myNumerator As Integer
            Dim myDenominator As Integer
            Dim myAnswer As Integer
            Dim myDifference As Integer
            Dim myNumToSubtract As Integer
            Dim myIterations As Integer
            Dim myFractionString As String = String.Empty
            Dim myProblemString As String = String.Empty
            Dim myOneCode As Single          '   0=decreased --- 1=diminished

            Randomize()

            ' Retries while the rounded value is 0. Doubling the seed means any nonzero seed
            ' succeeds at least with denominator 2. A seed of 0 runs all 51 passes and ends with a
            ' solution of 0.
            While myDifference = 0
                myDenominator = myRandom.Next(2, 6)
                myNumerator = myRandom.Next(1, myDenominator)
                myDifference = Me.GeneratedValue1 * 2
                myDifference = myDifference \ myDenominator * myDenominator
                myAnswer = (myDifference \ myDenominator) * myNumerator

                ' Get the difference
                If myDifference < 0 Then
                    ' Random.Next(maxValue) rejects a negative bound, so the magnitude is used and
                    ' the result negated. The amount stays 1 to |difference| \ 2 and keeps the
                    ' sign of the unknown.
                    myNumToSubtract = myRandom.Next((myDifference * -1) \ 2) + 1
                    myNumToSubtract = myNumToSubtract * -1
                Else
                    myNumToSubtract = myRandom.Next(myDifference \ 2) + 1
                End If

                ' Get the answer
                myNum1 = myAnswer - myNumToSubtract
                myIterations = myIterations + 1
                If myIterations > 50 Then Exit While
            End While

            ' Define whether to use diminsged or decreased
            myOneCode = Int(2.0 * Rnd()) '  ********** 0 TO 1 *******************
            ' The draw above is 0 or 1, so one verb is always chosen, as in Problem1001.
            If myOneCode = 0 Then
                myProblemString = "decreased"
            ElseIf myOneCode = 1 Then
                myProblemString = "diminished"
            End If


            myFractionString = StringUtilities.GetFraction(myNumerator, myDenominator, True)

            Me.ProblemText = myFractionString + " of a number " + myProblemString + " by " + CType(myNumToSubtract, String) + " is " + CType(myNum1, String) + ". Find the number."
            Me.ProblemSolution = CType(myDifference, String)

        End Sub

        ''' <summary>
        ''' The unknown is twice GeneratedValue1, rounded toward zero to a multiple of a denominator
        ''' 2–5. The fraction of it plus a random amount is displayed. For example, a seed of 10
        ''' gives 20; with fraction 2/5 that is 8, and adding 4 shows "…increased by 4 is 12" with
        ''' the solution 20.
        ''' </summary>
        Private Sub Problem1013()
            ' ____ of a number increased by ____ is ____. What is the number?
            Dim myNum1 As Integer
            Dim myNumerator As Integer
            Dim myDenominator As Integer
            Dim myAnswer As Integer
            Dim mySum As Integer
            Dim myNumToAdd As Integer
            Dim myIterations As Integer
            Dim myFractionString As String = String.Empty

            Randomize()
            ' Retries while the rounded value is 0, with the same 51-pass cap and the same seed-0
            ' outcome as Problem1012.
            While mySum = 0
                myDenominator = myRandom.Next(2, 6)
                myNumerator = myRandom.Next(1, myDenominator)
                mySum = Me.GeneratedValue1 * 2
                mySum = mySum \ myDenominator * myDenominator
                myAnswer = (mySum \ myDenominator) * myNumerator

                ' Get the second number
                If mySum < 0 Then
                    ' The bound is made non-negative for Random.Next, and the amount, 1 to |sum| \
                    ' 2, is then given the sign of the unknown.
                    myNumToAdd = myRandom.Next((mySum * -1) \ 2) + 1
                    myNumToAdd = myNumToAdd * -1
                Else
                    myNumToAdd = myRandom.Next(mySum \ 2) + 1
                End If

                myNum1 = myAnswer + myNumToAdd
                myIterations = myIterations + 1
                If myIterations > 50 Then Exit While
            End While
            myFractionString = StringUtilities.GetFraction(myNumerator, myDenominator, True)

            Me.ProblemText = myFractionString + " of a number increased by " + CType(myNumToAdd, String) + " is " + CType(myNum1, String) + ". What is the number?"
            Me.ProblemSolution = CType(mySum, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the amount added, the multiplier is 2–10 and the unknown is 2–12. The
        ''' result is multiplier × unknown + amount. For example, 3 × 5 + 4 gives 19 with the
        ''' solution 5.
        ''' </summary>
        Private Sub Problem1014()
            ' _____ a number increased by ______ is ______. Find the number.
            Dim myNum1 As Integer
            Dim myMultiple As Integer
            Dim myNumberToAdd As Integer
            Dim myResult As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            ' Get the sum
            myNumberToAdd = Me.GeneratedValue1
            myMultiple = myRandom.Next(2, 11)
            myNum1 = myRandom.Next(2, 13)

            myResult = (myMultiple * myNum1) + myNumberToAdd

            Select Case myMultiple
                Case 2
                    myProblemString = "Twice"
                Case Else
                    myProblemString = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(myMultiple))) + " times"
            End Select


            Me.ProblemText = myProblemString + " a number increased by " + CType(myNumberToAdd, String) + " is " + CType(myResult, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' Uses neither seed. The multiplier is 2–10 and the unknown 2–12, and the subtracted
        ''' amount is 1 up to their product, so the result runs from 0 to product − 1 and is never
        ''' negative. For example, 4 × 6 = 24 minus 10 gives 14.
        ''' </summary>
        Private Sub Problem1015()
            ' _____ a number ____ by ______ is ______. Find the number.
            Dim myNum1 As Integer
            Dim myMultiple As Integer
            Dim myNumberToSubtract As Integer
            Dim myResult As Integer
            Dim myProblemString As String = String.Empty
            Dim myOneCode As Single          '   0=decreased --- 1=diminished

            Randomize()
            myMultiple = myRandom.Next(2, 11)
            myNum1 = myRandom.Next(2, 13)
            myNumberToSubtract = myRandom.Next((myMultiple * myNum1)) + 1
            myResult = (myMultiple * myNum1) - myNumberToSubtract

            Select Case myMultiple
                Case 2
                    myProblemString = "Twice"
                Case Else
                    myProblemString = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(myMultiple))) + " times"
            End Select

            ' Define whether to use diminsged or decreased
            myOneCode = Int(2.0 * Rnd()) '  ********** 0 TO 1 *******************
            ' The draw above is 0 or 1, so the sentence always gets a verb.
            If myOneCode = 0 Then
                myProblemString = myProblemString + " a number decreased"
            ElseIf myOneCode = 1 Then
                myProblemString = myProblemString + " a number diminished"
            End If
            Me.ProblemText = myProblemString + " by " + CType(myNumberToSubtract, String) + " is " + CType(myResult, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the added amount, written out and capitalised because it opens the
        ''' sentence. The multiplier phrase stays lowercase ("twice" or word + " times") because it
        ''' sits mid-sentence. The result is multiplier × unknown + amount, where the unknown is
        ''' 2–12.
        ''' </summary>
        Private Sub Problem1016()
            ' _____ more than _____ a number_____. What is the number?
            Dim myNum1 As Integer
            Dim myMultiple As Integer
            Dim myNumToAdd As Integer
            Dim myResult As Integer
            Dim myNumToAdd1 As String = String.Empty
            Dim myProblemString As String = String.Empty

            Randomize()

            ' Get the sum
            myNumToAdd = Me.GeneratedValue1
            myMultiple = myRandom.Next(2, 11)
            myNum1 = myRandom.Next(2, 13)
            myResult = (myMultiple * myNum1) + myNumToAdd

            'Get the strings
            myNumToAdd1 = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(myNumToAdd)))
            Select Case myMultiple
                Case 2
                    myProblemString = "twice"
                Case Else
                    myProblemString = Trim(StringUtilities.NumberToWords(myMultiple)) + " times"
            End Select


            Me.ProblemText = myNumToAdd1 + " more than " + myProblemString + " a number is " + CType(myResult, String) + ". What is the number?"
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' Uses neither seed, like Problem1015, but the multiplier range is only 2–8. The
        ''' subtracted amount is 1 up to the product, so the displayed result is 0 up to product −
        ''' 1, and that amount is written out as the capitalised opening word.
        ''' </summary>
        Private Sub Problem1017()
            ' _____ less than ______ a number is ______.
            Dim myNum1 As Integer
            Dim myMultiple As Integer
            Dim myNumToSubtract As Integer
            Dim myResult As Integer
            Dim myNumToSubtract1 As String = String.Empty
            Dim myProblemString As String = String.Empty

            Randomize()

            myMultiple = myRandom.Next(2, 9)
            myNum1 = myRandom.Next(2, 13)
            myNumToSubtract = myRandom.Next((myMultiple * myNum1)) + 1
            myResult = (myMultiple * myNum1) - myNumToSubtract

            'Get the strings
            myNumToSubtract1 = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(myNumToSubtract)))
            Select Case myMultiple
                Case 2
                    myProblemString = "twice"
                Case Else
                    myProblemString = Trim(StringUtilities.NumberToWords(myMultiple)) + " times"
            End Select


            Me.ProblemText = myNumToSubtract1 + " less than " + myProblemString + " a number is " + CType(myResult, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue2 is the true quotient and the unknown is multiplier × quotient, so the
        ''' division is exact. The displayed value adds GeneratedValue1. For example, 3 and 5 with
        ''' multiplier 4 give an unknown of 20 and the text "…and four increased by 3 is 8".
        ''' </summary>
        Private Sub Problem1018()
            ' The quotient of a number and _____ increased by _____ is _____. What is the number?
            Dim myNum1 As Integer
            Dim myMultiple As Integer
            Dim myNumToAdd As Integer
            Dim myQuotient As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            myNumToAdd = Me.GeneratedValue1
            myQuotient = Me.GeneratedValue2
            myMultiple = myRandom.Next(2, 11)
            myNum1 = myMultiple * myQuotient
            myQuotient = myQuotient + myNumToAdd
            myProblemString = Trim(StringUtilities.NumberToWords(myMultiple))

            Me.ProblemText = "The quotient of a number and " + myProblemString + " increased by " + CType(myNumToAdd, String) + " is " + CType(myQuotient, String) + ". What is the number?"
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the smaller number and the other is multiplier (2–10) times it, so
        ''' the sum is seed × (multiplier + 1). For example, 6 and 3 give 24 and the solution "6,
        ''' 18".
        ''' </summary>
        Private Sub Problem1019()
            ' One number is _____ times another. Their sum is ____. Find the numbers.
            Dim myNum1 As Integer
            Dim myMultiple As Integer
            Dim myQuotient As Integer

            Randomize()

            ' Get the sum
            myQuotient = Me.GeneratedValue1
            myMultiple = myRandom.Next(2, 11)
            myNum1 = myMultiple * myQuotient

            ' myQuotient is reused to hold the sum, not a quotient.
            myQuotient = myNum1 + myQuotient


            Me.ProblemText = "One number is " + Trim(StringUtilities.NumberToWords(myMultiple)) + " times another. Their sum is " + CType(myQuotient, String) + ". Find the numbers."
            Me.ProblemSolution = CType(GeneratedValue1, String) + ", " + CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the smaller number and the other exceeds it by 2–10, so the sum is 2
        ''' × seed + gap. For example, 9 and 4 give 22, and the solution lists the larger first as
        ''' "13, 9".
        ''' </summary>
        Private Sub Problem1020()
            ' The sum of two numbers is ____. One number is ____ less than the other. Find the numbers.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myQuotient As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            ' Get the sum
            myNum3 = myRandom.Next(2, 11)
            myNum1 = Me.GeneratedValue1
            myNum2 = myNum1
            myNum1 = myNum1 + myNum3
            myQuotient = myNum1 + myNum2


            myProblemString = Trim(StringUtilities.NumberToWords(myNum3))

            Me.ProblemText = "The sum of two numbers is " + CType(myQuotient, String) + ". One number is " + myProblemString + " less than the other. Find the numbers."
            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum2, String)

        End Sub

        ''' <summary>
        ''' Same construction as Problem1020 but multiplied. For example, a seed of 6 with a gap of
        ''' 3 gives 9 × 6 = 54 and the solution "9, 6". myQuotient here holds the product.
        ''' </summary>
        Private Sub Problem1021()
            ' The product of two numbers is _____. One number is _____ less than the other. What are the numbers?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myQuotient As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            ' Get the product
            myNum3 = myRandom.Next(2, 11)
            myNum1 = Me.GeneratedValue1
            myNum2 = myNum1
            myNum1 = myNum1 + myNum3
            myQuotient = myNum1 * myNum2


            myProblemString = Trim(StringUtilities.NumberToWords(myNum3))

            Me.ProblemText = "The product of two numbers is " + CType(myQuotient, String) + ". One number is " + myProblemString + " less than the other. What are the numbers?"
            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum2, String)

        End Sub

        ''' <summary>
        ''' Like Problem1020 with "more than" wording, but the solution lists the smaller number
        ''' first. For example, 5 with a gap of 7 gives 5 + 12 = 17 and the solution "5, 12".
        ''' </summary>
        Private Sub Problem1022()
            ' One of two numbers is ____ more than the other. The sum of the numbers is _____. Find the numbers.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myQuotient As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            ' Get the sum
            myNum1 = Me.GeneratedValue1
            myNum3 = myRandom.Next(2, 11)
            myNum2 = myNum1 + myNum3
            myQuotient = myNum1 + myNum2


            myProblemString = Trim(StringUtilities.NumberToWords(myNum3))

            Me.ProblemText = "One of two numbers is " + myProblemString + " more than the other. The sum of the numbers is " + CType(myQuotient, String) + ". Find the numbers."
            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum2, String)

        End Sub

        ''' <summary>
        ''' The unknown is GeneratedValue1, and the result is outer × (seed + inner × seed), with
        ''' both multipliers 2–10. For example, seed 4, outer 3 and inner 2 give 3 × (4 + 8) = 36.
        ''' </summary>
        Private Sub Problem1023()
            ' _____ times the sum of a number and _____ times the number is _____. Find the number
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myQuotient As Integer
            Dim myProblemString1 As String = String.Empty
            Dim myProblemString2 As String = String.Empty

            Randomize()
            myNum1 = Me.GeneratedValue1
            myNum2 = myRandom.Next(2, 11)
            myNum3 = myRandom.Next(2, 11)
            myQuotient = (myNum2 * (myNum1 + (myNum3 * Me.GeneratedValue1)))


            myProblemString1 = Trim(StringUtilities.NumberToWords(myNum2))
            myProblemString1 = StringUtilities.CapFirstChar(myProblemString1)
            myProblemString2 = Trim(StringUtilities.NumberToWords(myNum3))


            Me.ProblemText = myProblemString1 + " times the sum of a number and " + myProblemString2 + " times the number is " + CType(myQuotient, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' The smaller number is GeneratedValue1 and the larger is multiplier (2–10) times it. For
        ''' example, 6 and 3 give 18 and a sum of 24.
        ''' </summary>
        Private Sub Problem1024()
            ' The sum of two numbers is ____. The larger number is ____ times the smaller number. What are the numbers?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim mySum As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            myNum3 = myRandom.Next(2, 11)
            myNum1 = Me.GeneratedValue1
            myNum2 = myNum1 * myNum3
            mySum = myNum1 + myNum2

            myProblemString = Trim(StringUtilities.NumberToWords(myNum3))

            Me.ProblemText = "The sum of two numbers is " + CType(mySum, String) + ". The larger number is " + myProblemString + " times the smaller number. What are the numbers?"
            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum2, String)

        End Sub

        ''' <summary>
        ''' Draws a denominator 2–5 and a numerator below it, then scales both by GeneratedValue1 \
        ''' denominator so both numbers are whole. For example, 14 with fraction 3/4 gives a
        ''' quotient of 3, numbers 12 and 9, and a sum of 21.
        ''' </summary>
        Private Sub Problem1025()
            ' One of two numbers is _____ of the other number. The sum of the numbers is _____. Find the numbers.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum4 As Integer
            Dim mySum As Integer
            Dim myIterations As Integer
            Dim quotient As Integer
            Dim myFractionString As String = String.Empty

            Randomize()
            ' Retries until both numbers are nonzero, which needs |seed| ≥ denominator. Seeds 0, 1
            ' or −1 exhaust the 51-pass cap and leave both numbers 0.
            While myNum2 = 0 Or myNum1 = 0
                myNum3 = myRandom.Next(2, 6)
                myNum4 = myRandom.Next(1, myNum3)
                myNum1 = Me.GeneratedValue1
                quotient = myNum1 \ myNum3
                myNum1 = quotient * myNum3
                myNum2 = quotient * myNum4
                myIterations = myIterations + 1
                If myIterations > 50 Then Exit While
            End While

            mySum = myNum1 + myNum2


            myFractionString = StringUtilities.GetFraction(myNum4, myNum3, False)

            Me.ProblemText = "One of two numbers is " + myFractionString + " of the other number. The sum of the numbers is " + CType(mySum, String) + ". Find the numbers."
            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum2, String)

        End Sub


        ''' <summary>
        ''' The unknown is myNum3 (2–10), not the seed. The displayed minuend is seed + unknown, so
        ''' minuend − unknown equals the seed and the result is seed × multiplier. For example, seed
        ''' 8, multiplier 3 and unknown 5 give "…difference of 13 minus a number is 24" with the
        ''' solution 5.
        ''' </summary>
        Private Sub Problem1026()
            ' _____ times the difference of _____ minus a number is _____. What is the number?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum4 As Integer
            Dim mySum As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            myNum2 = myRandom.Next(2, 11)      '   The "times" multiplier
            myNum3 = myRandom.Next(2, 11)      '   The number
            myNum1 = Me.GeneratedValue1
            myNum4 = myNum1 + myNum3
            mySum = (myNum4 - myNum3) * myNum2

            myProblemString = Trim(StringUtilities.NumberToWords(myNum2))
            myProblemString = StringUtilities.CapFirstChar(myProblemString)
            Me.ProblemText = myProblemString + " times the difference of " + CType(myNum4, String) + " minus a number is " + CType(mySum, String) + ". What is the number?"

            Me.ProblemSolution = CType(myNum3, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is one number and the other is larger by a gap of 2–10, which goes
        ''' through MakeNegative when IsNegative reports the seed. For example, 8 and 5 give a sum
        ''' of 21, a stated difference of five, and the solution "13, 8".
        ''' </summary>
        Private Sub Problem1027()
            ' The sum of two numbers is ____. The difference of the two numbers is _____. Find the numbers.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim mySum As Integer
            Dim myDifference As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            ' Get the sum
            myDifference = myRandom.Next(2, 11)      '   The difference
            myNum1 = Me.GeneratedValue1
            If MyMath.Utilities.IsNegative(myNum1) Then myDifference = MyMath.Utilities.MakeNegative(myDifference)
            myNum2 = myNum1 + myDifference
            mySum = myNum1 + myNum2


            myProblemString = Trim(StringUtilities.NumberToWords(myDifference))

            Me.ProblemText = "The sum of two numbers is " + CType(mySum, String) + ". The difference of the same two numbers is " + myProblemString + ". Find the numbers."
            Me.ProblemSolution = CType(myNum2, String) + ", " + CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' The smaller number is GeneratedValue1. The larger is factor × smaller + offset, with the
        ''' offset 2–10 shown as digits and the factor 2–10 shown in words. For example, 4, factor 3
        ''' and offset 5 give 17, a difference of 13 and the solution "4, 17".
        ''' </summary>
        Private Sub Problem1028()
            ' The difference of two numbers is ____. The larger number is ____ MORE THAN _____ times the smaller number. What are the numbers?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim difference As Integer
            Dim myQuotient As Integer
            Dim myMultiple As Integer
            Dim myProblemString As String = String.Empty


            Randomize()

            myNum1 = Me.GeneratedValue1
            myMultiple = myRandom.Next(2, 11)
            myQuotient = myRandom.Next(2, 11)
            ' q − q − q equals −q, so a negative seed gets a negative factor. For example, −2 with
            ' factor 3 becomes −3, giving a larger number of 6 + 5 = 11 and a difference of 13.
            If myNum1 < 0 Then myQuotient = myQuotient - myQuotient - myQuotient
            myNum2 = myNum1 * myQuotient + myMultiple

            myNum3 = myNum1    '   Keep a hold of the smaller number
            difference = myNum2 - myNum3


            myProblemString = Trim(StringUtilities.NumberToWords(myQuotient))

            Me.ProblemText = "The difference of two numbers is " + CType(difference, String) + ". The larger number is " + CType(myMultiple, String) + " more than " + myProblemString + " times the smaller number. What are the numbers?"
            Me.ProblemSolution = CType(myNum3, String) + ", " + CType(myNum2, String)

        End Sub

        ''' <summary>
        ''' The smaller number is GeneratedValue1 and the greater is factor × smaller − gap, with
        ''' both factor and gap 2–10. For example, 6, factor 3 and gap 4 give 14, a sum of 20, and
        ''' the solution "14, 6".
        ''' </summary>
        Private Sub Problem1029()
            ' The greater of two numbers is _____ less than _____ times the smaller number. If their sum is ______, 
            ' find the numbers.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim mySum As Integer
            Dim myQuotient As Integer
            Dim myProblemString As String = String.Empty

            Randomize()

            myNum3 = myRandom.Next(2, 11)  '   The difference between the numbers
            myQuotient = myRandom.Next(2, 11)  '   The multiple
            myNum1 = Me.GeneratedValue1  '  The smaller number

            myNum2 = myNum1 * myQuotient - myNum3
            mySum = myNum2 + myNum1

            myProblemString = Trim(StringUtilities.NumberToWords(myQuotient))


            Me.ProblemText = "The greater of two numbers is " + CType(myNum3, String) + " less than " + myProblemString + " times the smaller number. " + "Their sum is " + CType(mySum, String) + ". Find the numbers."
            Me.ProblemSolution = CType(myNum2, String) + ", " + CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' The second multiplier is the first (2–6) plus a gap of 2–4, so the stated gap equals
        ''' unknown × gap. For example, unknown 7 with multipliers 3 and 5 gives 35 − 21 = 14 and
        ''' the solution 7.
        ''' </summary>
        Private Sub Problem1030()
            ' _____ times a number equals _____ less than _____ times the number. What is the number?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum4 As Integer
            Dim myNum5 As Integer
            Dim myProblemString1 As String = String.Empty
            Dim myProblemString2 As String = String.Empty

            Randomize()
            myNum5 = myRandom.Next(2, 7)
            myNum4 = myRandom.Next(2, 5)  '   The difference between the multiples
            myNum3 = myNum4 + myNum5
            myNum1 = Me.GeneratedValue1  '  The number 
            myNum2 = myNum1 * myNum3 - myNum1 * myNum5

            myProblemString1 = Trim(StringUtilities.NumberToWords(myNum5))
            myProblemString1 = StringUtilities.CapFirstChar(myProblemString1)
            myProblemString2 = Trim(StringUtilities.NumberToWords(myNum3))


            Me.ProblemText = myProblemString1 + " times a number equals " + CType(myNum2, String) + " less than " + myProblemString2 + " times the number. What is the number?"
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' The unknown is GeneratedValue1 and the factor is 2–10, passed through MakeNegative when
        ''' IsNegative reports the seed. The product appears as digits and the factor in words. For
        ''' example, 6 and 3 give "18 is equal to the product of three…".
        ''' </summary>
        Private Sub Problem1031()
            ' _____ is equal to the product of _____ and some number. Find the number.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum1InWords As String = String.Empty
            Dim myNum2InWords As String = String.Empty
            Randomize()

            ' Get the numbers
            myNum1 = Me.GeneratedValue1
            myNum2 = myRandom.Next(2, 11)
            If MyMath.Utilities.IsNegative(myNum1) Then myNum2 = MyMath.Utilities.MakeNegative(myNum2)
            myNum3 = myNum2 * myNum1
            myNum1InWords = Trim(StringUtilities.NumberToWords(myNum2))
            myNum2InWords = Trim(StringUtilities.NumberToWords(myNum3))
            myNum2InWords = StringUtilities.CapFirstChar(myNum2InWords)

            ' Write the solution
            Me.ProblemText = CType(myNum3, String) + " is equal to the product of " + myNum1InWords + " and some number. Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the stated difference and GeneratedValue2 the subtrahend in words, so
        ''' the solution is their sum. For example, 9 and 4 give 13.
        ''' </summary>
        Private Sub Problem1032()
            '''' Nuber Problem LS4-17 #25.
            Dim number1 As Integer
            Dim number2 As Integer
            Dim mySum As Integer
            Dim number2InLetters As String = String.Empty

            Randomize()


            ' Get a sum
            number1 = Me.GeneratedValue1
            number2 = Me.GeneratedValue2
            mySum = number2 + number1

            ' Get the number2 to subtract in terms
            number2InLetters = Trim(StringUtilities.NumberToWords(number2))

            Me.ProblemText = "The difference of a number and " + number2InLetters + " is equal to " + CType(number1, String) + ". What is the number?"
            Me.ProblemSolution = CType(mySum, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the divisor shown as digits and the factor (2–10) is the quotient,
        ''' shown as the capitalised opening word. The unknown is factor × divisor; for example, 4
        ''' and 5 give 20.
        ''' </summary>
        Private Sub Problem1033()
            ' _____ is equal to the quotient of a number and _____. Find the number.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum1InWords As String = String.Empty
            Randomize()


            ' Get the numbers
            myNum3 = Me.GeneratedValue1
            myNum2 = myRandom.Next(2, 11)
            If MyMath.Utilities.IsNegative(myNum3) Then myNum2 = MyMath.Utilities.MakeNegative(myNum2)
            myNum1 = myNum2 * myNum3
            myNum1InWords = Trim(StringUtilities.NumberToWords(myNum2))
            myNum1InWords = StringUtilities.CapFirstChar(myNum1InWords)


            ' Write the solution
            Me.ProblemText = myNum1InWords + " is equal to the quotient of a number and " + CType(myNum3, String) + ". Find the number."
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' Since k × x = x + (k − 1) × x, the stated addend is (k − 1) × seed. For example, k = 4
        ''' and a seed of 6 give 18 with the solution 6.
        ''' </summary>
        Private Sub Problem1034()
            ' The product of ____ and some number is equal to the sum of that number and ____. What is the number?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum1InWords As String = String.Empty
            Randomize()
            myNum2 = myRandom.Next(2, 11)
            myNum1 = Me.GeneratedValue1
            myNum3 = (myNum2 - 1) * myNum1
            myNum1InWords = Trim(StringUtilities.NumberToWords(myNum2))

            ' Write the solution
            Me.ProblemText = "The product of " + myNum1InWords + " and some number is equal to the sum of that number and " + CType(myNum3, String) + ". What is the number?"
            Me.ProblemSolution = CType(myNum1, String)

        End Sub


        ''' <summary>
        ''' The smaller number is GeneratedValue1 and the larger is 2–10 more. The stated value is 2
        ''' × smaller + larger = 3 × seed + gap. For example, 5 and 4 give 19 and the solution "9,
        ''' 5".
        ''' </summary>
        Private Sub Problem1035()
            ' One number is ____ more than another number. The sum of the larger number and twice
            ' the smaller is ______. Find the number.
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum1InWords As String = String.Empty
            Randomize()
            myNum2 = myRandom.Next(2, 11)
            myNum1 = Me.GeneratedValue1
            myNum3 = 2 * myNum1 + (myNum1 + myNum2)
            myNum1InWords = Trim(StringUtilities.NumberToWords(myNum2))


            Me.ProblemText = "One number is " + myNum1InWords + " more than another number. " + "The sum of the larger number and twice the smaller number is " + CType(myNum3, String) + ". Find the numbers?"
            Me.ProblemSolution = CType((myNum1 + myNum2), String) + ", " + CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the displayed result and the divisor is 2–10, with MakeNegative
        ''' applied when IsNegative reports the seed. The unknown is divisor × result; for example,
        ''' 5 and 3 give 15.
        ''' </summary>
        Private Sub Problem1036()
            ' When a number is divided by ____, the result is _____. What is the number?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum2InWords As String = String.Empty


            Randomize()
            myNum3 = Me.GeneratedValue1
            myNum2 = myRandom.Next(2, 11)
            If MyMath.Utilities.IsNegative(myNum3) Then myNum2 = MyMath.Utilities.MakeNegative(myNum2)
            myNum1 = myNum2 * myNum3
            myNum2InWords = Trim(StringUtilities.NumberToWords(myNum2))

            ' Write the solution
            Me.ProblemText = "When a number is divided by " + myNum2InWords + ", the result is " + CType(myNum3, String) + ". What is the number?"
            Me.ProblemSolution = CType(myNum1, String)

        End Sub

        ''' <summary>
        ''' The unknown comes from myRandom (2–12), not the seed. GeneratedValue1 is the added
        ''' amount, so the result is factor × unknown + seed. For example, 3 × 7 + 5 = 26 gives the
        ''' solution 7.
        ''' </summary>
        Private Sub Problem1037()
            ' If the product of _____ and a number is increased by _____, the result is _____. Find the number?
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myNum4 As Integer
            Dim myNum2InWords As String = String.Empty


            Randomize()
            myNum2 = myRandom.Next(2, 11)
            myNum4 = Me.GeneratedValue1
            myNum3 = myRandom.Next(2, 13)
            myNum1 = myNum2 * myNum3 + myNum4

            myNum2InWords = Trim(StringUtilities.NumberToWords(myNum2))

            ' Write the solution

            Me.ProblemText = "If the product of " + myNum2InWords + " and a number is increased by " + CType(myNum4, String) + ", the result is " + CType(myNum1, String) + ". Find the number?"


            Me.ProblemSolution = CType(myNum3, String)

        End Sub

        ''' <summary>
        ''' GeneratedValue1 is the opening amount. From k × x + seed = x + shown, the shown addend
        ''' is k × x + seed − x. For example, seed 4, k = 3 and x = 5 give 14 with the solution 5.
        ''' </summary>
        Private Sub Problem1038()
            ' ______ more than ______ a number is equal to the number increased by ______. What is the number? 
            Dim myNum1 As Integer
            Dim myNum2 As Integer
            Dim myNum3 As Integer
            Dim myTotal As Integer
            Dim myNum1InWords As String = String.Empty
            Dim myNum2InWords As String = String.Empty

            Randomize()

            myTotal = Me.GeneratedValue1
            myNum3 = myRandom.Next(2, 11)
            myNum2 = myRandom.Next(2, 13)
            myNum1 = myNum3 * myNum2 + myTotal - myNum2
            myNum1InWords = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(myTotal)))
            Select Case myNum3
                Case 2
                    myNum2InWords = "twice"
                Case Else
                    myNum2InWords = Trim(StringUtilities.NumberToWords(myNum3)) + " times"
            End Select


            Me.ProblemText = myNum1InWords + " more than " + myNum2InWords + " a number is equal to the number increased by " + CType(myNum1, String) + ". What is the number?"
            Me.ProblemSolution = CType(myNum2, String)

        End Sub
        ''' <summary>
        ''' The first integer is GeneratedValue1, and first plus third is 2 × seed + 2. For example,
        ''' 4 gives 10 and the solution "4, 5, 6".
        ''' </summary>
        Private Sub Problem1039()
            ' Three consecutive integers. The sum of the first and 3rd integer is ____
            Dim myNum1 As Integer
            Dim mySum As String

            Randomize()
            myNum1 = Me.GeneratedValue1

            ' mySum is declared as String, so the Integer sum is stored as its text through
            ' implicit conversion.
            mySum = (myNum1) + (myNum1 + 2)
            Me.ProblemText = "The sum of the first and third of three consecutive numbers is " + CType(mySum, String) + ". Find the numbers."
            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum1 + 1, String) + ", " + CType(myNum1 + 2, String)
        End Sub

        ''' <summary>
        ''' The smallest integer is GeneratedValue1. The result is (smallest + 2) + factor ×
        ''' smallest, with the factor 2–10. For example, 5 with factor 3 gives 7 + 15 = 22.
        ''' </summary>
        Private Sub Problem1040()
            ' Sum of the largest and twice the smallest of three consecutive numbers is _____. What are the numbers?

            Dim myNum1 As Integer
            Dim mySum As Integer
            Dim myMultiple As Integer
            Dim myNumToMultiply As String = String.Empty

            'Decide on how to state the multiple
            Randomize()

            ' Get a sum
            myNum1 = Me.GeneratedValue1
            myMultiple = myRandom.Next(2, 11)
            mySum = (myNum1 + 2) + (myNum1 * myMultiple)

            Select Case myMultiple
                Case 2
                    myNumToMultiply = "twice"
                Case Else
                    myNumToMultiply = Trim(StringUtilities.NumberToWords(myMultiple)) + " times"
            End Select


            ' Write the solution
            Me.ProblemText = "The sum of the largest and " + myNumToMultiply + " the smallest of three consecutive numbers is equal to " + CType(mySum, String) + ". Find the numbers."


            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum1 + 1, String) + ", " + CType(myNum1 + 2, String)


        End Sub

        ''' <summary>
        ''' An odd seed is raised by one to make the smaller even integer. The result is factor ×
        ''' smaller − (smaller + 2). For example, 6 with factor 3 gives 18 − 8 = 10 and the solution
        ''' "6, 8".
        ''' </summary>
        Private Sub Problem1041()
            '  Find two consecutive even integers such that ____ of the smaller decreased by the larger is ____.
            Dim myNum1 As Integer
            Dim myAnswer As Integer
            Dim myMultiple As Integer
            Dim myNumToMultiply As String = String.Empty

            'Decide on how to state the multiple
            Randomize()

            myNum1 = Me.GeneratedValue1
            If Not MyMath.Utilities.IsEven(myNum1) Then myNum1 = myNum1 + 1
            myMultiple = myRandom.Next(2, 11)
            myAnswer = (myNum1 * myMultiple) - (myNum1 + 2)

            Select Case myMultiple
                Case 2
                    myNumToMultiply = "twice"
                Case Else
                    myNumToMultiply = Trim(StringUtilities.NumberToWords(myMultiple)) + " times"
            End Select


            ' Write the solution
            Me.ProblemText = "Find two consecutive even integers such that " + myNumToMultiply + " the smaller decreased by the larger is " + CType(myAnswer, String) + "."


            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum1 + 2, String)


        End Sub

        ''' <summary>
        ''' An even seed is raised by one to make the smaller odd integer. The result is factor ×
        ''' (smaller + 2) − smaller. For example, 7 with factor 2 gives 18 − 7 = 11 and the solution
        ''' "7, 9".
        ''' </summary>
        Private Sub Problem1042()
            ' Find two consecutive odd integers such that ____ the larger decreased by the smaller is ____.
            Dim myNum1 As Integer
            Dim myAnswer As Integer
            Dim myMultiple As Integer
            Dim myNumToMultiply As String = String.Empty

            'Decide on how to state the multiple
            Randomize()

            myNum1 = Me.GeneratedValue1
            If MyMath.Utilities.IsEven(myNum1) Then myNum1 = myNum1 + 1
            myMultiple = myRandom.Next(2, 11)
            myAnswer = ((myNum1 + 2) * myMultiple) - myNum1

            Select Case myMultiple
                Case 2
                    myNumToMultiply = "twice"
                Case Else
                    myNumToMultiply = Trim(StringUtilities.NumberToWords(myMultiple)) + " times"
            End Select


            ' Write the solution
            Me.ProblemText = "Find two consecutive odd integers such that " + myNumToMultiply + " the larger decreased by the smaller is " + CType(myAnswer, String) + "."
            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum1 + 2, String)


        End Sub


        ''' <summary>
        ''' The first of three even integers is the seed, raised by one when odd. The code computes
        ''' myAnswer = factor × first − third and then subtracts the second to get the opening
        ''' amount, written out and capitalised. For example, 6 with factor 4 gives 24 − 10 = 14,
        ''' then 14 − 8 = 6.
        ''' </summary>
        Private Sub Problem1043()
            ' ____ more than the second of three consecutive even integers is the same as the difference between the third and ____ times the first.
            Dim myNum1 As Integer
            Dim myNumSecond As Integer
            Dim myNumMore As String = String.Empty
            Dim myMultiple As Integer
            Dim myAnswer As Integer
            Dim myNumToMultiply As String = String.Empty



            'Decide on how to state the multiple
            Randomize()

            myNum1 = Me.GeneratedValue1
            If Not MyMath.Utilities.IsEven(myNum1) Then myNum1 = myNum1 + 1
            myMultiple = myRandom.Next(2, 11)
            myAnswer = (myMultiple * myNum1) - (myNum1 + 4)
            myNumSecond = myAnswer - (myNum1 + 2)
            myNumMore = StringUtilities.CapFirstChar(Trim(StringUtilities.NumberToWords(myNumSecond)))

            Select Case myMultiple
                Case 2
                    myNumToMultiply = "twice"
                Case Else
                    myNumToMultiply = Trim(StringUtilities.NumberToWords(myMultiple)) + " times"
            End Select


            ' Write the solution
            Me.ProblemText = myNumMore + " more than the second of three consecutive even integers is the same as the difference between the third and " + myNumToMultiply + " the first. Find the numbers."

            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum1 + 2, String) + ", " + CType(myNum1 + 4, String)

        End Sub

        ''' <summary>
        ''' The smaller number is GeneratedValue1 and the larger is 2–12 more. The result is L ×
        ''' larger + S × smaller, with both multipliers 2–10. For example, 5, a gap of 3, L = 2 and
        ''' S = 4 give 16 + 20 = 36 and the solution "5, 8".
        ''' </summary>
        Private Sub Problem1044()
            ' One number is ____ more than another number. The sum of ____ the larger number and ____ the smaller is
            ' _____. What are the numbers?
            Dim myNum1 As Integer
            Dim myColl1 As Integer
            Dim myNumToMultiply2 As String = String.Empty
            Dim myNumToMultiply3 As String = String.Empty

            Dim myAnswer As Integer
            Dim myLargerMultiple As Integer
            Dim mySmallerMultiple As Integer


            Randomize()
            myNum1 = Me.GeneratedValue1
            myColl1 = myRandom.Next(2, 13)
            myLargerMultiple = myRandom.Next(2, 11)
            mySmallerMultiple = myRandom.Next(2, 11)

            myAnswer = (myLargerMultiple * (myNum1 + myColl1)) + (mySmallerMultiple * myNum1)

            Select Case myLargerMultiple
                Case 2
                    myNumToMultiply2 = "twice"
                Case Else
                    myNumToMultiply2 = Trim(StringUtilities.NumberToWords(myLargerMultiple)) + " times"
            End Select

            Select Case mySmallerMultiple
                Case 2
                    myNumToMultiply3 = "twice"
                Case Else
                    myNumToMultiply3 = Trim(StringUtilities.NumberToWords(mySmallerMultiple)) + " times"
            End Select

            ' Write the solution
            Me.ProblemText = "One number is " + CType(myColl1, String) + " more than another number. The sum of " + myNumToMultiply2 + " the larger number and " + myNumToMultiply3 + " the smaller is " + CType(myAnswer, String) + ". What are the numbers?"

            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(myNum1 + myColl1, String)

        End Sub

        ''' <summary>
        ''' myNum1 is the smallest number, mySmallest holds the middle one (smallest + 6 or 7), and
        ''' myLargest is 5–10 times the smallest. For example, 3 with multiple 6 and offset 7 gives
        ''' 3, 10 and 18, a sum of 31.
        ''' </summary>
        Private Sub Problem1045()
            ' The sum of three numbers is ____. The largest number is ____ the smallest, and the smallest 
            'is ____ less than the middle number. Find the numbers.
            Dim myNum1 As Integer
            Dim myLargest As Integer
            Dim mySmallest As Integer
            Dim myMiddle As Integer
            Dim myMultiple As Integer
            Dim mySum As Integer
            Dim myMultipleString, myMultipleLessAmtString As String


            Randomize()
            'myNum1 made zero? Assigning an integer default value to zero automatically
            'assigns it to myNum1, so we need to check if a zero has been passed in and
            'change it if so.
            myNum1 = Me.GeneratedValue1
            ' The solution then lists 2 even though GeneratedValue1 was 0.
            If myNum1 = 0 Then myNum1 = 2

            ' The multiple is drawn from 5–10, so the "twice" case below never matches.
            myMultiple = myRandom.Next(5, 11)
            If MyMath.Utilities.IsNegative(myNum1) Then myMultiple = MyMath.Utilities.MakeNegative(myMultiple)
            myMiddle = myRandom.Next(6, 8)

            myLargest = myMultiple * myNum1 '   The smallest number is myNum1
            mySmallest = (myNum1 + myMiddle)
            mySum = myNum1 + mySmallest + myLargest

            Select Case myMultiple
                Case 2
                    myMultipleString = "twice"
                Case Else
                    myMultipleString = Trim(StringUtilities.NumberToWords(myMultiple)) + " times"
            End Select

            myMultipleLessAmtString = Trim(StringUtilities.NumberToWords(myMiddle))

            Me.ProblemText = "The sum of three numbers is " + CType(mySum, String) + ". The largest number is " + myMultipleString + " the smallest, and the smallest is " + myMultipleLessAmtString + " less than the middle number. Find the numbers."

            Me.ProblemSolution = CType(myNum1, String) + ", " + CType(mySmallest, String) + ", " + CType(myLargest, String)

        End Sub

    End Class

End Namespace
