' Shows a pipe-separated list of numbers 0 to 5 as six check boxes and writes each toggle back
' into Decimals; Setup must run after Decimals is set.
Namespace Properties.Editors
Public Class EditorDecimalsControl

  Private m_blnBlockEvents As Boolean

  Friend Property EditorService As System.Windows.Forms.Design.IWindowsFormsEditorService

  Friend Property Decimals As String = String.Empty

  Friend Sub Setup()
    Dim chk As CheckBox() = {chk0, chk1, chk2, chk3, chk4, chk5}
    Dim deli As Char = "|"c

    Dim decs = _Decimals.Split(deli)
    Dim idx As Integer = 0
    Dim cnter As Integer = 0

    ' Stops CheckedChanged from rewriting Decimals while the boxes are reset.
    m_blnBlockEvents = True
    For idx = 0 To 5
      chk(idx).Checked = False
    Next
    For idx = 0 To decs.Length - 1
      ' Each entry must parse as an integer from 0 to 5; for example, "0|2" checks chk0 and chk2.
      cnter = Integer.Parse(decs(idx), System.Globalization.CultureInfo.InvariantCulture)
      chk(cnter).Checked = True
    Next

    m_blnBlockEvents = False

  End Sub


  Private Sub CheckedChanged(sender As Object, e As System.EventArgs) Handles chk2.CheckedChanged, chk1.CheckedChanged,
                                                                              chk0.CheckedChanged, chk5.CheckedChanged, chk4.CheckedChanged, chk3.CheckedChanged

    If m_blnBlockEvents Then Exit Sub
    Dim chk As CheckBox() = {chk0, chk1, chk2, chk3, chk4, chk5}
    Dim idx As Integer = 0

    _Decimals = String.Empty
    For idx = 0 To chk.Length - 1
      If chk(idx).Checked = True Then
        ' Uses each box's Text rather than its index, so Setup reads the result back correctly
        ' only if each text matches its position.
        _Decimals = _Decimals & chk(idx).Text & "|"
      End If
    Next

    ' Drops the trailing pipe, so "1|3|" becomes "1|3"; with nothing checked, the result is "0".
    If _Decimals <> String.Empty Then
      _Decimals = _Decimals.Substring(0, _Decimals.Length - 1)
    Else
      _Decimals = CStr(0)
    End If

  End Sub

  Private Sub ButtonOk_Click(sender As Object, e As System.EventArgs) Handles ButtonOk.Click
    Me.EditorService.CloseDropDown()
  End Sub
End Class
End Namespace
