' Edits and previews one page header or one page footer, depending on IsHeader. The caller runs
' LoadHeader or LoadFooter before the form loads, which stores a clone of the properties and feeds
' it to the property grid. On Load, the form restores its saved size and position, wires the
' grid's edit event and builds the preview. Every later change goes through BuildHeaderFooter,
' which lays out the Header or Footer and redraws it with DrawDisplay. These changes come from
' grid refreshes, the font and picture dialogs, applying the defaults, and the end of a resize. On
' closing, the window geometry, the make-default choice and the field font go back into
' FormWorkspace.AppSettings.
Imports DevComponents.DotNetBar
Imports ZallaLor.MathResourceStudio6.DesignElements
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports EventArgs = ZallaLor.MathResourceStudio6.EventArguments
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Public Class FormHeaderFooter
#Region "Private Member Variables"
  Friend LockDialog As Boolean
  Private _filePath As String = "My File Path"
  Private _fileName As String = "My File Name"
  Private _isDocument As Boolean
  ''' <summary>
  ''' Chooses which of the paired header and footer members every other method uses. Only LoadHeader
  ''' and LoadFooter set it, and its default of False means footer.
  ''' </summary>
  Private _isHeader As Boolean
  ''' <summary>
  ''' Layout objects rebuilt from the matching properties on each BuildHeaderFooter call; only one
  ''' of the pair is used per form instance.
  ''' </summary>
  Private _myHeader As New Header()
  Private _myFooter As New Footer()
  ''' <summary>
  ''' Working copies cloned in LoadHeader, LoadFooter or from the defaults, so the caller's object
  ''' is untouched while editing; the caller reads the result back through the public properties.
  ''' </summary>
  Private _myHeaderProperties As New HeaderProperties
  Private _myFooterProperties As New FooterProperties
#End Region

