' Stand-in for the ComponentOne docking tab (C1.Win.C1Command), which no registry serves.
' Written from the program's own calls: a Windows Forms tab control whose pages switch, with the
' look-and-feel properties the designer sets kept as values.

Namespace C1.Win.C1Command

    Public Enum TabStyleEnum
        [Default]
        Rounded
    End Enum

    Public Enum VisualStyle
        Custom
        Office2003Silver
    End Enum

    ''' <summary>A tab control whose tabs are C1DockingTabPage pages.</summary>
    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Public Property CanMoveTabs As Boolean
        Public Property ShowTabList As Boolean
        Public Property TabsCanFocus As Boolean = True
        Public Property TabsSpacing As Integer
        Public Property TabAreaSpacing As Integer
        Public Property TabStyle As TabStyleEnum
        Public Property VisualStyle As VisualStyle
        Public Property VisualStyleBase As VisualStyle

        ''' <summary>The selected page's index; an index past the last page selects the last page.</summary>
        Public Shadows Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(value As Integer)
                MyBase.SelectedIndex = Math.Min(value, TabPages.Count - 1)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub

        ''' <summary>Without TabsCanFocus a click on a tab leaves the focus where it was.</summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Dim keep As Control = If(TabsCanFocus, Nothing, FindForm()?.ActiveControl)
            MyBase.OnMouseDown(e)
            If keep IsNot Nothing AndAlso keep IsNot Me AndAlso Not keep.IsDisposed Then keep.Focus()
        End Sub
    End Class

    ''' <summary>A page of a C1DockingTab.</summary>
    Public Class C1DockingTabPage
        Inherits TabPage

        ''' <summary>The caption of the page; the tab shows Text.</summary>
        Public Property CaptionText As String = ""
        Public Property TabBackColor As Color = SystemColors.Control
        Public Property TabBackColorSelected As Color = SystemColors.Control
    End Class

End Namespace
