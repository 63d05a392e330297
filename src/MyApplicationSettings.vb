Imports System.ComponentModel

''' <summary>
''' Holds the user's preferences. WriteProperties saves them to appsettings.xml in the application
''' data folder, and ReadProperties loads them back. The field initializers stay in effect when that
''' file is missing, cannot be opened or does not parse.
''' </summary>
Public Class MyApplicationSettings : Implements IDisposable

    Public Sub New()
    End Sub
    Private _appWindowLocationSize As New WindowLocationSize
    ''' <summary>
    ''' Gets or sets the Window Location and Size for the Application Window.
    ''' </summary>
    Public Property AppWindowLocationSize() As WindowLocationSize
        Get
            Return _appWindowLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _appWindowLocationSize = value
        End Set
    End Property
    ''' <summary>
    ''' This uses EditorLocationSize rather than WindowLocationSize, so its defaults are 750 x 500
    ''' with splitter 250 instead of 780 x 580 with splitter 450.
    ''' </summary>
    Private _pictureEditorLocationSize As New EditorLocationSize
    ''' <summary>
    ''' Gets or sets the Window Location and Size for the Picture Editor Window.
    ''' </summary>
    Public Property PictureEditorLocationSize() As EditorLocationSize
        Get
            Return _pictureEditorLocationSize
        End Get
        Set(ByVal value As EditorLocationSize)
            _pictureEditorLocationSize = value
        End Set
    End Property
    Private _customTextEditorLocationSize As New WindowLocationSize
    ''' <summary>
    ''' Gets or sets the Window Location and Size for the CustomText Editor Window.
    ''' </summary>
    Public Property CustomTextEditorLocationSize() As WindowLocationSize
        Get
            Return _customTextEditorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _customTextEditorLocationSize = value
        End Set
    End Property
    Private _helpWindowLocationSize As New WindowLocationSize
    ''' <summary>
    ''' Gets or sets the Window Location and Size for the Help Window.
    ''' </summary>
    Public Property HelpWindowLocationSize() As WindowLocationSize
        Get
            Return _helpWindowLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _helpWindowLocationSize = value
        End Set
    End Property
    Private _imageSelectorLocationSize As New WindowLocationSize
    ''' <summary>
    ''' Gets or sets the Window Location and Size for the Image Selector Window.
    ''' </summary>
    Public Property ImageSelectorLocationSize() As WindowLocationSize
        Get
            Return _imageSelectorLocationSize
        End Get
        Set(ByVal value As WindowLocationSize)
            _imageSelectorLocationSize = value
        End Set
    End Property

    ''' <summary>
    ''' This is a plain Integer. Nothing in this class checks it against the three alternate sets.
    ''' </summary>
    Private _numberWordsSelected As Integer
    ''' <summary>
    ''' Which of the NumberWords Collections should be used in Substitutions.
    ''' </summary>
    <Browsable(True)> _
    Property NumberWordsSelected() As Integer
        Get
            Return _numberWordsSelected
        End Get
        Set(ByVal value As Integer)
            _numberWordsSelected = value
        End Set
    End Property

    ''' <summary>
    ''' WriteProperties and ReadProperties name only the three alternate sets explicitly.
    ''' StringUtilities.ProcessCurrentlyActiveNumberWordSet is called on either side of the read.
    ''' </summary>
    Private _numberWordsActive As New NumberWords
    ''' <summary>
    ''' The number words that are currently active.
    ''' </summary>
    Property NumberWordsActive() As NumberWords
        Get
            Return _numberWordsActive
        End Get
        Set(ByVal value As NumberWords)
            _numberWordsActive = value
        End Set
    End Property

    ''' <summary>
    ''' This set is written only when it holds at least one word, so an empty set produces no
    ''' element in appsettings.xml.
    ''' </summary>
    Private _numberWordsAlternate1 As New NumberWords
    ''' <summary>
    ''' The set of NumberWords that are idle.
    ''' </summary>
    Property NumberWordsAlternate1() As NumberWords
        Get
            Return _numberWordsAlternate1
        End Get
        Set(ByVal value As NumberWords)
            _numberWordsAlternate1 = value
        End Set
    End Property

    Private _numberWordsAlternate2 As New NumberWords
    ''' <summary>
    ''' The set of NumberWords that are idle.
    ''' </summary>
    Property NumberWordsAlternate2() As NumberWords
        Get
            Return _numberWordsAlternate2
        End Get
        Set(ByVal value As NumberWords)
            _numberWordsAlternate2 = value
        End Set
    End Property

    Private _numberWordsAlternate3 As New NumberWords
    ''' <summary>
    ''' The set of NumberWords that are idle.
    ''' </summary>
    Property NumberWordsAlternate3() As NumberWords
        Get
            Return _numberWordsAlternate3
        End Get
        Set(ByVal value As NumberWords)
            _numberWordsAlternate3 = value
        End Set
    End Property

    Private _appScreen As String = String.Empty
    ''' <summary>
    ''' Gets or Sets the Application Screen Settings.
    ''' </summary>
    <Browsable(True)> _
    Public Property AppScreen() As String
        Get
            Return _appScreen
        End Get
        Set(ByVal Value As String)
            _appScreen = Value
        End Set
    End Property

    Private _quickAccessLayout As String = String.Empty
    ''' <summary>
    ''' Gets or Sets the Quick Access Layout Settings.
    ''' </summary>
    <Browsable(True)> _
    Public Property QuickAccessLayout() As String
        Get
            Return _quickAccessLayout
        End Get
        Set(ByVal Value As String)
            _quickAccessLayout = Value
        End Set
    End Property

    Private _barItemsWidth As Integer = 250
    ''' <summary>
    ''' Gets or Sets the width of the Items ItemTabControl.
    ''' </summary>
    <Browsable(True)> _
    Public Property BarItemsWidth() As Integer
        Get
            Return _barItemsWidth
        End Get
        Set(ByVal Value As Integer)
            _barItemsWidth = Value
        End Set
    End Property

    Private _barOptionsWidth As Integer = 350
    ''' <summary>
    ''' Gets or Sets the width of the Options ItemTabControl.
    ''' </summary>
    <Browsable(True)> _
    Public Property BarOptionsWidth() As Integer
        Get
            Return _barOptionsWidth
        End Get
        Set(ByVal Value As Integer)
            _barOptionsWidth = Value
        End Set
    End Property

    Private _documents As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Documents Folder for Data Files.
    ''' </summary>
    ''' <remarks>Usually defaults to My Documents.</remarks>
    <Browsable(True)> _
    Public Property DocumentsFolder() As String
        Get
            Return _documents
        End Get
        Set(ByVal Value As String)
            _documents = Value
        End Set
    End Property
    ''' <summary>
    ''' This is read-only so every caller shares one collection. ReadProperties loads into this same
    ''' instance rather than replacing it.
    ''' </summary>
    Private _recentDocuments As New RecentDocumentCollection
    ''' <summary>
    ''' Gets or sets a Document.
    ''' </summary>
    Public ReadOnly Property RecentDocuments() As RecentDocumentCollection
        Get
            Return _recentDocuments
        End Get
    End Property
    ''' <summary>
    ''' This is built once when the object is created. For example, a StartupPath of C:\Studio gives
    ''' C:\Studio\Clipart. A backslash is appended without checking for a trailing one.
    ''' </summary>
    Private _clipartFolder As String = Application.StartupPath & "\Clipart"
    ''' <summary>
    ''' Gets or sets the Clip Art Folder.
    ''' </summary>
    <Browsable(True)> _
    Public Property ClipartFolder() As String
        Get
            Return _clipartFolder
        End Get
        Set(ByVal Value As String)
            _clipartFolder = Value
        End Set
    End Property
    Private _defaultImageImportSize As Integer = 800
    ''' <summary>
    ''' Gets or sets the Default Import Image Size.
    ''' </summary>
    <Browsable(True)> _
    Public Property DefaultImageImportSize() As Integer
        Get
            Return _defaultImageImportSize
        End Get
        Set(ByVal Value As Integer)
            _defaultImageImportSize = Value
        End Set
    End Property

    Private _defaultInterfaceFont As String = "Verdana"
    ''' <summary>
    ''' The current interface font.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Defaults to "Verdana" which is the default interface in MathResourceStudio 5.0.</remarks>
    Public Property DefaultInterfaceFont() As String
        Get
            Return _defaultInterfaceFont
        End Get
        Set(ByVal Value As String)
            _defaultInterfaceFont = Value
        End Set
    End Property

    Private _defaultWorksheetFont As String = "Arial"
    ''' <summary>
    ''' The default font for Worksheets.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Defaults to "Arial"</remarks>
    Public Property DefaultWorksheetFont() As String
        Get
            Return _defaultWorksheetFont
        End Get
        Set(ByVal Value As String)
            _defaultWorksheetFont = Value
        End Set
    End Property

    Private _defaultUserFont As String = "Arial"
    ''' <summary>
    ''' Default font for user fields and input boxes.
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>Defaults to "Arial"</remarks>
    Public Property DefaultUserFont() As String
        Get
            Return _defaultUserFont
        End Get
        Set(ByVal Value As String)
            _defaultUserFont = Value
        End Set
    End Property

    Private _documentZoom As Integer = 70
    ''' <summary>
    ''' Gets or sets the Document Zoom.
    ''' </summary>
    <Browsable(True)> _
    Public Property DocumentZoom() As Integer
        Get
            Return _documentZoom
        End Get
        Set(ByVal Value As Integer)
            _documentZoom = Value
        End Set
    End Property

    Private _autoSpellchecker As Boolean
    ''' <summary>
    ''' Turns the autospellchecker on and off.
    ''' </summary>
    ''' <value>Boolean.</value>
    ''' <remarks>Defaults to off.</remarks>
    <Browsable(True)> _
    Public Property AutoSpellchecker() As Boolean
        Get
            Return _autoSpellchecker
        End Get
        Set(ByVal Value As Boolean)
            _autoSpellchecker = Value
        End Set
    End Property
    Private _activityFolders As New TreeViewFolders
    ''' <summary>
    ''' Treeview Folders for Activities Treeview.
    ''' </summary>
    Public Property ActivityFolders() As TreeViewFolders
        Get
            Return _activityFolders
        End Get
        Set(ByVal Value As TreeViewFolders)
            _activityFolders = Value
        End Set
    End Property
    Private _dataFolder As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Data Folder.
    ''' </summary>
    ''' <remarks>Stores .xml files and other information that ships with the application.</remarks>
    <Browsable(True)> _
    Public Property DataFolder() As String
        Get
            Return _dataFolder
        End Get
        Set(ByVal Value As String)
            _dataFolder = Value
        End Set
    End Property
    Private _multipleOpsPatternsFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Multiple Operations Patterns File.
    ''' </summary>
    <Browsable(True)> _
    Public Property MultipleOpsPatternsFilePath() As String
        Get
            Return _multipleOpsPatternsFilePath
        End Get
        Set(ByVal Value As String)
            _multipleOpsPatternsFilePath = Value
        End Set
    End Property

    Private _templatesAdditionFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Addition Data File.
    ''' </summary>
    <Browsable(True)> _
    Public Property TemplatesAdditionFilePath() As String
        Get
            Return _templatesAdditionFilePath
        End Get
        Set(ByVal Value As String)
            _templatesAdditionFilePath = Value
        End Set
    End Property
    Private _templatesSubtractionFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Subtraction Data File.
    ''' </summary>
    <Browsable(True)> _
    Public Property TemplatesSubtractionFilePath() As String
        Get
            Return _templatesSubtractionFilePath
        End Get
        Set(ByVal Value As String)
            _templatesSubtractionFilePath = Value
        End Set
    End Property
    Private _templatesSimpleInterestFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Simple Interest Data File.
    ''' </summary>
    <Browsable(True)> _
    Public Property TemplatesSimpleInterestFilePath() As String
        Get
            Return _templatesSimpleInterestFilePath
        End Get
        Set(ByVal Value As String)
            _templatesSimpleInterestFilePath = Value
        End Set
    End Property
    Private _templatesCompoundInterestFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Compound Interest Data File.
    ''' </summary>
    <Browsable(True)> _
    Public Property TemplatesCompoundInterestFilePath() As String
        Get
            Return _templatesCompoundInterestFilePath
        End Get
        Set(ByVal Value As String)
            _templatesCompoundInterestFilePath = Value
        End Set
    End Property
    Private _templatesWagesFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Wages Data File.
    ''' </summary>
    <Browsable(True)> _
    Public Property TemplatesWagesFilePath() As String
        Get
            Return _templatesWagesFilePath
        End Get
        Set(ByVal Value As String)
            _templatesWagesFilePath = Value
        End Set
    End Property
    Private _templatesShoppingFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Shopping Data File.
    ''' </summary>
    <Browsable(True)> _
    Public Property TemplatesShoppingFilePath() As String
        Get
            Return _templatesShoppingFilePath
        End Get
        Set(ByVal Value As String)
            _templatesShoppingFilePath = Value
        End Set
    End Property
    Private _smallImageCollectionFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Small Image Collection File.
    ''' </summary>
    <Browsable(True)> _
    Public Property SmallImageCollectionFilePath() As String
        Get
            Return _smallImageCollectionFilePath
        End Get
        Set(ByVal Value As String)
            _smallImageCollectionFilePath = Value
        End Set
    End Property
    Private _problemObjectsFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Problem Objects Data file.
    ''' </summary>
    <Browsable(True)> _
    Public Property ProblemObjectsFilePath() As String
        Get
            Return _problemObjectsFilePath
        End Get
        Set(ByVal Value As String)
            _problemObjectsFilePath = Value
        End Set
    End Property
    Private _problemNamesFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Problem Names File.
    ''' </summary>
    <Browsable(True)> _
    Public Property ProblemNamesFilePath() As String
        Get
            Return _problemNamesFilePath
        End Get
        Set(ByVal Value As String)
            _problemNamesFilePath = Value
        End Set
    End Property
    Private _shoppingItemsFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Shopping Items File.
    ''' </summary>
    <Browsable(True)> _
    Public Property ShoppingItemsFilePath() As String
        Get
            Return _shoppingItemsFilePath
        End Get
        Set(ByVal Value As String)
            _shoppingItemsFilePath = Value
        End Set
    End Property
    Private _lineGraphDataLabelsFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Line Graph Data Labels File.
    ''' </summary>
    <Browsable(True)> _
    Public Property LineGraphDataLabelsFilePath() As String
        Get
            Return _lineGraphDataLabelsFilePath
        End Get
        Set(ByVal Value As String)
            _lineGraphDataLabelsFilePath = Value
        End Set
    End Property
    Private _barGraphDataLabelsFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Bar Graph Data Labels File.
    ''' </summary>
    <Browsable(True)> _
    Public Property BarGraphDataLabelsFilePath() As String
        Get
            Return _barGraphDataLabelsFilePath
        End Get
        Set(ByVal Value As String)
            _barGraphDataLabelsFilePath = Value
        End Set
    End Property
    Private _equationsIPatternsFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Equations and Patterns File.
    ''' </summary>
    <Browsable(True)> _
    Public Property EquationsIPatternsFilePath() As String
        Get
            Return _equationsIPatternsFilePath
        End Get
        Set(ByVal Value As String)
            _equationsIPatternsFilePath = Value
        End Set
    End Property
    Private _definedVariablePatternsFilePath As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Defined Variable Patterns File.
    ''' </summary>
    <Browsable(True)> _
    Public Property DefinedVariablePatternsFilePath() As String
        Get
            Return _definedVariablePatternsFilePath
        End Get
        Set(ByVal Value As String)
            _definedVariablePatternsFilePath = Value
        End Set
    End Property
    Private _customTextFolder As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Custom Text Folder.
    ''' </summary>
    <Browsable(True)> _
    Public Property CustomTextFolder() As String
        Get
            Return _customTextFolder
        End Get
        Set(ByVal Value As String)
            _customTextFolder = Value
        End Set
    End Property
    Private _customTextFile As String = String.Empty
    ''' <summary>
    ''' Gets or sets the Custom Text File.
    ''' </summary>
    <Browsable(True)> _
    Public Property CustomTextFile() As String
        Get
            Return _customTextFile
        End Get
        Set(ByVal Value As String)
            _customTextFile = Value
        End Set
    End Property
    ''' <summary>
    ''' The write side always uses the fixed prefix "PrintMenuSettings". Whatever prefix the read
    ''' side passes has to match it for saved values to come back.
    ''' </summary>
    Private _myPrintDialogSettings As New PrintMenuSettings
    ''' <summary>
    ''' Gets or sets the a copy of the Print Menu Settings.
    '''</summary>
    Public Property MyPrintDialogSettings() As PrintMenuSettings
        Get
            Return _myPrintDialogSettings
        End Get
        Set(ByVal Value As PrintMenuSettings)
            _myPrintDialogSettings = Value
        End Set
    End Property
    Private _horizontalDivisionFormat As Integer
    ''' <summary>
    ''' Gets or sets the Horizontal Division Format
    ''' </summary>
    <Browsable(True)> _
    Public Property HorizontalDivisionFormat() As Integer
        Get
            Return _horizontalDivisionFormat
        End Get
        Set(ByVal Value As Integer)
            _horizontalDivisionFormat = Value
        End Set
    End Property
    Private _verticalDivisionFormat As Integer
    ''' <summary>
    ''' Gets or sets the Vertical Division Format.
    ''' </summary>
    <Browsable(True)> _
    Public Property VerticalDivisionFormat() As Integer
        Get
            Return _verticalDivisionFormat
        End Get
        Set(ByVal Value As Integer)
            _verticalDivisionFormat = Value
        End Set
    End Property
    Private _multiplicationOfFormat As String = "of"
    ''' <summary>
    ''' Gets or sets the Multiplication Of Format
    ''' </summary>
    <Browsable(True)> _
    Public Property MultiplicationOfFormat() As String
        Get
            Return _multiplicationOfFormat
        End Get
        Set(ByVal Value As String)
            _multiplicationOfFormat = Value
        End Set
    End Property
    Private _backupInterval As Integer = 2
    ''' <summary>
    ''' Gets or sets the Backup Interval.
    ''' </summary>
    <Browsable(True)> _
    Public Property BackupInterval() As Integer
        Get
            Return _backupInterval
        End Get
        Set(ByVal Value As Integer)
            _backupInterval = Value
        End Set
    End Property

    Private _printSettings As New ZallaLor.MathResourceStudio5.Properties.Common.PrintSettings
    ''' <summary>
    ''' Gets or sets the PrintSettings for Printing and Saving As PDF.
    ''' </summary>
    Public Property PrintSettings() As ZallaLor.MathResourceStudio5.Properties.Common.PrintSettings
        Get
            Return _printSettings
        End Get
        Set(ByVal value As ZallaLor.MathResourceStudio5.Properties.Common.PrintSettings)
            _printSettings = value
        End Set
    End Property

    ''' <summary>
    ''' This defaults to False, so a new install starts with global print settings inactive.
    ''' </summary>
    Private _globalPrintSettingsActive As Boolean
    ''' <summary>
    ''' Out of the two printsettings (global and local, Global is active.)
    ''' </summary>
    ''' <value>Boolean.</value>
    <Browsable(True)> _
    Public Property GlobalPrintSettingsActive() As Boolean
        Get
            Return _globalPrintSettingsActive
        End Get
        Set(ByVal value As Boolean)
            _globalPrintSettingsActive = value
        End Set
    End Property

    Private _defaultDocumentHeaderProperties As New DocumentHeaderProperties
    ''' <summary>
    ''' Gets or sets the default DocumentHeaderProperties.
    ''' </summary>
    Public Property DefaultDocumentHeaderProperties() As DocumentHeaderProperties
        Get
            Return _defaultDocumentHeaderProperties
        End Get
        Set(ByVal value As DocumentHeaderProperties)
            _defaultDocumentHeaderProperties = value
        End Set
    End Property

    Private _defaultDocumentFooterProperties As New DocumentFooterProperties
    ''' <summary>
    ''' Gets or sets the default DocumentFooterProperties.
    ''' </summary>
    Public Property DefaultDocumentFooterProperties() As DocumentFooterProperties
        Get
            Return _defaultDocumentFooterProperties
        End Get
        Set(ByVal value As DocumentFooterProperties)
            _defaultDocumentFooterProperties = value
        End Set
    End Property

    Private _interfaceTheme As String = "Blue"
    ''' <summary>
    ''' Gets or sets the Interface Theme
    ''' </summary>
    <Browsable(True)> _
    Public Property InterfaceTheme() As String
        Get
            Return _interfaceTheme
        End Get
        Set(ByVal Value As String)
            _interfaceTheme = Value
        End Set
    End Property

    Private _spellingDictionaryName As String = "English (U.S.)"
    ''' <summary>
    ''' Gets the current Spell Check dictionary.
    ''' </summary>
    <Browsable(True)> _
    Public Property SpellingDictionaryName() As String
        Get
            Return _spellingDictionaryName
        End Get
        Set(ByVal Value As String)
            _spellingDictionaryName = Value
        End Set
    End Property

    Private _spellCheckerLocation As New WindowLocation
    ''' <summary>
    ''' Gets or sets the location of the SpellChecker Window.
    ''' </summary>
    Public Property SpellCheckerLocation() As WindowLocation
        Get
            Return _spellCheckerLocation
        End Get
        Set(ByVal Value As WindowLocation)
            _spellCheckerLocation = Value
        End Set
    End Property

    Private _customTextEditorAutoSpell As Boolean
    ''' <summary>
    ''' Gets or sets auto spell check for the Custom Text Editor.
    ''' </summary>
    <Browsable(True)> _
    Public Property CustomTextEditorAutoSpell() As Boolean
        Get
            Return _customTextEditorAutoSpell
        End Get
        Set(ByVal value As Boolean)
            _customTextEditorAutoSpell = value
        End Set
    End Property


    Private _keyColor As Color = Color.Red
    ''' <summary>
    ''' Gets or sets the key color's (used in clip art and equations) color.
    ''' </summary>
    <Browsable(True)> _
    Public Property KeyColor() As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal Value As Color)
            _keyColor = Value
        End Set
    End Property

    Private _numbering As Enumerations.NumberingSystemEnumeration = ZallaLor.MathResourceStudio5.Enumerations.NumberingSystemEnumeration.Document
    ''' <summary>
    ''' Gets or sets the numbering system for problems in a document.
    ''' </summary>
    <Browsable(True)> _
    Public Property Numbering() As Enumerations.NumberingSystemEnumeration
        Get
            Return _numbering
        End Get
        Set(ByVal Value As Enumerations.NumberingSystemEnumeration)
            _numbering = Value
        End Set
    End Property

    Private _numberingStyle As Enumerations.NumberingStyle = ZallaLor.MathResourceStudio5.Enumerations.NumberingStyle.Period
    ''' <summary>
    ''' Gets or sets the numbering style for problems in a document.
    ''' </summary>
    <Browsable(True)> _
    Public Property NumberingStyle() As Enumerations.NumberingStyle
        Get
            Return _numberingStyle
        End Get
        Set(ByVal Value As Enumerations.NumberingStyle)
            _numberingStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' True shows 123456 as 123,456.
    ''' </summary>
    Private _digitGrouping As Boolean = True
    ''' <summary>
    ''' Gets or sets the digit numbering 123,456 vs. 123456.
    ''' </summary>
    <Browsable(True)> _
    Public Property DigitGrouping() As Boolean
        Get
            Return _digitGrouping
        End Get
        Set(ByVal Value As Boolean)
            _digitGrouping = Value
        End Set
    End Property

#Region "Information Pops"
    Private _myInfoPops As New InfoPops
    ''' <summary>
    ''' Gets or sets an element of type InfoPops.
    ''' </summary>
    Public Property MyInfoPops() As InfoPops

        Get
            Return _myInfoPops
        End Get
        Set(ByVal Value As InfoPops)
            _myInfoPops = Value
        End Set
    End Property
