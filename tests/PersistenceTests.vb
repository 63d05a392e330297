Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports ZallaLor.MathResourceStudio5.DocData
Imports ZallaLor.MathResourceStudio5.WordProblems

''' <summary>
''' Documents and data files read back what was written: a document holding every
''' worksheet type, saved and reopened as the workspace does it, and an editor's data file read by
''' its worksheet.
''' </summary>
Public Class PersistenceTests
    Inherits ProgramTest

    Private Const AnyAccess As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

#Region "Helpers"

    ''' <summary>Calls a Friend or Private member (of a type, when target is a Type).</summary>
    Private Shared Function CallHidden(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim t As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Return t.GetMethod(name, AnyAccess).Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    Private Shared Function ProgramType(ByVal name As String) As Type
        Return GetType(UDocument).Assembly.GetType("ZallaLor.MathResourceStudio5." & name)
    End Function

    ''' <summary>
    ''' A document set up as FormWorkspace.NewDocument does. Without an installed printer
    ''' SetPrinterAndPageSettings throws; the remaining steps then run here in their order.
    ''' </summary>
    Private Shared Function NewDocument() As UDocument
        Dim doc As New UDocument()
        doc.FormSetup()
        Try
            CallHidden(doc, "SetupNewDocument")
        Catch ex As TargetInvocationException When TypeOf ex.InnerException Is Drawing.Printing.InvalidPrinterException
            doc.DocumentPages.ConstructHeader(doc.DocumentData.Properties.Header)
            doc.DocumentPages.ConstructFooter(doc.DocumentData.Properties.Footer)
            doc.DocumentPages.AddNewPage()
            CallHidden(doc, "DrawPage", 0)
            doc.UndoRedo.SetCurrent(doc.DocumentData)
        End Try
        Return doc
    End Function

    ''' <summary>
    ''' Opens a file as FormWorkspace.OpenDocument does. Without a printer SetupAfterOpenFromFile
    ''' throws before its element loop; that loop and the build then run here.
    ''' </summary>
    Private Shared Function OpenDocument(ByVal path As String) As UDocument
        Dim doc As New UDocument()
        doc.FormSetup()
        Assert.True(doc.Open(path, False))
        doc.OpeningSavedDocument = True
        Try
            CallHidden(doc, "SetupAfterOpenFromFile")
        Catch ex As TargetInvocationException When TypeOf ex.InnerException Is Drawing.Printing.InvalidPrinterException
            For Each element As Element In Elements(doc)
                element.Key = CStr(CallHidden(doc, "GetElementKey", element.Name))
                element.SetupAfterOpen(doc.DocumentPages.PageInsideWidth)
            Next
            doc.RefreshAllElementsAndBuild()
        End Try
        doc.OpeningSavedDocument = False
        Return doc
    End Function

    ''' <summary>Writes the document through UDocument.SaveDocument, the path Save and Save As share.</summary>
    Private Shared Sub SaveDocument(ByVal doc As UDocument, ByVal path As String)
        Using fs As FileStream = File.Create(path)
            Assert.True(CBool(CallHidden(doc, "SaveDocument", fs)))
        End Using
    End Sub

    Private Shared Function Elements(ByVal doc As UDocument) As List(Of Element)
        Return doc.DocumentData.Sections.Cast(Of Section).SelectMany(Function(s) s.DataElements.Cast(Of Element)).ToList()
    End Function

    ''' <summary>
    ''' What a reader can see of an element: its saved form (pictures left out: re-encoding them
    ''' may move a colour by a unit, which the page comparison allows), its exercises with their
    ''' answers, and its answer bank.
    ''' </summary>
    Friend Shared Function Describe(ByVal element As Element) As String
        Dim text As New StringWriter()
        Dim writer As New XmlTextWriter(text)
        writer.WriteStartElement("X", "http://www.zallalor.com")
        element.WriteElement(writer)
        writer.WriteEndElement()
        writer.Flush()
        Dim result As New List(Of String) From {Regex.Replace(text.ToString(), "image=""[^""]*""", "image")}
        For Each item As Items.Item In element.Items
            Dim exercise As Items.Exercise = TryCast(item, Items.Exercise)
            result.Add(item.GetType().Name & If(exercise Is Nothing, "", " = " & exercise.AcquireFormattedSolution()))
        Next
        Dim exerciseSet As ExerciseSet = TryCast(element, ExerciseSet)
        If exerciseSet IsNot Nothing AndAlso exerciseSet.HasAnswerBank Then
            For Each bankItem As Items.AnswerBankItem In exerciseSet.AnswerBank.Items
                result.Add("bank " & bankItem.ExerciseIndex & ": " & bankItem.FormattedValue)
            Next
        End If
        ' Each line names its class, so a failure shows which worksheet changed.
        Return String.Join(vbLf, result.Select(Function(line) element.GetType().Name & ": " & line))
    End Function

    ''' <summary>The answer key page drawn at zoom 1 as ARGB pixels.</summary>
    Private Shared Function Render(ByVal pg As Page) As Integer()
        Using bmp As New Bitmap(pg.Width, pg.Height, PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                pg.Draw(g, 0, 0, 1.0F, True, False)
            End Using
            Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            Dim pixels(bmp.Width * bmp.Height - 1) As Integer
            Marshal.Copy(data.Scan0, pixels, 0, pixels.Length)
            bmp.UnlockBits(data)
            Return pixels
        End Using
    End Function

    ''' <summary>Pixels that differ by more than 2 in a channel (a re-encoded picture may move one by 1 or 2).</summary>
    Private Shared Function CountChanged(ByVal a As Integer(), ByVal b As Integer()) As Integer
        Dim changed As Integer
        For i As Integer = 0 To a.Length - 1
            For shift As Integer = 0 To 24 Step 8
                If Math.Abs(((a(i) >> shift) And 255) - ((b(i) >> shift) And 255)) > 2 Then
                    changed += 1
                    Exit For
                End If
            Next
        Next
        Return changed
    End Function

