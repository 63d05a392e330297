Imports System.ComponentModel
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Common
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing
Imports ZallaLor.MathResourceStudio5.Properties.Editors

Namespace Properties.Common

    ''' <summary>
    ''' Represents a border for an ExerciseSet.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class BorderProperties
        Implements ICloneable

#Region "Private Border Variables"
        ''' <summary>
        ''' _all is stored, not computed from the four sides. All returns this flag.
        ''' </summary>
        Dim _all As Boolean

        Dim _left As Boolean

        Dim _right As Boolean

        Dim _top As Boolean

        Dim _bottom As Boolean

        ''' <summary>
        ''' Border defaults are no sides shown, black, one hundredth of an inch wide and square
        ''' corners.
        ''' </summary>
        Dim _myColor As Color = Color.Black

        Dim _lineWidth As Integer = 1

        Dim _rounded As Boolean
#End Region

#Region "Public Border Methods"

        ''' <summary>
        ''' Every field is a value type (Boolean, Integer or the Color structure), so the memberwise
        ''' copy shares nothing with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Makes the visible or invisible on all four sides.
        ''' </summary>
        ''' <value>true or false.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property All() As Boolean
            Get
                Return _all
            End Get
            Set(ByVal value As Boolean)
                ' This writes the flag and all four sides, so All = False hides every side, not
                ' only the flag.
                _all = value
                _left = value
                _right = value
                _top = value
                _bottom = value
            End Set
        End Property

        ''' <summary>
        ''' Makes the left side visible or invisible for ExerciseSetItems affected by the change.
        ''' </summary>
        ''' <value>true or false.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property Left() As Boolean
            Get
                Return _left
            End Get
            Set(ByVal value As Boolean)
                _left = value
                ' Hiding the left side clears All. Setting it to True does not set All again, even
                ' when all four sides are then shown.
                If value = False Then _all = False
            End Set
        End Property

        ''' <summary>
        ''' Makes the right side visible or invisible for ExerciseSetItems affected by the change.
        ''' </summary>
        ''' <value>true or false.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property Right() As Boolean
            Get
                Return _right
            End Get
            Set(ByVal value As Boolean)
                _right = value
                ' Same rule as Left: hiding the right side clears All.
                If value = False Then _all = False
            End Set
        End Property

        ''' <summary>
        ''' Makes the top side visible or invisible for ExerciseSetItems affected by the change.
        ''' </summary>
        ''' <value>true or false.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property Top() As Boolean
            Get
                Return _top
            End Get
            Set(ByVal value As Boolean)
                _top = value
                If value = False Then _all = False
            End Set
        End Property

        ''' <summary>
        ''' Makes the bottom side visible or invisible for ExerciseSetItems affected by the change.
        ''' </summary>
        ''' <value>true or false.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property Bottom() As Boolean
            Get
                Return _bottom
            End Get
            Set(ByVal value As Boolean)
                _bottom = value
                If value = False Then _all = False
            End Set
        End Property

        ''' <summary>
        ''' Edited through EditorColor's modal dialog, which also paints a swatch of the color in
        ''' the grid.
        ''' </summary>
        <ForceEditor()> _
        <Browsable(True), Editor(GetType(EditorColor), GetType(Drawing.Design.UITypeEditor))> Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

        ''' <summary>
        ''' The width of the line used to make the border (in 100ths of an inch, (5 = 1/20th inch)).
        ''' </summary>
        ''' <value>An integer (0 to 10).</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 10)> _
        Public Property LineWidth() As Integer
            Get
                Return _lineWidth
            End Get
            Set(ByVal value As Integer)
                ' The 0 to 10 limit comes from the validator attribute used by the grid. This
                ' setter itself stores any integer.
                _lineWidth = value
            End Set
        End Property

        ''' <summary>
        ''' Whether the corners of the border are rounded.
        ''' </summary>
        ''' <value>A boolean.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValueDisplayedAs("", "")> _
        Public Property Rounded() As Boolean
            Get
                Return _rounded
            End Get
            Set(ByVal value As Boolean)
                _rounded = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the properties for the border into a specified category enumerator and with a specified subcategory label.
        ''' </summary>
        ''' <param name="propGrid">The SmartPropertyGrid to add the properties to.</param>
        ''' <param name="categoryEnum">The category that will contain the properties.</param>
        ''' <param name="subcategoryName">The subcategory name to use.</param>
        ''' <remarks></remarks>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            Dim borderRootEnum As PropertyEnumerator = Nothing
            Dim properties As PropertyEnumerator = Nothing
            ' Every row below hangs from this subcategory, which is placed under categoryEnum.
            borderRootEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            ' The arguments after the parent and id are the label shown, the target object and the
            ' name of the property on it. The name strings must match the property names in this
            ' class.
            properties = propGrid.AppendProperty(borderRootEnum, 2, "All", Me, "All", "")
            ' Boolean rows set both a checkbox feel for editing and a checkbox look for drawing.
            properties.Property.Feel = propGrid.GetRegisteredFeel("checkbox") ' Bool
            properties.Property.Value.Look = New PropertyCheckboxLook
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets border visibility for all sides of the element."

            properties = propGrid.AppendProperty(borderRootEnum, 2, "Left", Me, "Left", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("checkbox") ' Bool
            properties.Property.Value.Look = New PropertyCheckboxLook
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets border visibility for the left side of the element."

            properties = propGrid.AppendProperty(borderRootEnum, 2, "Right", Me, "Right", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("checkbox") ' Bool
            properties.Property.Value.Look = New PropertyCheckboxLook
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets border visibility for the right side of the element."

            properties = propGrid.AppendProperty(borderRootEnum, 2, "Top", Me, "Top", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("checkbox") ' Bool
            properties.Property.Value.Look = New PropertyCheckboxLook
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets border visibility for the top side of the element."

            properties = propGrid.AppendProperty(borderRootEnum, 2, "Bottom", Me, "Bottom", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("checkbox") ' Bool
            properties.Property.Value.Look = New PropertyCheckboxLook
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets border visibility for the bottom side of the element."

            ' The label "Color" is bound to MyColor. No feel is set here, so the row relies on the
            ' attributes on MyColor for its editor.
            properties = propGrid.AppendProperty(borderRootEnum, 1, "Color", Me, "MyColor", "")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "The color used to display the border. Press the ellipsis button to display the color selection dialog."

            ' The label "Width" is bound to LineWidth and uses an up-down feel.
            properties = propGrid.AppendProperty(borderRootEnum, 4, "Width", Me, "LineWidth", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editupdown") ' Int32
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            ' The range in this text repeats the validator's 0 to 10. Keep the two in step.
            properties.Property.Comment = "Determines the width of the border line. Valid values: 0 to 10."

            properties = propGrid.AppendProperty(borderRootEnum, 2, "Rounded", Me, "Rounded", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("checkbox") ' Bool
            properties.Property.Value.Look = New PropertyCheckboxLook
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Determines whether the corners of the border are rounded."

        End Sub
#End Region

#Region "Save and Read Methods"

        Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                ' The helper's return value is not used here. The writer passed in is returned as
                ' it is.
                XmlUtilities.WriteProperties(writer, Me, "Border")
            End If
            Return writer
        End Function
        Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' This reads the "Border" section that WriteProperties writes. Keep the name the
                ' same in both calls.
                XmlUtilities.ReadProperties(iterator, Me, "Border", "BorderProperties")
            End If
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents the padding inside the border of an ExerciseSet.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PaddingProperties
        Implements ICloneable


#Region "Private Padding Variables"

        ''' <summary>
        ''' Each side defaults to 5, a twentieth of an inch.
        ''' </summary>
        Dim _left As Integer = 5

        Dim _right As Integer = 5

        Dim _top As Integer = 5

        Dim _bottom As Integer = 5

