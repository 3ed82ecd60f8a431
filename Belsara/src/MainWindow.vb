Option Strict On
Option Explicit On

Imports Belsara.DrawingObjects
Imports System.Drawing.Printing
Imports C1.Win.C1FlexGrid
Imports C1.C1Pdf

Partial Friend Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Every control field here is WithEvents, so a method with a Handles clause can bind to its
    ''' events. Assigning a new instance to the field moves those handlers from the old control to
    ''' the new one, and assigning Nothing detaches them.
    ''' </summary>
    Private WithEvents fileMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Each field is Nothing until code in some part of this partial class assigns it, so before
    ''' that no Handles-bound method runs, and reading a member through the field throws
    ''' NullReferenceException.
    ''' </summary>
    Private WithEvents fileNewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileOpenMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileCloseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents fileSaveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileSaveAsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents filePrintMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These two separators are ordinary ToolStripItem fields, like the menu items around them;
    ''' their names are used as they stand.
    ''' </summary>
    Private WithEvents fileAccessHistryStartSeparator As System.Windows.Forms.ToolStripSeparator
    Private WithEvents fileAccessHistryEndSeparator As System.Windows.Forms.ToolStripSeparator
    Private WithEvents fileExitMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Being Private, these fields are reachable from every Partial declaration of MainWindow but
    ''' from no other class.
    ''' </summary>
    Private WithEvents editMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editPasteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents editSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents editDeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editAllSelectMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents toolMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolOptionMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents helpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents helpHelpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents helpSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents helpHomePageMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents helpLicenseSeparator As System.Windows.Forms.ToolStripSeparator
    Private WithEvents helpAboutMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Holding a button in a field does not place it on this strip; an item shows only after it is
    ''' added to the strip's Items collection, which keeps its own reference apart from the field.
    ''' </summary>
    Private WithEvents mainToolStrip As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' ToolStripButton and ToolStripMenuItem both derive from ToolStripItem and raise Click as
    ''' EventHandler, so one method can list a menu item and its matching button in a single Handles
    ''' clause.
    ''' </summary>
    Private WithEvents fileNewToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents fileOpenToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents fileSaveToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents toolbarSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents filePrintToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents toolbarSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents editCutToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents editCopyToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents editPasteToolButton As System.Windows.Forms.ToolStripButton
    Private WithEvents toolbarSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents editDeleteToolButton As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' ImageList is a component rather than a control, yet WithEvents accepts it because the
    ''' modifier only needs a class type; any bound handlers follow the field in the same way as
    ''' they do for the controls.
    ''' </summary>
    Private WithEvents equipmentImageList As System.Windows.Forms.ImageList

#End Region

End Class
