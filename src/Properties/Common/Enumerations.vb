' Holds editable settings objects for printing, element borders and element padding, each exposing
' its state as properties that the SmartPropertyGrid editor can show and XmlUtilities can save and
' load. The border and padding classes fill a grid subcategory through GetProperties, binding each
' row to one of their own properties by name, so a grid edit goes straight through the matching
' setter. Saving and loading go through WriteProperties and ReadProperties, which skip the work on
' a null writer or iterator and hand the object itself plus fixed element names to XmlUtilities.
' The border and padding classes also implement ICloneable by a memberwise copy, and each "2"
' class repeats its partner member for member, down to the XML names it uses.
Namespace Properties.Common
''' <summary>
''' PrintSettings is a plain store of page values with no grid method and no clone; every setter
''' keeps exactly what it is given, and no value here is derived from another.
''' </summary>
Public Class PrintSettings
	Private _printerName As String = String.Empty
	''' <summary>
	''' The paper kind is a free string, not an enum; it starts as "Letter" alongside 850 by 1100 in
	''' the size fields, and nothing in this class recomputes the size when the kind changes.
	''' </summary>
	Private _paperSizeKind As String = "Letter"
	Private _paperWidth As Integer = 850
	Private _paperHeight As Integer = 1100
	''' <summary>
	''' Landscape starts False and is stored on its own: setting it does not swap PaperWidth and
	''' PaperHeight or the bounds, so the size fields keep their values whichever orientation is
	''' set.
	''' </summary>
	Private _landscape As Boolean
	''' <summary>
	''' Bounds start equal to the paper size, 850 by 1100, but are separate fields, so changing
	''' PaperWidth leaves BoundsWidth as it was.
	''' </summary>
	Private _boundsWidth As Integer = 850
	Private _boundsHeight As Integer = 1100
	''' <summary>
	''' Each margin starts at 50; with the defaults the space inside the margins would be 850 - 50 -
	''' 50 = 750 wide and 1100 - 50 - 50 = 1000 high, though this class only stores the four numbers
	''' and never does that sum.
	''' </summary>
	Private _marginsLeft As Integer = 50
	Private _marginsRight As Integer = 50
	Private _marginsTop As Integer = 50
	Private _marginsBottom As Integer = 50
	''' <summary>
	''' The printable-area fields start at zero, and unlike the page fields above their properties
	''' carry no Browsable attribute.
	''' </summary>
	Private _printableAreaLeft As Integer
	Private _printableAreaTop As Integer
	Private _printableAreaWidth As Integer
	Private _printableAreaHeight As Integer


	'=========================================================================
	'PrintDocument properties
	<System.ComponentModel.Browsable(True)> _
	Public Property PrinterName() As String
		Get
			Return _printerName
		End Get
		Set(ByVal Value As String)
			_printerName = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property PaperSizeKind() As String
		Get
			Return _paperSizeKind
		End Get
		Set(ByVal Value As String)
			_paperSizeKind = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property PaperWidth() As Integer
		Get
			Return _paperWidth
		End Get
		Set(ByVal Value As Integer)
			_paperWidth = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property PaperHeight() As Integer
		Get
			Return _paperHeight
		End Get
		Set(ByVal Value As Integer)
			_paperHeight = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property Landscape() As Boolean
		Get
			Return _landscape
		End Get
		Set(ByVal Value As Boolean)
			_landscape = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property BoundsWidth() As Integer
		Get
			Return _boundsWidth
		End Get
		Set(ByVal Value As Integer)
			_boundsWidth = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property BoundsHeight() As Integer
		Get
			Return _boundsHeight
		End Get
		Set(ByVal Value As Integer)
			_boundsHeight = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property MarginsLeft() As Integer
		Get
			Return _marginsLeft
		End Get
		Set(ByVal Value As Integer)
			_marginsLeft = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property MarginsRight() As Integer
		Get
			Return _marginsRight
		End Get
		Set(ByVal Value As Integer)
			_marginsRight = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property MarginsTop() As Integer
		Get
			Return _marginsTop
		End Get
		Set(ByVal Value As Integer)
			_marginsTop = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	Public Property MarginsBottom() As Integer
		Get
			Return _marginsBottom
		End Get
		Set(ByVal Value As Integer)
			_marginsBottom = Value
		End Set
	End Property
	''' <summary>
	''' Left and top of the printable area; with the width and height below they describe a
	''' rectangle that nothing in this class relates to the margins or bounds.
	''' </summary>
	Public Property PrintableAreaLeft() As Integer
		Get
			Return _printableAreaLeft
		End Get
		Set(ByVal Value As Integer)
			_printableAreaLeft = Value
		End Set
	End Property
	Public Property PrintableAreaTop() As Integer
		Get
			Return _printableAreaTop
		End Get
		Set(ByVal Value As Integer)
			_printableAreaTop = Value
		End Set
	End Property
	Public Property PrintableAreaWidth() As Integer
		Get
			Return _printableAreaWidth
		End Get
		Set(ByVal Value As Integer)
			_printableAreaWidth = Value
		End Set
	End Property
	Public Property PrintableAreaHeight() As Integer
		Get
			Return _printableAreaHeight
		End Get
		Set(ByVal Value As Integer)
			_printableAreaHeight = Value
		End Set
	End Property

	'-------------------------------------------------------------------------
	'utility functions
	Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		' A null writer is handed straight back, so a caller using the returned writer receives
		' Nothing rather than an exception.
		If Not writer Is Nothing Then
			' Unlike the border and padding classes, this keeps the writer XmlUtilities returns
			' and passes that on; the element name "PrintSettings" must match the one in
			' ReadProperties for a saved file to load back.
			writer = ZallaLor.MathResourceStudio6.XmlUtilities.WriteProperties(writer, Me, "PrintSettings")
		End If
		Return writer
	End Function
	Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		' A null iterator leaves every property at its current value, so a new object keeps its
		' defaults.
		If Not iterator Is Nothing Then
			' Only three arguments are given here, where the border and padding readers also pass
			' a class name.
			ZallaLor.MathResourceStudio6.XmlUtilities.ReadProperties(iterator, Me, "PrintSettings")
		End If
	End Sub
