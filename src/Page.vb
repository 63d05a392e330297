Imports ZallaLor.MathResourceStudio5.MyCollections

''' <summary>
''' One printed page. All values are in 1/100 inch; Inside* is the area between the margins, and
''' the header and footer bands lie inside it (height 0 on pages where they are not shown).
''' </summary>
Public Class Page


    Private ReadOnly _owner As DocumentPages

    ''' <summary>
    ''' 0-based position in DocumentPages.Pages.
    ''' </summary>
    Public Property Index As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property InsideLeft As Integer
    Public Property InsideTop As Integer
    Public Property InsideWidth As Integer
    Public Property InsideHeight As Integer
    Public Property HeaderHeight As Integer
    Public Property FooterHeight As Integer
    Public ReadOnly Property SectionSegments As New TCollection(Of PageSectionSegment)

    Friend Sub New(ByVal owner As DocumentPages, ByVal index As Integer)
        _owner = owner
        Me.Index = index
    End Sub

    Friend ReadOnly Property ContentTop As Integer
        Get
            Return InsideTop + HeaderHeight
        End Get
    End Property

    Friend ReadOnly Property ContentBottom As Integer
        Get
            Return InsideTop + InsideHeight - FooterHeight
        End Get
    End Property

    ''' <summary>
    ''' Draws the page at screen = coordinate * zoom - offset: header, sections, footer. The answer
    ''' key is the same page drawn with drawKey. printing is True only for the printer.
    ''' </summary>
    Public Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal drawKey As Boolean, ByVal printing As Boolean)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Using myStringFormat As New StringFormat(StringFormatFlags.NoClip)
            If _owner.Header IsNot Nothing Then _owner.Header.Draw(graphics, Me, offsetLeft, offsetTop, zoom, myStringFormat, _owner.TotalMarks)
            For Each segment As PageSectionSegment In SectionSegments
                segment.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, printing)
            Next
            If _owner.Footer IsNot Nothing Then _owner.Footer.Draw(graphics, Me, offsetLeft, offsetTop, zoom, myStringFormat, _owner.TotalMarks)
        End Using
    End Sub

End Class
