' Defines the abstract base for document elements. Each element has a collection of items, a name
' and subtype, a stored position and height, a page start and a section index. It also declares
' the steps every element type must supply for display, refresh, exercise generation, editing and
' font changes. Optional hooks such as EditElement1 to 3 and AcquireElementOptions have default
' bodies that do nothing and return False or Nothing. Clone copies the item collection into an
' instance the caller supplies, and Dispose releases the items before the base class.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio5.Items
Imports System.Drawing

Namespace DocData
Partial Public MustInherit Class Element
    Inherits DocObject
#Region "MemberVariables"
    Dim _assignedColumnIndex As Integer
    Dim _blockMessages As Boolean
    ''' <summary>
    ''' Owned by the element: Dispose disposes it and Clone replaces it on the copy.
    ''' </summary>
    Dim _items As ItemCollection = New ItemCollection()
    Dim _name As String = String.Empty
    Dim _elementName As String = String.Empty
    Dim _elementSubtype As String = String.Empty
    ''' <summary>
    ''' Height, Left and Top are plain stored values; nothing in this class recomputes them.
    ''' </summary>
    Dim _height As Integer
    Dim _left As Integer
    Dim _top As Integer
    Dim _pageStart As Integer
    Dim _sectionIndex As Integer
    Dim _okToPrintForLimited As Boolean
#End Region
#Region "Properties"
    <Browsable(True)> _
    Public Property AssignedColumnIndex() As Integer
        Get
            Return _assignedColumnIndex
        End Get
        Set(ByVal value As Integer)
            _assignedColumnIndex = value
        End Set
    End Property
    Public Property BlockMessages() As Boolean
        Get
            Return _blockMessages
        End Get
        Set(ByVal value As Boolean)
            _blockMessages = value
        End Set
    End Property
    ReadOnly Property Items() As ItemCollection
        Get
            Return _items
        End Get
    End Property
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Public Property ElementName() As String
        Get
            Return _elementName
        End Get
        Set(ByVal value As String)
            _elementName = value
        End Set
    End Property
    Public Property ElementSubtype() As String
        Get
            Return _elementSubtype
        End Get
        Set(ByVal value As String)
            _elementSubtype = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property
    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property
    Public Property PageStart() As Integer
        Get
            Return _pageStart
        End Get
        Set(ByVal value As Integer)
            _pageStart = value
        End Set
    End Property
    Public Property SectionIndex As Integer
        Get
            Return _sectionIndex
        End Get
        Set(value As Integer)
            _sectionIndex = value
        End Set
    End Property
    Public Property OkToPrintForLimited() As Boolean
        Get
            Return _okToPrintForLimited
        End Get
        Set(ByVal value As Boolean)
            _okToPrintForLimited = value
        End Set
    End Property
#End Region
#Region "Public Methods"
    ''' <summary>
    ''' Protected so only subclasses create instances; every element reports ObjectType Element.
    ''' </summary>
    Protected Sub New()
        ObjectType = Enumerations.ObjectTypeEnumeration.Element
    End Sub
    Public MustOverride Sub AddToDisplayColumn(ByVal column As DisplayColumn)
    Public MustOverride Sub Refresh()
    ''' <summary>
    ''' With no body, each EditElement function returns False unless a subclass overrides it.
    ''' </summary>
    Public Overridable Function EditElement1() As Boolean
    End Function
    Public Overridable Function EditElement2() As Boolean
    End Function
    Public Overridable Function EditElement3() As Boolean
    End Function
    Public Overridable Sub ApplyKeyColorChange(ByVal newColor As System.Drawing.Color)
    End Sub
    Public Overridable Sub AdjustQuestionsToFitColumnWidth(ByVal columnWidth As Integer, ByVal numberOfItemColumns As Integer)
    End Sub
    Public Overridable Function AcquireElementOptions() As System.Windows.Forms.UserControl
        Return Nothing
    End Function
    Public MustOverride Sub ExerciseSetGenerate()
    Public MustOverride Sub ExerciseSetUpdate()
    Public MustOverride Sub SetupAfterOpen(ByVal width As Integer)
    Public MustOverride Function EditItem(ByVal propertyId As Enumerations.PropertyIdEnumeration) As Boolean
    Public MustOverride Function EditItem(ByVal item As Item) As Boolean
    Public MustOverride Sub ApplyFontChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newFont As Font)
    Public MustOverride Sub ApplyFontColorChange(ByVal applyChangeTo As Structures.ApplyFormatChange, ByVal newColor As System.Drawing.Color)
    ''' <summary>
    ''' The caller passes a fresh instance of the derived type, since this class is MustInherit.
    ''' That instance's item collection is replaced by a clone of this element's items before
    ''' CloneBase runs on it, and CloneBase's result is returned. Throws ArgumentNullException on
    ''' Nothing.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedElement As Element) As Element
        If clonedElement Is Nothing Then
            Throw New ArgumentNullException("clonedElement")
        End If
        clonedElement._items = CType(Items.Clone(), ItemCollection)
        clonedElement = CType(CloneBase(clonedElement), Element)

        Return clonedElement
    End Function
#End Region
#Region "Dipose Pattern"
    Private disposedValue As Boolean
    ''' <summary>
    ''' Disposes the items only on the first call with disposing True, but the flag is set on any
    ''' call. MyBase.Dispose runs in Finally even if disposing the items throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    _items.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region
End Class
End Namespace