#End Region

#Region "Public Padding Methods"


        ''' <summary>
        ''' All fields are Integer, so the copy is independent of the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' The width of the space between the left border and the edge of the text area in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm).
        ''' </summary>
        ''' <value>An integer (0 to 100).</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
        Public Property Left() As Integer
            Get
                Return _left
            End Get
            Set(ByVal value As Integer)
                ' The 0 to 100 range (100 = 1 inch) is enforced only by the grid validator. This
                ' setter and the other three store any integer.
                _left = value
            End Set
        End Property


        ''' <summary>
        ''' The width of the space between the right border and the edge of the text area in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm).
        ''' </summary>
        ''' <value>An integer (0 to 100).</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
        Public Property Right() As Integer
            Get
                Return _right
            End Get
            Set(ByVal value As Integer)
                _right = value
            End Set
        End Property

        ''' <summary>
        ''' The height of the space between the top border and the edge of the text area in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm).
        ''' </summary>
        ''' <value>An integer (0 to 100).</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
        Public Property Top() As Integer
            Get
                Return _top
            End Get
            Set(ByVal value As Integer)
                _top = value
            End Set
        End Property

        ''' <summary>
        ''' The height of the space between the bottom border and the edge of the text area in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm).
        ''' </summary>
        ''' <value>An integer (0 to 100).</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 100)> _
        Public Property Bottom() As Integer
            Get
                Return _bottom
            End Get
            Set(ByVal value As Integer)
                _bottom = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the properties for the padding into a specified category enumerator and with a specified subcategory label.
        ''' </summary>
        ''' <param name="propGrid">The SmartPropertyGrid to add the properties to.</param>
        ''' <param name="categoryEnum">The category that will contain the properties.</param>
        ''' <param name="subcategoryName">The subcategory name to use.</param>
        ''' <remarks></remarks>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, ByVal categoryEnum As PropertyEnumerator, ByVal subcategoryName As String)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            Dim paddingRootEnum As PropertyEnumerator = Nothing
            Dim properties As PropertyEnumerator = Nothing
            paddingRootEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)

            ' The label and the bound property name are both "Left". The bound name must match the
            ' property.
            properties = propGrid.AppendProperty(paddingRootEnum, 5, "Left", Me, "Left", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            ' The range in this text repeats the validator attribute. Keep them in step on all
            ' four rows.
            properties.Property.Comment = "Sets the amount of padding inside the left border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

            properties = propGrid.AppendProperty(paddingRootEnum, 5, "Right", Me, "Right", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets the amount of padding inside the right border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

            properties = propGrid.AppendProperty(paddingRootEnum, 5, "Top", Me, "Top", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets the amount of padding inside the top border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

            properties = propGrid.AppendProperty(paddingRootEnum, 5, "Bottom", Me, "Bottom", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets the amount of padding inside the bottom border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

        End Sub

#End Region

#Region "Save and Read Methods"

        Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                ' The helper's return value is not used. The writer passed in is returned.
                XmlUtilities.WriteProperties(writer, Me, "Padding")
            End If
            Return writer
        End Function
        Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Keep the "Padding" name the same as in WriteProperties.
                XmlUtilities.ReadProperties(iterator, Me, "Padding", "PaddingProperties")
            End If
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents options for displaying an ExerciseSet onscreen or in a printed geometric shape.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AppearanceProperties
        Implements ICloneable

#Region "Private Appearance Variables"

        ''' <summary>
        ''' Defaults are 1/4 inch row spacing, black text, a white background and red answers.
        ''' </summary>
        Dim _rowSpacing As Integer = 25

        ''' <summary>
        ''' Display text of MyFont, kept in step by the MyFont setter. The grid's Font row is bound
        ''' to this string.
        ''' </summary>
        Dim _editMyFont As String = String.Empty

        ''' <summary>
        ''' Starts as Nothing. The constructor assigns a font before the object is handed out.
        ''' </summary>
        Dim _myFont As Font


        Dim _myColor As Color = Color.Black

        Dim _myBackgroundColor As Color = Color.White

        Dim _myKeyColor As Color = Color.Red

        ''' <summary>
        ''' Each instance creates its own Padding and Border objects.
        ''' </summary>
        Dim _padding As New PaddingProperties

        Dim _border As New BorderProperties

