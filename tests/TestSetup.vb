' Mono's Windows Forms is not safe for parallel test runs.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test starts as the program does, in the Evaluation edition that My/MyApplication.vb sets
''' at start.
''' </summary>
Public MustInherit Class ProgramTest
    Protected Sub New()
        MyGlobalVariables.Evaluation = True
    End Sub
End Class
