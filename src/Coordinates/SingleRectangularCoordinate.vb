' Holds one point of a rectangular grid: its X and Y values, a row and column, a Top/Left
' position, a label, a task number and a solution string. CalculateSolution turns X and Y into an
' ordered-pair string. The XML methods save and restore only X and Y, so row, column, position,
' label, task and solution do not travel through XML. Clone copies the object field by field.
Imports System.Xml
Imports System.Xml.XPath

Namespace Coordinates
Public Class SingleRectangularCoordinate
    Implements ICloneable

#Region "Members"

    Private _coordinateX As Integer
    Private _coordinateY As Integer
    Private _row As Integer
    Private _column As Integer
    Private _top As Single
    Private _left As Single
    Private _label As String = String.Empty
    Private _solution As String = String.Empty
    Private _task As Integer

#End Region

#Region "Properties"

    Public Property CoordinateX() As Integer
        Get
            Return _coordinateX
        End Get
        Set(ByVal Value As Integer)
            _coordinateX = Value
        End Set
    End Property

    Public Property CoordinateY() As Integer
        Get
            Return _coordinateY
        End Get
        Set(ByVal Value As Integer)
            _coordinateY = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal Value As Integer)
            _row = Value
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal Value As Integer)
            _column = Value
        End Set
    End Property

    Public Property Top() As Single
        Get
            Return _top
        End Get
        Set(ByVal Value As Single)
            _top = Value
        End Set
    End Property

    Public Property Left() As Single
        Get
            Return _left
        End Get
        Set(ByVal Value As Single)
            _left = Value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal Value As String)
            _label = Value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property Task() As Integer
        Get
            Return _task
        End Get
        Set(ByVal Value As Integer)
            _task = Value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Calculates the solution from the cell's X and Y coordinate.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Sub CalculateSolution()
        ' Formats the point as an ordered pair with a comma and space, so X = 3 and Y = -2 give
        ' "(3, -2)". Call it again after changing either coordinate, because Solution does not
        ' update itself.
        Solution = "(" & CoordinateX & ", " & CoordinateY & ")"
    End Sub

#Region "ICloneable Interface"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Creates a copy of the coordinate object.
    ''' </summary>
    ''' 
    ''' <returns>coordinate object.</returns>
    ''' ----------------------------------------------------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type or an immutable string, so the copy shares no changeable
        ' state with the original.
        Return MemberwiseClone()
    End Function

#End Region

#Region "XML Serialization Interface"

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Writes coordinate info to XML.
    ''' </summary>
    ''' 
    ''' <param name="writer">XmlTextWriter element to write to.</param>
    ''' ----------------------------------------------------------------------------
    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing = False Then
            ' Written as a coordinate element with coordinateX before coordinateY; ReadXml relies
            ' on that order. A Nothing writer is returned unchanged.
            writer.WriteStartElement("coordinate")
            writer.WriteAttributeString("coordinateX", CStr(CoordinateX))
            writer.WriteAttributeString("coordinateY", CStr(CoordinateY))
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' ----------------------------------------------------------------------------
    ''' <summary>
    ''' Reads coordinate info from XML.
    ''' </summary>
    ''' 
    ''' <param name="iterator">XPathNodeIterator to get values from.</param>
    ''' ----------------------------------------------------------------------------
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator Is Nothing = False Then
            ' Values are taken by attribute position: the first becomes CoordinateX and the next
            ' CoordinateY, whatever their names. CInt rounds decimal text half to even ("2.5"
            ' gives 2) and throws InvalidCastException on text that is not a number.
            iterator.Current.MoveToFirstAttribute()
            CoordinateX = CInt(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            CoordinateY = CInt(iterator.Current.Value)
        End If
    End Sub

#End Region

#End Region

End Class
End Namespace
