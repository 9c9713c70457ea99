' Builds an exercise that asks for the volume, surface area or both of a solid and shows the
' answer as fraction labels under a drawing of the solid. VolumeValueSet holds the settings,
' including the shape type string. VolumeExercise turns that string into a concrete SolidObject
' and asks the solid for its two answers. Callers construct the exercise with a value set, then
' apply formatting and answer-line options, then CalculateDimensions, then SetLocationLeft and
' SetLocationTop, and only then Draw. The value set's Task decides which answers are measured,
' placed, drawn and written into the solution text.
Imports System.Xml

Namespace Geometry
''' <summary>
''' The exercise owns its solid, the two answer fractions, their "V =" and "SA =" captions and one
''' answer line. It positions them relative to the area left after the exercise numbering column.
''' </summary>
Public Class VolumeExercise
    Inherits Items.Exercise
    ''' <summary>
    ''' Replaced by the constructor argument. Every layout and drawing method reads Task and
    ''' MeasurementUnit from it.
    ''' </summary>
    Private m_valueSet As New VolumeValueSet
    ''' <summary>
    ''' Stays Nothing when the parameterless constructor is used, so only instances built from a
    ''' value set can be formatted, measured, placed or drawn.
    ''' </summary>
    Private m_3dShape As SolidObject
    ''' <summary>
    ''' This starting instance is discarded once UpdateValues stores the label returned by the
    ''' solid.
    ''' </summary>
    Private m_fractionVolume As New Components.XFractionLabel
    Private m_fractionSurfaceArea As New Components.XFractionLabel
    Private m_labelVolume As New Components.XLabel
    Private m_labelSurfaceArea As New Components.XLabel
    ''' <summary>
    ''' Width on this line is its stroke thickness, not a horizontal extent. CalculateInnerHeight
    ''' adds it to the exercise height.
    ''' </summary>
    Private m_answerLine As New Components.XLine

    Public Sub New()

    End Sub

    Public Sub New(ByVal valueSet As VolumeValueSet)
        m_valueSet = valueSet
        UpdateValues()
    End Sub

    ''' <summary>
    ''' ShapeType must be one of the five strings matched below, with exact case. Any other value
    ''' leaves m_3dShape unset, and the SetValues call then throws a NullReferenceException.
    ''' </summary>
    Private Sub UpdateValues()
        Select Case m_valueSet.ShapeType
            Case "rectangularPrism"
                m_3dShape = New RectangularPrism
            Case "cylinder"
                m_3dShape = New Cylinder
            Case "cone"
                m_3dShape = New Cone
            Case "sphere"
                m_3dShape = New Sphere
            Case "triangularPrism"
                m_3dShape = New TriangularPrism
        End Select


        ' The solid must receive its values before it is asked for the answers, because the
        ' answers are computed from them.
        m_3dShape.SetValues(m_valueSet)
        m_fractionVolume = m_3dShape.AcquireVolume
        m_fractionSurfaceArea = m_3dShape.AcquireSurfaceArea


    End Sub

    ''' <summary>
    ''' Centers the caption text. The captions' Text, Font and Color are only assigned in
    ''' RefreshStructureFormat.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_labelVolume.Alignment = StringAlignment.Center
        m_labelSurfaceArea.Alignment = StringAlignment.Center
    End Sub

    ''' <summary>
    ''' Both fractions get keyColor for both of their colour arguments because they are answer-key
    ''' content. The plain colour only reaches the solid and the answer line.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color)
        m_3dShape.RefreshStructureFormat(font, reducedFont, color, keyColor, lineColor)
        ' Runs after the solid's own RefreshStructureFormat, so the unit is set on an already
        ' formatted solid.
        m_3dShape.SetMeasurementUnit(m_valueSet.MeasurementUnit)
        m_fractionVolume.Update(font, reducedFont, keyColor, keyColor)
        m_fractionSurfaceArea.Update(font, reducedFont, keyColor, keyColor)
        ' ChrW takes a Unicode code point: 179 is the superscript three for cubic units and 178
        ' the superscript two for square units, under any locale.
        m_fractionVolume.Unit.Text = m_valueSet.MeasurementUnit & ChrW(179)
        m_fractionSurfaceArea.Unit.Text = m_valueSet.MeasurementUnit & ChrW(178)
        m_labelVolume.Text = "V ="
        m_labelVolume.Font = font
        m_labelVolume.Color = keyColor
        m_labelSurfaceArea.Text = "SA ="
        m_labelSurfaceArea.Font = font
        m_labelSurfaceArea.Color = keyColor
        ' SetAnswerLineOptions also sets this colour, and whichever of the two runs last decides
        ' it.
        m_answerLine.Color = color
    End Sub

    ''' <summary>
    ''' Each child measures itself first, because the width and height sums below read the
    ''' children's Width, Height and OuterWidth.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        m_3dShape.CalculateDimensions()
        m_fractionVolume.CalculateDimensions()
        m_fractionSurfaceArea.CalculateDimensions()
        m_labelVolume.CalculateDimensions()
        m_labelSurfaceArea.CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    ''' <summary>
    ''' Only the captions and fractions for the chosen Task count toward the width. For Both, the 8
    ''' is the same gap that SetLocationLeft inserts between the two answers. For example, 20 + 40 +
    ''' 25 + 45 + 8 gives 138. A Task matching none of the cases leaves textWidth at 0, so the
    ''' solid's width alone decides.
    ''' </summary>
    Private Sub CalculateInnerWidth()
        Dim textWidth As Integer
        Select Case m_valueSet.Task
            Case VolumeTaskEnumeration.Volume
                textWidth = m_labelVolume.Width + m_fractionVolume.Width
            Case VolumeTaskEnumeration.SurfaceArea
                textWidth = m_labelSurfaceArea.Width + m_fractionSurfaceArea.Width
            Case VolumeTaskEnumeration.Both
                textWidth = m_labelVolume.Width + m_fractionVolume.Width + m_labelSurfaceArea.Width + m_fractionSurfaceArea.Width + 8
        End Select

        Dim width As Integer
        If textWidth > m_3dShape.OuterWidth Then
            width = textWidth
        Else
            width = m_3dShape.OuterWidth
        End If
        ' OuterWidth adds the numbering column, so the value is the full width the exercise takes.
        InnerWidth = width
        OuterWidth = width + ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeight()
        ' The volume fraction's height is counted whatever the Task, plus the answer line's stroke
        ' width and a 2-pixel gap. Answer-line options must therefore be applied before
        ' CalculateDimensions for the height to include them.
        InnerHeight = m_3dShape.OuterHeight + m_fractionVolume.Height + m_answerLine.Width + 2
    End Sub

    ''' <summary>
    ''' Everything except the answer line starts at myLeft, which is just right of the numbering
    ''' column.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim myLeft As Integer
        myLeft = left + ExerciseNumberingAreaWidth
        ' The solid is moved right by a quarter of the space the column has beyond the solid's
        ' width. Integer division is used. With columnWidth 300 and OuterWidth 180 the offset is
        ' 120 \ 4 = 30. A solid wider than the column gives a negative offset.
        m_3dShape.SetLocationLeft(myLeft + (columnWidth - m_3dShape.OuterWidth) \ 4)

        Select Case m_valueSet.Task
            Case VolumeTaskEnumeration.Volume
                m_labelVolume.Left = myLeft
                m_fractionVolume.SetHorizontalLeft(myLeft + m_labelVolume.Width)
            Case VolumeTaskEnumeration.SurfaceArea
                m_labelSurfaceArea.Left = myLeft
                m_fractionSurfaceArea.SetHorizontalLeft(myLeft + m_labelSurfaceArea.Width)
            ' Caption, fraction, an 8-pixel gap, then the second caption and fraction are laid out
            ' in one row. myLeft advances by each component's measured width, so
            ' CalculateDimensions must already have run.
            Case VolumeTaskEnumeration.Both
                m_labelVolume.Left = myLeft
                myLeft += m_labelVolume.Width
                m_fractionVolume.SetHorizontalLeft(myLeft)
                myLeft += m_fractionVolume.Width + 8
                m_labelSurfaceArea.Left = myLeft
                myLeft += m_labelSurfaceArea.Width
                m_fractionSurfaceArea.SetHorizontalLeft(myLeft)
        End Select

        ' The line runs from the end of the numbering column to the column's right edge. That can
        ' differ from InnerWidth.
        m_answerLine.X1 = left + ExerciseNumberingAreaWidth
        m_answerLine.X2 = left + columnWidth


    End Sub

    ''' <summary>
    ''' The taller fraction sits 2 pixels below the solid, and the shorter one is centred on it
    ''' vertically. With heights 30 and 20, the surface-area fraction's top is the volume fraction's
    ''' top + 15 - 10, which is 5 pixels lower. Both fractions are placed even when the Task shows
    ''' only one.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        m_3dShape.SetLocationTop(top)
        If m_fractionVolume.Height > m_fractionSurfaceArea.Height Then
            m_fractionVolume.SetLocationTop(top + m_3dShape.OuterHeight + 2)
            m_fractionSurfaceArea.SetLocationTop(m_fractionVolume.Top + m_fractionVolume.Height \ 2 - m_fractionSurfaceArea.Height \ 2)
        Else
            m_fractionSurfaceArea.SetLocationTop(top + m_3dShape.OuterHeight + 2)
            m_fractionVolume.SetLocationTop(m_fractionSurfaceArea.Top + m_fractionSurfaceArea.Height \ 2 - m_fractionVolume.Height \ 2)
        End If
        ' Each caption is aligned to the top of its fraction's CardinalNumber part rather than the
        ' fraction's overall top. This keeps the caption on the number's row.
        m_labelVolume.Top = m_fractionVolume.CardinalNumber.Top
        m_labelSurfaceArea.Top = m_fractionSurfaceArea.CardinalNumber.Top
        ' The line sits 4 pixels below the volume caption. Y2 copies Y1 so the line is horizontal.
        m_answerLine.Y1 = m_labelVolume.Top + m_labelVolume.Height + 4
        m_answerLine.Y2 = m_answerLine.Y1
    End Sub

    ''' <summary>
    ''' Only the answer components change colour. The solid keeps the colours it was formatted with.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        m_fractionVolume.SetColor(keyColor)
        m_fractionSurfaceArea.SetColor(keyColor)
        m_labelVolume.Color = keyColor
        m_labelSurfaceArea.Color = keyColor
    End Sub

    ''' <summary>
    ''' Shows the no-editor message and returns False, so this exercise type is never edited in
    ''' place.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function

    ''' <summary>
    ''' Produces the answer as plain text, separating the two parts with two spaces for Both. A Task
    ''' matching none of the cases returns an empty string.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Dim solution As String
        solution = String.Empty

        'NOTE: Do not use ChrW because the fraction control cannot handle it.
        Select Case m_valueSet.Task
            Case VolumeTaskEnumeration.Volume
                solution = "V=" & m_fractionVolume.ToString
            Case VolumeTaskEnumeration.SurfaceArea
                solution = "SA=" & m_fractionSurfaceArea.ToString
            Case VolumeTaskEnumeration.Both
                solution = "V=" & m_fractionVolume.ToString & "  SA=" & m_fractionSurfaceArea.ToString
        End Select

        Return solution
    End Function

    ''' <summary>
    ''' These settings feed CalculateInnerHeight through the line's Width and Draw through Visible.
    ''' Applying them after layout changes the drawing but not the measured height.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

    ''' <summary>
    ''' Every component moves by the same delta, so the relative layout from SetLocationLeft is
    ''' kept.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_3dShape.AdjustLocationLeft(leftAdjustment)
        m_fractionVolume.AdjustLocationLeft(leftAdjustment)
        m_fractionSurfaceArea.AdjustLocationLeft(leftAdjustment)
        m_labelVolume.Left += leftAdjustment
        m_labelSurfaceArea.Left += leftAdjustment
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' This is the vertical counterpart of AdjustLocationLeft. The answer line's two ends move
    ''' together and stay level.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_3dShape.AdjustLocationTop(topAdjustment)
        m_fractionVolume.AdjustLocationTop(topAdjustment)
        m_fractionSurfaceArea.AdjustLocationTop(topAdjustment)
        m_labelVolume.Top += topAdjustment
        m_labelSurfaceArea.Top += topAdjustment
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub

    ''' <summary>
    ''' MemberwiseClone alone would leave the copy holding the same value set, solid, labels, line
    ''' and exercise number as the original. Each is replaced with the result of its own Clone call,
    ''' so moving or recolouring one exercise doesn't go through the other's references.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim clonedObject As VolumeExercise
        clonedObject = CType(Me.MemberwiseClone, VolumeExercise)
        clonedObject.m_valueSet = DirectCast(m_valueSet.Clone, VolumeValueSet)
        clonedObject.m_3dShape = DirectCast(m_3dShape.Clone, SolidObject)
        clonedObject.m_fractionVolume = DirectCast(m_fractionVolume.Clone, Components.XFractionLabel)
        clonedObject.m_fractionSurfaceArea = DirectCast(m_fractionSurfaceArea.Clone, Components.XFractionLabel)
        clonedObject.m_labelVolume = DirectCast(m_labelVolume.Clone, Components.XLabel)
        clonedObject.m_labelSurfaceArea = DirectCast(m_labelSurfaceArea.Clone, Components.XLabel)
        clonedObject.m_answerLine = DirectCast(m_answerLine.Clone, Components.XLine)
        clonedObject.ExerciseNumber = DirectCast(Me.ExerciseNumber.Clone, Components.XLabel)
        Return clonedObject
    End Function

    ''' <summary>
    ''' The exercise number and the solid are always drawn. The captions and fractions are drawn
    ''' only on the answer key and only for the parts the Task asks for. The answer line depends on
    ''' its Visible flag alone.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        m_3dShape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        If drawKey = True Then
            If m_valueSet.Task = VolumeTaskEnumeration.Volume Or m_valueSet.Task = VolumeTaskEnumeration.Both Then
                m_labelVolume.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                m_fractionVolume.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            If m_valueSet.Task = VolumeTaskEnumeration.SurfaceArea Or m_valueSet.Task = VolumeTaskEnumeration.Both Then
                m_labelSurfaceArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                m_fractionSurfaceArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End If
        If m_answerLine.Visible Then m_answerLine.Draw(graphics, offsetLeft, offsetTop, zoom)
    End Sub

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        Return Nothing
    End Function
