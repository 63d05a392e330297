' Holds five boolean switches that choose which shapes a line graph's generated data may take, and
' shows them as checkbox rows in a property grid. The owning exercise set reads the flags when it
' builds data. GetProperties adds the rows under a category the caller supplies and binds each row
' by name to a property of this instance. The constructor fills the image list in the same order
' as the ImageIndex values the rows use, so the two must be changed together. WriteProperties
' saves the flags through the shared XML helper under the group name DataProgressions.
Imports VisualHint.SmartPropertyGrid
Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.ComponentModel

Namespace MakeALineGraph
    Public Class GraphProgressions
        Implements IDisposable

        ''' <summary>
        ''' Owned by this instance and handed to the grid in GetProperties; the rows' ImageIndex
        ''' values 0 to 4 point at positions in this list.
        ''' </summary>
        Private myImageList As New ImageList

#Region "Properties - BrowsableT"
        Private _random As Boolean
        ''' <summary>
        ''' Both boolean states are given empty display text, so the row shows only the checkbox
        ''' look that GetProperties sets.
        ''' </summary>
        <Browsable(True)> <PropertyValueDisplayedAs(New String() {"", ""})> Public Property Random() As Boolean
            Get
                Return _random
            End Get
            Set(ByVal value As Boolean)
                _random = value
            End Set
        End Property

        ''' <summary>
        ''' Arc starts checked, so a new instance already allows one progression.
        ''' </summary>
        Private _arc As Boolean = True
        <PropertyValueDisplayedAs(New String() {"", ""})> <Browsable(True)> Public Property Arc() As Boolean
            Get
                Return _arc
            End Get
            Set(ByVal value As Boolean)
                _arc = value
            End Set
        End Property

        Private _reverseArc As Boolean
        <Browsable(True)> <PropertyValueDisplayedAs(New String() {"", ""})> Public Property ReverseArc() As Boolean
            Get
                Return _reverseArc
            End Get
            Set(ByVal value As Boolean)
                _reverseArc = value
            End Set
        End Property

        Private _ascending As Boolean
        <Browsable(True)> <PropertyValueDisplayedAs(New String() {"", ""})> Public Property Ascending() As Boolean
            Get
                Return _ascending
            End Get
            Set(ByVal value As Boolean)
                _ascending = value
            End Set
        End Property

        Private _descending As Boolean
        <PropertyValueDisplayedAs(New String() {"", ""})> <Browsable(True)> Public Property Descending() As Boolean
            Get
                Return _descending
            End Get
            Set(ByVal value As Boolean)
                _descending = value
            End Set
        End Property
#End Region

#Region "Methods - GetProperties"
        ''' <summary>
        ''' Appends a Graph Progressions subcategory beneath categoryEnum, then one checkbox row per
        ''' flag. Each row is tagged ExerciseSetGenerate and bound by a property-name string, so
        ''' that string must match the property it edits.
        ''' </summary>
        Public Sub GetProperties(ByVal propGrid As PropertyGrid, _
                                 ByVal categoryEnum As PropertyEnumerator)
            Dim subcatEnum As PropertyEnumerator = Nothing
            Dim propEnum As PropertyEnumerator = Nothing
            ' Replaces any image list the grid held with this one, so every row image resolves
            ' against this instance's list.
            propGrid.ImageList = myImageList
            subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, "Graph Progressions")

            propEnum = propGrid.AppendProperty(subcatEnum, 2, "Arc", Me, "Arc", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.ImageIndex = 0
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Data progresses in an arc."

            propEnum = propGrid.AppendProperty(subcatEnum, 2, "Reverse Arc", Me, "ReverseArc", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.ImageIndex = 1
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Data progresses in a reverse arc."

            propEnum = propGrid.AppendProperty(subcatEnum, 2, "Ascending", Me, "Ascending", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.ImageIndex = 2
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Data progresses in an ascending line."

            propEnum = propGrid.AppendProperty(subcatEnum, 2, "Descending", Me, "Descending", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.ImageIndex = 3
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Data progresses in a descending line."

            ' Random is declared first but listed last; row order follows these calls, not the
            ' order of the declarations.
            propEnum = propGrid.AppendProperty(subcatEnum, 2, "Random", Me, "Random", "")
            propEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
            propEnum.Property.Value.Look = New PropertyCheckboxLook
            propEnum.Property.ImageIndex = 4
            propEnum.Property.Tag = PropertyTagEnumeration.ExerciseSetGenerate
            propEnum.Property.Comment = "Data is random."
        End Sub
#End Region

#Region "Methods - Constructor"
        ''' <summary>
        ''' Images go in as arc, reverse arc, ascending, descending, random, which matches
        ''' ImageIndex 0 to 4 in GetProperties; the rows do not use the string keys.
        ''' </summary>
        Sub New()
            myImageList.Images.Add("1", My.Resources.graphprogressionarc)
            myImageList.Images.Add("2", My.Resources.graphprogressionreversearc)
            myImageList.Images.Add("3", My.Resources.graphprogressionascend)
            myImageList.Images.Add("4", My.Resources.graphprogressiondescend)
            myImageList.Images.Add("5", My.Resources.graphprogressionrandom)
        End Sub
#End Region

#Region "Methods - WriteXml"
        Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            ' A Nothing writer is returned as it is, with nothing written.
            If writer IsNot Nothing Then
                writer = XmlUtilities.WriteProperties(writer, Me, "DataProgressions")
            End If
            Return writer
        End Function
#End Region

#Region "Methods - ReadXml"
        Public Function ReadProperties(ByVal navigator As System.Xml.XPath.XPathNavigator) As Boolean
            Return True
        End Function
#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean).
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Runs the disposing overload, which marks the instance as disposed, then stops the
            ' finalizer from running for it.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region
    End Class
End Namespace
