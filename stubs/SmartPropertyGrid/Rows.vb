' A small stand-in for the VisualHint SmartPropertyGrid library, written from this program's
' callers. This file holds the rows of the grid: enumerators, properties, values, feels, looks,
' validators and the attributes read from the bound properties.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization

Namespace VisualHint.SmartPropertyGrid

    ''' <summary>
    ''' A position in one list of sibling rows. The position just past the last sibling is the
    ''' RightBound; there Property is Nothing.
    ''' </summary>
    Public Class PropertyEnumerator
        Friend ReadOnly Siblings As List(Of [Property])
        Friend Index As Integer

        Friend Sub New(ByVal siblings As List(Of [Property]), ByVal index As Integer)
            Me.Siblings = siblings
            Me.Index = index
        End Sub

        Public ReadOnly Property [Property] As [Property]
            Get
                If Index >= 0 AndAlso Index < Siblings.Count Then Return Siblings(Index)
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property RightBound As PropertyEnumerator
            Get
                Return New PropertyEnumerator(Siblings, Siblings.Count)
            End Get
        End Property

        ''' <summary>
        ''' Moves to the next sibling. Returns False once the RightBound is reached.
        ''' </summary>
        Public Function MoveNext() As Boolean
            If Index < Siblings.Count Then Index += 1
            Return Index < Siblings.Count
        End Function

        ''' <summary>
        ''' An enumerator on the first child of the current row (its RightBound when it has none).
        ''' </summary>
        Public ReadOnly Property Children As PropertyEnumerator
            Get
                Dim p As [Property] = [Property]
                If p Is Nothing Then Return New PropertyEnumerator(New List(Of [Property]), 0)
                Return New PropertyEnumerator(p.Children, 0)
            End Get
        End Property

        ''' <summary>
        ''' A separate enumerator at the same position, so moving it leaves this one in place.
        ''' </summary>
        Public Function GetSiblingEnumerator() As PropertyEnumerator
            Return New PropertyEnumerator(Siblings, Index)
        End Function

        Public Shared Operator =(ByVal a As PropertyEnumerator, ByVal b As PropertyEnumerator) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.Siblings Is b.Siblings AndAlso a.Index = b.Index
        End Operator

        Public Shared Operator <>(ByVal a As PropertyEnumerator, ByVal b As PropertyEnumerator) As Boolean
            Return Not (a = b)
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return Me = TryCast(obj, PropertyEnumerator)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Siblings.GetHashCode() Xor Index
        End Function
    End Class

    ''' <summary>
    ''' One row of the grid: a category or a property bound by name to a member of an object.
    ''' </summary>
    Public Class [Property]
        Friend ReadOnly Children As New List(Of [Property])
        Friend Parent As [Property]
        Friend Grid As PropertyGrid
        Friend IsCategory As Boolean
        Friend Enabled As Boolean = True
        Friend IsExpanded As Boolean = True
        Private ReadOnly _id As Integer
        Private ReadOnly _displayName As String
        Private ReadOnly _value As PropertyValue

        Friend Sub New(ByVal id As Integer, ByVal displayName As String, ByVal container As Object, ByVal memberName As String)
            _id = id
            _displayName = displayName
            _value = New PropertyValue(Me, container, memberName)
        End Sub

        Public ReadOnly Property Value As PropertyValue
            Get
                Return _value
            End Get
        End Property

        Public ReadOnly Property Id As Integer
            Get
                Return _id
            End Get
        End Property

        ''' <summary>Text shown in the comments area while the row is selected.</summary>
        Public Property Comment As String = ""
        Public Property Tag As Object
        Public Property Feel As PropertyFeel
        ''' <summary>The row is this many lines high.</summary>
        Public Property HeightMultiplier As Integer = 1
        ''' <summary>Index of the picture in the grid's ImageList drawn before the label; -1 for none.</summary>
        Public Property ImageIndex As Integer = -1

        Public ReadOnly Property DisplayName As String
            Get
                Return _displayName
            End Get
        End Property

        Public ReadOnly Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
        End Property

        ''' <summary>True when this row and all its parents are enabled.</summary>
        Friend ReadOnly Property EnabledInTree As Boolean
            Get
                Dim p As [Property] = Me
                While p IsNot Nothing
                    If Not p.Enabled Then Return False
                    p = p.Parent
                End While
                Return True
            End Get
        End Property

        Friend ReadOnly Property Level As Integer
            Get
                Dim n As Integer = 0
                Dim p As [Property] = Parent
                While p IsNot Nothing
                    n += 1
                    p = p.Parent
                End While
                Return n
            End Get
        End Property

        Friend Function FeelIs(ByVal name As String) As Boolean
            Return Feel IsNot Nothing AndAlso Feel.Name = name
        End Function
    End Class

    ''' <summary>
    ''' The value side of a row: reads and writes the bound member through its PropertyDescriptor,
    ''' so the member's TypeConverter, Editor and other attributes apply.
    ''' </summary>
    Public Class PropertyValue
        Friend ReadOnly Owner As [Property]
        Friend ReadOnly Container As Object
        Friend ReadOnly Descriptor As PropertyDescriptor
        Private _validator As PropertyValidatorBase

        Friend Sub New(ByVal owner As [Property], ByVal container As Object, ByVal memberName As String)
            Me.Owner = owner
            Me.Container = container
            If container IsNot Nothing AndAlso memberName IsNot Nothing Then
                Descriptor = TypeDescriptor.GetProperties(container).Item(memberName)
            End If
        End Sub

        Public Property Look As PropertyLook
        ''' <summary>Colour of the value text; Color.Empty uses the grid's colour.</summary>
        Public Property ForeColor As Color = Color.Empty

        ''' <summary>
        ''' The validator set here, otherwise the one named by a PropertyValidator attribute on the
        ''' bound member.
        ''' </summary>
        Public Property Validator As PropertyValidatorBase
            Get
                If _validator Is Nothing AndAlso Descriptor IsNot Nothing Then
                    Dim a As PropertyValidatorAttribute = CType(Descriptor.Attributes(GetType(PropertyValidatorAttribute)), PropertyValidatorAttribute)
                    If a IsNot Nothing Then _validator = a.CreateValidator()
                End If
                Return _validator
            End Get
            Set(ByVal value As PropertyValidatorBase)
                _validator = value
            End Set
        End Property

        Public Function GetValue() As Object
            If Descriptor Is Nothing Then Return Nothing
            Return Descriptor.GetValue(Container)
        End Function

        ''' <summary>
        ''' The strings shown for the possible values: those of a PropertyValueDisplayedAs attribute,
        ''' else the enum names, False/True, or the converter's standard values.
        ''' </summary>
        Public Function GetDisplayedValues() As String()
            Dim options As List(Of KeyValuePair(Of String, Object)) = GetOptions()
            Dim result(options.Count - 1) As String
            For i As Integer = 0 To options.Count - 1
                result(i) = options(i).Key
            Next
            Return result
        End Function

        Friend ReadOnly Property ValueType As Type
            Get
                If Descriptor Is Nothing Then Return GetType(Object)
                Return Descriptor.PropertyType
            End Get
        End Property

        Friend ReadOnly Property Context As RowContext
            Get
                Return New RowContext(Me)
            End Get
        End Property

        ''' <summary>An enum shown with one checkbox per value combines its values as flags.</summary>
        Friend ReadOnly Property IsFlags As Boolean
            Get
                Return ValueType.IsEnum AndAlso (ValueType.IsDefined(GetType(FlagsAttribute), False) OrElse TypeOf Look Is PropertyCheckboxLook OrElse Owner.FeelIs("checkbox"))
            End Get
        End Property

        Friend ReadOnly Property IsCheckbox As Boolean
            Get
                Return TypeOf Look Is PropertyCheckboxLook OrElse Owner.FeelIs("checkbox")
            End Get
        End Property

        Friend ReadOnly Property IsRadio As Boolean
            Get
                Return TypeOf Look Is PropertyRadioButtonLook OrElse Owner.FeelIs("radiobutton")
            End Get
        End Property

        Friend Function GetEditor() As System.Drawing.Design.UITypeEditor
            If Descriptor Is Nothing Then Return Nothing
            Return TryCast(Descriptor.GetEditor(GetType(System.Drawing.Design.UITypeEditor)), System.Drawing.Design.UITypeEditor)
        End Function

        ''' <summary>
        ''' The possible values with their display strings, in the enum's declaration order.
        ''' </summary>
        Friend Function GetOptions() As List(Of KeyValuePair(Of String, Object))
            Dim result As New List(Of KeyValuePair(Of String, Object))
            If Descriptor Is Nothing Then Return result
            Dim shown As String() = Nothing
            Dim a As PropertyValueDisplayedAsAttribute = CType(Descriptor.Attributes(GetType(PropertyValueDisplayedAsAttribute)), PropertyValueDisplayedAsAttribute)
            If a IsNot Nothing Then shown = a.DisplayedValues
            Dim t As Type = ValueType
            If t Is GetType(Boolean) Then
                result.Add(New KeyValuePair(Of String, Object)(If(shown IsNot Nothing AndAlso shown.Length > 0, shown(0), "False"), False))
                result.Add(New KeyValuePair(Of String, Object)(If(shown IsNot Nothing AndAlso shown.Length > 1, shown(1), "True"), True))
            ElseIf t.IsEnum Then
                Dim fields As New List(Of Reflection.FieldInfo)(t.GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static))
                ' A zero "none" member of a flags enum gets no checkbox of its own when the
                ' display strings leave it out.
                If IsFlags AndAlso shown IsNot Nothing AndAlso fields.Count > shown.Length Then
                    fields.RemoveAll(Function(f) Convert.ToInt64(f.GetValue(Nothing)) = 0)
                End If
                For i As Integer = 0 To fields.Count - 1
                    Dim text As String = fields(i).Name
                    If shown IsNot Nothing AndAlso i < shown.Length Then text = shown(i)
                    result.Add(New KeyValuePair(Of String, Object)(text, fields(i).GetValue(Nothing)))
                Next
            ElseIf shown IsNot Nothing Then
                For Each s As String In shown
                    result.Add(New KeyValuePair(Of String, Object)(s, ConvertFromString(s)))
                Next
            Else
                Dim ctx As RowContext = Context
                Dim conv As TypeConverter = Descriptor.Converter
                If conv IsNot Nothing AndAlso conv.GetStandardValuesSupported(ctx) Then
                    Dim values As ICollection = conv.GetStandardValues(ctx)
                    If values IsNot Nothing Then
                        For Each v As Object In values
                            result.Add(New KeyValuePair(Of String, Object)(conv.ConvertToString(ctx, CultureInfo.CurrentCulture, v), v))
                        Next
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>True when only the listed values may be chosen.</summary>
        Friend Function OptionsExclusive() As Boolean
            If Descriptor Is Nothing Then Return True
            If ValueType Is GetType(Boolean) OrElse ValueType.IsEnum Then Return True
            If Descriptor.Attributes(GetType(PropertyValueDisplayedAsAttribute)) IsNot Nothing Then Return True
            Dim conv As TypeConverter = Descriptor.Converter
            Return conv IsNot Nothing AndAlso conv.GetStandardValuesExclusive(Context)
        End Function

        ''' <summary>The text shown for a value.</summary>
        Friend Function ToDisplayString(ByVal value As Object) As String
            If Descriptor Is Nothing Then Return ""
            Dim t As Type = ValueType
            If t Is GetType(Boolean) OrElse t.IsEnum OrElse Descriptor.Attributes(GetType(PropertyValueDisplayedAsAttribute)) IsNot Nothing Then
                Dim options As List(Of KeyValuePair(Of String, Object)) = GetOptions()
                If IsFlags Then
                    Dim bits As Long = Convert.ToInt64(value)
                    Dim parts As New List(Of String)
                    For Each o As KeyValuePair(Of String, Object) In options
                        Dim bit As Long = Convert.ToInt64(o.Value)
                        If bit <> 0 AndAlso (bits And bit) = bit Then parts.Add(o.Key)
                    Next
                    Return String.Join(", ", parts.ToArray())
                End If
                For Each o As KeyValuePair(Of String, Object) In options
                    If Object.Equals(o.Value, value) Then Return o.Key
                Next
            End If
            Try
                Dim conv As TypeConverter = Descriptor.Converter
                If conv IsNot Nothing Then Return conv.ConvertToString(Context, CultureInfo.CurrentCulture, value)
            Catch ex As Exception
            End Try
            If value Is Nothing Then Return ""
            Return value.ToString()
        End Function

        ''' <summary>Converts typed text to the member's type; throws when it cannot.</summary>
        Friend Function ConvertFromString(ByVal text As String) As Object
            Dim t As Type = ValueType
            If t Is GetType(String) OrElse t Is GetType(Object) Then Return text
            Dim conv As TypeConverter = Descriptor.Converter
            If conv IsNot Nothing AndAlso conv.CanConvertFrom(Context, GetType(String)) Then
                Return conv.ConvertFromString(Context, CultureInfo.CurrentCulture, text)
            End If
            Return Convert.ChangeType(text, t, CultureInfo.CurrentCulture)
        End Function
    End Class

    ''' <summary>
    ''' The context handed to converters and editors of a row. It also serves the grid's
    ''' IWindowsFormsEditorService.
    ''' </summary>
    Friend Class RowContext
        Implements ITypeDescriptorContext

        Private ReadOnly _value As PropertyValue

        Friend Sub New(ByVal value As PropertyValue)
            _value = value
        End Sub

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return _value.Container
            End Get
        End Property

        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return _value.Descriptor
            End Get
        End Property

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType Is GetType(System.Windows.Forms.Design.IWindowsFormsEditorService) OrElse serviceType Is GetType(ITypeDescriptorContext) Then
                If serviceType Is GetType(ITypeDescriptorContext) Then Return Me
                If _value.Owner.Grid IsNot Nothing Then Return _value.Owner.Grid.EditorService
            End If
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' How a row is edited; obtained by name from PropertyGrid.GetRegisteredFeel.
    ''' </summary>
    Public Class PropertyFeel
        Friend ReadOnly Name As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>How a row's value is drawn.</summary>
    Public Class PropertyLook
    End Class

    ''' <summary>Draws the value as check boxes: one for a Boolean, one per value of a flags enum.</summary>
    Public Class PropertyCheckboxLook
        Inherits PropertyLook
    End Class

    ''' <summary>Draws the value as one radio button per possible value, each on its own line.</summary>
    Public Class PropertyRadioButtonLook
        Inherits PropertyLook
    End Class

    ''' <summary>Decides whether a new value may be written into the bound member.</summary>
    Public MustInherit Class PropertyValidatorBase
        Friend MustOverride Function Check(ByVal value As Object) As Boolean
    End Class

    ''' <summary>Accepts values from min to max inclusive.</summary>
    Public Class PropertyValidatorMinMax
        Inherits PropertyValidatorBase

        Private ReadOnly _min As IComparable
        Private ReadOnly _max As IComparable

        Public Sub New(ByVal min As IComparable, ByVal max As IComparable)
            _min = min
            _max = max
        End Sub

        Friend Overrides Function Check(ByVal value As Object) As Boolean
            If value Is Nothing Then Return False
            Return Compare(_min, value) <= 0 AndAlso Compare(_max, value) >= 0
        End Function

        Private Shared Function Compare(ByVal bound As IComparable, ByVal value As Object) As Integer
            If IsNumeric(bound) AndAlso IsNumeric(value) Then
                Return Decimal.Compare(Convert.ToDecimal(bound), Convert.ToDecimal(value))
            End If
            Return bound.CompareTo(Convert.ChangeType(value, bound.GetType(), CultureInfo.CurrentCulture))
        End Function

        Private Shared Function IsNumeric(ByVal o As Object) As Boolean
            Select Case Type.GetTypeCode(o.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
            End Select
            Return False
        End Function
    End Class

    ''' <summary>
    ''' Display strings of the member's values: enum values in declaration order, or False then
    ''' True, or the allowed strings of a String member.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class PropertyValueDisplayedAsAttribute
        Inherits Attribute

        Friend ReadOnly DisplayedValues As String()

        Public Sub New(ByVal ParamArray displayedValues As String())
            Me.DisplayedValues = displayedValues
        End Sub
    End Class

    ''' <summary>Names the validator class checking the member, with its constructor arguments.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class PropertyValidatorAttribute
        Inherits Attribute

        Private ReadOnly _validatorType As Type
        Private ReadOnly _validatorParams As Object()

        Public Sub New(ByVal validatorType As Type, ByVal ParamArray validatorParams As Object())
            _validatorType = validatorType
            _validatorParams = validatorParams
        End Sub

        Friend Function CreateValidator() As PropertyValidatorBase
            Return CType(Activator.CreateInstance(_validatorType, _validatorParams), PropertyValidatorBase)
        End Function
    End Class

    ''' <summary>
    ''' The member is changed through its Editor attribute only: its text cannot be typed.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class ForceEditorAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace VisualHint.Common.Win.Printing
    ''' <summary>
    ''' Only the namespace is imported by the program; this type makes it exist.
    ''' </summary>
    Public NotInheritable Class PrintingPlaceholder
        Private Sub New()
        End Sub
    End Class
End Namespace
