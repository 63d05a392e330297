Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Money
Imports System.Windows.Forms.CheckedListBox
Imports System.Globalization

''' <summary>
''' Lets the user choose which coin and bill values are active.
''' </summary>
Public Class MoneySelector

#Region "Constructors"
    ''' <summary>
    ''' Creates an instance of this class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal moneyImages As TCollection(Of MoneyImage))
        Dim currentMoney As String

        'create the form
        InitializeComponent()

        'add all money 
        currentMoney = String.Empty
        For Each item As MoneyImage In moneyImages
            ' Shown as currency in the current culture, for example "$0.25" in en-US. The list is
            ' sorted by text, so item positions need not match the collection order.
            currentMoney = item.Value.ToString("C", CultureInfo.CurrentCulture)
            Me.CheckListValues.Items.Add(currentMoney, item.Active)
        Next
    End Sub

#End Region

#Region "Validation"
    ''' <summary>
    ''' Validates the new values have at least one selected item.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MoneySelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim hasActive As Boolean

        'must have at least one checked
        If DialogResult = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To Me.CheckListValues.Items.Count - 1
                If Me.CheckListValues.GetItemCheckState(i) = CheckState.Checked Then
                    hasActive = True
                    Exit For
                End If
            Next

            'exit if none are checked
            If hasActive = False Then
                Utilities.ShowWarningMessage(My.Resources.MessageSelectAtLeastOneItem)
                ' Keeps the dialog open until at least one value is checked.
                e.Cancel = True
            End If
        End If
    End Sub
#End Region
End Class
