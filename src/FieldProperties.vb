' Holds three text fields with the font and color used to draw them, saved to and read from XML
' under the name Fields through XmlUtilities. Each instance owns its font: the constructor creates
' it, Clone copies it and Dispose releases it.
Imports System.Drawing

Public Class FieldProperties
    Implements ICloneable
    Implements IDisposable

#Region "Properties"

    <System.ComponentModel.Browsable(True)> _
    Public Property Field1() As String = "<d>"

    <System.ComponentModel.Browsable(True)> _
    Public Property Field2() As String = "- <p> -"

    <System.ComponentModel.Browsable(True)> _
    Public Property Field3() As String = ChrW(169) & " 2014 Example Education"

    <System.ComponentModel.Browsable(True)> _
    Public Property MyFont() As System.Drawing.Font

    <System.ComponentModel.Browsable(True)> _
    Public Property MyColor() As Color = Color.Black

#End Region

    Public Sub New()
        ' Gives every new instance its own 12-point font, so disposing one object never frees a
        ' font that another still uses.
        Me.MyFont = FontUtilities.GetInitialDefaultFont(12.0F)
    End Sub

#Region "IO"

    Public Function WriteProperties(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
        If writer IsNot Nothing Then
            writer = XmlUtilities.WriteProperties(writer, Me, "Fields")
        End If
        Return writer
    End Function

    Public Function ReadProperties(iterator As Xml.XPath.XPathNodeIterator) As Boolean
        ' The iterator is used as received; the document header and footer classes pass a clone
        ' positioned on their own element.
        XmlUtilities.ReadProperties(iterator, Me, "Fields")
        Return True
    End Function

#End Region

#Region "ICloneable Members"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim p As FieldProperties = MemberwiseClone()
        ' MemberwiseClone alone would leave both objects holding one Font, and disposing either
        ' would break the other; MyColor is a structure and is already copied.
        p.MyFont = Me.MyFont.Clone
        Return p
    End Function

#End Region

#Region "IDisposable Members"

    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If MyFont IsNot Nothing Then MyFont.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