End Class

''' <summary>
''' Border settings for an element: four side flags, an All flag, colour, line width and rounded
''' corners. The All flag and the side flags are kept in step by the setters rather than computed,
''' so All reflects the last bulk set minus any later clearing.
''' </summary>
Public Class BorderProperties
	Implements ICloneable
	''' <summary>
	''' The side flags all start False, so a new object has no side set and All is False.
	''' </summary>
	Private _all As Boolean
	Private _left As Boolean
	Private _right As Boolean
	Private _top As Boolean
	Private _bottom As Boolean
	''' <summary>
	''' Color is a structure, so this field and every other field here is a value type, which is
	''' what makes Clone produce an independent copy.
	''' </summary>
	Private _myColor As Drawing.Color = Color.Black
	''' <summary>
	''' The width starts at 1, inside the 0 to 10 range the grid validator applies to LineWidth.
	''' </summary>
	Private _lineWidth As Integer = 1
	Private _rounded As Boolean


	'=========================================================================
	'Border
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property All() As Boolean
		Get
			' Returns the stored flag, not a check of whether all four sides are currently on.
			Return _all
		End Get
		Set(ByVal Value As Boolean)
			' Setting All writes the same value to every side, so All = False clears all four
			' borders at once, not just the flag.
			_all = Value
			_left = Value
			_right = Value
			_top = Value
			_bottom = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Left() As Boolean
		Get
			Return _left
		End Get
		Set(ByVal Value As Boolean)
			_left = Value
			' Clearing any single side also clears _all, but setting a side True never sets it
			' back. Example: All = True, then Left = False gives _all False with Right, Top and
			' Bottom still True; then Left = True leaves _all False even though all four sides are
			' True again.
			If Not Value Then _all = False
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Right() As Boolean
		Get
			Return _right
		End Get
		Set(ByVal Value As Boolean)
			_right = Value
			If Not Value Then _all = False
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Top() As Boolean
		Get
			Return _top
		End Get
		Set(ByVal Value As Boolean)
			_top = Value
			If Not Value Then _all = False
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Bottom() As Boolean
		Get
			Return _bottom
		End Get
		Set(ByVal Value As Boolean)
			_bottom = Value
			If Not Value Then _all = False
		End Set
	End Property
	''' <summary>
	''' The grid opens EditorColor for this value through the Editor and ForceEditor attributes; the
	''' grid row is labelled "Color", so the bound name "MyColor" in GetProperties has to follow any
	''' rename.
	''' </summary>
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
	<VisualHint.SmartPropertyGrid.ForceEditor()> _
	Public Property MyColor() As System.Drawing.Color
		Get
			Return _myColor
		End Get
		Set(ByVal Value As System.Drawing.Color)
			_myColor = Value
		End Set
	End Property
	''' <summary>
	''' The 0 to 10 range lives only in the validator attribute the grid uses; the setter stores any
	''' integer, so a value set from code is not held to that range.
	''' </summary>
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 10)> _
	Public Property LineWidth() As Integer
		Get
			Return _lineWidth
		End Get
		Set(ByVal Value As Integer)
			_lineWidth = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Rounded() As Boolean
		Get
			Return _rounded
		End Get
		Set(ByVal Value As Boolean)
			_rounded = Value
		End Set
	End Property

	'-------------------------------------------------------------------------
	'Populate property grid
	Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
		' Only the grid is checked; categoryEnum and subcategoryName go to AppendSubCategory as
		' given.
		If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

		' Both enumerators start as Nothing; curEnum is reused for each row in turn and only ever
		' refers to the row just appended.
		Dim subcatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim curEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		' Every row below is appended under this one subcategory, in the order written here.
		subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
		' Each AppendProperty binds the row to Me and to a property given by name as a string, so
		' a property rename is not caught at compile time and must be repeated here.
		curEnum = propGrid.AppendProperty(subcatEnum, 2, "All", Me, "All", "")
		' The Boolean rows get the registered "checkbox" feel together with a checkbox look, so
		' they are edited as tick boxes rather than as text.
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		' Every row in this subcategory is tagged PropertyTagEnumeration.Refresh; note that the
		' All and side rows change each other through their setters, so editing one alters what
		' the others hold.
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for all sides of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Left", Me, "Left", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the left side of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Right", Me, "Right", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the right side of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Top", Me, "Top", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the top side of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Bottom", Me, "Bottom", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the bottom side of the element."

		' The label "Color" differs from the bound property "MyColor", and no feel is set on this
		' row, unlike the others; MyColor carries its own Editor attribute.
		curEnum = propGrid.AppendProperty(subcatEnum, 1, "Color", Me, "MyColor", "")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "The color used to display the border. Press the ellipsis button to display the color selection dialog."

		' "Width" is bound to LineWidth with the "editupdown" feel; the 0 to 10 in the help text
		' matches the validator on LineWidth, so the two must change together.
		curEnum = propGrid.AppendProperty(subcatEnum, 4, "Width", Me, "LineWidth", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Determines the width of the border line. Valid values: 0 to 10."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Rounded", Me, "Rounded", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Determines whether the corners of the border are rounded."

	End Sub

	'-------------------------------------------------------------------------
	'utility functions
	Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		' The result of XmlUtilities.WriteProperties is not kept; the writer passed in is
		' returned, whether or not it was null.
		If Not writer Is Nothing Then XmlUtilities.WriteProperties(writer, Me, "Border")

		Return writer
	End Function
	Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		' Reads back under the same "Border" name that WriteProperties writes, adding the class
		' name "BorderProperties".
		If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, "Border", "BorderProperties")
	End Sub

	''' <summary>
	''' MemberwiseClone copies every field, and since all of them are Boolean, Integer or Color
	''' values the copy shares no state with the original; _all is copied as it stands, not
	''' recomputed from the sides.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim bp As BorderProperties = CType(MemberwiseClone(), BorderProperties)

		Return bp
	End Function
