' Turns a SplitContainer into a collapsible section: clicking the header label in Panel1 hides or
' shows Panel2, resizes the container and shifts the sections below it. The constructor records
' Panel2's expanded height and takes the header label. The first character of the label text
' serves as a "+" or "-" state marker. CollapsePanel2, ExpandPanel2 and AddPanel2Height all end in
' MoveControls. MoveControls shifts lower sibling sections and, in one nesting case, some check
' boxes, then calls MoveMainButton on the owning control. When the direct parent is not
' TaskToolsUC, SwimlaneToolsUC or TimelineToolsUC, the code walks a fixed chain of ancestors, so
' it depends on that exact nesting depth.
Imports System.Windows.Forms

Public Class UCSplitContainer
    Private WithEvents _topLabel As Label

    Private _container As SplitContainer
    ''' <summary>
    ''' Height Panel2 occupies when expanded; collapse subtracts it and expand adds it back, so it
    ''' must stay in step with the real panel height.
    ''' </summary>
    Private _currentpanel2ExpandedHeight As Integer

    Public Property Panel2ExpandedHeight() As Integer
        Get
            Return _currentpanel2ExpandedHeight
        End Get
        Set(ByVal value As Integer)
            _currentpanel2ExpandedHeight = value
        End Set
    End Property

    Public Sub New(ByVal spltContainer As SplitContainer)
        ' For example, a container 200 high with SplitterDistance 25 gives 175.
        _currentpanel2ExpandedHeight = spltContainer.Height - spltContainer.SplitterDistance
        _container = spltContainer
        ' The first control of Panel1 is taken as the header; it must be a Label, or the implicit
        ' conversion fails.
        _topLabel = spltContainer.Panel1.Controls(0)
    End Sub

    Public Sub CollapsePanel2()
        _container.Panel2Collapsed = True
        ' Collapsed height is a 25-pixel header multiplied by ScalePct, for example 50 when
        ' ScalePct is 2.
        _container.Height = 25 * Globals.PresentationPro.ScalePct
        ' Mid from position 2 drops the first character, so the text must start with a
        ' one-character marker; "- Details" becomes "+ Details".
        _topLabel.Text = "+" + Mid(_topLabel.Text, 2)

        ' Outside the three tool controls the section is nested inside other containers, whose
        ' heights two and four levels up must shrink by the same amount.
        If Not (_container.Parent.GetType() Is GetType(TaskToolsUC)) And Not (_container.Parent.GetType() Is GetType(SwimlaneToolsUC)) And Not (_container.Parent.GetType() Is GetType(TimelineToolsUC)) Then
            _container.Parent.Parent.Height -= _currentpanel2ExpandedHeight
            _container.Parent.Parent.Parent.Parent.Height -= _currentpanel2ExpandedHeight
        End If

        ' A negative offset pulls lower sections up by the removed height.
        MoveControls(_container, _currentpanel2ExpandedHeight * -1)
    End Sub

    Public Sub ExpandPanel2()
        _topLabel.Text = "-" + Mid(_topLabel.Text, 2)
        _container.Panel2Collapsed = False
        _container.Height += _currentpanel2ExpandedHeight
        ' Re-applied after the height change so Panel1 keeps its scaled header height.
        _container.SplitterDistance = 25 * Globals.PresentationPro.ScalePct

        If Not (_container.Parent.GetType() Is GetType(TaskToolsUC)) And Not (_container.Parent.GetType() Is GetType(SwimlaneToolsUC)) And Not (_container.Parent.GetType() Is GetType(TimelineToolsUC)) Then
            _container.Parent.Parent.Height += _currentpanel2ExpandedHeight
            _container.Parent.Parent.Parent.Parent.Height += _currentpanel2ExpandedHeight
        End If

        MoveControls(_container, _currentpanel2ExpandedHeight)
    End Sub

    Public Sub AddPanel2Height(height As Integer)
        _currentpanel2ExpandedHeight += height
        ' Unlike ExpandPanel2, no ancestor heights are adjusted here; only this container and the
        ' controls MoveControls shifts are affected.
        _container.Height += height
        _container.SplitterDistance = 25 * Globals.PresentationPro.ScalePct

        MoveControls(_container, height)
    End Sub

    Private Sub MoveControls(container As SplitContainer, height As Integer)
        Dim buttonOwner As Object

        ' Only sibling SplitContainers lying strictly below this one move; with an offset of -175,
        ' a sibling at Top 300 moves to 125. InStr returns 0, read as False, when the type name
        ' lacks the text.
        For Each Ctrl As Control In container.Parent.Controls
            If InStr(Ctrl.GetType().ToString(), "SplitContainer") Then
                If Ctrl.Top > container.Top Then
                    Ctrl.Top += height
                End If
            End If
        Next

        If Not (_container.Parent.GetType() Is GetType(TaskToolsUC)) And Not (_container.Parent.GetType() Is GetType(SwimlaneToolsUC)) And Not (_container.Parent.GetType() Is GetType(TimelineToolsUC)) Then
            If _container.Parent.Parent.Parent.Parent.Parent.Name = "TimelineToolsUC" Then
                Dim checkPanel As Control = CType(container.Parent.Parent.Parent.Parent, SplitContainer).Panel2
                ' This section's top is converted through screen coordinates into the check
                ' panel's coordinates, because the check boxes sit in a different parent.
                Dim sectionTop As Integer = checkPanel.PointToClient(container.Parent.PointToScreen(container.Location)).Y
                For Each Ctrl As Control In checkPanel.Controls
                    If InStr(Ctrl.GetType().ToString(), "CheckBox") Then
                        ' chkFollowLegend is never moved.
                        If Ctrl.Name <> "chkFollowLegend" Then
                            If Ctrl.Top > sectionTop Then
                                Ctrl.Top += height
                            End If
                        End If
                    End If
                Next
            End If

            buttonOwner = _container.Parent.Parent.Parent.Parent.Parent
        Else
            buttonOwner = _container.Parent
        End If

        ' This is a late-bound call on Object, so the owner must have a MoveMainButton method at
        ' run time or the call throws.
        buttonOwner.MoveMainButton()
    End Sub

    ''' <summary>
    ''' Each header click toggles Panel2.
    ''' </summary>
    Private Sub splitterLabel_Click(sender As Object, e As System.EventArgs) Handles _topLabel.Click
        If _container.Panel2Collapsed = False Then
            CollapsePanel2()
        Else
            ExpandPanel2()
        End If
    End Sub

    Private Sub SplitterLabel_MouseHover(sender As Object, e As System.EventArgs) Handles _topLabel.MouseHover
        ' Hover highlight, set back to Transparent on MouseLeave.
        _topLabel.BackColor = System.Drawing.ColorTranslator.FromHtml("#ded48f")
    End Sub

    Private Sub SplitterLabel_MouseLeave(sender As Object, e As System.EventArgs) Handles _topLabel.MouseLeave
        _topLabel.BackColor = Color.Transparent
    End Sub

End Class
