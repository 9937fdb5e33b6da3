''' <summary>
''' Base form for multi-page wizards: the pages are TabPages in a TabControl that is shifted inside
''' a panel so only the page bodies show. Previous and Next step through the pages in collection
''' order, and every move goes through the CurrentPage setter. That setter updates the button states
''' and raises PreparePage before the page is selected and PageActive after it. Next first raises
''' FinishPage so a derived form can refuse the move. Derived forms set FirstPage and LastPage, then
''' call Execute to show the dialog.
''' </summary>
Public Class WizardForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        AddHandler ButtonPrevious.Click, AddressOf ButtonPrevious_Click
        AddHandler ButtonNext.Click, AddressOf ButtonNext_Click
    End Sub

#Region " For Designer properties "

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        Dim panel As System.Windows.Forms.Panel = CType(sender, System.Windows.Forms.Panel)

        ' Draws an etched line two pixels high across the top edge of the panel as a separator.
        System.Windows.Forms.ControlPaint.DrawBorder3D(e.Graphics, New Rectangle(0, 0, panel.Width, 2), Border3DStyle.Etched)
    End Sub

    Private Sub Panel3_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.Resize
        Dim panel As Panel = CType(sender, Panel)

        ' A resize does not always repaint the whole panel, so the line is redrawn at the new
        ' width here.
        panel.Invalidate()
    End Sub

#End Region

#Region " Properties and Variables "

    Private sFirstPage As System.Windows.Forms.TabPage
    Private sLastPage As System.Windows.Forms.TabPage

    Public Property FirstPage() As System.Windows.Forms.TabPage
        Get
            Return sFirstPage
        End Get
        Set(ByVal Value As System.Windows.Forms.TabPage)
            sFirstPage = Value
        End Set
    End Property

    Public Property LastPage() As System.Windows.Forms.TabPage
        Get
            Return sLastPage
        End Get
        Set(ByVal Value As System.Windows.Forms.TabPage)
            sLastPage = Value
        End Set
    End Property

    ''' <summary>
    ''' IsForward only reaches PreparePage handlers, so they can tell whether the user moved forward
    ''' or back.
    ''' </summary>
    Protected Property CurrentPage(Optional ByVal IsForward As Boolean = True) As System.Windows.Forms.TabPage
        Get
            Return PagesControl.SelectedTab
        End Get
        Set(ByVal Value As System.Windows.Forms.TabPage)
            ' These are reference comparisons, so if FirstPage or LastPage is Nothing, both
            ' buttons stay enabled.
            CanGoNext = Value IsNot LastPage
            CanGoPrevious = Value IsNot FirstPage

            ' Raised while SelectedTab still holds the old page, so handlers can read both pages.
            RaiseEvent PreparePage(Me, Value, IsForward)

            ' On LastPage the cancel button becomes "Fertig" with DialogResult OK, which Execute
            ' turns into True.
            If Value Is LastPage Then
                ButtonCancel.Text = "Fertig"
                ButtonCancel.DialogResult = Windows.Forms.DialogResult.OK
            Else
                ButtonCancel.Text = "Abbrechen"
                ButtonCancel.DialogResult = Windows.Forms.DialogResult.Cancel
            End If

            ' Selecting the tab raises SelectedIndexChanged, which refreshes LabelToolTip.
            PagesControl.SelectedTab = Value

            RaiseEvent PageActive(Me, Value)
        End Set
    End Property

    Protected Property CanGoNext() As Boolean
        Get
            Return ButtonNext.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ButtonNext.Enabled = Value
        End Set
    End Property

    Protected Property CanGoPrevious() As Boolean
        Get
            Return ButtonPrevious.Enabled
        End Get
        Set(ByVal Value As Boolean)
            ButtonPrevious.Enabled = Value
        End Set
    End Property

    Protected Event PreparePage(ByVal Sender As Object, ByVal Page As TabPage, ByVal IsForward As Boolean)
    Protected Event PageActive(ByVal Sender As Object, ByVal Page As TabPage)
    Protected Event FinishPage(ByVal Sender As Object, ByVal Page As TabPage, ByRef Cancel As Boolean)

#End Region

#Region " Methods and Functions "

    ''' <summary>
    ''' Shows the wizard modally from FirstPage. Returns True when it is closed with "Fertig" on
    ''' LastPage, False when it is cancelled or closed earlier.
    ''' </summary>
    Protected Function Execute() As Boolean
        ' Set before ShowDialog so the button states and the first PreparePage and PageActive
        ' events are in place when the form opens.
        CurrentPage = FirstPage
        Return ShowDialog() = Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' FinishPage lets the page check its input first; Cancel keeps the wizard on that page.
    ''' </summary>
    Private Sub ButtonNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Cancel As Boolean = False
        RaiseEvent FinishPage(Me, CurrentPage, Cancel)
        ' A handler that sets Cancel keeps the current page, and PreparePage is not raised.
        If Cancel Then Exit Sub
        CurrentPage(True) = GetNextPage()
    End Sub

    Private Sub ButtonPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The cast throws if an override of GetPreviousPage returns a control that is not a
        ' TabPage.
        CurrentPage(False) = CType(GetPreviousPage(), System.Windows.Forms.TabPage)
    End Sub

    Protected Overridable Function GetNextPage() As System.Windows.Forms.TabPage
        ' Collection order decides the next page: from index 2 this returns the page at index 3.
        Return PagesControl.TabPages(PagesControl.TabPages.IndexOf(CurrentPage) + 1)
    End Function

    Protected Overridable Function GetPreviousPage() As System.Windows.Forms.Control
        Return PagesControl.TabPages(PagesControl.TabPages.IndexOf(CurrentPage) - 1)
    End Function

    Private Sub PanelPages_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles PanelPages.Layout
        If Not DesignMode Then
            If PagesControl.TabPages.Count <> 0 Then
                Dim page As System.Windows.Forms.TabPage = PagesControl.TabPages.Item(0)

                ' Moving the TabControl up and left by the first page's offset hides the tab strip
                ' above the panel's visible area. For example, a page at Left 4 and Top 22 puts
                ' the control at -4, -22.
                PagesControl.Left = -page.Left
                PagesControl.Top = -page.Top
                ' The width and height add back the control's own frame, so the page fills the
                ' panel exactly.
                PagesControl.Width = PanelPages.Width + (PagesControl.Width - page.Width)
                PagesControl.Height = PanelPages.Height + (PagesControl.Height - page.Height)
            End If
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If ActiveControl Is PagesControl OrElse PagesControl.Contains(ActiveControl) Then
            ' Disable Ctrl+Tab and Shift+Ctrl+Tab:
            If (keyData And Keys.KeyCode) = Keys.Tab AndAlso (keyData And Keys.Control) = Keys.Control Then
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub PagesControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PagesControl.SelectedIndexChanged
        ' SelectedIndex is -1 when there are no pages, so the range check sends that case to the
        ' placeholder text.
        If 0 <= PagesControl.SelectedIndex AndAlso PagesControl.SelectedIndex < PagesControl.TabPages.Count Then
            LabelToolTip.Text = PagesControl.TabPages.Item(PagesControl.SelectedIndex).ToolTipText
        Else
            ' Design Time Only:
            LabelToolTip.Text = "Bestimmen Sie diesen Text über den ToolTipText der jeweiligen Seite."
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Fills the label before the form first shows, because selecting the first page may not
        ' raise SelectedIndexChanged.
        PagesControl_SelectedIndexChanged(PagesControl, EventArgs.Empty)
        MyBase.OnLoad(e)
    End Sub

#End Region

End Class
