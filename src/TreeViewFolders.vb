Imports System.ComponentModel

''' <summary>
''' Stores whether each folder in the activities tree is expanded, one Boolean per folder, where
''' True means expanded. Each folder needs its own property here for its state to be saved and
''' restored.
''' </summary>
Public Class TreeViewFolders

    Public Sub New()
    End Sub
    ''' <summary>
    ''' This starts False, like every folder except BasicNumberOperations.
    ''' </summary>
    Private _algebra As Boolean
    ''' <summary>
    ''' Gets or sets the Algebra Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Algebra() As Boolean
        Get
            Return _algebra
        End Get
        Set(ByVal value As Boolean)
            _algebra = value
        End Set
    End Property
    Private _advancedNumberOperations As Boolean
    ''' <summary>
    ''' Gets or sets the Advanced Number Operations Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property AdvancedNumberOperations() As Boolean
        Get
            Return _advancedNumberOperations
        End Get
        Set(ByVal value As Boolean)
            _advancedNumberOperations = value
        End Set
    End Property
    ''' <summary>
    ''' This is the only folder that starts expanded, so with no saved settings the tree opens with
    ''' just this folder showing its contents.
    ''' </summary>
    Private _basicNumberOperations As Boolean = True
    ''' <summary>
    ''' Gets or sets the Basic Number Operations Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property BasicNumberOperations() As Boolean
        Get
            Return _basicNumberOperations
        End Get
        Set(ByVal value As Boolean)
            _basicNumberOperations = value
        End Set
    End Property
    Private _tablesAndDrills As Boolean
    ''' <summary>
    ''' Gets or sets the Tables And Drills Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property TablesAndDrills() As Boolean
        Get
            Return _tablesAndDrills
        End Get
        Set(ByVal value As Boolean)
            _tablesAndDrills = value
        End Set
    End Property
    Private _fractions As Boolean
    ''' <summary>
    ''' Gets or sets the Fractions Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Fractions() As Boolean
        Get
            Return _fractions
        End Get
        Set(ByVal value As Boolean)
            _fractions = value
        End Set
    End Property
    Private _numberConcepts As Boolean
    ''' <summary>
    ''' Gets or sets the NumberConcepts Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property NumberConcepts() As Boolean
        Get
            Return _numberConcepts
        End Get
        Set(ByVal value As Boolean)
            _numberConcepts = value
        End Set
    End Property
    Private _numeration As Boolean
    ''' <summary>
    ''' Gets or sets the Numeration Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Numeration() As Boolean
        Get
            Return _numeration
        End Get
        Set(ByVal value As Boolean)
            _numeration = value
        End Set
    End Property
    Private _ratioPercent As Boolean
    ''' <summary>
    ''' Gets or sets the Ratio and Percent Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property RatioPercent() As Boolean
        Get
            Return _ratioPercent
        End Get
        Set(ByVal value As Boolean)
            _ratioPercent = value
        End Set
    End Property
    Private _time As Boolean
    ''' <summary>
    ''' Gets or sets the Time Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Time() As Boolean
        Get
            Return _time
        End Get
        Set(ByVal value As Boolean)
            _time = value
        End Set
    End Property
    Private _geometry As Boolean
    ''' <summary>
    ''' Gets or sets the Geometry Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Geometry() As Boolean
        Get
            Return _geometry
        End Get
        Set(ByVal value As Boolean)
            _geometry = value
        End Set
    End Property
    Private _puzzles As Boolean
    ''' <summary>
    ''' Gets or sets the Puzzles Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Puzzles() As Boolean
        Get
            Return _puzzles
        End Get
        Set(ByVal value As Boolean)
            _puzzles = value
        End Set
    End Property
    Private _measurement As Boolean
    ''' <summary>
    ''' Gets or sets the Measurement Problem Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Measurement() As Boolean
        Get
            Return _measurement
        End Get
        Set(ByVal value As Boolean)
            _measurement = value
        End Set
    End Property
    Private _graphPaper As Boolean
    ''' <summary>
    ''' Gets or sets the Graph Paper Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property GraphPaper() As Boolean
        Get
            Return _graphPaper
        End Get
        Set(ByVal value As Boolean)
            _graphPaper = value
        End Set
    End Property
    Private _graphing As Boolean
    ''' <summary>
    ''' Gets or sets the Graphing Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Graphing() As Boolean
        Get
            Return _graphing
        End Get
        Set(ByVal value As Boolean)
            _graphing = value
        End Set
    End Property
    Private _coordinates As Boolean
    ''' <summary>
    ''' Gets or sets the Coordinates Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Coordinates() As Boolean
        Get
            Return _coordinates
        End Get
        Set(ByVal value As Boolean)
            _coordinates = value
        End Set
    End Property
    Private _consumerMath As Boolean
    ''' <summary>
    ''' Gets or sets the Consumer Math Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property ConsumerMath() As Boolean
        Get
            Return _consumerMath
        End Get
        Set(ByVal value As Boolean)
            _consumerMath = value
        End Set
    End Property
    Private _probability As Boolean
    ''' <summary>
    ''' Gets or sets the Probability Folder Expansion state.
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <Browsable(True)> _
    Public Property Probability() As Boolean
        Get
            Return _probability
        End Get
        Set(ByVal value As Boolean)
            _probability = value
        End Set
    End Property

#Region "Write Properites"
    ''' <summary>
    ''' Writes properties in the class.
    ''' </summary>
    Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter, ByVal prefix As String) As System.Xml.XmlTextWriter
        ' A Nothing writer is returned as-is, so the caller's chain of writes carries on.
        If Not (writer Is Nothing) Then

            Return XmlUtilities.WriteProperties(writer, Me, prefix)
        End If
        Return writer
    End Function
#End Region ' Write Properites

#Region "Read Properties"
    ''' <summary>
    ''' Reads in values stored in the Xml and sets the class's values.
    ''' </summary>
    Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator, ByVal prefix As String)
        ' Without an iterator nothing is read, and the expansion states keep their current values.
        If Not (iterator Is Nothing) Then
            XmlUtilities.ReadProperties(iterator, Me, prefix)
        End If
    End Sub
#End Region ' Read Properties

End Class
