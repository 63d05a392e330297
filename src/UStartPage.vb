' Start-page tiles that adapt to the running edition and send each click to a workspace action, a
' dialog, the help file or a web page. On load, the first edition flag that is set decides which
' upgrade tiles show and what they say. The buy-now click repeats the same flag test to pick the
' store page or the account page.
Imports DevComponents.DotNetBar

Public Class UStartPage

    Private Sub UStartPage_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Select Case True runs only the first case whose flag is True, so if both Evaluation and
        ' Basic were set, only the Evaluation tiles would apply. With no flag set, the tiles keep
        ' their designer state.
        Select Case True
            Case MyGlobalVariables.Evaluation
                MetroTileItemLimited.Visible = True
                MetroTileItemBuyNow.Visible = True

            Case MyGlobalVariables.Facts
                MetroTileItemBuyNow.Text = "Upgrade to the Basic or Pro Edition"
                MetroTileItemBuyNow.Visible = True

            Case MyGlobalVariables.Basic
                MetroTileItemBuyNow.Text = "Upgrade to the Pro Edition"
                MetroTileItemBuyNow.Visible = True
        End Select

    End Sub

    Private Sub MetroTileItemNew_Click(sender As Object, e As EventArgs) Handles MetroTileItemNew.Click
        FormWorkspace.NewDocument()
    End Sub

    Private Sub MetroTileItemBuyNow_Click(sender As Object, e As EventArgs) Handles MetroTileItemBuyNow.Click

        ' Uses the same flag order as the load handler, so the page opened matches the tile text.
        ' With no edition flag set, the click opens nothing.
        Select Case True
            Case MyGlobalVariables.Evaluation
                Dim uri As New Uri("http://www.mathpublisher.example/store?utm_source=app&utm_medium=buy&utm_campaign=appmath5")
                Utilities.OpenInBrowser(uri)
            Case MyGlobalVariables.Facts, MyGlobalVariables.Basic
                Dim uri As New Uri("http://www.mathpublisher.example/customers/myaccount.aspx?utm_source=app&utm_medium=buy&utm_campaign=appmath5")
                Utilities.OpenInBrowser(uri)

        End Select

    End Sub

    Private Sub MetroTileItemUpdate_Click(sender As Object, e As EventArgs) Handles MetroTileItemUpdate.Click
        ' Using disposes the update form once its modal dialog closes.
        Using frm As New FormUpdate
            frm.ShowDialog()
        End Using

    End Sub

    Private Sub MetroTileItemSupport_Click(sender As Object, e As EventArgs) Handles MetroTileItemSupport.Click
        Dim uri As New Uri("http://support.mathpublisher.example")
        Utilities.OpenInBrowser(uri)

    End Sub

    Private Sub MetroTileItemTutorials_Click(sender As Object, e As EventArgs) Handles MetroTileItemTutorials.Click
        Dim uri As New Uri("http://www.mathpublisher.example/learning/math5?utm_source=app&utm_medium=tutorials&utm_campaign=appmath5")
        Utilities.OpenInBrowser(uri)

    End Sub

    Private Sub MetroTileItemHelp_Click(sender As Object, e As EventArgs) Handles MetroTileItemHelp.Click
        ' The path is built by plain concatenation onto StartupPath, so HelpFile must begin with
        ' its own path separator.
        Help.ShowHelp(Me, Application.StartupPath & FormWorkspace.HelpFile, HelpNavigator.TableOfContents)

    End Sub

    Private Sub MetroTileItemWebsite_Click(sender As Object, e As EventArgs) Handles MetroTileItemWebsite.Click
        Dim uri As New Uri("http://www.mathpublisher.example?utm_source=app&utm_medium=website&utm_campaign=appmath5")
        Utilities.OpenInBrowser(uri)

    End Sub

    Private Sub MetroTileItemOpen_Click(sender As Object, e As EventArgs) Handles MetroTileItemOpen.Click
        FormWorkspace.OpenDocumentDialog()

    End Sub
End Class