#Region "Public Properties"
  ''' <summary>
  ''' WithEvents lets OnRefresh be handled declaratively, while OnEdit is attached by hand in Load.
  ''' </summary>
  Public WithEvents MyPropertyGrid As New HeaderFooterPropertyGridCollection

  Public Property FilePath() As String
    Get
      Return _filePath
    End Get
    Set(ByVal value As String)
      _filePath = value
    End Set
  End Property

  Public Property FileName() As String
    Get
      Return _fileName
    End Get
    Set(ByVal value As String)
      _fileName = value
    End Set
  End Property

  Public Property IsDocument() As Boolean
    Get
      Return _isDocument
    End Get
    Set(ByVal value As Boolean)
      _isDocument = value
    End Set
  End Property

  Public Property IsHeader() As Boolean
    Get
      Return _isHeader
    End Get
    Set(ByVal value As Boolean)
      _isHeader = value
    End Set
  End Property

  Public Property MyHeader() As Header
    Get
      Return _myHeader
    End Get
    Set(ByVal value As Header)
      _myHeader = value
    End Set
  End Property

  Public Property MyFooter() As Footer
    Get
      Return _myFooter
    End Get
    Set(ByVal value As Footer)
      _myFooter = value
    End Set
  End Property

  Public Property MyHeaderProperties() As HeaderProperties
    Get
      Return _myHeaderProperties
    End Get
    Set(ByVal value As HeaderProperties)
      _myHeaderProperties = value
    End Set
  End Property

  Public Property MyFooterProperties() As FooterProperties
    Get
      Return _myFooterProperties
    End Get
    Set(ByVal value As FooterProperties)
      _myFooterProperties = value
    End Set
  End Property
#End Region

#Region "Constructor"

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Set the font scaler to correct for windows font scaling settings.
    Dim f As Font = System.Drawing.SystemFonts.MessageBoxFont
    ' Keeps the system message box font's face but fixes the form size at 9, while the tooltip
    ' keeps the system size as well.
    Me.Font = New Font(f.Name, 9, f.Style)
    SuperTooltip1.DefaultFont = New Font(f.Name, f.Size, f.Style)

    PanelPropertyGrid.Controls.Add(MyPropertyGrid)

    ItemPanelOptions.BackgroundStyle.BackColor = FormWorkspace.MetroColors.MetroPartColors.CanvasColor

  End Sub
#End Region

#Region "Form Functions"

  ''' <summary>
  ''' Depends on LoadHeader or LoadFooter having run first, since IsHeader sets the title and
  ''' padding and BuildHeaderFooter needs the loaded properties.
  ''' </summary>
  Private Sub FormHeaderFooter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Width = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Width
    Height = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Height
    Left = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Left
    Top = FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Top

    If Not IsHeader Then
      Text = "Footer"
      ' A footer preview gets no top padding, matching the footer being laid out against the
      ' bottom edge of the picture box.
      PanelPictureBox.Padding = New Padding(12, 0, 12, 12)
      PanelPictureBoxBorder.Padding = New Padding(1, 0, 1, 1)
    End If

    CheckBoxItemSaveOptions.Checked = FormWorkspace.AppSettings.MakeDefaultHeaderFooterOnClose

    KeyPreview = True

    AddHandler MyPropertyGrid.OnEdit, AddressOf OnEdit

    BuildHeaderFooter()
  End Sub


  ''' <summary>
  ''' Runs however the form closes, so the geometry, checkbox state and font are saved on OK and on
  ''' cancel alike.
  ''' </summary>
  Private Sub FormHeaderFooter_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
    FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Width = Width
    FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Height = Height
    FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Left = Left
    FormWorkspace.AppSettings.MyLocationSize.HeaderFooterLocationSize.Top = Top
    FormWorkspace.AppSettings.MakeDefaultHeaderFooterOnClose = CheckBoxItemSaveOptions.Checked

    If IsHeader Then
      ' Stores the font GetFontClone returns for the current field font as the default
      ' header/footer font, whether or not it was edited.
      FormWorkspace.AppSettings.MyDocumentFonts.FontHeaderFooter = FontUtilities.GetFontClone(MyHeaderProperties.Fields.FieldFont)
    Else
      FormWorkspace.AppSettings.MyDocumentFonts.FontHeaderFooter = FontUtilities.GetFontClone(MyFooterProperties.Fields.FieldFont)
    End If
  End Sub


  ''' <summary>
  ''' Sets IsHeader before loading the grid, so later builds and edits target the header members.
  ''' </summary>
  Public Sub LoadHeader(ByVal properties As HeaderProperties, ByVal myFilePath As String, ByVal myFileName As String)
    FilePath = myFilePath
    FileName = myFileName
    IsHeader = True

    MyHeaderProperties = CType(properties.Clone(), HeaderProperties)
    MyPropertyGrid.LoadHeaderProperties(MyHeaderProperties)
  End Sub

  Public Sub LoadFooter(ByVal properties As FooterProperties, ByVal myFilePath As String, ByVal myFileName As String)
    FilePath = myFilePath
    FileName = myFileName
    IsHeader = False

    MyFooterProperties = CType(properties.Clone(), FooterProperties)
    MyPropertyGrid.LoadFooterProperties(MyFooterProperties)
  End Sub

  ''' <summary>
  ''' The header sits at the top of the preview and the footer 20 pixels above its bottom, both 20
  ''' pixels narrower than the box. For example, a 400x120 box builds the footer at y=100 with width
  ''' 380. Page number 1 gives page-number fields a value to show.
  ''' </summary>
  Private Sub BuildHeaderFooter()
    If IsHeader Then
      MyHeader.Build(0, 0, PictureBox1.Width - 20, MyHeaderProperties, FilePath, FileName)
      MyHeader.SetPageNumber(1)
    Else
      MyFooter.Build(0, PictureBox1.Height - 20, PictureBox1.Width - 20, MyFooterProperties, FilePath, FileName)
      MyFooter.SetPageNumber(1)
    End If

    DrawDisplay()
  End Sub

#End Region

#Region "OnEdit Events"

  ''' <summary>
  ''' Only ButtonEditElement1 requests are handled, and the property name selects the font or the
  ''' picture dialog; any other id or name is ignored.
  ''' </summary>
  Private Sub OnEdit(ByVal sender As Object, ByVal e As EventArgs.EditEventArgsExtended)
    If e.PropertyId = PropertyIdEnumeration.ButtonEditElement1 Then
      Select Case e.PropertyName
        Case "EditFieldFont"
          If IsHeader Then
            EditHeaderFont()
          Else
            EditFooterFont()
          End If
        Case "MyPicture"
          If IsHeader Then
            EditHeaderPicture()
          Else
            EditFooterPicture()
          End If
      End Select
    End If
  End Sub

  ''' <summary>
  ''' The colour option is hidden because only the font is stored. Cancelling leaves the properties
  ''' and preview unchanged, while OK stores the font, returns focus here and rebuilds.
  ''' </summary>
  Private Sub EditHeaderFont()
    Using f As New FormFontDialog
      f.HideColorOption = True
      f.MyFont = MyHeaderProperties.Fields.FieldFont
      If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
        MyHeaderProperties.Fields.FieldFont = f.MyFont
        Me.Focus()
        BuildHeaderFooter()
      End If
    End Using
  End Sub

  Private Sub EditFooterFont()
    Using f As New FormFontDialog
      f.HideColorOption = True
      f.MyFont = MyFooterProperties.Fields.FieldFont
      If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
        MyFooterProperties.Fields.FieldFont = f.MyFont
        Me.Focus()
        BuildHeaderFooter()
      End If
    End Using
  End Sub

  ''' <summary>
  ''' When no picture is set, the resource image is stored into the properties before the editor
  ''' opens, and it stays even if the editor is cancelled. The editor works on a clone, and the
  ''' properties change only on OK with a non-null modified image.
  ''' </summary>
  Private Sub EditHeaderPicture()
    Using fE As New FormPictureEditor()
      If MyHeaderProperties.Picture.Image Is Nothing Then
        MyHeaderProperties.Picture.Image = ImageUtilities.GetClonedImage(My.Resources.Coloring1)
      End If

      fE.OriginalImage = ImageUtilities.GetClonedImage(MyHeaderProperties.Picture.Image)
      fE.ImageFileName = MyHeaderProperties.Picture.MyPicture
      If fE.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
        If fE.ModifiedOriginalImage IsNot Nothing Then
          MyHeaderProperties.Picture.MyPicture = fE.ImageFileName
          MyHeaderProperties.Picture.Image = ImageUtilities.GetClonedImage(fE.ModifiedOriginalImage)
          BuildHeaderFooter()
        End If
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Footer counterpart of EditHeaderPicture, with the same placeholder, clone and OK-plus-non-null
  ''' rules.
  ''' </summary>
  Private Sub EditFooterPicture()
    Using fE As New FormPictureEditor()
      If MyFooterProperties.Picture.Image Is Nothing Then
        MyFooterProperties.Picture.Image = ImageUtilities.GetClonedImage(My.Resources.Coloring1)
      End If

      fE.OriginalImage = ImageUtilities.GetClonedImage(MyFooterProperties.Picture.Image)
      fE.ImageFileName = MyFooterProperties.Picture.MyPicture
      If fE.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
        If fE.ModifiedOriginalImage IsNot Nothing Then
          MyFooterProperties.Picture.MyPicture = fE.ImageFileName
          MyFooterProperties.Picture.Image = ImageUtilities.GetClonedImage(fE.ModifiedOriginalImage)
          BuildHeaderFooter()
        End If
      End If
    End Using
  End Sub