#End Region

#Region "Public Appearance Methods"

        ''' <summary>
        ''' MemberwiseClone is shallow, so _padding and _border are cloned separately. The copy
        ''' still shares _myFont with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim newObj As AppearanceProperties = DirectCast(Me.MemberwiseClone, AppearanceProperties)
            If _padding IsNot Nothing Then newObj._padding = DirectCast(_padding.Clone, PaddingProperties)
            If _border IsNot Nothing Then newObj._border = DirectCast(_border.Clone, BorderProperties)
            Return newObj
        End Function

        ''' <summary>
        ''' The width of the space between rows of text in an ExerciseSetItem in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm).
        ''' </summary>
        ''' <value>An integer. Valid range is 0 to 300.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValidator(GetType(PropertyValidatorMinMax), 0, 300)> _
        Public Property RowSpacing() As Integer
            Get
                Return _rowSpacing
            End Get
            Set(ByVal value As Integer)
                _rowSpacing = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this string does not change MyFont. Only the MyFont setter writes both.
        ''' </summary>
        Public Property EditMyFont() As String
            Get
                Return _editMyFont
            End Get
            Set(ByVal value As String)
                _editMyFont = value
            End Set
        End Property

        ''' <summary>
        ''' The font used to display the text of the exercises.
        ''' </summary>
        ''' <value>A Windows Font</value>
        ''' <remarks>Maximum font size is 144 points.</remarks>
        <Browsable(True)> _
        Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal value As Font)
                _myFont = value
                If _myFont IsNot Nothing Then
                    ' The text has the form "Name, Size, Style": a 12-point regular font gives its
                    ' name followed by ", 12, Regular". Combined styles also use commas (", 12,
                    ' Bold, Italic"). Size is converted with the current culture, so 10.5 may read
                    ' "10,5".
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                Else
                    ' A Nothing font leaves an empty display string.
                    EditMyFont = String.Empty
                End If
            End Set
        End Property

        ''' <summary>
        ''' The color used to display the text of the exercises.
        ''' </summary>
        ''' <value>A Windows Color</value>
        ''' <remarks></remarks>
        <ForceEditor()> _
        <Browsable(True), Editor(GetType(EditorColor), GetType(Drawing.Design.UITypeEditor))> Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property


        ''' <summary>
        ''' The color used to display the answers (but not the exercises) when the ExerciseSet is shown as an Answer Key.
        ''' </summary>
        ''' <value>A Windows Color</value>
        ''' <remarks></remarks>
        <ForceEditor()> _
        <Browsable(True), Editor(GetType(EditorColor), GetType(Drawing.Design.UITypeEditor))> Public Property MyKeyColor() As Color
            Get
                Return _myKeyColor
            End Get
            Set(ByVal value As Color)
                _myKeyColor = value
            End Set
        End Property

        ''' <summary>
        ''' The color used to display the background of the ExerciseSet.
        ''' </summary>
        ''' <value>A Windows Color</value>
        ''' <remarks></remarks>
        <ForceEditor()> _
        <Browsable(True), Editor(GetType(EditorColor), GetType(Drawing.Design.UITypeEditor))> Public Property MyBackgroundColor() As Color
            Get
                Return _myBackgroundColor
            End Get
            Set(ByVal value As Color)
                _myBackgroundColor = value
            End Set
        End Property

        ''' <summary>
        ''' Defines the space between the text in the Exercise Set and the ExerciseSet's border.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Padding() As PaddingProperties
            Get
                Return _padding
            End Get
            Set(ByVal value As PaddingProperties)
                ' GetProperties, WriteProperties and ReadProperties call members of Padding, so it
                ' must not be Nothing when they run.
                _padding = value
            End Set
        End Property

        ''' <summary>
        ''' Defines whether the ExerciseSet has a border, and if so, which sides it appears on.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Border() As BorderProperties
            Get
                Return _border
            End Get
            Set(ByVal value As BorderProperties)
                ' GetProperties, WriteProperties and ReadProperties call members of Border, so it
                ' must not be Nothing when they run.
                _border = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the appearance options for the ExerciseSet into a Windows SmartPropertyGrid.
        ''' </summary>
        ''' <param name="propGrid">The SmartPropertyGrid to add the properties to.</param>
        ''' <remarks></remarks>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            ' The header row carries the Category tag, and the editable rows below carry
            ' DocumentRefresh.
            Dim rootEnum As PropertyEnumerator = propGrid.AppendRootCategory(1, "Exercise Set Display Options")
            rootEnum.Property.Tag = PropertyTagEnumeration.Category
            Dim properties As PropertyEnumerator = Nothing

            properties = propGrid.AppendProperty(rootEnum, 5, "Row Spacing", Me, "RowSpacing", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Sets the spacing between rows of exercises in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range: 0 to 300."

            ' The "Font" row is bound to the EditMyFont string through an edit-button feel, not to
            ' the Font itself.
            properties = propGrid.AppendProperty(rootEnum, 9, "Font", Me, "EditMyFont", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editbutton") ' Font
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "The font used to display the exercises. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            properties = propGrid.AppendProperty(rootEnum, 1, "Color", Me, "MyColor", "")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "The color used to display the exercises. Press the ellipsis button to display the color selection dialog."

            properties = propGrid.AppendProperty(rootEnum, 1, "Answer Key Color", Me, "MyKeyColor", "")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "The color used to display the answers. Press the ellipsis button to display the color selection dialog."

            properties = propGrid.AppendProperty(rootEnum, 1, "Background Color", Me, "MyBackgroundColor", "")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "The color used to display the background of the exercise set. Press the ellipsis button to display the color selection dialog."

            ' Border and Padding add their own subcategories under this root. Their rows are bound
            ' to the instances held at the time of this call.
            Border.GetProperties(propGrid, rootEnum, "Border")
            Padding.GetProperties(propGrid, rootEnum, "Border Padding")

        End Sub

#End Region

#Region "Setup and Destroy Methods"

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' This goes through the MyFont property rather than the field, so EditMyFont is filled
            ' from the start.
            MyFont = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End Sub

#End Region

#Region "Save and Read Methods"

        Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                ' The order is Appearance, then Border, then Padding. ReadProperties reads in the
                ' same order.
                XmlUtilities.WriteProperties(writer, Me, "Appearance")
                writer = Border.WriteProperties(writer)
                writer = Padding.WriteProperties(writer)
            End If
            Return writer
        End Function
        Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                XmlUtilities.ReadProperties(iterator, Me, "Appearance", "AppearanceProperties")
                ' Border and Padding read into their existing instances from the same iterator.
                Border.ReadProperties(iterator)
                Padding.ReadProperties(iterator)
            End If
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Represents a container for options related to the numbering used in an ExerciseSet.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NumberingProperties
        Implements ICloneable

#Region "Private Numbering Variables"

        ''' <summary>
        ''' Defaults are numbering by row, the period style and black text.
        ''' </summary>
        Dim _direction As NumberingDirectionEnumeration = NumberingDirectionEnumeration.ByRow

        Dim _style As NumberingStyle = NumberingStyle.Period

        Dim _editMyFont As String = String.Empty

        Dim _myFont As Font

        Dim _myColor As Color = Color.Black

