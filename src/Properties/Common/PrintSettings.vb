Imports System.Xml
Imports System.ComponentModel
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio5.Common

Namespace Properties.Common
''' <summary>
''' A collection of properties that describe the current page settings to be used for printing.
''' </summary>
''' <remarks></remarks>
Public Class PrintSettings

#Region "Private Printer Variables"

    Dim _printerName As String = String.Empty

    Dim _paperName As String = "Letter"

    Dim _paperSourceName As String = String.Empty

    ''' <summary>
    ''' Sizes in this class are in hundredths of an inch. The defaults of 850 x 1100 match the
    ''' "Letter" paper name above.
    ''' </summary>
    Dim _paperWidth As Integer = 850

    Dim _paperHeight As Integer = 1100

    ''' <summary>
    ''' Setting Landscape does not swap PaperWidth and PaperHeight. No setter in this class changes
    ''' any field but its own.
    ''' </summary>
    Dim _landscape As Boolean

    ''' <summary>
    ''' The bounds default to the full page, not the page minus the margins. With the default
    ''' margins that would be 850 - 50 - 50 = 750 wide.
    ''' </summary>
    Dim _boundsWidth As Integer = 850

    Dim _boundsHeight As Integer = 1100

    ''' <summary>
    ''' Each margin defaults to 50, which is half an inch.
    ''' </summary>
    Dim _marginsLeft As Integer = 50

    Dim _marginsRight As Integer = 50

    Dim _marginsTop As Integer = 50

    Dim _marginsBottom As Integer = 50

#End Region

#Region "Public Printer Settings"

    ''' <summary>
    ''' The name of the printer selected for printing.
    ''' </summary>
    ''' <value>A string.</value>
    ''' <remarks>An empty string means the default printer should be used.</remarks>
    ''' <example>"Laserjet 4M Plus"</example>
    <Browsable(True)> _
    Public Property PrinterName() As String
        Get
            Return _printerName
        End Get
        Set(ByVal value As String)
            ' Nothing is stored as given. It is not turned into an empty string.
            _printerName = value
        End Set
    End Property

    ''' <summary>
    ''' The name of the paper size selected for printing.
    ''' </summary>
    ''' <value>A string.</value>
    ''' <remarks></remarks>
    ''' <example>"Letter"</example>
    <Browsable(True)> _
    Public Property PaperName() As String
        Get
            Return _paperName
        End Get
        Set(ByVal value As String)
            _paperName = value
        End Set
    End Property

    ''' <summary></summary>
    ''' <remarks>Not currently supported. Used to select tray on printer.</remarks>
    <Browsable(True)> _
    Public Property PaperSourceName() As String
        Get
            Return _paperSourceName
        End Get
        Set(ByVal value As String)
            _paperSourceName = value
        End Set
    End Property

    ''' <summary>
    ''' The width of the page in 100ths of an inch (850 = 8.5 inches, 1000 = 10 inches).
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Common sizes are 850 (letter) and 600 (half letter).</remarks>
    <Browsable(True)> _
    Public Property PaperWidth() As Integer
        Get
            Return _paperWidth
        End Get
        Set(ByVal value As Integer)
            ' The size, bounds and margin setters accept any integer, including zero or negative
            ' values. No range check is made in this class.
            _paperWidth = value
        End Set
    End Property

    ''' <summary>
    ''' The height of the page in 100ths of an inch (850 = 8.5 inches, 1000 = 10 inches).
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Common sizes are 1100 (letter),  1400 (legal), and 850 (half letter).</remarks>
    <Browsable(True)> _
    Public Property PaperHeight() As Integer
        Get
            Return _paperHeight
        End Get
        Set(ByVal value As Integer)
            _paperHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Whether to begin printing the page using the portrait or landscape orientation.
    ''' </summary>
    ''' <value>A boolean.</value>
    ''' <remarks>False = portrait. True = landscape.</remarks>
    <Browsable(True)> _
    Public Property Landscape() As Boolean
        Get
            Return _landscape
        End Get
        Set(ByVal value As Boolean)
            _landscape = value
        End Set
    End Property

    ''' <summary>
    ''' The width of the area to print on the page in 100ths of an inch (850 = 8.5 inches, 1000 = 10 inches).
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Conventional page size: 850 x 1100, with one inch margins: 650 x 900.</remarks>
    <Browsable(True)> _
    Public Property BoundsWidth() As Integer
        Get
            Return _boundsWidth
        End Get
        Set(ByVal value As Integer)
            _boundsWidth = value
        End Set
    End Property

    ''' <summary>
    ''' The height of the area to print on the page in 100ths of an inch (850 = 8.5 inches, 1000 = 10 inches).
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Conventional page size: 850 x 1100, with one inch margins: 650 x 900.</remarks>
    <Browsable(True)> _
    Public Property BoundsHeight() As Integer
        Get
            Return _boundsHeight
        End Get
        Set(ByVal value As Integer)
            _boundsHeight = value
        End Set
    End Property

    ''' <summary>
    ''' The number of 100ths of an inch (25 = 1/4 inch) to leave as margin for the left side of each page when printing.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Margins are not printed on currently selected printer. Value used by some printers to set physical margins.</remarks>
    <Browsable(True)> _
    Public Property MarginsLeft() As Integer
        Get
            Return _marginsLeft
        End Get
        Set(ByVal value As Integer)
            _marginsLeft = value
        End Set
    End Property

    ''' <summary>
    ''' The number of 100ths of an inch (25 = 1/4 inch) to leave as margin for the right side of each page when printing.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Margins are not printed on currently selected printer. Value used by some printers to set physical margins.</remarks>
    <Browsable(True)> _
    Public Property MarginsRight() As Integer
        Get
            Return _marginsRight
        End Get
        Set(ByVal value As Integer)
            _marginsRight = value
        End Set
    End Property


    ''' <summary>
    ''' The number of 100ths of an inch (25 = 1/4 inch) to leave as margin for the top side of each page when printing.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Margins are not printed on currently selected printer. Value used by some printers to set physical margins.</remarks>
    <Browsable(True)> _
    Public Property MarginsTop() As Integer
        Get
            Return _marginsTop
        End Get
        Set(ByVal value As Integer)
            _marginsTop = value
        End Set
    End Property

    ''' <summary>
    ''' The number of 100ths of an inch (25 = 1/4 inch) to leave as margin for the bottom of each page when printing.
    ''' </summary>
    ''' <value>An integer.</value>
    ''' <remarks>Margins are not printed on currently selected printer. Value used by some printers to set physical margins.</remarks>
    <Browsable(True)> _
    Public Property MarginsBottom() As Integer
        Get
            Return _marginsBottom
        End Get
        Set(ByVal value As Integer)
            _marginsBottom = value
        End Set
    End Property

#End Region

#Region "Save and Read Methods"

    ''' <summary>
    ''' With a Nothing writer nothing is written and Nothing is returned. Otherwise the helper's
    ''' return value replaces the writer passed in.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            ' ReadProperties passes the same "PrintSettings" section name. Change both calls
            ' together.
            writer = XmlUtilities.WriteProperties(writer, Me, "PrintSettings")
        End If
        Return writer
    End Function
    Public Sub ReadProperties(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            ' A Nothing iterator leaves every property at its current value.
            XmlUtilities.ReadProperties(iterator, Me, "PrintSettings")
        End If
    End Sub

#End Region

End Class
End Namespace