End Class

''' <summary>
''' A flat settings bag for one exercise. Its Browsable properties are what XmlUtilities writes and
''' reads under the "General" category.
''' </summary>
Public Class VolumeValueSet
    Implements ICloneable, IWriteRead

    Private _shapeType As String
    Private _shapeWidth, _adjustedWidth, _shapeHeight, _adjustedHeight, _shapeDepth As Integer
    Private _valuesAdjustment As Decimal
    Private _unitValueLow, _unitValueHigh As Integer
    Private _fractionalValues As VolumeFractionalEnumeration
    Private _den1, _num1, _den2, _num2, _den3, _num3, _den4, _num4, _den5, _num5 As Integer
    Private _task As VolumeTaskEnumeration
    ''' <summary>
    ''' Starts empty rather than Nothing, so the unit text built in VolumeExercise can be just the
    ''' superscript when no unit is set.
    ''' </summary>
    Private _measurementUnit As String = String.Empty

    <ComponentModel.Browsable(True)> _
    Public Property ShapeType() As String
        Get
            Return _shapeType
        End Get
        Set(ByVal value As String)
            _shapeType = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property ShapeWidth() As Integer
        Get
            Return _shapeWidth
        End Get
        Set(ByVal value As Integer)
            _shapeWidth = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
   Public Property AdjustedWidth() As Integer
        Get
            Return _adjustedWidth
        End Get
        Set(ByVal value As Integer)
            _adjustedWidth = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property ShapeHeight() As Integer
        Get
            Return _shapeHeight
        End Get
        Set(ByVal value As Integer)
            _shapeHeight = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
   Public Property AdjustedHeight() As Integer
        Get
            Return _adjustedHeight
        End Get
        Set(ByVal value As Integer)
            _adjustedHeight = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property ShapeDepth() As Integer
        Get
            Return _shapeDepth
        End Get
        Set(ByVal value As Integer)
            _shapeDepth = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property ValuesAdjustment() As Decimal
        Get
            Return _valuesAdjustment
        End Get
        Set(ByVal value As Decimal)
            _valuesAdjustment = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property UnitValueLow() As Integer
        Get
            Return _unitValueLow
        End Get
        Set(ByVal value As Integer)
            _unitValueLow = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property UnitValueHigh() As Integer
        Get
            Return _unitValueHigh
        End Get
        Set(ByVal value As Integer)
            _unitValueHigh = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
   Public Property FractionalValues() As VolumeFractionalEnumeration
        Get
            Return _fractionalValues
        End Get
        Set(ByVal value As VolumeFractionalEnumeration)
            _fractionalValues = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Denominator1() As Integer
        Get
            Return _den1
        End Get
        Set(ByVal value As Integer)
            _den1 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Numerator1() As Integer
        Get
            Return _num1
        End Get
        Set(ByVal value As Integer)
            _num1 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Denominator2() As Integer
        Get
            Return _den2
        End Get
        Set(ByVal value As Integer)
            _den2 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Numerator2() As Integer
        Get
            Return _num2
        End Get
        Set(ByVal value As Integer)
            _num2 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Denominator3() As Integer
        Get
            Return _den3
        End Get
        Set(ByVal value As Integer)
            _den3 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Numerator3() As Integer
        Get
            Return _num3
        End Get
        Set(ByVal value As Integer)
            _num3 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Denominator4() As Integer
        Get
            Return _den4
        End Get
        Set(ByVal value As Integer)
            _den4 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Numerator4() As Integer
        Get
            Return _num4
        End Get
        Set(ByVal value As Integer)
            _num4 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Denominator5() As Integer
        Get
            Return _den5
        End Get
        Set(ByVal value As Integer)
            _den5 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Numerator5() As Integer
        Get
            Return _num5
        End Get
        Set(ByVal value As Integer)
            _num5 = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property Task() As VolumeTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As VolumeTaskEnumeration)
            _task = value
        End Set
    End Property

    <ComponentModel.Browsable(True)> _
    Public Property MeasurementUnit() As String
        Get
            Return _measurementUnit
        End Get
        Set(ByVal value As String)
            _measurementUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the properties in a ValueSet element, and WriteProperties returns the writer to
    ''' continue with.
    ''' </summary>
    Public Function WriteXml(ByVal myWriter As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        myWriter.WriteStartElement("ValueSet")
        myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
        myWriter.WriteEndElement()
        Return myWriter
    End Function

    ''' <summary>
    ''' A Nothing iterator leaves every property at its current value instead of failing.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If Not myIterator Is Nothing Then
            XmlUtilities.ReadProperties(myIterator, Me, "General")
        End If
    End Sub

    ''' <summary>
    ''' A memberwise copy is enough here because every field is a value type, an enum or an
    ''' immutable string.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim clonedObject As VolumeValueSet
        clonedObject = CType(Me.MemberwiseClone, VolumeValueSet)
        Return clonedObject
    End Function
End Class

''' <summary>
''' The base for the concrete solids chosen in VolumeExercise.UpdateValues. It holds their shared
''' geometry, position and colours, and declares the calls the exercise makes on them.
''' </summary>
Public MustInherit Class SolidObject
    Implements ICloneable

    ''' <summary>
    ''' Ticks is a Long, and taking it modulo Int32.MaxValue keeps the seed in Integer range so CInt
    ''' does not overflow. Being Shared, one generator serves every SolidObject instead of each one
    ''' reseeding from the clock.
    ''' </summary>
    Public Shared MyRandom As New Random(CInt(DateTime.Now.Ticks Mod Int32.MaxValue))



    Private _name As String
    ''' <summary>
    ''' VolumeExercise reads OuterWidth and OuterHeight right after calling CalculateDimensions to
    ''' size and place the exercise, so overrides are expected to have set them by then.
    ''' </summary>
    Private _outerWidth, _outerHeight As Integer
    Private _width, _height, _depth, _shapeHeight As Integer
    Private _left, _top As Integer
    ''' <summary>
    ''' Both colours start black until RefreshStructureFormat or SetColor changes them.
    ''' </summary>
    Private _color As Color = Color.Black
    Private _lineColor As Color = Color.Black
    Private _fractionalValues As VolumeFractionalEnumeration

    ''' <summary>
    ''' Called once from UpdateValues before AcquireVolume and AcquireSurfaceArea, which return the
    ''' labels the exercise keeps and lays out.
    ''' </summary>
    Public MustOverride Sub SetValues(ByVal valueSet As VolumeValueSet)
    ''' <summary>
    ''' Called right after RefreshStructureFormat with the value set's unit string.
    ''' </summary>
    Public MustOverride Sub SetMeasurementUnit(ByVal measurementUnit As String)

    Public MustOverride Sub CalculateDimensions()
    Public MustOverride Function AcquireVolume() As Components.XFractionLabel
    Public MustOverride Function AcquireSurfaceArea() As Components.XFractionLabel
    Public MustOverride Function Clone() As Object Implements System.ICloneable.Clone

    ''' <summary>
    ''' Receives a left edge already offset past the numbering column and shifted by a quarter of
    ''' the spare column width. The top passed to SetLocationTop is the exercise's own top.
    ''' </summary>
    Public MustOverride Sub SetLocationLeft(ByVal left As Integer)
    Public MustOverride Sub SetLocationTop(ByVal top As Integer)

    ''' <summary>
    ''' Used to shift an already placed solid by the same delta as the rest of the exercise.
    ''' </summary>
    Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
    Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)

    Public MustOverride Sub SetColor(ByVal color As System.Drawing.Color)

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    Public Property OuterWidth() As Integer
        Get
            Return _outerWidth
        End Get
        Set(ByVal Value As Integer)
            _outerWidth = Value
        End Set
    End Property

    Public Property OuterHeight() As Integer
        Get
            Return _outerHeight
        End Get
        Set(ByVal Value As Integer)
            _outerHeight = Value
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property

    Public Property Height() As Integer
        Get
            Return _height
        End Get
        Set(ByVal Value As Integer)
            _height = Value
        End Set
    End Property

    Public Property Depth() As Integer
        Get
            Return _depth
        End Get
        Set(ByVal Value As Integer)
            _depth = Value
        End Set
    End Property

    Public Property ShapeHeight() As Integer
        Get
            Return _shapeHeight
        End Get
        Set(ByVal Value As Integer)
            _shapeHeight = Value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return _left
        End Get
        Set(ByVal Value As Integer)
            _left = Value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _top
        End Get
        Set(ByVal Value As Integer)
            _top = Value
        End Set
    End Property

    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal Value As Color)
            _color = Value
        End Set
    End Property

    Public Property LineColor() As Color
        Get
            Return _lineColor
        End Get
        Set(ByVal Value As Color)
            _lineColor = Value
        End Set
    End Property

    Public Property FractionalValues() As VolumeFractionalEnumeration
        Get
            Return _fractionalValues
        End Get
        Set(ByVal Value As VolumeFractionalEnumeration)
            _fractionalValues = Value
        End Set
    End Property

    ''' <summary>
    ''' Receives the same font, colours and line colour that VolumeExercise.RefreshStructureFormat
    ''' was given.
    ''' </summary>
    Public MustOverride Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, _
        ByVal reducedFont As System.Drawing.Font, _
        ByVal color As System.Drawing.Color, _
        ByVal keyColor As System.Drawing.Color, _
        ByVal lineColor As System.Drawing.Color)

    ''' <summary>
    ''' Receives the same arguments as the exercise's Draw, so drawKey tells the solid whether the
    ''' answer key is being drawn.
    ''' </summary>
    Public MustOverride Sub Draw(ByVal graphics As System.Drawing.Graphics, _
                    ByVal offsetLeft As Integer, _
                    ByVal offsetTop As Integer, _
                    ByVal zoom As Single, _
                    ByVal myStringFormat As StringFormat, _
                    ByVal drawKey As Boolean, _
                    ByVal toPrinter As Boolean)
End Class
End Namespace
