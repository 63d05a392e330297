' Helper routines and data types for working with XML files and expression pattern strings.
' VerifyFilePath screens a path, and GetXmlDocument opens and parses it. Both report failure
' through a sentinel value (an empty string or Nothing) instead of throwing. GetDefaultPatterns
' builds a fresh list of pattern strings in which only the first two are enabled. ParseComponent
' and PatternItem are property holders that support shallow copying through ICloneable.
Imports System.Xml
Namespace AdvancedOps


    Friend Module MultipleOperationsUtilities


        ''' <summary>
        ''' Returns the path unchanged only when it names an existing file, so callers test the
        ''' result against an empty string instead of catching errors.
        ''' </summary>
        Public Function VerifyFilePath(ByVal filePath As String) As String
            ' In Visual Basic, comparing Nothing with String.Empty using = gives True, so a null
            ' path also yields an empty result here.
            If filePath = String.Empty Then
                Return String.Empty
            End If

            ' File.Exists returns False for directories and for paths it cannot check, so those
            ' cases also become an empty result.
            If Not System.IO.File.Exists(filePath) Then
                Return String.Empty
            End If

            Return filePath
        End Function


        Public Function GetXmlDocument(ByVal filePath As String) As XmlDocument

            Dim myXmlDocument As New XmlDocument
            Dim fileStream As System.IO.FileStream

            ' Clearing the resolver stops Load from fetching external resources, such as DTDs or
            ' entities, that the file refers to.
            myXmlDocument.XmlResolver = Nothing

            ' Every failure to open maps to Nothing. The derived exception types come before their
            ' bases, ArgumentException and IOException, because the first matching Catch wins.
            Try
                ' Read-only access with FileShare.None keeps other handles from opening the file
                ' while it is parsed. A file already locked elsewhere raises IOException, which is
                ' caught below.
                fileStream = System.IO.File.Open(filePath _
                                             , System.IO.FileMode.Open _
                                             , System.IO.FileAccess.Read _
                                             , System.IO.FileShare.None)
            Catch ex As ArgumentNullException
                Return Nothing
            Catch ex As ArgumentOutOfRangeException
                Return Nothing
            Catch ex As ArgumentException
                Return Nothing
            Catch ex As UnauthorizedAccessException
                Return Nothing
            Catch ex As NotSupportedException
                Return Nothing
            Catch ex As System.IO.DirectoryNotFoundException
                Return Nothing
            Catch ex As System.IO.PathTooLongException
                Return Nothing
            Catch ex As System.IO.FileNotFoundException
                Return Nothing
            Catch ex As System.IO.IOException
                Return Nothing
            End Try

            Try
                myXmlDocument.Load(fileStream)
            Catch ex As XmlException
                ' The stream is closed before returning, so malformed XML gives callers the same
                ' Nothing result as an unreadable file.
                fileStream.Close()
                Return Nothing
            End Try

            fileStream.Close()
            Return myXmlDocument
        End Function

        ''' <summary>
        ''' Builds a new collection on every call, so callers can edit or reorder it without
        ''' changing later defaults. Only the first two entries set Active; the rest keep Boolean's
        ''' default of False.
        ''' </summary>
        Public Function GetDefaultPatterns() As MyCollections.TCollection(Of ZallaLor.MathResourceStudio5.AdvancedOps.PatternItem)

            Dim patterns As MyCollections.TCollection(Of ZallaLor.MathResourceStudio5.AdvancedOps.PatternItem)

            patterns = New MyCollections.TCollection(Of ZallaLor.MathResourceStudio5.AdvancedOps.PatternItem)

            Dim pattern As PatternItem

            pattern = New PatternItem()
            pattern.Value = "n + n + n"
            pattern.Active = True
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "n + n + n + n"
            pattern.Active = True
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "d + d + d"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "n + n - n + n"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "n * n + n"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "n * (n + n)"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(n + n) * (n + n)"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(n + n) / n"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(n * n) - (n + n)"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "d * n"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "n + ne"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(n + n)e"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "n + ne + n + ne"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(n + n)e + (n + n)e"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "n * n * n"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(ne) * (ne) + n"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(de) * (de) + d"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = "(n + n)(n + n)"
            patterns.Add(pattern)

            pattern = New PatternItem()
            pattern.Value = " n(n + n)"
            patterns.Add(pattern)

            Return patterns

        End Function

    End Module

    ''' <summary>
    ''' Clone uses MemberwiseClone, a shallow copy. Because the String properties are immutable,
    ''' assigning new values on a clone leaves the original unchanged.
    ''' </summary>
    Public Class ParseComponent

        Implements ICloneable

        Public Property ParseType As AdvancedOpsComponentTypeEnumeration
        Public Property Symbol As Boolean
        ''' <summary>
        ''' Value and DisplayValue start as empty strings rather than Nothing. The two-argument
        ''' constructor still stores whatever value it receives, including Nothing.
        ''' </summary>
        Public Property Value As String = String.Empty
        Public Property DisplayValue As String = String.Empty
        Public Property Group As Integer
        Public Property Level As Integer

        Public Sub New()

        End Sub

        Public Sub New(ByVal type As AdvancedOpsComponentTypeEnumeration, ByVal value As String)
            Me.ParseType = type
            Me.Value = value
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedMe As ParseComponent

            clonedMe = MyBase.MemberwiseClone
            Return clonedMe
        End Function

    End Class
    ''' <summary>
    ''' Value has no initializer, so a new item's Value is Nothing until it is set, and Active
    ''' starts False.
    ''' </summary>
    Public Class PatternItem

        Implements ICloneable

        Public Sub New()

        End Sub

        Public Property Value As String
        Public Property Active As Boolean

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim clonedMe As PatternItem

            clonedMe = MyBase.MemberwiseClone
            Return clonedMe
        End Function

    End Class

End Namespace
