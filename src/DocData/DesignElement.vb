' Common base for page elements that carry only layout decoration. Each instance gets its own
' padding and border objects and is tagged as a design element when constructed. The exercise-set,
' refresh and after-open hooks are sealed as empty bodies, so derived design elements cannot give
' them behaviour.
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports ZallaLor.MathResourceStudio5.Properties.Common
Namespace DocData
  Public MustInherit Class DesignElement
    Inherits Element

    ''' <summary>
    ''' A new object is created for each instance, so elements do not share padding unless the
    ''' setter assigns a shared one.
    ''' </summary>
    Private _padding As New PaddingProperties
    Public Property Padding() As PaddingProperties
      Get
        Return _padding
      End Get
      Set(ByVal value As PaddingProperties)
        _padding = value
      End Set
    End Property

    Private _border As New BorderProperties
    Public Property Border() As BorderProperties
      Get
        Return _border
      End Get
      Set(ByVal value As BorderProperties)
        _border = value
      End Set
    End Property

    ''' <summary>
    ''' Protected, so only derived classes can construct one; ElementType is set after the base
    ''' constructor has run.
    ''' </summary>
    Protected Sub New()
      MyBase.New()
      Me.ElementType = ElementTypeEnumeration.DesignElement
    End Sub

    Public NotOverridable Overrides Sub ExerciseSetGenerate()

    End Sub

    Public NotOverridable Overrides Sub ExerciseSetUpdate()
    End Sub

    Public NotOverridable Overrides Sub Refresh()
    End Sub


    ''' <summary>
    ''' The body is empty, so the function always returns False.
    ''' </summary>
    Public Overrides Function EditItem(ByVal item As Items.Item) As Boolean
    End Function

    Public NotOverridable Overrides Sub SetupAfterOpen(ByVal width As Integer)
    End Sub

    ''' <summary>
    ''' Overloads rather than overrides, so a call made through an Element reference runs the base
    ''' Clone instead. Throws InvalidCastException when the base result is not a DesignElement.
    ''' </summary>
    Public Overloads Function Clone(ByVal clonedDesignElement As Element) As DesignElement
      clonedDesignElement = DirectCast(MyBase.Clone(clonedDesignElement), DesignElement)

      Return DirectCast(clonedDesignElement, DesignElement)
    End Function

#Region "IDisposable Implementation"

    Private disposedValue As Boolean

    ''' <summary>
    ''' The base Dispose runs in Finally, so base cleanup still happens if this level throws.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
        If Not Me.disposedValue Then
          If disposing Then
          End If
        End If
        Me.disposedValue = True
      Finally
        MyBase.Dispose(disposing)
      End Try
    End Sub

#End Region


  End Class
End Namespace
