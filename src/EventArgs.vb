Imports System.Drawing.Printing

''' <summary>
''' Carries nothing. The property grid raises it to ask the document to refresh, generate or
''' update.
''' </summary>
Public Class MyEventArgs
    Inherits System.EventArgs
End Class

''' <summary>
''' Names the property whose button was clicked in the property grid.
''' </summary>
Public Class EditEventArgs
    Inherits System.EventArgs

    Private ReadOnly _propertyId As Enumerations.PropertyIdEnumeration

    Public Sub New(ByVal propertyId As Enumerations.PropertyIdEnumeration)
        _propertyId = propertyId
    End Sub

    Public ReadOnly Property PropertyId() As Enumerations.PropertyIdEnumeration
        Get
            Return _propertyId
        End Get
    End Property
End Class

''' <summary>
''' NextPage is True to move to the next page and False to move to the previous one.
''' </summary>
Public Class ChangePageEventArgs
    Inherits System.EventArgs

    Private ReadOnly _nextPage As Boolean

    Public Sub New(ByVal nextPage As Boolean)
        _nextPage = nextPage
    End Sub

    Public ReadOnly Property NextPage() As Boolean
        Get
            Return _nextPage
        End Get
    End Property
End Class

''' <summary>
''' The printer settings chosen in the print dialog. The object is passed on, not copied.
''' </summary>
Public Class PrinterChangeEventArgs
    Inherits System.EventArgs

    Private ReadOnly _printerSettings As PrinterSettings

    Public Sub New(ByVal settings As PrinterSettings)
        _printerSettings = settings
    End Sub

    Public ReadOnly Property PrinterSettings() As PrinterSettings
        Get
            Return _printerSettings
        End Get
    End Property
End Class
