' Windows Forms user control that hosts one open document: its data, pages, display, zoom, page
' bounds and undo history, plus a property grid for editing the selected section or element.
' SetupNewDocument builds a fresh document in a fixed order. It loads properties and print
' settings, wires the grid's events, builds the header and footer, adds the first page, draws it
' and records the undo starting point. The navigation methods keep CurrentPageIndex between 0 and
' the page count minus one, and redraw only when the index changes. The Load handler restores the
' options bar width and then clears m_isLoading, so Bar1 resizes are saved to settings only after
' loading ends.
#Region "Imports"

Imports ZallaLor.MathResourceStudio5.Enumerations
Imports System.IO.Packaging
Imports System.Math
Imports System.Threading.Thread
Imports ZallaLor.MathResourceStudio5.Utility
Imports ZallaLor.MathResourceStudio5.UndoRedoActions

#End Region

Partial Public Class UDocument
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

    Public WithEvents ElementPropertyGrid As New MyPropertyGridCollection
    Public WithEvents MyPrintDocument As New Printing.PrintDocument

    ''' <summary>
    ''' Stays True until UDocument_Load finishes, and Bar1_Resize checks it so that layout during
    ''' startup does not overwrite the saved bar width.
    ''' </summary>
    Private m_isLoading As Boolean = True
    Private _title As String = String.Empty
    Private _filePath As String = String.Empty

    Private _documentData As New DocData.DocumentData
    Private _documentPages As New DocumentPages
    Private _documentDisplay As New DocumentDisplay
    ''' <summary>
    ''' Field default only; both constructors replace it with the DocumentZoom value from the
    ''' application settings.
    ''' </summary>
    Private _zoom As Integer = 70
    Private _boundsWidth As Integer = 850
    Private _boundsHeight As Integer = 1100
    Private _undoRedo As New UndoRedo

    Public Property ID As Long
        Get
            Return _id
        End Get
        Set(value As Long)
            _id = value
        End Set
    End Property

    Public Property Title As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
        End Set
    End Property

    Public Property FilePath As String
        Get
            Return _filePath
        End Get
        Set(value As String)
            _filePath = value
        End Set
    End Property

    Public Property OpeningSavedDocument As Boolean
        Get
            Return _openingSavedDocument
        End Get
        Set(value As Boolean)
            _openingSavedDocument = value
        End Set
    End Property

    Public Property DocumentData As DocData.DocumentData
        Get
            Return _documentData
        End Get
        Set(value As DocData.DocumentData)
            _documentData = value
        End Set
    End Property

    Public Property CurrentPageIndex As Integer
        Get
            Return _currentPageIndex
        End Get
        Set(value As Integer)
            _currentPageIndex = value
        End Set
    End Property

    Public Property DocumentPages As DocumentPages
        Get
            Return _documentPages
        End Get
        Set(value As DocumentPages)
            _documentPages = value
        End Set
    End Property

    Public Property DocumentDisplay As DocumentDisplay
        Get
            Return _documentDisplay
        End Get
        Set(value As DocumentDisplay)
            _documentDisplay = value
        End Set
    End Property

    Public Property Zoom As Integer
        Get
            Return _zoom
        End Get
        Set(value As Integer)
            _zoom = value
        End Set
    End Property

    Public Property BoundsWidth As Integer
        Get
            Return _boundsWidth
        End Get
        Set(value As Integer)
            _boundsWidth = value
        End Set
    End Property

    Public Property BoundsHeight As Integer
        Get
            Return _boundsHeight
        End Get
        Set(value As Integer)
            _boundsHeight = value
        End Set
    End Property

    Public Property UndoRedo As UndoRedo
        Get
            Return _undoRedo
        End Get
        Set(value As UndoRedo)
            _undoRedo = value
        End Set
    End Property

    Public Property BlockUndoAdd As Boolean
        Get
            Return _blockUndoAdd
        End Get
        Set(value As Boolean)
            _blockUndoAdd = value
        End Set
    End Property

    Friend Property IsChanged As Boolean
        Get
            Return _isChanged
        End Get
        Set(value As Boolean)
            _isChanged = value
        End Set
    End Property

#End Region

