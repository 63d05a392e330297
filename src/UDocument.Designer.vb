Imports ZallaLor.MathResourceStudio5.DocData

''' <summary>Intended For Use Within The Document Area; A Document Must Be Instantiated Before Initialization,
''' A Size Must Be Set Before Showing Or The Size Changed Event Must Be Fired, One Can Set The Properties Size
''' To Accomplish This. Don't Forget To Remove any Event Handlers And Call Dispose.</summary>
''' <remarks>A Document Id Number Is To Help Locate Documents Within The Document Area.
''' DocumentData must be disposed within Document.Disposed
''' so receivers remove the document data event receiver</remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UDocument
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If

                If Not _documentDisplay Is Nothing Then
                    _documentDisplay.Dispose()
                End If
                If Not _documentData Is Nothing Then
                    _documentData.Dispose()
                End If
                If Not _documentPages Is Nothing Then
                    _documentPages.Dispose()
                End If

                If Not Me.MyPrintDocument Is Nothing Then
                    Me.MyPrintDocument.Dispose()
                End If

                If Not Me.ElementPropertyGrid Is Nothing Then
                    Me.ElementPropertyGrid.Dispose()
                End If

            End If
        Finally
            MyBase.Dispose(disposing)
        End Try

    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelDocumentViewLeftPane As System.Windows.Forms.Panel
    Friend WithEvents PictureBoxDocument As System.Windows.Forms.PictureBox
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents PanelExPropertyGrid As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelDocumentViewDocumentBase As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PanelExOptionsToolstrip As DevComponents.DotNetBar.PanelEx
    Friend WithEvents CheckBoxSaveOptions As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripOptions As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonCollapseAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonExpandAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonSaveOptions As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStripDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents GenerateActiveSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateAllSetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnswerKeyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsQuickDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteAfterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BarNavigation As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItemNavigateFirst As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemNavigatePrevious As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelNavigatePosition As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ButtonItemNavigateNext As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemNavigateLast As DevComponents.DotNetBar.ButtonItem

#Region "MyPrintDocument "

#End Region

#Region "Printing Fields"
    ''' <summary>Used to set numbers of sets displayed in Print Dialog Box.  1 to 26 for A to Z </summary>
    Private m_setNumbering As String()

    'Set to TRUE when print is used to generate answer key.
    Private m_answerKey As Boolean

    ''' <summary>Used by Printing to access the DrawPageElement Method</summary>
    Private m_myGraphics As Graphics

    ''' <summary>For Printing this allows sets and answer keys to be appropriatedly named.</summary>
    Private m_isTemplate As Boolean

    ''' <summary>Used by Print Method</summary>
    Private m_evenOrOddPages As Boolean

    ''' <summary>Use to Determin the Set Number at which the printing method should stop.</summary>
    Private m_printPageCount As Integer

    Private m_printKey As Boolean
#End Region

#Region " Fields "

    'NOTE Only Methods And Properties That Will Be Used To Interact With The App As A Whole Should Be Published

    Private _id As Long

    Private _openingSavedDocument As Boolean

    Private _currentPageIndex As Integer


    'Undo Redo Object

    'Used to prevent nudges during a key repeat from being added to the document.
    Private _blockUndoAdd As Boolean

    Private _isChanged As Boolean

#End Region 'Private Fields

End Class