#End Region

#Region "Draw Preview"

  Private Sub DrawDisplay()
    ' Re-size the current drawable area of the preview and fill it with the cleared color.
    Dim s As StringFormat
    ' A new bitmap is made at the current preview size on each redraw, so the preview always
    ' matches the box after a resize.
    ' 32 bits with no alpha: Mono's PictureBox shows a 24-bit bitmap blank.
    PictureBox1.Image = New Bitmap(PictureBox1.Width, PictureBox1.Height, Drawing.Imaging.PixelFormat.Format32bppRgb)
    Dim g As Graphics = Graphics.FromImage(PictureBox1.Image)
    g.Clear(Color.White)
    s = StringFormat.GenericTypographic()
    s.FormatFlags = StringFormatFlags.NoClip
    ' Set some rendering hints for the quality of the drawing.
    g.TextRenderingHint = TextRenderingHint.AntiAlias
    g.SmoothingMode = SmoothingMode.HighQuality
    ' A contrast of 0 together with AntiAlias sets how text is rendered into the preview bitmap.
    g.TextContrast = 0

    ' Setting the margin origin relative to the available print area outside of the soft margin.
    ' This is necessary as the print margins set by the user in the properties dialogs have values based on 0 for the hard margin of the sheet.
    ' To accommodate this for drawing on screen in the working area we need to set the origin of the margin to the hard margin values.
    '(This handles the offset condition for the coordinate origin of the print layout on screen resource area).
    If IsHeader Then
      ' Both branches draw into the same freshly cleared bitmap, so only the selected element
      ' appears in the preview.
      MyHeader.Draw(g, 1, -10, -10, s, False)
    Else
      MyFooter.Draw(g, 1, -10, -10, s, False)
    End If

    ' Forces the PictureBox to repaint with the new image before the Graphics and StringFormat are
    ' disposed.
    PictureBox1.Refresh()
    If g IsNot Nothing Then
      g.Dispose()
    End If
    If s IsNot Nothing Then
      s.Dispose()
    End If
  End Sub