End Class

''' <summary>
''' Same fields, defaults, attributes and behaviour as BorderProperties, including the way All and
''' the side flags update each other.
''' </summary>
Public Class BorderProperties2
	Implements ICloneable
	Private _all As Boolean
	Private _left As Boolean
	Private _right As Boolean
	Private _top As Boolean
	Private _bottom As Boolean
	Private _myColor As Drawing.Color = Color.Black
	Private _lineWidth As Integer = 1
	Private _rounded As Boolean


	'=========================================================================
	'Border
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property All() As Boolean
		Get
			Return _all
		End Get
		Set(ByVal Value As Boolean)
			_all = Value
			_left = Value
			_right = Value
			_top = Value
			_bottom = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Left() As Boolean
		Get
			Return _left
		End Get
		Set(ByVal Value As Boolean)
			_left = Value
			' As in BorderProperties, clearing a side clears _all and setting it True does not
			' restore _all.
			If Not Value Then _all = False
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Right() As Boolean
		Get
			Return _right
		End Get
		Set(ByVal Value As Boolean)
			_right = Value
			If Not Value Then _all = False
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Top() As Boolean
		Get
			Return _top
		End Get
		Set(ByVal Value As Boolean)
			_top = Value
			If Not Value Then _all = False
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Bottom() As Boolean
		Get
			Return _bottom
		End Get
		Set(ByVal Value As Boolean)
			_bottom = Value
			If Not Value Then _all = False
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<System.ComponentModel.Editor(GetType(Editors.EditorColor), GetType(System.Drawing.Design.UITypeEditor))> _
	<VisualHint.SmartPropertyGrid.ForceEditor()> _
	Public Property MyColor() As System.Drawing.Color
		Get
			Return _myColor
		End Get
		Set(ByVal Value As System.Drawing.Color)
			_myColor = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 10)> _
	Public Property LineWidth() As Integer
		Get
			Return _lineWidth
		End Get
		Set(ByVal Value As Integer)
			_lineWidth = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValueDisplayedAs("", "")> _
	Public Property Rounded() As Boolean
		Get
			Return _rounded
		End Get
		Set(ByVal Value As Boolean)
			_rounded = Value
		End Set
	End Property

	'-------------------------------------------------------------------------
	'Populate property grid
	Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
		' Only the grid is checked, exactly as in BorderProperties.GetProperties.
		If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

		Dim subcatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim curEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		' The rows, labels, feels, tags and help texts match BorderProperties.GetProperties one
		' for one, so a change to one list needs the same change in the other to keep both grids
		' alike.
		subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
		curEnum = propGrid.AppendProperty(subcatEnum, 2, "All", Me, "All", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for all sides of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Left", Me, "Left", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the left side of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Right", Me, "Right", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the right side of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Top", Me, "Top", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the top side of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Bottom", Me, "Bottom", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets border visibility for the bottom side of the element."

		curEnum = propGrid.AppendProperty(subcatEnum, 1, "Color", Me, "MyColor", "")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "The color used to display the border. Press the ellipsis button to display the color selection dialog."

		curEnum = propGrid.AppendProperty(subcatEnum, 4, "Width", Me, "LineWidth", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Determines the width of the border line. Valid values: 0 to 10."

		curEnum = propGrid.AppendProperty(subcatEnum, 2, "Rounded", Me, "Rounded", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("checkbox")
		curEnum.Property.Value.Look = New VisualHint.SmartPropertyGrid.PropertyCheckboxLook
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Determines whether the corners of the border are rounded."

	End Sub

	'-------------------------------------------------------------------------
	'utility functions
	Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		' Writes under "Border", the same element name BorderProperties uses, so output from the
		' two classes carries the same name.
		If Not writer Is Nothing Then XmlUtilities.WriteProperties(writer, Me, "Border")

		Return writer
	End Function
	Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		' Passes "BorderProperties" as the class name, exactly as BorderProperties does, not a
		' name of its own.
		If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, "Border", "BorderProperties")
	End Sub

	''' <summary>
	''' The copy is a BorderProperties2 built by MemberwiseClone, so cloning never turns one class
	''' into the other and the value-type fields make it independent.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim bp As BorderProperties2 = CType(MemberwiseClone(), BorderProperties2)

		Return bp
	End Function
End Class

''' <summary>
''' Inner spacing on each side of an element, stored as four integers; the grid help texts describe
''' them in 100ths of an inch.
''' </summary>
Public Class PaddingProperties
	Implements ICloneable
	''' <summary>
	''' Every side starts at 5, inside the 0 to 100 range the validators allow.
	''' </summary>
	Private _left As Integer = 5
	Private _right As Integer = 5
	Private _top As Integer = 5
	Private _bottom As Integer = 5


	'=========================================================================
	'Padding
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Left() As Integer
		Get
			Return _left
		End Get
		Set(ByVal Value As Integer)
			' Like LineWidth, the setter keeps any integer; only the grid validator holds it to 0
			' to 100, so a negative padding can still be set from code.
			_left = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Right() As Integer
		Get
			Return _right
		End Get
		Set(ByVal Value As Integer)
			_right = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Top() As Integer
		Get
			Return _top
		End Get
		Set(ByVal Value As Integer)
			_top = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Bottom() As Integer
		Get
			Return _bottom
		End Get
		Set(ByVal Value As Integer)
			_bottom = Value
		End Set
	End Property

	'-------------------------------------------------------------------------
	'Populate property grid
	Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
		' Only propGrid is checked; a null category enumerator goes on to AppendSubCategory.
		If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

		Dim subcatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim curEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
		' The padding rows use the "editupdown" feel and no checkbox look, since every value here
		' is an integer.
		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Left", Me, "Left", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the left border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Right", Me, "Right", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the right border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Top", Me, "Top", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the top border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Bottom", Me, "Bottom", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the bottom border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

	End Sub

	'-------------------------------------------------------------------------
	'utility functions
	Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		' Writes under "Padding", the name ReadProperties reads back, so the two strings must
		' change together.
		If Not writer Is Nothing Then XmlUtilities.WriteProperties(writer, Me, "Padding")
		Return writer
	End Function
	Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		' Adds the class name "PaddingProperties" after the element name, as the border reader
		' does with its own.
		If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, "Padding", "PaddingProperties")
	End Sub

	''' <summary>
	''' All four fields are integers, so the memberwise copy is fully independent of the original.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim pp As PaddingProperties = CType(MemberwiseClone(), PaddingProperties)

		Return pp
	End Function
End Class

''' <summary>
''' Same fields, defaults, validators and behaviour as PaddingProperties.
''' </summary>
Public Class PaddingProperties2
	Implements ICloneable
	Private _left As Integer = 5
	Private _right As Integer = 5
	Private _top As Integer = 5
	Private _bottom As Integer = 5


	'=========================================================================
	'Padding
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Left() As Integer
		Get
			Return _left
		End Get
		Set(ByVal Value As Integer)
			_left = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Right() As Integer
		Get
			Return _right
		End Get
		Set(ByVal Value As Integer)
			_right = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Top() As Integer
		Get
			Return _top
		End Get
		Set(ByVal Value As Integer)
			_top = Value
		End Set
	End Property
	<System.ComponentModel.Browsable(True)> _
	<VisualHint.SmartPropertyGrid.PropertyValidatorAttribute(GetType(VisualHint.SmartPropertyGrid.PropertyValidatorMinMax), 0, 100)> _
	Public Property Bottom() As Integer
		Get
			Return _bottom
		End Get
		Set(ByVal Value As Integer)
			_bottom = Value
		End Set
	End Property

	'-------------------------------------------------------------------------
	'Populate property grid
	Public Sub GetProperties(ByVal propGrid As VisualHint.SmartPropertyGrid.PropertyGrid, ByVal categoryEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator, ByVal subcategoryName As String)
		' Only propGrid is checked, exactly as in PaddingProperties.GetProperties.
		If propGrid Is Nothing Then Throw New System.ArgumentNullException("propGrid")

		Dim subcatEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing
		Dim curEnum As VisualHint.SmartPropertyGrid.PropertyEnumerator = Nothing

		subcatEnum = propGrid.AppendSubCategory(categoryEnum, 1, subcategoryName)
		' The four rows and their help texts match PaddingProperties.GetProperties one for one.
		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Left", Me, "Left", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the left border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Right", Me, "Right", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the right border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Top", Me, "Top", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the top border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

		curEnum = propGrid.AppendProperty(subcatEnum, 5, "Bottom", Me, "Bottom", "")
		curEnum.Property.Feel = propGrid.GetRegisteredFeel("editupdown")
		curEnum.Property.Tag = Enumerations.PropertyTagEnumeration.Refresh
		curEnum.Property.Comment = "Sets the amount of padding inside the bottom border in 100ths of an inch (25 = 1/4 inch, 40 = 1 cm). Valid range is 0 to 100."

	End Sub

	'-------------------------------------------------------------------------
	'utility functions
	Public Function WriteProperties(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
		' Uses the same "Padding" element name as PaddingProperties.
		If Not writer Is Nothing Then XmlUtilities.WriteProperties(writer, Me, "Padding")
		Return writer
	End Function
	Public Sub ReadProperties(ByVal iterator As System.Xml.XPath.XPathNodeIterator)
		' Passes "PaddingProperties" as the class name, exactly as PaddingProperties does.
		If Not iterator Is Nothing Then XmlUtilities.ReadProperties(iterator, Me, "Padding", "PaddingProperties")
	End Sub

	''' <summary>
	''' Returns a PaddingProperties2 copy; its integer fields make it independent of the original.
	''' </summary>
	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim pp As PaddingProperties2 = CType(MemberwiseClone(), PaddingProperties2)

		Return pp
	End Function
End Class

End Namespace
