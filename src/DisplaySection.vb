Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.MyCollections
Imports ZallaLor.MathResourceStudio5.Properties.Common

''' <summary>
''' Layout of one data section before pagination. One-column and auto-flow sections have one
''' display column; two-column sections have two. Widths are in 1/100 inch, inside the section's
''' border and padding.
''' </summary>
Public Class DisplaySection


    Public ReadOnly Property Columns As New TCollection(Of DisplayColumn)
    Public Property SectionType As SectionTypeEnumeration
    Public Property Index As Integer
    Public Property Padding As PaddingProperties
    Public Property Border As BorderProperties
    Public Property ColumnSpacing As Integer
    Public Property BackgroundColor As Color
    Public Property StartOnNewPage As Boolean
    ''' <summary>
    ''' True once TakePrintFlagsFromClasses has run. Until then no element counts as allowed to
    ''' print unmarked.
    ''' </summary>
    Friend ReadOnly Property PrintFlagsFromClasses As Boolean
        Get
            Return _printFlagsFromClasses
        End Get
    End Property
    Private _printFlagsFromClasses As Boolean

    ''' <summary>
    ''' The inner width is the page's inside width less both border lines and the left and right
    ''' padding. A two-column section gives the first column columnWidthPercent of the inner width
    ''' less the spacing, and the second the rest. An auto-flow section has a single display column
    ''' as wide as one of its two page columns; the paginator splits it.
    ''' </summary>
    Public Sub New(ByVal sectionType As SectionTypeEnumeration, ByVal pageInsideWidth As Integer,
                   ByVal padding As PaddingProperties, ByVal border As BorderProperties,
                   ByVal columnSpacing As Integer, ByVal columnWidthPercent As Integer,
                   ByVal sectionIndex As Integer, ByVal backgroundColor As Color,
                   ByVal startOnNewPage As Boolean)
        Me.SectionType = sectionType
        Me.Index = sectionIndex
        Me.Padding = padding
        Me.Border = border
        Me.ColumnSpacing = columnSpacing
        Me.BackgroundColor = backgroundColor
        Me.StartOnNewPage = startOnNewPage

        Dim innerWidth As Integer = pageInsideWidth - (border.LineWidth * 2) - padding.Left - padding.Right
        Select Case sectionType
            Case SectionTypeEnumeration.TwoColumn
                Dim firstWidth As Integer = (innerWidth - columnSpacing) * columnWidthPercent \ 100
                AddColumn(firstWidth)
                AddColumn(innerWidth - columnSpacing - firstWidth)
            Case SectionTypeEnumeration.AutoColumn
                AddColumn((innerWidth - columnSpacing) \ 2)
            Case Else
                AddColumn(innerWidth)
        End Select
    End Sub

    ''' <summary>
    ''' Left stays 0: elements place their rows relative to the element's own left edge.
    ''' </summary>
    Private Sub AddColumn(ByVal width As Integer)
        Dim column As New DisplayColumn
        column.Width = width
        column.SectionIndex = Me.Index
        column.BackgroundColor = Me.BackgroundColor
        Columns.Add(column)
    End Sub

#Region "Licence"
    Private Shared ReadOnly ClassPrintFlags As New Dictionary(Of Type, Boolean)

    ''' <summary>
    ''' Call after the section's elements are added to the columns. Sets each display element's
    ''' OkToPrintForLimited to the value its element's class sets in its constructor. The value
    ''' held by the element itself is not used, because documents and options files can set it.
    ''' </summary>
    Public Sub TakePrintFlagsFromClasses(ByVal dataSection As DocData.Section)
        For Each column As DisplayColumn In Columns
            For Each displayElement As DisplayElement In column.Elements
                displayElement.OkToPrintForLimited = ClassPrintsUnmarked(dataSection.DataElements(displayElement.DataElementIndex).GetType())
            Next
        Next
        _printFlagsFromClasses = True
    End Sub

    ''' <summary>
    ''' Reads OkToPrintForLimited from a new instance of the class, once per class. A constructor
    ''' that takes arguments (such as the epigraph's template flag) gets their default values.
    ''' </summary>
    Private Shared Function ClassPrintsUnmarked(ByVal elementType As Type) As Boolean
        Dim flag As Boolean
        If Not ClassPrintFlags.TryGetValue(elementType, flag) Then
            Dim constructor As Reflection.ConstructorInfo = elementType.GetConstructors()(0)
            Dim arguments() As Object = constructor.GetParameters().Select(Function(p) If(p.ParameterType.IsValueType, Activator.CreateInstance(p.ParameterType), Nothing)).ToArray()
            Using sample As DocData.Element = DirectCast(constructor.Invoke(arguments), DocData.Element)
                flag = sample.OkToPrintForLimited
            End Using
            ClassPrintFlags.Add(elementType, flag)
        End If
        Return flag
    End Function
#End Region

End Class
