' Stand-in for C1.Win.C1Command.C1DockingTab and C1DockingTabPage: a tab control whose pages keep
' their index in TabPages while TabVisible hides or shows their tab.
Imports System.ComponentModel

Namespace C1.Win.C1Command
    Public Enum TabStyleEnum
        [Default] = 0
        Rounded = 1
        Sloping = 2
        Office2003 = 3
        Office2007 = 4
    End Enum

    Public Enum VisualStyle
        Custom = 0
        System = 1
        Office2007Blue = 2
        Office2010Blue = 11
    End Enum

    Public Class C1DockingTab
        Inherits TabControl
        Implements ISupportInitialize

        Private ReadOnly mPages As New List(Of C1DockingTabPage)

        ''' <summary>
        ''' TabsSpacing, TabStyle and VisualStyleBase are only stored here; nothing draws with them,
        ''' whereas in C1DockingTab they change how the tabs look.
        ''' </summary>
        Public Property TabsSpacing As Integer
        Public Property TabStyle As TabStyleEnum
        Public Property VisualStyleBase As VisualStyle

        ''' <summary>Every page added, shown or hidden, at the index it was added at.</summary>
        Public Shadows ReadOnly Property TabPages As List(Of C1DockingTabPage)
            Get
                Return mPages
            End Get
        End Property

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim page = TryCast(e.Control, C1DockingTabPage)
            If page IsNot Nothing AndAlso Not mPages.Contains(page) Then
                mPages.Add(page)
                page.Owner = Me
            End If
        End Sub

        Friend Sub ShowPage(ByVal page As C1DockingTabPage, ByVal visible As Boolean)
            Dim shown = MyBase.TabPages
            If Not visible Then
                shown.Remove(page)
            ElseIf Not shown.Contains(page) Then
                Dim pos = 0
                For Each p In mPages
                    If p Is page Then Exit For
                    If shown.Contains(p) Then pos += 1
                Next
                shown.Insert(pos, page)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class C1DockingTabPage
        Inherits TabPage

        Friend Owner As C1DockingTab
        Private mTabVisible As Boolean = True

        Public Property CaptionText As String

        Public Property TabVisible As Boolean
            Get
                Return mTabVisible
            End Get
            Set(ByVal value As Boolean)
                mTabVisible = value
                If Owner IsNot Nothing Then Owner.ShowPage(Me, value)
            End Set
        End Property
    End Class
End Namespace
