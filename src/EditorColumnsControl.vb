' Drop-down editor that lets the user pick one of three column layouts with radio buttons. Setup
' must run after Columns is set, and it selects the matching button while click handling is
' suppressed. After that, the first button the user turns on writes its layout string back to
' Columns and closes the drop-down through EditorService.
Imports System.Windows.Forms.Design

Public Class EditorColumnsControl

    ''' <summary>
    ''' Starts True so that CheckedChanged events raised inside InitializeComponent are ignored
    ''' until Setup has run.
    ''' </summary>
    Private m_blnBlockClickEvents As Boolean = True

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Friend Property EditorService() As IWindowsFormsEditorService

    Friend Property Columns() As String

    Friend Sub Setup()
        m_blnBlockClickEvents = True
        ' A value that matches none of the three strings leaves every button unchanged.
        Select Case Columns
            Case "1 Column"
                RadioButtonOneColumn.Checked = True
            Case "2 Columns"
                RadioButtonTwoColumns.Checked = True
            Case "2 Columns Auto-Flow"
                RadioButtonAutoColumns.Checked = True
        End Select
        m_blnBlockClickEvents = False
    End Sub

    Private Sub RadioButtonAutoColumns_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAutoColumns.CheckedChanged
        If m_blnBlockClickEvents = False AndAlso RadioButtonAutoColumns.Checked Then
            Columns = "2 Columns Auto-Flow"
            EditorService.CloseDropDown()
        End If
    End Sub

    Private Sub RadioButtonOneColumn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonOneColumn.CheckedChanged
        If m_blnBlockClickEvents = False AndAlso RadioButtonOneColumn.Checked Then
            Columns = "1 Column"
            EditorService.CloseDropDown()
        End If
    End Sub

    Private Sub RadioButtonTwoColumns_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTwoColumns.CheckedChanged
        If m_blnBlockClickEvents = False AndAlso RadioButtonTwoColumns.Checked Then
            Columns = "2 Columns"
            EditorService.CloseDropDown()
        End If
    End Sub
End Class