#Region "Constructors and Load"

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Zoom = FormWorkspace.AppSettings.DocumentZoom

    End Sub

    ''' <summary>
    ''' Same setup as the parameterless constructor, except that the title is also written straight
    ''' to the backing field.
    ''' </summary>
    Sub New(ByVal title As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Zoom = FormWorkspace.AppSettings.DocumentZoom
        _title = title

    End Sub

    ''' <summary>
    ''' LoadDocking runs while m_isLoading is still True. Any Bar1 resize it triggers therefore does
    ''' not write the restored width back into the settings.
    ''' </summary>
    Private Sub UDocument_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        LoadDocking()

        m_isLoading = False

    End Sub

#End Region

#Region "Form Setup"

    ''' <summary>
    ''' The grid is added to the panel before its own Setup call runs.
    ''' </summary>
    Public Sub FormSetup()

        PanelExPropertyGrid.Controls.Add(ElementPropertyGrid)
        ElementPropertyGrid.Setup()

    End Sub

#End Region

#Region "Add Handlers"

    ''' <summary>
    ''' Subscribes this control to the grid's refresh, page change, exercise set and edit events. It
    ''' is called once from SetupNewDocument, and a second call would attach every handler again, so
    ''' each event would be handled twice.
    ''' </summary>
    Private Sub AddHandlers()

        Try
            AddHandler ElementPropertyGrid.OnDocumentRefresh, AddressOf OnDocumentRefresh
            AddHandler ElementPropertyGrid.OnChangePage, AddressOf OnChangePage
            AddHandler ElementPropertyGrid.OnExerciseSetGenerate, AddressOf OnExerciseSetGenerate
            AddHandler ElementPropertyGrid.OnExerciseSetUpdate, AddressOf OnExerciseSetUpdate
            AddHandler ElementPropertyGrid.OnExerciseSetUpdateSecondary, AddressOf OnExerciseSetUpdateSecondary
            AddHandler ElementPropertyGrid.OnEdit, AddressOf OnEdit

        Catch ex As AccessViolationException

        End Try


    End Sub

#End Region

#Region "Navigation"


    Private Sub ButtonItemNavigateFirst_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNavigateFirst.Click

        NavigateFirst()

    End Sub

    Private Sub ButtonItemNavigatePrevious_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNavigatePrevious.Click

        NavigatePrevious()

    End Sub

    Private Sub ButtonItemNavigateNext_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNavigateNext.Click

        NavigateNext()

    End Sub

    Private Sub ButtonItemNavigateLast_Click(sender As Object, e As System.EventArgs) Handles ButtonItemNavigateLast.Click

        NavigateLast()

    End Sub

    ''' <summary>
    ''' Does nothing when already on the first page, so no redraw happens.
    ''' </summary>
    Sub NavigateFirst()

        If CurrentPageIndex > 0 Then

            CurrentPageIndex = 0

            DrawPage(CurrentPageIndex)

        End If

    End Sub

    Public Sub NavigatePrevious()

        If CurrentPageIndex > 0 Then

            CurrentPageIndex -= 1

            DrawPage(CurrentPageIndex)

        End If

    End Sub

    Public Sub NavigateNext()

        ' The upper limit is Count - 1. With 3 pages and index 2, 2 < 2 is false and nothing
        ' happens. With no pages the limit is -1, so index 0 never advances.
        If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then

            CurrentPageIndex += 1

            DrawPage(CurrentPageIndex)

        End If

    End Sub

    Public Sub NavigateLast()

        ' Jumps straight to the last index, for example to 4 in a 5-page document, and redraws
        ' only if it was not already there.
        If CurrentPageIndex < DocumentPages.Pages.Count - 1 Then

            CurrentPageIndex = DocumentPages.Pages.Count - 1

            DrawPage(CurrentPageIndex)

        End If

    End Sub

    ''' <summary>
    ''' Shows the position as 1-based text. Index 0 of 3 pages gives "1 of 3", with First and
    ''' Previous disabled and Next and Last enabled. With fewer than 2 pages all four buttons are
    ''' disabled.
    ''' </summary>
    Private Sub UpdateNavigationState()

        LabelNavigatePosition.Text = CStr(CurrentPageIndex + 1) & " of " & CStr(DocumentPages.Pages.Count)

        ' All buttons are enabled first, then the ones at whichever end the index sits on are
        ' turned off. A middle page keeps all four enabled.
        If DocumentPages.Pages.Count >= 2 Then

            ButtonItemNavigateFirst.Enabled = True
            ButtonItemNavigatePrevious.Enabled = True
            ButtonItemNavigateNext.Enabled = True
            ButtonItemNavigateLast.Enabled = True

            If CurrentPageIndex = 0 Then
                ButtonItemNavigateFirst.Enabled = False
                ButtonItemNavigatePrevious.Enabled = False
            End If

            If CurrentPageIndex = DocumentPages.Pages.Count - 1 Then
                ButtonItemNavigateNext.Enabled = False
                ButtonItemNavigateLast.Enabled = False
            End If

        Else

            ButtonItemNavigateFirst.Enabled = False
            ButtonItemNavigatePrevious.Enabled = False
            ButtonItemNavigateNext.Enabled = False
            ButtonItemNavigateLast.Enabled = False


        End If

    End Sub

#End Region

#Region "Docking"

    Public Sub LoadDocking()

        ' Restores the options panel width saved by Bar1_Resize in an earlier session.
        DockContainerItem1.Width = FormWorkspace.AppSettings.BarOptionsWidth

    End Sub

    ''' <summary>
    ''' Resets the cursor to the default whenever the bar gains focus or is clicked.
    ''' </summary>
    Private Sub Bar1_GotFocus(sender As Object, e As System.EventArgs) Handles Bar1.GotFocus

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Bar1_MouseDown(sender As Object, e As MouseEventArgs) Handles Bar1.MouseDown

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Saves every user resize of the bar to the application settings, so LoadDocking can restore
    ''' it next time.
    ''' </summary>
    Private Sub Bar1_Resize(sender As Object, e As System.EventArgs) Handles Bar1.Resize

        If Not m_isLoading Then

            FormWorkspace.AppSettings.BarOptionsWidth = DockContainerItem1.Width

        End If

    End Sub

#End Region

#Region "ToolStrip Options"

    Private Sub ToolStripButtonCollapseAll_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonCollapseAll.Click

        ' Passing False collapses every grid entry, and the Expand button passes True.
        ElementPropertyGrid.ExpandAllProperties(False)
    End Sub

    Private Sub ToolStripButtonExpandAll_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonExpandAll.Click

        ElementPropertyGrid.ExpandAllProperties(True)

    End Sub

    ''' <summary>
    ''' Saves options for whichever item is selected. A selected section is saved directly;
    ''' otherwise the active element inside the active section is saved.
    ''' </summary>
    Private Sub ToolStripButtonSaveOptions_Click(sender As Object, e As System.EventArgs) Handles ToolStripButtonSaveOptions.Click

        Dim sect As DocData.Section = AcquireActiveDataSection()

        If DocumentData.SelectedObject.ObjectType = ObjectTypeEnumeration.Section Then

            SaveSectionOptions(sect)

        Else

            Dim elm As DocData.Element

            elm = sect.AcquireActiveDataElement

            SaveElementOptions(elm)


        End If

    End Sub

#End Region

#Region "Setup New Document"

    ''' <summary>
    ''' The order matters: properties and print settings load before the header and footer are built
    ''' from DocumentData.Properties. The first page is added before page 0 is drawn.
    ''' </summary>
    Friend Sub SetupNewDocument()

        LoadDocumentProperties()

        LoadDefaultHeaderProperties()

        LoadDefaultFooterProperties()

        LoadGlobalPrintProperties()

        ' Handlers are attached here, so grid events reach this control only after a new document
        ' has been set up.
        AddHandlers()

        SetPrinterAndPageSettings()

        ' Header and footer are built from the properties loaded above, before any page exists.
        DocumentPages.ConstructHeader(DocumentData.Properties.Header)
        DocumentPages.ConstructFooter(DocumentData.Properties.Footer)

        DocumentPages.AddNewPage()

        DrawPage(0)

        ' Records the fully built document as the starting undo state, after the first page has
        ' been drawn.
        UndoRedo.SetCurrent(DocumentData)

    End Sub

#End Region

End Class
