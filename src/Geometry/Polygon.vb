Imports System.Drawing.Imaging

Namespace Geometry
''' <summary>
''' A polygon picture loaded from an embedded .wmf and drawn scaled into its Left, Top, Width and
''' Height box. It owns its Metafile and disposes it.
''' </summary>
Public Class Polygon
   Implements ICloneable
   Implements IDisposable

   Private _image As Metafile

   Private _name As String
   Private _sides As Integer
   Private _width As Integer
   Private _height As Integer
   Private _left As Integer
   Private _top As Integer

   Public Property Image() As Metafile
      Get
         Return _image
      End Get
      Set(ByVal value As Metafile)
         _image = value
      End Set
   End Property

   Public Property Name() As String
      Get
         Return _name
      End Get
      Set(ByVal value As String)
         _name = value
      End Set
   End Property

   Public Property Sides() As Integer
      Get
         Return _sides
      End Get
      Set(ByVal value As Integer)
         _sides = value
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

   Public Sub New()
      _name = String.Empty
   End Sub

   Public Sub AcquireMetaImage()
      ' The resource name is the lower-cased Name plus ".wmf", using the invariant culture so that
      ' the lookup does not change with the user's culture. For example, "Hexagon" looks up
      ' "hexagon.wmf".
      _image = Utilities.GetMetaImageFromAssembly(_name.ToLower(Globalization.CultureInfo.InvariantCulture) + ".wmf")
   End Sub

   Public Sub Draw(ByVal graphics As Graphics, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal myStringFormat As StringFormat)
      If (graphics Is Nothing) Then Throw New ArgumentNullException("graphics")
      If (myStringFormat Is Nothing) Then Throw New ArgumentNullException("stringFormat")

      ' From design units with zoom and offset
      Dim drawLeft As Single = CSng(((Me.Left * zoom) - offsetLeft))
      Dim drawTop As Single = CSng(((Me.Top * zoom) - offsetTop))

      Dim drawWidth As Single = CSng(((Me.Width * zoom)))
      Dim drawHeight As Single = CSng(((Me.Height * zoom)))

      ' Chart
      Dim rectangle As RectangleF = New RectangleF(drawLeft, drawTop, drawWidth, drawHeight)

      ' A null image or a GDI+ failure leaves the box blank instead of throwing out of the page
      ' draw.
      Try
         graphics.DrawImage(Me.Image, rectangle)
      Catch ex As Runtime.InteropServices.ExternalException
      Catch ex As ArgumentNullException
      Catch ex As ArgumentException
      End Try
   End Sub

   Public Function Clone() As Object Implements ICloneable.Clone
      Dim clonedPolygon As Polygon = CType(Me.MemberwiseClone(), Polygon)

      If (Not Me.Image Is Nothing) Then
         ' The clone gets its own Metafile, so the copy and the original can each be disposed
         ' without affecting the other.
         clonedPolygon.Image = CType(Me.Image.Clone(), Metafile)
      End If

      Return (clonedPolygon)
   End Function

   ' Implement IDisposable.
   ' Do not make this method virtual.
   ' A derived class should not be able to override this method.
   Public Overloads Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      ' Take yourself off the Finalization queue 
      ' to prevent finalization code for this object
      ' from executing a second time.
      GC.SuppressFinalize(Me)
   End Sub

   ' Dispose(bool disposing) executes in two distinct scenarios.
   ' If disposing equals true, the method has been called directly
   ' or indirectly by a user's code. Managed and unmanaged resources
   ' can be disposed.
   ' If disposing equals false, the method has been called by the 
   ' runtime from inside the finalizer and you should not reference 
   ' other objects. Only unmanaged resources can be disposed.
   Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
      ' Check to see if Dispose has already been called.
      If (Not Me.Disposed) Then
         ' If disposing equals true, dispose all managed 
         ' and unmanaged resources.
         If disposing Then
            ' Dispose managed resources.
            If (Not Me.Image Is Nothing) Then Me.Image.Dispose()
         End If

      End If
      ' This is set even when disposing is False; the Image is disposed only when disposing is
      ' True.
      Me.Disposed = True
   End Sub   ' Dispose

   Private _disposed As Boolean

   Public Property Disposed() As Boolean
      Get
         Return _disposed
      End Get
      Set(ByVal value As Boolean)
         _disposed = value
      End Set
   End Property

End Class
End Namespace
