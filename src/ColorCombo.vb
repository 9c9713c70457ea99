' A color-picking combo box: AddStandardColors fills the list with named, non-system colors sorted
' by hue, saturation and brightness, each wrapped in a ColorInfo that pairs display text with a
' Color. OnDrawItem paints each row as a swatch plus its text. The Selected properties cast list
' items to ColorInfo, so every item in Items must be one.
Imports DevComponents.DotNetBar.Controls
Imports System.Drawing


Partial Public Class ColorCombo

#Region "Contructors"

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' Default properties
        MyBase.DropDownStyle = ComboBoxStyle.DropDownList
        ' Owner-draw fixed mode makes every row raise DrawItem at one height for OnDrawItem to
        ' paint, and the drop-down-list style stops users typing text that has no ColorInfo behind
        ' it.
        MyBase.DrawMode = DrawMode.OwnerDrawFixed
        MyBase.DisableInternalDrawing = True
        MyBase.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014

        ' Add the draw handler
        AddHandler Me.DrawItem, AddressOf OnDrawItem

    End Sub

#End Region

#Region "Public methods"

    Public Sub AddStandardColors()
        Dim colors As List(Of Color)
        Dim currentColor As Color

        ' Clear list
        MyBase.Items.Clear()

        ' Get list of standard colors set in the enumerations
        colors = New List(Of Color)()
        ' Walks the enum range between these two named colors and keeps only the non-system
        ' entries; each color's Name later becomes its item text.
        For enumColor As KnownColor = KnownColor.AliceBlue To KnownColor.YellowGreen
            currentColor = Color.FromKnownColor(enumColor)
            If currentColor.IsSystemColor = False Then
                colors.Add(currentColor)
            End If
        Next enumColor

        ' Sort based on hue, saturation and brightness
        colors.Sort(AddressOf SortColors)

        ' Add list of colors
        For iColor As Integer = 0 To colors.Count - 1
            MyBase.Items.Add(New ColorInfo(colors(iColor).Name, colors(iColor)))
        Next iColor

    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Orders by hue first, then saturation, then brightness. Black, gray and white have hue 0 and
    ''' saturation 0, so they sort before Red (hue 0, saturation 1), and among themselves by
    ''' brightness: Black (0) first and White (1) last. Orange (hue about 38.8) sorts after Red.
    ''' </summary>
    Private Function SortColors(ByVal x As Color, ByVal y As Color) As Integer
        Dim nHue As Integer
        Dim nSaturation As Integer
        Dim nBrightness As Integer

        nHue = x.GetHue().CompareTo(y.GetHue())
        nSaturation = x.GetSaturation().CompareTo(y.GetSaturation())
        nBrightness = x.GetBrightness().CompareTo(y.GetBrightness())

        If nHue <> 0 Then
            Return nHue
        ElseIf nSaturation <> 0 Then
            Return nSaturation
        ElseIf nBrightness <> 0 Then
            Return nBrightness
        End If

        Return 0
    End Function

#End Region

#Region "Rendering"

    ''' <summary>
    ''' Index is -1 when there is no item to paint, and then nothing is drawn; otherwise the text
    ''' brush switches to the highlight color for the selected row.
    ''' </summary>
    Protected Sub OnDrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        Dim grfx As Graphics
        Dim rect As Rectangle
        Dim brush As Brush
        Dim strText As String
        Dim colorItem As ColorInfo
        Dim nY As Integer

        ' If an item is selected
        If e.Index >= 0 Then

            ' Get drawing resources
            grfx = e.Graphics

            ' Get the color
            colorItem = CType(MyBase.Items(e.Index), ColorInfo)

            ' Draw background
            e.DrawBackground()

            ' Create color box
            rect = New Rectangle()
            ' The swatch sits 2 pixels in from the row's corner and is 18 pixels wide, and its
            ' height leaves room for the outline drawn around it inside the row.
            rect.X = e.Bounds.X + 2
            rect.Y = e.Bounds.Y + 2
            rect.Width = 18
            rect.Height = e.Bounds.Height - 5

            ' Draw color rectangle
            Using brushRect As New SolidBrush(colorItem.Color)
                grfx.FillRectangle(brushRect, rect)
            End Using
            grfx.DrawRectangle(SystemPens.WindowText, rect)

            ' Determine brush for text
            If (e.State And DrawItemState.Selected) <> 0 Then brush = System.Drawing.SystemBrushes.HighlightText Else brush = SystemBrushes.WindowText

            ' Text
            strText = colorItem.Text

            ' Vertical position of the text
            nY = CInt(e.Bounds.Y + ((e.Bounds.Height - Me.Font.Height) / 2))

            ' Draw the text
            grfx.DrawString(strText, Me.Font, brush, e.Bounds.X + rect.X + rect.Width + 2, nY)

            ' If the item has focus
            If (e.State And DrawItemState.NoFocusRect) = 0 Then e.DrawFocusRectangle()

        End If

    End Sub

#End Region

#Region "Public properites"

    Public Property SelectedItem() As ColorInfo
        Get
            Return DirectCast(MyBase.SelectedItem, ColorInfo)
        End Get
        Set(ByVal value As ColorInfo)
            MyBase.SelectedItem = value
        End Set
    End Property


    Public Property SelectedText() As String
        Get
            ' With no selection (index -1) an empty string is returned instead of reading through
            ' a null SelectedItem.
            If MyBase.SelectedIndex >= 0 Then
                Return SelectedItem.Text
            End If
            Return String.Empty
        End Get
        Set(ByVal value As String)
            ' Selects the first item whose text matches exactly; if none matches, the current
            ' selection is left as it is.
            For i As Integer = 0 To MyBase.Items.Count - 1
                If (DirectCast(MyBase.Items(i), ColorInfo).Text = value) Then
                    MyBase.SelectedIndex = i
                    Exit For
                End If
            Next

        End Set
    End Property

    Public Property SelectedValue() As Color
        Get
            ' White is also what a selected White item returns, so this value alone cannot show an
            ' empty selection.
            If MyBase.SelectedIndex >= 0 Then
                Return SelectedItem.Color
            End If

            Return Color.White
        End Get
        Set(ByVal value As Color)

            ' Walk through items looking for the correct value
            For i As Integer = 0 To MyBase.Items.Count - 1
                ' Color equality compares name and known-color state as well as ARGB, so
                ' Color.FromArgb(255, 0, 0) does not match the Red item; only the first match is
                ' selected.
                If DirectCast(MyBase.Items(i), ColorInfo).Color = value Then
                    MyBase.SelectedIndex = i
                    Exit For
                End If
            Next


        End Set
    End Property

#End Region

#Region "ColorInfo class"
    Public Class ColorInfo

#Region "Public properties"

        Private m_Text As String
        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = value
            End Set
        End Property

        Private m_Color As Color
        Public Property Color() As Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Color)
                m_Color = value
            End Set
        End Property

#End Region

#Region "Construtors"

        Public Sub New(ByVal itemText As String, ByVal itemColor As Color)
            Text = itemText
            Color = itemColor
        End Sub

#End Region

    End Class
#End Region

End Class
