' Holds one text element with its type, value, style, measured size and position, and draws it
' onto a Graphics surface at a zoom level. Refresh sets the font and color and measures Width and
' Height from the current Value. It should therefore run after Value changes and before Draw,
' which needs Font to be set. Draw scales the font size and position by the zoom, subtracts the
' given offsets, and renders through a private copy of the caller's StringFormat. Clone returns a
' shallow copy that shares reference-type properties such as Font.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZallaLor.MathResourceStudio5.Enumerations

Namespace General
''' <summary>
''' Represents the smallest visual element in MRS
''' </summary>
Public Class Component

    Implements ICloneable

    ''' -------------------------------------------------------------------------
#Region "Constructor"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Width and Height stay zero until Refresh measures the value.
    ''' </summary>
    Public Sub New(ByVal type As ComponentTypeEnumeration, ByVal value As String)
        Me.ComponentType = type
        Me.Value = value
    End Sub
#End Region
    ''' -------------------------------------------------------------------------
#Region "Properties"

    Public Property ComponentType As ComponentTypeEnumeration
    Public Property Symbol As Boolean
    ''' <summary>
    ''' Value and DisplayValue default to empty strings; only Value is measured and drawn here.
    ''' </summary>
    Public Property Value As String = String.Empty
    Public Property DisplayValue As String = String.Empty
    Public Property Font As Font
    Public Property Color As Color
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property Left As Integer
    Public Property Top As Integer

#End Region
    ''' -------------------------------------------------------------------------
#Region "Methods"

    ''' <summary>
    ''' Refresh the dimensions of the component
    ''' </summary>
    Public Sub Refresh(ByVal font As Font, ByVal color As Color)

        '*** Set style
        Me.Font = font
        Me.Color = color

        '*** Refresh dimensions
        Me.Width = Utilities.GetStringWidthExact(Me.Value, Me.Font)
        ' The height is measured with twice the exact width passed as the third argument.
        Me.Height = Utilities.GetStringHeight(Me.Value, Me.Font, Me.Width * 2)

    End Sub

    ''' <summary>
    ''' Draw the component onto the graphics surface.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat)

        '*** validate
        If graphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If

        '*** initialize
        Dim myBrush As New SolidBrush(Me.Color)
        Dim myRectangle As RectangleF
        ' A new font is built at the zoomed size, so a 10pt font at zoom 1.5 draws at 15pt; it is
        ' disposed at the end of the call.
        Dim myFont As New Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
        Dim myCustomFormat As StringFormat
        Dim myZoomedLeft As Single
        Dim myZoomedTop As Single
        Dim myZoomedWidth As Single
        Dim myZoomedHeight As Single

        '*** Format literals
        myCustomFormat = DirectCast(myStringFormat.Clone, StringFormat)

        '*** Format rectangle
        myZoomedLeft = (Me.Left * zoom) - offsetLeft
        ' Position is scaled first and then shifted; for example, Left 100 at zoom 1.5 with
        ' offsetLeft 30 gives 120.
        myZoomedTop = (Me.Top * zoom) - offsetTop
        myZoomedWidth = (Me.Width * zoom)
        myZoomedHeight = (Me.Height * zoom)
        myRectangle = New RectangleF(myZoomedLeft, myZoomedTop, myZoomedWidth, myZoomedHeight)
        myCustomFormat.Alignment = StringAlignment.Near
        myCustomFormat.LineAlignment = StringAlignment.Near

        '*** Draw
        graphics.DrawString(Me.Value, myFont, myBrush, myZoomedLeft, myZoomedTop, myCustomFormat)

        '*** Dispose
        myBrush.Dispose()
        myFont.Dispose()
        myCustomFormat.Dispose()

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' MemberwiseClone copies the property values, so the clone refers to the same Font object
        ' as the original.
        Return MemberwiseClone()
    End Function

#End Region
    ''' -------------------------------------------------------------------------

End Class
End Namespace