#End Region

    ''' <summary>
    ''' A document with one set of each of the 106 types and the six design elements,
    ''' saved and reopened, shows the same elements, exercises, answers, answer banks and pages.
    ''' </summary>
    <Fact>
    Public Sub EveryWorksheetTypeSurvivesSaveAndReopen()
        ' The word problems spell small numbers with the active number words, which
        ' AppSettings.ReadProperties fills at start-up.
        CallHidden(ProgramType("StringUtilities"), "ProcessCurrentlyActiveNumberWordSet")
        Dim doc As UDocument = NewDocument()
        Dim setReferences As Object = GetType(FormWorkspace).GetProperty("SetReferences", AnyAccess).GetValue(Nothing)
        Dim classNames As New List(Of String)
        For Each reference As Object In CType(setReferences.GetType().GetProperty("Items", AnyAccess).GetValue(setReferences), IEnumerable)
            Dim className As String = CStr(reference.GetType().GetProperty("ClassName", AnyAccess).GetValue(reference))
            ' Without its images folder beside the program, Counting Money asks through two
            ' warnings (MessageBox) before falling back to its built-in coins.
            If className = "Money.CountingMoney" AndAlso Not Directory.Exists(Path.Combine(Application.StartupPath, "images", "money", "USD")) Then Continue For
            doc.AddSetElement(CStr(reference.GetType().GetProperty("ListName", AnyAccess).GetValue(reference)), True)
            classNames.Add(className)
        Next
        For Each designName As String In {"Horizontal Line", "Text Block", "Title", "Vertical Space", "Number Line", "Fraction Line"}
            CallHidden(doc, "AddDesignElement", designName)
        Next

        ' Each type added one set of its own class, with exercises.
        Dim sets As List(Of Element) = Elements(doc).Take(classNames.Count).ToList()
        Assert.Equal(classNames, sets.Select(Function(s) s.GetType().FullName.Substring("ZallaLor.MathResourceStudio5.".Length)))
        Assert.All(sets, Sub(s) Assert.NotEmpty(s.Items))
        Assert.Equal(classNames.Count + 6, Elements(doc).Count)

        Dim before As List(Of String) = Elements(doc).Select(AddressOf Describe).ToList()
        Dim pagesBefore As List(Of Integer()) = doc.DocumentPages.Pages.Cast(Of Page).Select(AddressOf Render).ToList()
        Dim file As String = Path.Combine(Path.GetTempPath(), "persistence-" & Guid.NewGuid().ToString("N") & ".mrd")
        Try
            SaveDocument(doc, file)
            Dim reopened As UDocument = OpenDocument(file)

            Dim after As List(Of String) = Elements(reopened).Select(AddressOf Describe).ToList()
            Assert.Equal(before.Count, after.Count)
            For i As Integer = 0 To before.Count - 1
                Assert.Equal(before(i), after(i))
            Next
            Dim pagesAfter As List(Of Integer()) = reopened.DocumentPages.Pages.Cast(Of Page).Select(AddressOf Render).ToList()
            Assert.Equal(pagesBefore.Count, pagesAfter.Count)
            For i As Integer = 0 To pagesBefore.Count - 1
                Assert.True(CountChanged(pagesBefore(i), pagesAfter(i)) = 0, "page " & (i + 1) & " is drawn differently after reopening")
            Next
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' The word-problem objects editor's saved file, once it is the objects file in the
    ''' settings, is what a new addition word-problem set draws its objects from.
    ''' </summary>
    <Fact>
    Public Sub WordProblemObjectsSavedByTheEditorAreUsedByTheWorksheet()
        CallHidden(ProgramType("StringUtilities"), "ProcessCurrentlyActiveNumberWordSet")
        Dim zebra As New ProblemObject With {.Singular = "zebra", .Plural = "zebras"}
        Dim file As String = Path.Combine(Path.GetTempPath(), "objects-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim settings As MyApplicationSettings = FormWorkspace.AppSettings
        Dim oldPath As String = settings.ProblemObjectsFilePath
        Try
            Using editor As New ProblemObjectsEditor(New MyCollections.TCollection(Of ProblemObject) From {zebra})
                ' The write behind Save and Save As, without their file dialog.
                Assert.True(CBool(CallHidden(editor, "SaveCollection", file)))
            End Using
            settings.ProblemObjectsFilePath = file

            Dim doc As UDocument = NewDocument()
            doc.AddSetElement("Word Problems - Addition", True)

            Dim problems As ProblemsAddition = Assert.IsType(Of ProblemsAddition)(Elements(doc).Single())
            Assert.Equal({"zebra"}, problems.ProblemObjects.Cast(Of ProblemObject).Select(Function(o) o.Singular))
            Assert.NotEmpty(problems.ValueSets)
            Assert.All(problems.ValueSets.Cast(Of ProblemsAdditionValueSet), Sub(v) Assert.Equal("zebra", v.SingularObject))
            Assert.Contains(problems.ValueSets.Cast(Of ProblemsAdditionValueSet), Function(v) v.ProblemText.Contains("zebra"))
        Finally
            settings.ProblemObjectsFilePath = oldPath
            IO.File.Delete(file)
        End Try
    End Sub

End Class
