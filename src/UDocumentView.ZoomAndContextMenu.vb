Partial Public Class UDocumentView
    Inherits System.Windows.Forms.UserControl

#Region "Zoom"

    ''' <summary>
    ''' Returns a zoom percentage that fits the page in the panel. "width" fits the width only, and
    ''' "page" fits the whole page. Any other value returns 0. The Double quotient is rounded to an
    ''' Integer when it is assigned to docZoom.
    ''' </summary>
    Public Function CalculateDocumentZoom(zoomValue As String) As Integer
        Dim docZoom As Integer
        Dim controlWidth As Integer
        Dim controlHeight As Integer
        Dim pageWidth As Integer
        Dim pageHeight As Integer

        Select Case zoomValue
            Case "width"
                controlWidth = PanelDocumentViewDocumentBase.Width
                pageWidth = DocumentPages.PageWidth
                ' The 40 is added to the page size as margin room. Example: a panel 850 wide and a
                ' page 810 wide give 850 / 850 * 100 = 100.
                docZoom = controlWidth / (pageWidth + 40) * 100
            Case "page"
                controlWidth = PanelDocumentViewDocumentBase.Width
                controlHeight = PanelDocumentViewDocumentBase.Height
                pageWidth = DocumentPages.PageWidth
                pageHeight = DocumentPages.PageHeight
                ' The ratios are compared without the margin, so the smaller one picks the
                ' dimension that limits the fit. Example: a 1000x600 panel and an 800x1000 page
                ' give 1.25 against 0.6, so the height is used: 600 / 1040 * 100 rounds to 58.
                If (controlWidth / pageWidth) < (controlHeight / pageHeight) Then
                    docZoom = controlWidth / (pageWidth + 40) * 100
                Else
                    docZoom = controlHeight / (pageHeight + 40) * 100
                End If
        End Select

        Return docZoom

    End Function

    ''' <summary>
    ''' The new zoom is stored first because the redraw of the current page is sized from Zoom.
    ''' </summary>
    Public Sub ProcessDocumentZoom(zoomValue As Integer)

        Zoom = zoomValue
        DrawPageWithResize(CurrentPageIndex)

    End Sub

#End Region

