Imports System.Globalization
Imports System.Reflection
Imports ZallaLor.MathResourceStudio5.Money
Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' The shopping set uses the templates its editor saves, and a template naming more items than
''' are active names items only.
''' </summary>
Public Class ShoppingTemplatesTests
    Inherits ProgramTest

    <Fact>
    Public Sub TemplatesSavedByTheEditor_AreUsedByANewShoppingSet()
        ' A new GUID in the name keeps each run's file apart from any file left by an earlier run;
        ' the Finally block deletes it.
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "shopping-templates-" & Guid.NewGuid().ToString("N") & ".xml")
        Dim templates As New TCollection(Of ShoppingProblemTemplate)
        ' One active template that solves for the total cost, and one inactive one. The inactive
        ' template must still be saved and loaded, but no exercise may use it.
        templates.Add(New ShoppingProblemTemplate With {.Text = "<nm> buys <si> and <si>. what is the total?", .Active = True, .SolveFor = ShoppingProblemTemplate.SolveForType.TotalCost})
        templates.Add(New ShoppingProblemTemplate With {.Text = "Never <si>.", .Active = False})
        Using editor As New ShoppingTemplateEditor(templates)
            ' SaveCollection is non-public, so it is called by reflection; its Boolean result must
            ' be True for the file to count as written. The editor is disposed before the set
            ' reads the file.
            Assert.True(CBool(GetType(ShoppingTemplateEditor).GetMethod("SaveCollection", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(editor, New Object() {path})))
        End Using

        ' The templates path is a shared application setting, so its old value is kept here and
        ' restored in Finally for the tests that follow.
        Dim oldPath As String = FormWorkspace.AppSettings.TemplatesShoppingFilePath
        Try
            ' As the editor's Save As and OK leave it.
            FormWorkspace.AppSettings.TemplatesShoppingFilePath = path
            ' Single throws unless exactly one list entry has this name. The set is then created
            ' by class name, as the program makes it.
            Dim setRef As SetReference = FormWorkspace.SetReferences.Items.Single(Function(r) r.ListName = "Shopping Problems")
            Dim exerciseSet As ShoppingProblems = CType(MyMath.Utilities.CreateInstance("ZallaLor.MathResourceStudio5." & setRef.ClassName), ShoppingProblems)
            ' Both templates come back in saved order, the inactive one included.
            Assert.Equal({"<nm> buys <si> and <si>. what is the total?", "Never <si>."}, exerciseSet.ProblemTemplates.Cast(Of ShoppingProblemTemplate).Select(Function(t) t.Text))

            ' With no problem kind selected, every exercise comes from the active template.
            For Each problem As ShoppingProblem In exerciseSet.Problems : problem.Active = False : Next
            ' With all problem kinds off, the loop below expects every one of the ten value sets
            ' to follow the single active template.
            exerciseSet.NumberOfExercises = 10
            exerciseSet.BlockMessages = True
            exerciseSet.ExerciseSetGenerate()

            Assert.Equal(10, exerciseSet.ValueSets.Count)
            For Each v As ShoppingProblemsValueSet In exerciseSet.ValueSets
                Assert.Equal(2, v.Items.Count)
                Dim items = v.Items.Cast(Of ShoppingItem).ToList()
                ' <nm> becomes the name and each <si> becomes an item string. The "what" after the
                ' full stop must come out capitalised: "what is the total?" becomes "What is the
                ' total?".
                Assert.Equal(v.ProblemName.Name & " buys " & items(0).ItemString & " and " & items(1).ItemString & ". What is the total?", v.ProblemText)
                ' The total is unit price times quantity, summed and shown as currency in the
                ' current culture. For example, 2 at 1.50 and 1 at 3.00 give 6.00.
                Assert.Equal(items.Sum(Function(i) i.UnitPrice * i.Quantity).ToString("C", CultureInfo.CurrentCulture), v.ProblemSolution)
            Next
        Finally
            FormWorkspace.AppSettings.TemplatesShoppingFilePath = oldPath
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub TheDefaultThreeItemTemplate_WithTwoActiveItems_NamesItemsOnly()
        Dim setRef As SetReference = FormWorkspace.SetReferences.Items.Single(Function(r) r.ListName = "Shopping Problems")
        Dim exerciseSet As ShoppingProblems = CType(MyMath.Utilities.CreateInstance("ZallaLor.MathResourceStudio5." & setRef.ClassName), ShoppingProblems)
        For Each problem As ShoppingProblem In exerciseSet.Problems : problem.Active = False : Next
        ' IndexOf gives each item's position in the list, so only the first two items stay active.
        For Each item As ShoppingItem In exerciseSet.ShoppingItems : item.Active = exerciseSet.ShoppingItems.IndexOf(item) < 2 : Next
        exerciseSet.BlockMessages = True
        exerciseSet.ExerciseSetGenerate()

        ' Without this check, an empty ValueSets would let the loop below pass without testing
        ' anything.
        Assert.NotEmpty(exerciseSet.ValueSets)
        For Each v As ShoppingProblemsValueSet In exerciseSet.ValueSets
            Dim items = v.Items.Cast(Of ShoppingItem).ToList()
            ' Each value set must still hold three items, though only two are active. The expected
            ' text is the item strings alone, joined with a serial comma before "and".
            Assert.Equal("What is the total cost of " & items(0).ItemString & ", " & items(1).ItemString & ", and " & items(2).ItemString & "?", v.ProblemText)
            Assert.Equal(items.Sum(Function(i) i.UnitPrice * i.Quantity).ToString("C", CultureInfo.CurrentCulture), v.ProblemSolution)
        Next
    End Sub

End Class
