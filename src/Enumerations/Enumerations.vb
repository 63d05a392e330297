Namespace Enumerations

    ' Enum properties are saved in documents and option files as their numbers, so a member
    ' must keep its value once files have been written with it. Where a property carries a
    ' PropertyValueDisplayedAs list, the strings follow the declaration order of its enum.

#Region "Document"

    ''' <summary>
    ''' The kind of a document object. Section sets Section and Element sets Element.
    ''' </summary>
    Public Enum ObjectTypeEnumeration
        Section
        Element
    End Enum

    ''' <summary>
    ''' The kind of the active element. DesignElement is what GetActiveElementType returns when
    ''' no exercise set is active.
    ''' </summary>
    Public Enum ElementTypeEnumeration
        DesignElement
        ExerciseSet
    End Enum

    ''' <summary>
    ''' Section layouts. The member names are read as text: SectionType.ToString is the XML element
    ''' name of a section and, in lower case, the name of its template file, so they keep this
    ''' spelling.
    ''' </summary>
    Public Enum SectionTypeEnumeration
        OneColumn
        TwoColumn
        AutoColumn
    End Enum

    ''' <summary>
    ''' Where a pasted object goes relative to the selected one.
    ''' </summary>
    Public Enum PastePositionEnumeration
        PasteAfter
        PasteBefore
    End Enum

    ''' <summary>
    ''' The kind of a display item. Exercise items are the ones that can be selected and edited.
    ''' </summary>
    Public Enum ItemTypeEnumeration
        Exercise
        Image
        TextLine
        Instructions
        AnswerBank
        Line
        ReferenceList
        Text
    End Enum

    ''' <summary>
    ''' Exercise set layout: "Vertical", "Horizontal".
    ''' </summary>
    Public Enum OrientationEnumeration
        Vertical
        Horizontal
    End Enum

    ''' <summary>
    ''' Alignment of text lines and pictures inside their element.
    ''' </summary>
    Public Enum AlignmentEnumeration
        Left
        Center
        Right
    End Enum

    ''' <summary>
    ''' How a picture is sized in its frame. Normal keeps the aspect ratio; Stretch fills the frame
    ''' width.
    ''' </summary>
    Public Enum PictureSizeModeEnumeration
        Normal
        Stretch
    End Enum

    ''' <summary>
    ''' Format style of an exercise set. No style is named yet.
    ''' </summary>
    Public Enum FormatStyleEnumeration
        None
    End Enum

    ''' <summary>
    ''' Type of a general component. No component type is named yet.
    ''' </summary>
    Public Enum ComponentTypeEnumeration
        None
    End Enum

    ''' <summary>
    ''' Symbols drawn by XSymbol.
    ''' </summary>
    Public Enum SymbolsEnumeration
        Addition
    End Enum

    ''' <summary>
    ''' Holds enums that are reached through the GeneralEnumeration name.
    ''' </summary>
    Public Class GeneralEnumeration
        ''' <summary>
        ''' The bracket drawn for vertical division; the settings store 0 for the standard one.
        ''' </summary>
        Public Enum VerticalDivisionFormat
            Standard = 0
        End Enum
    End Class

#End Region

#Region "Numbering"

    ''' <summary>
    ''' What the exercise numbers count through.
    ''' </summary>
    Public Enum NumberingSystemEnumeration
        None
        Document
        ExerciseSet
        ExerciseSetLetterOnly
    End Enum

    ''' <summary>
    ''' The mark after an exercise number.
    ''' </summary>
    Public Enum NumberingStyle
        Period
        Parenthesis
        Circle
    End Enum

    ''' <summary>
    ''' "By Row", "By Column".
    ''' </summary>
    Public Enum NumberingDirectionEnumeration
        ByRow = 0
        ByColumn = 1
    End Enum

#End Region