#Region "Mouse-Scroll"

    ''' <summary>
    ''' The wheel zooms only while Ctrl is held. Without Ctrl, the panel scrolls as usual.
    ''' </summary>
    Private Sub PanelDocumentViewDocumentBase_MouseWheel(
        sender As System.Object, e As MouseEventArgs) Handles PanelDocumentViewDocumentBase.MouseWheel

        If FormWorkspace.CtrlIsDown Then
            ' On the first zoom step, the vertical scroll position is saved and AutoScroll is
            ' switched off. TurnOnScroll can then put the view back where it was. Later steps skip
            ' this because AutoScroll is already off.
            If Me.PanelDocumentViewDocumentBase.AutoScroll Then
                m_scrollPosition.Y = Me.PanelDocumentViewDocumentBase.AutoScrollPosition.Y
                Me.PanelDocumentViewDocumentBase.AutoScroll = False
                FormWorkspace.ZoomIsOn = True
            End If

            ' A negative delta (wheel rolled toward the user) zooms out and a positive delta zooms
            ' in. A zero delta changes nothing.
            Select Case Math.Sign(e.Delta)
                Case Is < 0
                    ProcessMouseWheelZoom(1)
                Case Is > 0
                    ProcessMouseWheelZoom(2)
                Case Else
                    'do nothing
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Direction 1 subtracts 2 and direction 2 adds 2. Any other value leaves zoomAmount at 0. Only
    ''' the stored setting and the slider are changed here; no redraw is called.
    ''' </summary>
    Private Sub ProcessMouseWheelZoom(zoomDirection As Integer)

        Dim zoomAmount As Integer
        Select Case zoomDirection
            Case 1 'zoomOut
                zoomAmount = -2
            Case 2 'zoomIn
                zoomAmount = 2
        End Select

        ' While the document is loading, wheel input does not touch the setting or the slider.
        If Not m_isLoading Then
            FormWorkspace.AppSettings.DocumentZoom += zoomAmount
            FormWorkspace.SliderItemZoom.Value = FormWorkspace.AppSettings.DocumentZoom
        End If

    End Sub

    ''' <summary>
    ''' The position is only saved while AutoScroll is on. This keeps the value saved before zooming
    ''' from being overwritten while scrolling is off.
    ''' </summary>
    Public Sub CaptureScrollPosition()

        If Me.PanelDocumentViewDocumentBase.AutoScroll Then m_scrollPosition.Y = Me.PanelDocumentViewDocumentBase.AutoScrollPosition.Y

    End Sub

    ''' <summary>
    ''' AutoScrollPosition reads back negative offsets but is set with positive ones, so both
    ''' coordinates are passed through Math.Abs.
    ''' </summary>
    Public Sub TurnOnScroll()

        Me.PanelDocumentViewDocumentBase.AutoScroll = True
        ' AutoScroll is turned on before the position is set, so the panel can scroll to the saved
        ' offset.
        Me.PanelDocumentViewDocumentBase.AutoScrollPosition =
            New Point(Math.Abs(Me.PanelDocumentViewDocumentBase.AutoScrollPosition.X), Math.Abs(m_scrollPosition.Y))

    End Sub


    ''' <summary>
    ''' This runs on PreviewKeyDown. PageDown jumps straight to the bottom of the scroll range and
    ''' PageUp to the top, rather than moving one screen.
    ''' </summary>
    Private Sub PanelDocumentViewDocumentBase_KeyDown(
        sender As System.Object, e As PreviewKeyDownEventArgs) Handles PanelDocumentViewDocumentBase.PreviewKeyDown
        If e.KeyCode = Keys.PageDown Then
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Maximum
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Maximum
        End If

        If e.KeyCode = Keys.PageUp Then
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Minimum
            Me.PanelDocumentViewDocumentBase.VerticalScroll.Value = Me.PanelDocumentViewDocumentBase.VerticalScroll.Minimum
        End If

    End Sub

    ''' <summary>
    ''' Called from outside the control with a key-up event. Right, Left, Home and End move between
    ''' pages, and all other keys are ignored.
    ''' </summary>
    Friend Sub HandleKeyUp(e As KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Right
                NavigateNext()
            Case Keys.Left
                NavigatePrevious()
            Case Keys.Home
                NavigateFirst()
            Case Keys.End
                NavigateLast()
        End Select

    End Sub


    ''' <summary>
    ''' Clicking or scrolling gives the panel focus, so the wheel and key handlers above receive
    ''' input.
    ''' </summary>
    Private Sub PanelDocumentViewDocumentBase_Click(sender As Object, e As EventArgs) Handles PanelDocumentViewDocumentBase.Click

        Me.PanelDocumentViewDocumentBase.Focus()

    End Sub
    Private Sub PanelDocumentViewDocumentBase_Scroll(sender As Object, e As ScrollEventArgs) Handles PanelDocumentViewDocumentBase.Scroll

        Me.PanelDocumentViewDocumentBase.Focus()

    End Sub
    Private Sub PictureBoxDocument_Click(sender As Object, e As EventArgs) Handles PictureBoxDocument.Click

        Me.PanelDocumentViewDocumentBase.Focus()

    End Sub


#End Region

#Region "Utility"

    ''' <summary>
    ''' Returns OK when closing may go ahead and Cancel when it must stop. A document with no
    ''' changes never shows the prompt.
    ''' </summary>
    Public Function IsOkToClose() As DialogResult

        If Not DocumentIsChanged Then Return DialogResult.OK

        Dim answer = Utilities.ShowQuestionMessageYesNoCancel(Me, "Do you want to save the changes to " & FileName & ".")
        Select Case answer
            Case DialogResult.Yes
                ' If the user chooses to save and the save fails, the close is cancelled so the
                ' changes are not lost.
                If Not Save() Then Return DialogResult.Cancel
                Return DialogResult.OK
            Case DialogResult.No
                Return DialogResult.OK
            Case DialogResult.Cancel
                Return DialogResult.Cancel
            ' Any other dialog result lets the close go ahead.
            Case Else
                Return DialogResult.OK
        End Select

    End Function

    ''' <summary>
    ''' Closing only saves the item options. Whether the document needs saving is handled separately
    ''' by IsOkToClose.
    ''' </summary>
    Public Sub Close()

        SaveAllItemOptions()

    End Sub


#End Region

#Region "Context Menu"

    ''' <summary>
    ''' Items are matched by their Name string, so renaming a menu item in the designer makes its
    ''' click do nothing. Paste After and Paste Before have their own handlers below.
    ''' </summary>
    Friend Sub ContextMenuStripDisplay_ItemClicked(
        sender As Object,
        e As ToolStripItemClickedEventArgs) Handles ContextMenuStripDisplay.ItemClicked

        Select Case e.ClickedItem.Name
            Case "GenerateActiveSetToolStripMenuItem"
                GenerateSet()

            Case "GenerateAllSetsToolStripMenuItem"
                ' The menu is hidden before any dialog is shown, so it does not stay open behind
                ' it.
                ContextMenuStripDisplay.Hide()
                Dim result As DialogResult = Utilities.ShowWarningMessageYesNo(
                    "New exercise values will be generated for all exercise sets " &
                    "in the document and any custom edits will be lost." & vbNewLine & vbNewLine &
                    "Do you want to continue?")
                If result = DialogResult.Yes Then GenerateSets()

            Case "AnswerKeyToolStripMenuItem"
                ShowKey()

            ' Cut changes the document, so the undo buttons are refreshed as well as the edit and
            ' move buttons. Copy leaves the document unchanged and skips the undo refresh.
            Case "CutToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                FormWorkspace.ClipboardItem = CutSelectedObject()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                FormWorkspace.UpdateQatUndoButtons()
                Cursor.Current = Cursors.Default

            Case "CopyToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                FormWorkspace.ClipboardItem = CopyActiveObject()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                Cursor.Current = Cursors.Default

            Case "DeleteToolStripMenuItem"
                Cursor.Current = Cursors.WaitCursor
                DeleteObject()
                FormWorkspace.UpdateQatUndoButtons()
                FormWorkspace.UpdateEditButtons()
                FormWorkspace.UpdateMoveButtons()
                Cursor.Current = Cursors.Default

            Case "SaveToolStripMenuItem"
                ContextMenuStripDisplay.Hide()
                ' The result of the save is not used here. Any failure is left to Save itself.
                If Save() Then
                End If

            Case "SaveAsToolStripMenuItem"
                ContextMenuStripDisplay.Hide()
                If SaveAs() Then
                End If

            Case "SaveAsQuickDocumentToolStripMenuItem"
                If SaveAsTemplate() Then
                End If

            Case "PrintToolStripMenuItem"
                Print()

            Case "CloseToolStripMenuItem"
                ContextMenuStripDisplay.Hide()
                FormWorkspace.CloseActiveDocument()

        End Select

    End Sub

    ''' <summary>
    ''' The item held in the workspace clipboard is pasted after the active object. The buttons are
    ''' refreshed in the same order as after Delete.
    ''' </summary>
    Private Sub PasteAfterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteAfterToolStripMenuItem.Click

        Cursor.Current = Cursors.WaitCursor
        PasteObject(FormWorkspace.ClipboardItem, Enumerations.PastePositionEnumeration.PasteAfter)
        FormWorkspace.UpdateQatUndoButtons()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Cursor.Current = Cursors.Default

    End Sub
    Private Sub PasteBeforeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteBeforeToolStripMenuItem.Click

        Cursor.Current = Cursors.WaitCursor
        PasteObject(FormWorkspace.ClipboardItem, Enumerations.PastePositionEnumeration.PasteBefore)
        FormWorkspace.UpdateQatUndoButtons()
        FormWorkspace.UpdateEditButtons()
        FormWorkspace.UpdateMoveButtons()
        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' This runs whenever the menu opens or closes, so the items' enabled state matches the
    ''' document at that moment.
    ''' </summary>
    Private Sub ContextMenuStripDisplay_VisibleChanged(sender As Object, e As EventArgs) Handles ContextMenuStripDisplay.VisibleChanged

        UpdateSaveButton()
        UpdateEditButtons()

    End Sub

    Private Sub UpdateSaveButton()

        SaveToolStripMenuItem.Enabled = DocumentIsChanged

    End Sub

    ''' <summary>
    ''' Cut, Copy and Delete need at least one section. Paste needs a clipboard item, and its state
    ''' covers the Paste After and Paste Before items beneath it.
    ''' </summary>
    Private Sub UpdateEditButtons()

        If DocumentData.Sections.Count > 0 Then
            CutToolStripMenuItem.Enabled = True
            CopyToolStripMenuItem.Enabled = True
            DeleteToolStripMenuItem.Enabled = True
        Else
            CutToolStripMenuItem.Enabled = False
            CopyToolStripMenuItem.Enabled = False
            DeleteToolStripMenuItem.Enabled = False
        End If

        If Not FormWorkspace.ClipboardItem Is Nothing Then
            PasteToolStripMenuItem.Enabled = True
        Else
            PasteToolStripMenuItem.Enabled = False
        End If

    End Sub

#End Region

#Region "System Tray Messages"


    ' One font for every toast: a toast still on screen keeps using it, so it is never disposed.
    ' Every view's Font is the system message box font, so the first one made fits them all.
    Private Shared m_toastFont As Font

    ''' <summary>
    ''' The toast settings are shared across the whole application. They are reset on every call, so
    ''' nothing set elsewhere carries over into this toast.
    ''' </summary>
    Private Sub ShowToastNotification(message As String, interval As Integer)

        Try
            ' The font is made once, from the first view that shows a toast, at size 12 in that
            ' view's font name and style.
            If m_toastFont Is Nothing Then m_toastFont = New Font(Me.Font.Name, 12, Me.Font.Style)
            DevComponents.DotNetBar.ToastNotification.DefaultToastPosition = DevComponents.DotNetBar.eToastPosition.MiddleCenter
            DevComponents.DotNetBar.ToastNotification.DefaultToastGlowColor = DevComponents.DotNetBar.eToastGlowColor.Green
            DevComponents.DotNetBar.ToastNotification.ToastBackColor = Color.LightYellow
            DevComponents.DotNetBar.ToastNotification.ToastForeColor = Color.Black
            DevComponents.DotNetBar.ToastNotification.ToastFont = m_toastFont
            ' The toast is shown over the document panel and stays for the given interval. If it
            ' raises an ArgumentException, that toast is simply not shown.
            DevComponents.DotNetBar.ToastNotification.Show(Me.PanelDocumentViewDocumentBase, message, interval)

        Catch ex As ArgumentException
            'do nothing
        End Try

    End Sub


#End Region

End Class
