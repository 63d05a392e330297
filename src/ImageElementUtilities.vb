' Holds one module-level clipart collection, exposed to the assembly through a read-only property.
Imports ZallaLor.MathResourceStudio5.MyCollections

Friend Module ImageElementUtilities

  Private _clipartItems As New TCollection(Of ClipartItem)
  Public ReadOnly Property ClipartItems() As TCollection(Of ClipartItem)
    Get
      Return _clipartItems
    End Get
  End Property

End Module