#End Region

#Region "Public Numbering Methods"

        ''' <summary>
        ''' The copy is shallow, so the clone shares the same Font object as the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' The direction from which numbering will be displayed. Increment numbers by row or by column?
        ''' </summary>
        ''' <value>A NumberingDirectionEnumeration.</value>
        ''' <remarks></remarks>
        <Browsable(True), PropertyValueDisplayedAs("By Row", "By Column")> _
        Public Property Direction() As NumberingDirectionEnumeration
            Get
                Return _direction
            End Get
            Set(ByVal value As NumberingDirectionEnumeration)
                _direction = value
            End Set
        End Property

        ''' <summary>
        ''' The style used to display numbering on the current ExerciseSet.
        ''' </summary>
        ''' <value>A NumberingStyle.</value>
        ''' <remarks></remarks>
        <Browsable(True)> _
        Public Property Style() As NumberingStyle
            Get
                Return _style
            End Get
            Set(ByVal value As NumberingStyle)
                _style = value
            End Set
        End Property

        ''' <summary>
        ''' As in AppearanceProperties, setting this string does not change MyFont.
        ''' </summary>
        Public Property EditMyFont() As String
            Get
                Return _editMyFont
            End Get
            Set(ByVal value As String)
                _editMyFont = value
            End Set
        End Property

        ''' <summary>
        ''' The font used to display numbering text on the ExerciseSet.
        ''' </summary>
        ''' <value>A Windows Font.</value>
        ''' <remarks>Maximum font size is 144 points.</remarks>
        <Browsable(True)> _
        Public Property MyFont() As Font
            Get
                Return _myFont
            End Get
            Set(ByVal value As Font)
                _myFont = value
                If _myFont IsNot Nothing Then
                    ' Same "Name, Size, Style" text as AppearanceProperties.MyFont, with the same
                    ' comma and culture behaviour.
                    EditMyFont = _myFont.Name & ", " & _myFont.Size & ", " & _myFont.Style.ToString
                Else
                    EditMyFont = String.Empty
                End If
            End Set
        End Property

        ''' <summary>
        ''' The color used to display the numbering on the ExerciseSet.
        ''' </summary>
        ''' <value>A Windows Color.</value>
        ''' <remarks></remarks>
        <ForceEditor()> _
        <Browsable(True), Editor(GetType(EditorColor), GetType(Drawing.Design.UITypeEditor))> Public Property MyColor() As Color
            Get
                Return _myColor
            End Get
            Set(ByVal value As Color)
                _myColor = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the options for numbering the ExerciseSet into a specified category enumerator and with a specified subcategory label.
        ''' </summary>
        ''' <param name="propGrid">The SmartPropertyGrid to add the properties to.</param>
        ''' <remarks></remarks>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid)
            If propGrid Is Nothing Then
                Throw New ArgumentNullException("propGrid")
            End If
            Dim rootEnum As PropertyEnumerator = propGrid.AppendRootCategory(1, "Numbering Display Options")
            rootEnum.Property.Tag = PropertyTagEnumeration.Category

            Dim properties As PropertyEnumerator = Nothing

            ' Style has no row in this grid. Only Direction, Font and Color are listed.
            properties = propGrid.AppendProperty(rootEnum, 1, "Numbering Direction", Me, "Direction", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("list") ' Enum
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "Number by row or by column."

            ' The row is bound to the EditMyFont string, not to the Font.
            properties = propGrid.AppendProperty(rootEnum, 8, "Font", Me, "EditMyFont", "")
            properties.Property.Feel = propGrid.GetRegisteredFeel("editbutton") ' Font
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "The font used to display the numbering. Press the ellipsis button to display the font selection dialog. Maximum font size is 144 points."

            properties = propGrid.AppendProperty(rootEnum, 1, "Color", Me, "MyColor", "")
            properties.Property.Tag = PropertyTagEnumeration.DocumentRefresh ' PropertyTag
            properties.Property.Comment = "The color used to display the numbering text. Press the ellipsis button to display the color selection dialog."

        End Sub
#End Region

#Region "Setup and Destroy Methods"

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Uses the property so that EditMyFont is set as well.
            MyFont = FontUtilities.GetFullStyleSansSerifFont(12.0F)
        End Sub

#End Region

#Region "Save and Read Methods"

        Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
            If writer IsNot Nothing Then
                ' The helper's return value is not used. The writer passed in is returned.
                XmlUtilities.WriteProperties(writer, Me, "Numbering")
            End If
            Return writer
        End Function
        Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
            If iterator IsNot Nothing Then
                ' Keep the "Numbering" name the same as in WriteProperties.
                XmlUtilities.ReadProperties(iterator, Me, "Numbering", "NumberingProperties")
            End If
        End Sub

#End Region
    End Class

End Namespace
