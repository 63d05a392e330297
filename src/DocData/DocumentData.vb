Namespace DocData
    ''' <summary>
    ''' The data model of one document: its sections (with their elements), the document-wide
    ''' properties, the active section and the selected object. Undo and redo keep deep copies made
    ''' by Clone.
    ''' </summary>
    Public Class DocumentData
        Implements ICloneable, IDisposable

        Public Property Sections As New SectionCollection
        Public Property Properties As New MyDocumentProperties
        Public Property ActiveDataSectionIndex As Integer
        ''' <summary>
        ''' The selected Section or Element. Clone points the copy's SelectedObject at the matching
        ''' object inside the copy.
        ''' </summary>
        Public Property SelectedObject As DocObject

        ''' <summary>
        ''' A deep copy: sections, elements and properties are cloned, so editing the copy leaves
        ''' this document unchanged. An object that is not in this document stays selected as is.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim copy As DocumentData = DirectCast(MemberwiseClone(), DocumentData)
            copy.Sections = DirectCast(Sections.Clone(), SectionCollection)
            copy.Properties = DirectCast(Properties.Clone(), MyDocumentProperties)
            For sectionIndex As Integer = 0 To Sections.Count - 1
                If Sections(sectionIndex) Is SelectedObject Then
                    copy.SelectedObject = copy.Sections(sectionIndex)
                    Exit For
                End If
                Dim elementIndex As Integer = Sections(sectionIndex).DataElements.IndexOf(TryCast(SelectedObject, Element))
                If elementIndex >= 0 Then
                    copy.SelectedObject = copy.Sections(sectionIndex).DataElements(elementIndex)
                    Exit For
                End If
            Next
            Return copy
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Sections.Dispose()
                    Properties.Header.Dispose()
                    Properties.Footer.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