#End Region

#Region "Form Events"

  ''' <summary>
  ''' Any property change reported by the grid rebuilds the layout, so the preview tracks edits
  ''' immediately.
  ''' </summary>
  Private Sub MyPropertyGridOnRefresh(ByVal sender As Object, ByVal e As EventArgs.MyEventArgs) Handles MyPropertyGrid.OnRefresh
    BuildHeaderFooter()
  End Sub

  ''' <summary>
  ''' The defaults are written on OK only when the checkbox is ticked, and that tick is also saved
  ''' as MakeDefaultHeaderFooterOnClose when the form closes.
  ''' </summary>
  Private Sub ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
    If CheckBoxItemSaveOptions.Checked = True Then
      MakeDefault()
    End If
  End Sub

  Private Sub ToolStripButtonCollapseAllClick(ByVal sender As Object, ByVal e As System.EventArgs)
    MyPropertyGrid.ExpandAllProperties(False)
  End Sub

  Private Sub ToolStripButtonExpandAllClick(ByVal sender As Object, ByVal e As System.EventArgs)
    MyPropertyGrid.ExpandAllProperties(True)
  End Sub

  ''' <summary>
  ''' Rebuilt only once the resize ends, because the layout width and footer position come from the
  ''' picture box size.
  ''' </summary>
  Private Sub FormHeaderFooter_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
    BuildHeaderFooter()
  End Sub

  ''' <summary>
  ''' Replaces the working copy with a clone of the stored defaults, so later edits do not alter
  ''' them. The grid is cleared first so rows from the old object are not left behind.
  ''' </summary>
  Private Sub ButtonItemApplyOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemApplyOptions.Click
    If IsHeader Then
      MyHeaderProperties = CType(FormWorkspace.AppSettings.DefaultDocumentHeaderProperties.Clone(), HeaderProperties)
      MyPropertyGrid.Clear()
      MyPropertyGrid.LoadHeaderProperties(MyHeaderProperties)
    Else
      MyFooterProperties = CType(FormWorkspace.AppSettings.DefaultDocumentFooterProperties.Clone(), FooterProperties)
      MyPropertyGrid.Clear()
      MyPropertyGrid.LoadFooterProperties(MyFooterProperties)
    End If

    BuildHeaderFooter()
  End Sub

  Private Sub ButtonMakeDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSaveOptions.Click
    MakeDefault()
  End Sub

  ''' <summary>
  ''' Stores a clone, so edits made afterwards in this form do not change the saved defaults.
  ''' </summary>
  Private Sub MakeDefault()
    If IsHeader Then
      FormWorkspace.AppSettings.DefaultDocumentHeaderProperties = CType(MyHeaderProperties.Clone(), HeaderProperties)
    Else
      FormWorkspace.AppSettings.DefaultDocumentFooterProperties = CType(MyFooterProperties.Clone(), FooterProperties)
    End If
  End Sub

  ''' <summary>
  ''' Enables or disables input to the control's native window through its handle, which creates the
  ''' handle if it does not exist yet.
  ''' </summary>
  Public Sub EnableInput(ByVal control As Control, ByVal enabled As Boolean)
    Dim hWnd As IntPtr = New IntPtr(control.Handle.ToInt32())
    NativeMethods.EnableWindow(hWnd, enabled)
  End Sub

  ''' <summary>
  ''' Collapsing or expanding changes only the grid's display and leaves the properties untouched.
  ''' </summary>
  Private Sub ButtonItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemCollapseAll.Click
    MyPropertyGrid.ExpandAllProperties(False)
  End Sub

  Private Sub ButtonItemExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemExpandAll.Click
    MyPropertyGrid.ExpandAllProperties(True)
  End Sub

#End Region

End Class