#End Region ' Information Pops

#Region "Write ApplicationSettings"
    ''' <summary>
    ''' Overwrites appsettings.xml with the root element ApplicationSettings. Inside it go the
    ''' application info, then this class's own values under the "Settings" prefix, then each nested
    ''' settings object under its own prefix. Only the exception types caught below are swallowed;
    ''' any other exception propagates to the caller.
    ''' </summary>
    Public Sub WriteProperties()

        Dim myAppDataFolder As String = FileUtilities.AcquireApplicationDataPath()
        ' Use the application data path for the settings file.
        Dim myFileName As String = myAppDataFolder & "\appsettings.xml"

        ' Do we have a filename?
        If myFileName = String.Empty Then
            ' Nope, Get outta here.
            Exit Sub
        End If

        ' Write the data to the file.
        ' ---------------------------------------------------
        Dim myFileStream As System.IO.FileStream = Nothing
        ' The Finally disposes the stream on every path out of this block, including the Exit Sub
        ' statements in the inner handlers.
        Try
            ' OpenFileStreamWrite can return Nothing. In that case Exit Try goes straight to the
            ' Finally and nothing is written.
            myFileStream = FileUtilities.OpenFileStreamWrite(myFileName, False)
            If myFileStream Is Nothing Then Exit Try

            ' Setup the XmlTextWriter if the FileStream was created OK.
            Dim myXmlTextWriter As System.Xml.XmlTextWriter = Nothing
            Try
                ' Encoding.Unicode is UTF-16 little-endian, so each character takes at least two
                ' bytes in the file.
                myXmlTextWriter = New System.Xml.XmlTextWriter(myFileStream, System.Text.Encoding.Unicode)
            Catch eNullArgument As ArgumentNullException
                ' Something really wrong if there is no output to write to.
                Exit Sub
            Catch eInvalidEncoding As ArgumentException
                ' Once again, if we can't create a proper writer we're done.
                Exit Sub
            End Try

            ' Try Catch for the actual process of writing. If any errors, just abort.
            Try
                ' Set the options on the XmlTextWriter
                myXmlTextWriter = XmlUtilities.WriteXmlDocHeader(myXmlTextWriter)

                ' Write the data to the file.
                ' --------------------------------------------------

                ' Begin the main element.
                myXmlTextWriter.WriteStartElement("ApplicationSettings", "http://www.zallalor.com")

                ' Write info
                ' -------------------------------------------------------
                myXmlTextWriter = XmlUtilities.WriteApplicationInfo(myXmlTextWriter, "ApplicationSettings")
                ' -------------------------------------------------------

                ' Write the interface
                ' --------------------------------------------------
                myXmlTextWriter = XmlUtilities.WriteProperties(myXmlTextWriter, Me, "Settings")


                ' --------------------------------------------------
                ' Write each of the objects that inherit from the IWriteRead interface.
                myXmlTextWriter = Me.AppWindowLocationSize.WriteProperties(myXmlTextWriter, "AppWindowLocationSize")
                ' No prefix is passed here because PrintMenuSettings supplies its own fixed
                ' prefix.
                myXmlTextWriter = MyPrintDialogSettings.WriteProperties(myXmlTextWriter)
                myXmlTextWriter = Me.PrintSettings.WriteProperties(myXmlTextWriter)
                ' Each object writes under the prefix given here. ReadProperties looks it up by
                ' the same string, so renaming one side alone loses that object's saved values.
                myXmlTextWriter = Me.SpellCheckerLocation.WriteProperties(myXmlTextWriter, "SpellCheckerLocation")
                myXmlTextWriter = Me.CustomTextEditorLocationSize.WriteProperties(myXmlTextWriter, "CustomTextEditorLocationSize")
                myXmlTextWriter = Me.ActivityFolders.WriteProperties(myXmlTextWriter, "ActivityFolders")
                myXmlTextWriter = Me.DefaultDocumentHeaderProperties.WriteProperties(myXmlTextWriter)
                myXmlTextWriter = Me.DefaultDocumentFooterProperties.WriteProperties(myXmlTextWriter)
                myXmlTextWriter = Me.RecentDocuments.WriteProperties(myXmlTextWriter)

                ' NumberWord sets
                ' This should guarantee that we don't have empty sets stored in appsettings.xml.
                If Me.NumberWordsAlternate1.Numbers.Count > 0 Then
                    myXmlTextWriter = Me.NumberWordsAlternate1.WriteProperties(myXmlTextWriter, "NumberWordsAlternate1")
                End If
                If Me.NumberWordsAlternate2.Numbers.Count > 0 Then
                    myXmlTextWriter = Me.NumberWordsAlternate2.WriteProperties(myXmlTextWriter, "NumberWordsAlternate2")
                End If
                If Me.NumberWordsAlternate3.Numbers.Count > 0 Then
                    myXmlTextWriter = Me.NumberWordsAlternate3.WriteProperties(myXmlTextWriter, "NumberWordsAlternate3")
                End If

                ' Write out the MyInfoPops
                myXmlTextWriter = Me.MyInfoPops.WriteProperties(myXmlTextWriter)
                ' End the report items
                myXmlTextWriter.WriteEndElement()
                ' End the root element.
                myXmlTextWriter.WriteEndDocument()
                ' Set output to disk.
                myXmlTextWriter.Flush()

            Catch eObjectDisposed As ObjectDisposedException
                ' Bail on errors.
                Exit Try
            Catch eException As IO.IOException
                ' Bail on errors.
                Exit Try
            End Try

        Finally
            ' Close the FileStream object in the event of an error.
            Try
                ' This only needs to be closed here. Due to the nesting of Trys it will be closed automatically after a flush in most cases.
                If Not (myFileStream Is Nothing) Then
                    ' The writer is never closed. Disposing the stream here is the only place the
                    ' file handle is released.
                    myFileStream.Dispose()
                End If
            Catch eException As System.IO.IOException
                ' A failure while releasing the file is ignored, so the save still returns
                ' normally.
                Exit Try
            End Try
        End Try

    End Sub ' WriteProperties()
