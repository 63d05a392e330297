' Provides a dialog where the user types an arithmetic expression, checks it and keeps it as a
' list of tokens. Key presses in TextBox1 are limited to digits, operators, brackets and spaces.
' LoadParseComponents splits the text into ParseComponent tokens, and IsValidEdit rebuilds a
' string from them with implied multiplication, evaluates it with bcParser's MathParser and shows
' the value in TextBox2. The Check button runs only that validation. Closing with OK runs it too
' and, if it passes, stores the tokens behind ParseComponents; if it fails, the close is
' cancelled.
Imports System.ComponentModel
Imports System.Globalization
Imports Bestcode.MathParser
Imports ZallaLor.MathResourceStudio5.MyCollections
Namespace AdvancedOps
Public Class MultipleOperationsEditor
    ''' <summary>
    ''' Tokens of the expression accepted at the last OK close; each accepted close replaces it
    ''' rather than adding to it.
    ''' </summary>
    Private _parseComponents As New TCollection(Of ParseComponent)
    Public ReadOnly Property ParseComponents() As TCollection(Of ParseComponent)
        Get
            Return _parseComponents
        End Get
    End Property

    ''' <summary>
    ''' Each activation returns focus to the expression box with the caret at the start and nothing
    ''' selected.
    ''' </summary>
    Private Sub MyEditor_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        TextBox1.Focus()
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = 0
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Every test compares True with a condition. A key is let through when it is a digit, a
        ' control key such as Backspace, a decimal separator accepted by MyMath.Utilities, one of
        ' - + * / ^, any of the three bracket kinds, or a space. Any other key is swallowed by
        ' setting Handled. Pasted text does not pass through here.
        Dim allowNumbers As Boolean = True
        If allowNumbers = Char.IsNumber(e.KeyChar) Then
            e.Handled = False
        ElseIf allowNumbers = Char.IsControl(e.KeyChar) Then
            e.Handled = False
        ElseIf allowNumbers = MyMath.Utilities.IsDecimalSeparator(e.KeyChar) Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "-") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "+") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "*") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "/") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "(") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = ")") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "[") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "]") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "{") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "}") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = "^") Then
            e.Handled = False
        ElseIf allowNumbers = (e.KeyChar = " ") Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Returns False without a message for Nothing, and after a warning for blank text. Otherwise
    ''' it returns True only when MathParser evaluates the rebuilt string, writing the formatted
    ''' value to TextBox2 as a side effect.
    ''' </summary>
    Private Function IsValidEdit(ByVal expression As String) As Boolean
        If expression Is Nothing Then Return False
        If expression.Trim = String.Empty Then
            Utilities.ShowWarningMessage("Not a valid expression.")
            Return False
        End If

        'first, we convert the text expression to components
        Dim componentCollection As New TCollection(Of ParseComponent)
        componentCollection = LoadParseComponents(expression)

        'now we have all the individual components in a collection
        'we need to concatenate them without spaces and let bcParser handle the order-of=op
        'also, we need to watch for 2(a+1)
        Dim foundNumAlready As Boolean = False
        Dim foundRParenAlready As Boolean = False
        Dim foundRBracketAlready As Boolean = False
        Dim foundRCurlyAlready As Boolean = False
        Dim evaluatedComponents As String = String.Empty
        For Each cmp As ParseComponent In componentCollection
            Select Case cmp.ParseType
                ' An Exponent token holds only the one character that followed '^', so '^' is
                ' written back before it. For '2^10', the tokens 2, Exponent '1' and number '0'
                ' rebuild to '2^10'. Clearing the flags stops a '*' from being inserted after the
                ' exponent character.
                Case AdvancedOpsComponentTypeEnumeration.Exponent
                    evaluatedComponents += "^"
                    evaluatedComponents += cmp.Value
                    foundNumAlready = False
                    foundRParenAlready = False
                    foundRBracketAlready = False
                    foundRCurlyAlready = False
                Case AdvancedOpsComponentTypeEnumeration.LeftParenthesis
                    If foundRParenAlready Or foundNumAlready Then
                        evaluatedComponents += "*"
                        evaluatedComponents += cmp.Value
                    Else
                        evaluatedComponents += cmp.Value
                    End If
                    foundNumAlready = False
                    foundRParenAlready = False
                    foundRBracketAlready = False
                    foundRCurlyAlready = False
                Case AdvancedOpsComponentTypeEnumeration.LeftBracket
                    If foundRBracketAlready Or foundNumAlready Then
                        evaluatedComponents += "*"
                        evaluatedComponents += cmp.Value
                    Else
                        evaluatedComponents += cmp.Value
                    End If
                    foundNumAlready = False
                    foundRParenAlready = False
                    foundRBracketAlready = False
                    foundRCurlyAlready = False
                Case AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace
                    If foundRCurlyAlready Or foundNumAlready Then
                        evaluatedComponents += "*"
                        evaluatedComponents += cmp.Value
                    Else
                        evaluatedComponents += cmp.Value
                    End If
                    foundNumAlready = False
                    foundRParenAlready = False
                    foundRBracketAlready = False
                    foundRCurlyAlready = False
                Case AdvancedOpsComponentTypeEnumeration.RightParenthesis
                    foundRParenAlready = True
                    foundRBracketAlready = False
                    foundRCurlyAlready = False
                    evaluatedComponents += cmp.Value
                Case AdvancedOpsComponentTypeEnumeration.RightBracket
                    foundRBracketAlready = True
                    foundRParenAlready = False
                    foundRCurlyAlready = False
                    evaluatedComponents += cmp.Value
                Case AdvancedOpsComponentTypeEnumeration.RightCurlyBrace
                    foundRCurlyAlready = True
                    foundRParenAlready = False
                    foundRBracketAlready = False
                    evaluatedComponents += cmp.Value
                ' Both number kinds are handled alike, and LoadParseComponents only produces
                ' NumberInteger, even for text with a decimal separator.
                Case AdvancedOpsComponentTypeEnumeration.NumberInteger, AdvancedOpsComponentTypeEnumeration.NumberDecimal
                    If foundNumAlready Or foundRParenAlready Or foundRBracketAlready Or foundRCurlyAlready Then
                        'need to insert a * in front (i.e. 2(a+4)
                        evaluatedComponents += "*"
                        evaluatedComponents += cmp.Value
                        foundNumAlready = True
                    Else
                        evaluatedComponents += cmp.Value
                        foundNumAlready = True
                    End If
                    foundRParenAlready = False
                    foundRBracketAlready = False
                    foundRCurlyAlready = False
                ' Operators are copied unchanged and end any implied-multiplication context.
                Case Else
                    evaluatedComponents += cmp.Value
                    foundNumAlready = False
                    foundRParenAlready = False
                    foundRBracketAlready = False
                    foundRCurlyAlready = False
            End Select
        Next

        'Now, let's do a quick calc with bcParser
        Dim mp As New MathParser()
        mp.Expression = evaluatedComponents
        ' The result is held as a Decimal, so a value outside Decimal's range raises
        ' OverflowException, which is caught along with parser errors.
        Dim result As Decimal
        Try
            result = mp.ValueAsDouble
        Catch pe As ParserException
            Utilities.ShowWarningMessage("Not a valid expression: " + pe.Message)
            Return False
        Catch ofe As OverflowException
            Utilities.ShowWarningMessage("Not a valid expression: " + ofe.Message)
            Return False
        End Try
        ' Fractional values are shown with group separators and one to ten decimal places, and
        ' whole values as grouped integers, both in the current culture. For example, 1234.5 shows
        ' as 1,234.5 in an English culture.
        If MyMath.Utilities.GetNumberOfDecimalPlaces(result) > 0 Then
            TextBox2.Text = result.ToString("###,##0.0#########", CultureInfo.CurrentCulture)
        Else
            TextBox2.Text = result.ToString("###,##0", CultureInfo.CurrentCulture)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Shared, so it needs no editor instance. It first copies the text without spaces, so '2 3'
    ''' becomes the single number 23. It then walks the result one character at a time, gathering
    ''' runs of digits and decimal separators into one number token and adding one token per
    ''' operator or bracket. Characters with no case, such as '=' or letters, produce no token.
    ''' </summary>
    Public Shared Function LoadParseComponents(ByVal expression As String) As TCollection(Of ParseComponent)
        Dim tempString As String = String.Empty
        Dim currChar As String = String.Empty
        Dim foundExponent As Boolean = False
        Dim foundNum As Boolean = False
        Dim cmp As ParseComponent

        'first, convert the expression to a string (remove spaces)
        For i As Integer = 0 To expression.Length - 1
            currChar = expression.Substring(i, 1)
            If currChar <> " " Then tempString += currChar
        Next

        Dim newColl As New TCollection(Of ParseComponent)
        Dim curNum As String = String.Empty
        For j As Integer = 0 To tempString.Length - 1
            currChar = tempString.Substring(j, 1)
            ' The character right after '^' becomes the Exponent value whatever it is, so in
            ' '2^(3)' the '(' travels inside the Exponent token.
            If foundExponent Then
                cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, currChar)
                newColl.Add(cmp)
                foundExponent = False
            ElseIf IsNumeric(currChar) Or MyMath.Utilities.IsDecimalSeparator(CChar(currChar)) Then
                foundNum = True
                curNum += currChar
                ' A number is normally saved when a non-digit follows it; the last character has
                ' no follower, so the number is saved here.
                If j = tempString.Length - 1 Then
                    cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, curNum)
                    newColl.Add(cmp)
                Else
                    'nop
                End If
            Else
                ' The pending number is saved before the operator or bracket, so tokens keep their
                ' text order: '12+3' gives 12, +, 3.
                If foundNum Then 'save the number
                    cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.NumberInteger, curNum)
                    newColl.Add(cmp)
                    curNum = String.Empty
                    foundNum = False
                End If
                Select Case currChar
                    Case "^"
                        foundExponent = True
                        ' A trailing '^' has no following character, so an Exponent with an empty
                        ' value is added, and IsValidEdit turns it into a bare '^'.
                        If j = tempString.Length - 1 Then
                            cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.Exponent, String.Empty)
                            newColl.Add(cmp)
                        End If
                    Case "("
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftParenthesis, currChar)
                        newColl.Add(cmp)
                    Case ")"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightParenthesis, currChar)
                        newColl.Add(cmp)
                    Case "*"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolMultiply, currChar)
                        newColl.Add(cmp)
                    Case "/"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolDivision, currChar)
                        newColl.Add(cmp)
                    Case "+"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolAddition, currChar)
                        newColl.Add(cmp)
                    Case "-"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.SymbolSubtraction, currChar)
                        newColl.Add(cmp)
                    Case "["
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftBracket, currChar)
                        newColl.Add(cmp)
                    Case "]"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightBracket, currChar)
                        newColl.Add(cmp)
                    Case "{"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.LeftCurlyBrace, currChar)
                        newColl.Add(cmp)
                    Case "}"
                        cmp = New ParseComponent(AdvancedOpsComponentTypeEnumeration.RightCurlyBrace, currChar)
                        newColl.Add(cmp)
                    Case "="
                        'ignore for now
                    Case " "
                        'ignore for now
                End Select
            End If
        Next
        Return newColl
    End Function

    Private Sub MyEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only an OK result is validated; any other result closes without touching
        ' ParseComponents.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub
        If Not IsValidEdit(TextBox1.Text.Trim) Then
            ' Cancelling keeps the dialog open after the warning so the expression can be
            ' corrected.
            e.Cancel = True
            Exit Sub
        Else
            Me._parseComponents.Clear()
            ' The field now points at a collection built from the same trimmed text that just
            ' passed validation.
            Me._parseComponents = LoadParseComponents(TextBox1.Text.Trim)
        End If
    End Sub

    Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
        ' Runs the same check as an OK close, so the value or a warning appears, but the Boolean
        ' is discarded and ParseComponents stays unchanged.
        IsValidEdit(TextBox1.Text.Trim)
    End Sub
End Class
End Namespace