#Region "Answer bank"

    ''' <summary>
    ''' "Auto", "1" to "10". The value is the number of columns; 0 lets the answer bank choose.
    ''' Saved files may hold a member name, which is read back with [Enum].Parse.
    ''' </summary>
    Public Enum AnswerBankColumnsEnumeration
        Auto = 0
        One = 1
        Two = 2
        Three = 3
        Four = 4
        Five = 5
        Six = 6
        Seven = 7
        Eight = 8
        Nine = 9
        Ten = 10
    End Enum

    ''' <summary>
    ''' "None", "Numeric", "Lowercase", "Uppercase". AnswerBankItem reads 0 no prefix, 1 number,
    ''' 2 lowercase letter, 3 uppercase letter. Saved files may hold a member name, which is read
    ''' back with [Enum].Parse.
    ''' </summary>
    Public Enum AnswerBankNumberingEnumeration
        None = 0
        Numeric = 1
        Lowercase = 2
        Uppercase = 3
    End Enum

#End Region

#Region "Property grid"

    ''' <summary>
    ''' Tags of property grid rows, telling what a change must redo. The tags are compared by
    ''' their names as text, so the names keep this spelling.
    ''' </summary>
    Public Enum PropertyTagEnumeration
        ExerciseSetGenerate
        ExerciseSetUpdate
        ExerciseSetUpdateSecondary
        DocumentRefresh
        ChangePage
        Category
    End Enum

    ''' <summary>
    ''' Property grid row ids. The ids follow the numbers used for rows throughout the program:
    ''' 4 and 5 are the up-down rows stepped by 1 and by 5, 7 to 10 the exercise set font buttons,
    ''' 12 to 14 the EditElement1 to 3 buttons and 15 an element's Font button. The document and
    ''' header/footer rows take ids above those.
    ''' </summary>
    Public Enum PropertyIdEnumeration
        MarginVertical = 4
        MarginHorizontal = 5
        ButtonEditInstructionsFont = 7
        ButtonEditNumberingFont = 8
        ButtonEditAppearanceFont = 9
        ButtonEditAnswerBankFont = 10
        ButtonEditElement1 = 12
        ButtonEditElement2 = 13
        ButtonEditElement3 = 14
        ButtonEditFont = 15
        HasBorder = 16
        LineWidth = 17
        LinePadding = 18
        DisplayWorkArea = 19
        HeaderFooter = 20
    End Enum

    ''' <summary>
    ''' Property grid row ids used by RectangularCoordinates: ExerciseSetN is id N (2 check box,
    ''' 3 radio buttons, 4 and 5 up-down, 12 the EditElement1 button).
    ''' </summary>
    Public Enum PropertyOrderEnumeration
        ExerciseSet2 = 2
        ExerciseSet3 = 3
        ExerciseSet4 = 4
        ExerciseSet5 = 5
        ExerciseSet12 = 12
    End Enum

    ''' <summary>
    ''' Property grid row ids used by MetricMeasure: 1 a plain value, 2 a check box, 3 radio
    ''' buttons, 12 the EditElement1 button; EditBox is the id of the other Decimals rows.
    ''' </summary>
    Public Enum PropDataType
        Int64 = 1
        [Boolean] = 2
        ListIndex = 3
        Strings = 12
        EditBox = 8001
    End Enum

    ''' <summary>
    ''' Property grid row ids used by PictorialAddition: 1 a plain value, 12 the EditElement1
    ''' button.
    ''' </summary>
    Public Enum CategoriesEnum
        ExerciseSetSpecific = 1
        ExerciseSetItems = 12
    End Enum

#End Region

#Region "Values and operations"

    ''' <summary>
    ''' "Normal", "Balanced".
    ''' </summary>
    Public Enum DistributionEnumeration
        Normal
        Balanced
    End Enum

    ''' <summary>
    ''' "Random", "Ascending", "Descending".
    ''' </summary>
    Public Enum OrderEnumeration
        Random
        Ascending
        Descending
    End Enum

    ''' <summary>
    ''' The operation of a values table.
    ''' </summary>
    Public Enum OperationsEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>
    ''' Operation codes of BasicOperationsExercise, where 0 is addition.
    ''' </summary>
    Public Enum Operation
        Addition = 0
    End Enum

    ''' <summary>
    ''' Operation codes of a circle drill, on the same numbers as ProblemOperation.
    ''' </summary>
    Public Enum MathOperationEnumeration
        Subtraction = 1
    End Enum

    ''' <summary>
    ''' Operation codes of a circle drill value set: addition 0, subtraction 1, multiplication 2,
    ''' division 3.
    ''' </summary>
    Public Enum ProblemOperation
        Addition = 0
        Subtraction = 1
        Multiplication = 2
        HorizontalDivision = 3
    End Enum

    ''' <summary>
    ''' Circle drill subtraction direction, on the numbers of
    ''' CircleDrillSubtraction.SubtractionDirectionEnumeration: Random (0) gives target minus
    ''' value and SmallerToBigger (1) gives value minus target.
    ''' </summary>
    Public Enum ProblemSubtractionDirection
        Random = 0
        SmallerToBigger = 1
    End Enum

#End Region

End Namespace