#End Region ' Write ApplicationSettings

#Region "Read ApplicationSettings"
    ''' <summary>
    ''' Loads appsettings.xml over the current values. A missing file, a stream that cannot be
    ''' opened, or malformed XML leaves every value as it was. ProcessCurrentlyActiveNumberWordSet
    ''' is called both before and after the load.
    ''' </summary>
    Public Sub ReadProperties()

        ' Bug fix to save the currently active numberword set to the properties of this class.
        StringUtilities.ProcessCurrentlyActiveNumberWordSet()

        Dim myAppDataFolder As String = FileUtilities.AcquireApplicationDataPath()
        ' This path must be the same one WriteProperties builds, or saved settings are never
        ' found.
        Dim myFileName As String = myAppDataFolder & "\appsettings.xml"

        ' Do we have a filename?
        If myFileName = String.Empty Then
            Exit Sub
        End If

        ' Does the settings file exist yet?
        If IO.File.Exists(myFileName) = False Then
            ' No, skip
            Exit Sub
        End If

        ' Open the filestream
        Dim myFileStream As System.IO.FileStream = FileUtilities.OpenFileStreamReadOnly(myFileName, False)

        ' When the file cannot be opened, the current values stay in effect.
        If myFileStream Is Nothing Then
            Exit Sub
        End If

        ' Read the stream into the Xml Document object. Catch any parse exceptions
        Dim myXmlDocument As New System.Xml.XmlDocument
        ' Do not resolve external entities.
        myXmlDocument.XmlResolver = Nothing
        ' External entities are not resolved because XmlResolver is Nothing. Only XmlException is
        ' caught here; any other exception from Load propagates to the caller.
        Try
            myXmlDocument.Load(myFileStream)
        Catch eXml As Xml.XmlException
            ' Do nothing. Default values are in effect.
            myFileStream.Close()
            ' The stream is closed before leaving, so the file is not held open after a parse
            ' failure.
            Exit Sub
        End Try

        ' Use Xpath navigator to navigate the resulting nodes.
        ' Now we'll create a navigator for the whole document.
        Dim myNavigator As System.Xml.XPath.XPathNavigator = myXmlDocument.CreateNavigator()

        ' This should never happen but exit if it does
        If myNavigator Is Nothing Then
            Exit Sub
        End If

        'Create the base iterator.
        Dim myBaseIterator As System.Xml.XPath.XPathNodeIterator = myNavigator.SelectChildren("ApplicationSettings", "http://www.zallalor.com")

        ' Use the function to generically walk through the elements using the iterator.
        myBaseIterator.MoveNext()

        ' Now let's read the properties.
        XmlUtilities.ReadProperties(myBaseIterator, Me, "Settings")

        ' --------------------------
        ' Writable classes follow.
        ' --------------------------
        ' Read in properties for the WindowLocationSize objects.
        Me.AppWindowLocationSize.ReadProperties(myBaseIterator, "AppWindowLocationSize")

        Me.MyPrintDialogSettings.ReadProperties(myBaseIterator, "PrintMenuSettings")
        ' PrintSettings, like the header, footer, recent documents and InfoPops, reads under its
        ' own fixed name, so no prefix is passed.
        Me.PrintSettings.ReadProperties(myBaseIterator)
        ' These prefixes must match the ones WriteProperties passes for the same objects.
        Me.SpellCheckerLocation.ReadProperties(myBaseIterator, "SpellCheckerLocation")
        Me.CustomTextEditorLocationSize.ReadProperties(myBaseIterator, "CustomTextEditorLocationSize")

        ' Read in properties for the TreeViewFolders
        Me.ActivityFolders.ReadProperties(myBaseIterator, "ActivityFolders")

        ' Read in properties for the Document Header and Footer
        Me.DefaultDocumentHeaderProperties.ReadProperties(myBaseIterator)
        Me.DefaultDocumentFooterProperties.ReadProperties(myBaseIterator)
        Me.RecentDocuments.ReadProperties(myBaseIterator)

        ' Alternate Number Word Sets
        Me.NumberWordsAlternate1.ReadProperties(myBaseIterator, "NumberWordsAlternate1")
        ' These names must match the ones WriteProperties passes to NumberWords.WriteProperties. A
        ' set that was empty when saved has no element to read here.
        Me.NumberWordsAlternate2.ReadProperties(myBaseIterator, "NumberWordsAlternate2")
        Me.NumberWordsAlternate3.ReadProperties(myBaseIterator, "NumberWordsAlternate3")

        ' Read in properties for the InfoPops
        Me.MyInfoPops.ReadProperties(myBaseIterator)

        ' Close the filestream
        myFileStream.Close()

        ' Bug fix to save the currently active numberword set to the properties of this class.
        StringUtilities.ProcessCurrentlyActiveNumberWordSet()

    End Sub
#End Region ' Read ApplicationSettings

    ' Dispose methods
#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overloads Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Nothing is released here; disposedValue only records that Dispose ran. The object's
        ' properties keep working after disposal.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' The class declares no finalizer, so there is nothing for this call to skip.
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
