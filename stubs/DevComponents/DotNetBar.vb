' Stand-in for the DevComponents DotNetBar and SuperGrid libraries, which no package registry serves.
' Only the members that the program calls, written from its callers; each control derives from the
' matching Windows Forms control and does the real work.
Namespace DevComponents.DotNetBar

#Region "Enumerations"

  ''' <summary>Visual style of a control; kept, with no effect on drawing.</summary>
  Public Enum eDotNetBarStyle
    Office2007
    Office2010
    OfficeMobile2014
    StyleManagerControlled
    VS2005
  End Enum

  Public Enum eCornerType
    Square
  End Enum

  ''' <summary>Part of the color scheme a color is taken from.</summary>
  Public Enum eColorSchemePart
    BarBackground
    BarBackground2
    BarDockedBorder
    BarDockedText
    DockSiteBackColor2
    DockTabItemText
    ItemBorder
    ItemPressedBackground
    ItemText
    PanelBackground
    PanelBackground2
    PanelBorder
    PanelText
  End Enum

  Public Enum eBorderType
    None
    SingleLine
  End Enum

  ''' <summary>Sides of a panel on which its border is drawn.</summary>
  <Flags()>
  Public Enum eBorderSide
    None = 0
    Left = 1
    Right = 2
    Top = 4
    Bottom = 8
  End Enum

  Public Enum eImagePosition
    Left
    Right
    Top
  End Enum

  Public Enum eTooltipColor
    System
    Gray
    Lemon
    Lime
    Office2010
    Yellow
  End Enum

  Public Enum eStyleBackgroundImage
    TopLeft
  End Enum

  Public Enum eStyleBorderType
    None
    Solid
  End Enum

  Public Enum eCheckBoxStyle
    CheckBox
    RadioButton
  End Enum

  Public Enum eCheckBoxPosition
    Left
    Right
  End Enum

  Public Enum eButtonColor
    BlueOrb
    BlueWithBackground
    Flat
    Office2007WithBackground
    Orange
    OrangeWithBackground
  End Enum

  ''' <summary>Keyboard shortcuts; each value is the Keys combination it stands for.</summary>
  Public Enum eShortcut
    None = Keys.None
    F1 = Keys.F1
    F2 = Keys.F2
    CtrlA = Keys.Control Or Keys.A
    CtrlC = Keys.Control Or Keys.C
    CtrlV = Keys.Control Or Keys.V
    CtrlX = Keys.Control Or Keys.X
    CtrlY = Keys.Control Or Keys.Y
    CtrlZ = Keys.Control Or Keys.Z
    Del = Keys.Delete
    Ins = Keys.Insert
  End Enum

  Public Enum eVerticalItemsAlignment
    Top
    Middle
  End Enum

  Public Enum eToastPosition
    MiddleCenter
  End Enum

  Public Enum eToastGlowColor
    Green
  End Enum

  Public Enum eTabStripAlignment
    Top
    Left
  End Enum

  Public Enum eSuperTabStyle
    VisualStudio2008Dock
  End Enum

  Public Enum eOrientation
    Horizontal
  End Enum

  Public Enum eLayoutType
    DockContainer
  End Enum

  Public Enum eGrabHandleStyle
    Office2003
  End Enum

#End Region

#Region "Styles"

  ''' <summary>
  ''' A color given either directly or as a part of the color scheme. Color is Empty until set.
  ''' </summary>
  Public Class ColorEx
    Private _color As Color = Color.Empty
    Private _colorSchemePart As eColorSchemePart
    Public Property Color As Color
      Get
        Return _color
      End Get
      Set(value As Color)
        _color = value
      End Set
    End Property
    Public Property ColorSchemePart As eColorSchemePart
      Get
        Return _colorSchemePart
      End Get
      Set(value As eColorSchemePart)
        _colorSchemePart = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Style of a panel: background, border and text colors. PanelEx paints with BackColor1.Color and
  ''' BorderColor.Color on the sides in BorderSide when Border is SingleLine.
  ''' </summary>
  Public Class ItemStyle
    Public Property Alignment As StringAlignment
    Public Property BackColor1 As New ColorEx
    Public Property BackColor2 As New ColorEx
    Public Property Border As eBorderType
    Public Property BorderColor As New ColorEx
    Public Property BorderSide As eBorderSide = eBorderSide.Left Or eBorderSide.Right Or eBorderSide.Top Or eBorderSide.Bottom
    Public Property ForeColor As New ColorEx
    Public Property GradientAngle As Integer
  End Class

  ''' <summary>Background, border, padding and margin settings of a control or item; stored only.</summary>
  Public Class ElementStyle
    Public Property BackColor As Color
    Public Property BackColor2 As Color
    Public Property BackgroundImage As Image
    Public Property BackgroundImagePosition As eStyleBackgroundImage
    Public Property BorderBottom As eStyleBorderType
    Public Property BorderBottomColorSchemePart As eColorSchemePart
    Public Property BorderBottomWidth As Integer
    Public Property BorderColorSchemePart As eColorSchemePart
    Public Property BorderLeft As eStyleBorderType
    Public Property BorderLeftColorSchemePart As eColorSchemePart
    Public Property BorderLeftWidth As Integer
    Public Property BorderRightWidth As Integer
    Public Property BorderTopWidth As Integer
    Public Property [Class] As String = ""
    Public Property CornerType As eCornerType
    Public Property MarginLeft As Integer
    Public Property PaddingBottom As Integer
    Public Property PaddingLeft As Integer
    Public Property PaddingRight As Integer
    Public Property PaddingTop As Integer
  End Class

#End Region

End Namespace
