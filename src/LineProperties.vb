' Holds the display settings of a drawn line (visibility, colour, width, padding), shows them in a
' property grid, and saves or loads them as a "Line" section through XmlUtilities. Clone gives an
' independent copy because every field is a value type.
Imports System.ComponentModel

Public Class LineProperties
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Defaults give a visible black line one unit wide with two units of padding until a setter or
    ''' ReadProperties changes them.
    ''' </summary>
    Private _visible As Boolean = True
    Private _myColor As Color = Color.Black
    Private _lineWidth As Integer = 1
    Private _linePadding As Integer = 2

    <Browsable(True)> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal Value As Boolean)
            _visible = Value
        End Set
    End Property

    <Browsable(True)> _
    Public Property MyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal value As Color)
            _myColor = value
        End Set
    End Property

    <Browsable(True)> _
    Public Property LineWidth() As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal value As Integer)
            _lineWidth = value
        End Set
    End Property

    <Browsable(True)> _
    Public Property LinePadding() As Integer
        Get
            Return _linePadding
        End Get
        Set(ByVal value As Integer)
            _linePadding = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing writer is skipped and returned unchanged; otherwise the writer that XmlUtilities
    ''' returns is passed back.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If (writer Is Nothing <> True) Then
            writer = XmlUtilities.WriteProperties(writer, Me, "Line")
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Returns True whatever XmlUtilities.ReadProperties finds, so the result does not tell whether
    ''' a Line section was present.
    ''' </summary>
    Public Function ReadProperties(ByVal iterator As Xml.XPath.XPathNodeIterator) As Boolean
        XmlUtilities.ReadProperties(iterator, Me, "Line")
        Return True
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Clone = Me.MemberwiseClone()
    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
