Public Class FormAbout

    Private Sub FSplash_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        LabelApplicationName.Font = FontUtilities.GetSafeFont("Segoe UI", 20, FontStyle.Regular)
        LabelVersion.Font = FontUtilities.GetSafeFont("Segoe UI", 11, FontStyle.Regular)
        LabelCopyright.Font = FontUtilities.GetSafeFont("Segoe UI", 8.25, FontStyle.Regular)
        LabelCopyright.ForeColor = System.Drawing.Color.Gray

        ' Select Case True takes the first flag that is True. If Evaluation and Professional are
        ' both set, the title says Evaluation, and with no flag set Case Else also falls back to
        ' Evaluation.
        Select Case True
            Case MyGlobalVariables.Evaluation
                LabelApplicationName.Text = My.Application.Info.ProductName + ControlChars.CrLf + " Evaluation"

            Case MyGlobalVariables.Professional
                LabelApplicationName.Text = My.Application.Info.ProductName + ControlChars.CrLf + " Professional"

            Case MyGlobalVariables.Basic
                LabelApplicationName.Text = My.Application.Info.ProductName + ControlChars.CrLf + " Basic"

            Case MyGlobalVariables.Facts
                LabelApplicationName.Text = My.Application.Info.ProductName + ControlChars.CrLf + " Facts"

            Case Else
                LabelApplicationName.Text = My.Application.Info.ProductName + ControlChars.CrLf + " Evaluation"

        End Select

        LabelVersion.Text = System.String.Format(System.Globalization.CultureInfo.CurrentCulture, "Version {0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        LabelCopyright.Text = My.Application.Info.Copyright

    End Sub
End Class
