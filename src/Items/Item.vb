' Defines the abstract base for laid-out, drawable items: it holds the layout state every item
' shares (indexes, item type, size, position, page, column and visibility) and declares the
' operations each subclass must supply. A layout caller places an item with the SetLocation
' methods, shifts it with the AdjustLocation methods, and later calls Draw with a zoom and scroll
' offsets. The subclasses shown keep their own drawing coordinates in step with Left and Top
' during those calls. Items that need no inner structure or measured height can rely on the base
' defaults.
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace Items
    Public MustInherit Class Item
        Implements ICloneable, IDisposable

#Region "Properties"
        Private _index As Integer
        Private _itemType As ItemTypeEnumeration
        Private _elementIndex As Integer
        Private _sectionIndex As Integer
        Private _width As Integer
        Private _height As Integer
        ''' <summary>
        ''' Left and Top are in unzoomed units. The subclasses shown multiply them by zoom and then
        ''' subtract the draw offsets, so these fields never hold screen positions.
        ''' </summary>
        Private _left As Integer
        Private _top As Integer
        Private _pageNumber As Integer
        Private _columnNumber As Integer
        Private _visible As Boolean

        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
            End Set
        End Property

        Public Property ItemType() As ItemTypeEnumeration
            Get
                Return _itemType
            End Get
            Set(ByVal value As ItemTypeEnumeration)
                _itemType = value
            End Set
        End Property

        Public Property ElementIndex() As Integer
            Get
                Return _elementIndex
            End Get
            Set(ByVal value As Integer)
                _elementIndex = value
            End Set
        End Property

        Public Property SectionIndex() As Integer
            Get
                Return _sectionIndex
            End Get
            Set(ByVal value As Integer)
                _sectionIndex = value
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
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

        Public Property PageNumber() As Integer
            Get
                Return _pageNumber
            End Get
            Set(ByVal value As Integer)
                _pageNumber = value
            End Set
        End Property

        Public Property ColumnNumber() As Integer
            Get
                Return _columnNumber
            End Get
            Set(ByVal value As Integer)
                _columnNumber = value
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
            End Set
        End Property
#End Region

#Region "Constructors"

#End Region

#Region "Methods"
        ''' <summary>
        ''' SetLocation methods replace the position outright. AdjustLocation methods add a signed
        ''' delta to the current position, so an item can be placed first and moved later without
        ''' recomputing where it goes.
        ''' </summary>
        Public MustOverride Sub SetLocationLeft(ByVal Left As Integer, ByVal columnWidth As Integer)

        Public MustOverride Sub SetLocationTop(ByVal top As Integer)

        Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Public MustOverride Function WriteXml(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter

        Public MustOverride Function Edit() As Boolean

        Public MustOverride Function Clone() As Object Implements ICloneable.Clone

        ''' <summary>
        ''' Draw receives scroll offsets already in zoomed units, because the shown subclasses
        ''' compute coordinate * zoom - offset. For example, Left 100 at zoom 1.5 with offsetLeft 20
        ''' is drawn at x 130.
        ''' </summary>
        Public MustOverride Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean)

        ''' <summary>
        ''' Returns 0 unless overridden, so an item that does not measure itself reports no height
        ''' of its own.
        ''' </summary>
        Public Overridable Function CalculateHeight() As Integer
            Return 0
        End Function

        Public Overridable Sub CreateStructure()
            ' Not all items need to maintain a structure, so give the option in parent items to
            ' create that structure
        End Sub

        Public Overridable Sub CreateStructure(ByVal orientation As OrientationEnumeration)
            ' For methods overloaded
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The base owns no disposable resources, so this only records that disposal happened.
            ' A subclass that holds resources would release them when disposing is True and then
            ' call this base version.
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' Item declares no finalizer, so this changes nothing for the base itself. It keeps
            ' the standard pattern intact for subclasses that add one.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region
    End Class
End Namespace
