' Builds one geometry exercise that draws a shape and, in the answer key, shows its perimeter, its
' area or both as fraction labels. The constructor that takes a value set picks a concrete Shape
' from the ShapeType string, passes it the values and keeps the shape's perimeter and area labels
' plus their text. Callers then run RefreshStructureFormat, CalculateDimensions, SetLocationLeft
' and SetLocationTop, and finally Draw. The Adjust methods move every placed element by the same
' amount. PerimeterAreaValueSet holds the settings and writes and reads them as XML attributes in
' a fixed order, and Shape is the abstract base that each figure implements.
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Properties
Imports System.Xml
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Geometry
Public Class PerimeterAreaExercise
    Inherits Items.Exercise

#Region "Class Variables"

    ''' <summary>
    ''' Replaced by the constructor argument. With the parameterless constructor it stays a fresh
    ''' value set and mShape stays Nothing, so every method that uses mShape needs the other
    ''' constructor.
    ''' </summary>
    Private mValueSet As New PerimeterAreaValueSet
    Private mShape As Shape
    ''' <summary>
    ''' Both fraction labels are replaced in UpdateValues by the labels the shape returns, so these
    ''' New instances are used only when no value set is given.
    ''' </summary>
    Private mFractionPerimeter As New XFractionLabel
    Private mFractionArea As New XFractionLabel
    Private mLabelPerimeter As New XLabel
    Private mLabelArea As New XLabel
    ''' <summary>
    ''' The line runs under the answer row, and its Width, the pen width, is also added to
    ''' InnerHeight.
    ''' </summary>
    Private mLineAnswer As New XLine
    ''' <summary>
    ''' These answer texts are taken once, in UpdateValues. AcquireFormattedSolution reads these
    ''' copies, not the live labels.
    ''' </summary>
    Private m_answerBankPerimeter As String = String.Empty
    Private m_answerBankArea As String = String.Empty
#End Region

    Public Sub New()

    End Sub
    ''' <summary>
    ''' The caller's value set is kept by reference, not cloned. Changing its Task later changes
    ''' which answers are laid out and drawn, but the shape and answer text are already fixed.
    ''' </summary>
    Public Sub New(ByVal valueSet As PerimeterAreaValueSet)
        mValueSet = valueSet
        UpdateValues()

    End Sub
    ''' <summary>
    ''' The match is exact and case-sensitive, and there is no Case Else. An unknown ShapeType
    ''' leaves mShape as it was, which on first use is Nothing, so SetValues then throws a
    ''' NullReferenceException.
    ''' </summary>
    Private Sub UpdateValues()
        Select Case mValueSet.ShapeType
            Case "rectangle"
                mShape = New ShapeRectangle
            Case "triangleEquilateral"
                mShape = New ShapeTriangleEquilateral
            Case "triangleRight"
                mShape = New ShapeTriangleRight
            Case "triangleRightFlip"
                mShape = New ShapeTriangleRightFlip
            Case "triangleIsosceles"
                mShape = New ShapeTriangleIsosceles
            Case "triangleScalene"
                mShape = New ShapeTriangleScalene
            Case "shapeLA"
                mShape = New ShapeLA
            Case "shapeLB"
                mShape = New ShapeLB
            Case "parallelogram"
                mShape = New ShapeParallelogram
            Case "trapezoid"
                mShape = New ShapeTrapezoid
        End Select

        ' The values go in first so that AcquirePerimeter and AcquireArea work from this value
        ' set.
        mShape.SetValues(mValueSet)
        mFractionPerimeter = mShape.AcquirePerimeter()
        mFractionArea = mShape.AcquireArea()
        ' The text forms are taken straight away for the solution string, before any formatting
        ' has been applied.
        m_answerBankArea = mFractionArea.ToString
        m_answerBankPerimeter = mFractionPerimeter.ToString
    End Sub


    Public Overrides Sub CreateStructure()

        mLabelPerimeter.Alignment = StringAlignment.Center
        mLabelArea.Alignment = StringAlignment.Center


    End Sub

    ''' <summary>
    ''' Applies fonts and colors to the shape and the answer items. It must run before
    ''' CalculateDimensions, which measures the same items.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color, ByVal lineColor As Color, ByVal showHeight As Boolean)
        ' Only the main font falls back to Arial 12 regular. reducedFont is passed on as given,
        ' even if it is Nothing.
        If myFont Is Nothing Then
            myFont = FontUtilities.GetSafeFont("Arial", 12, FontStyle.Regular)
        End If
        mShape.ShowHeightForArea = showHeight
        ' The shape is told whether the area is asked for, both for Area and for PerimeterArea.
        ' ShowHeightForArea is set just before this, so the shape's own RefreshStructureFormat
        ' sees both flags.
        If mValueSet.Task = PerimeterAreaTaskEnumeration.Area OrElse mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
            mShape.IsAreaTask = True
        Else : mShape.IsAreaTask = False
        End If
        mShape.RefreshStructureFormat(myFont, reducedFont, color, keyColor, lineColor)
        mShape.SetMeasurementUnit(mValueSet.MeasurementUnit)

        ' Both color arguments receive keyColor because the fractions appear only in the answer
        ' key.
        mFractionPerimeter.Update(myFont, reducedFont, keyColor, keyColor)
        mFractionArea.Update(myFont, reducedFont, keyColor, keyColor)
        mFractionPerimeter.Unit.Text = mValueSet.MeasurementUnit
        ' ChrW takes a Unicode code point, and 178 is the superscript two under any locale, so
        ' the area unit reads, for example, "cm²".
        mFractionArea.Unit.Text = mValueSet.MeasurementUnit & ChrW(178)

        ' The label text comes from the resource file, so it follows the resource culture.
        mLabelPerimeter.Text = My.Resources.LabelPerimeter
        mLabelPerimeter.Font = myFont
        mLabelPerimeter.Color = keyColor
        mLabelArea.Text = My.Resources.LabelArea
        mLabelArea.Font = myFont
        mLabelArea.Color = keyColor
        ' The answer line takes the plain color, not the key color. SetAnswerLineOptions can later
        ' replace it.
        mLineAnswer.Color = color

    End Sub

    ''' <summary>
    ''' The children are measured first because CalculateInnerWidth and CalculateInnerHeight read
    ''' mShape.Width, mShape.Height and mFractionPerimeter.Height.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        mShape.CalculateDimensions()
        mFractionPerimeter.CalculateDimensions()
        mFractionArea.CalculateDimensions()
        mLabelPerimeter.CalculateDimensions()
        mLabelArea.CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub

    ''' <summary>
    ''' Only the shape's width counts; the answer labels add nothing. Example: a shape 200 wide with
    ''' a numbering area 30 wide gives InnerWidth 200 and OuterWidth 230.
    ''' </summary>
    Private Sub CalculateInnerWidth()
        Dim ValueWidth = mShape.Width
        InnerWidth = ValueWidth
        OuterWidth = ValueWidth + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeight()
        ' The height of the perimeter fraction is used whatever the task. The added 10 matches the
        ' gap that SetLocationTop leaves under the shape. Example: shape 150, fraction 24 and line
        ' width 1 give 150 + 24 + 1 + 10 = 185.
        InnerHeight = (mShape.Height) + mFractionPerimeter.Height + mLineAnswer.Width + 10
    End Sub

#Region "Set-Location"

    ''' <summary>
    ''' The shape is moved right by a quarter of the spare column width, using integer division.
    ''' Example: left 0, numbering area 30, column 300 and shape 200 give 30 + (100 \ 4) = 55. A
    ''' shape wider than the column gets a negative offset.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim useLeft As Integer = left + ExerciseNumberingAreaWidth
        mShape.SetLocationLeft(useLeft + ((columnWidth - mShape.Width) \ 4)) 'special case
        Select Case mValueSet.Task
            Case PerimeterAreaTaskEnumeration.Perimeter
                mLabelPerimeter.Left = useLeft
                mFractionPerimeter.SetHorizontalLeft(useLeft + mLabelPerimeter.Width)
            Case PerimeterAreaTaskEnumeration.Area
                mLabelArea.Left = useLeft
                mFractionArea.SetHorizontalLeft(useLeft + mLabelArea.Width)
            ' Both answers sit on one row in the order label, fraction, label, fraction. The
            ' second label starts 8 pixels after the perimeter fraction. Example: start 30, label
            ' 60 and fraction 40 put the area label at 30 + 60 + 40 + 8 = 138.
            Case PerimeterAreaTaskEnumeration.PerimeterArea
                mLabelPerimeter.Left = useLeft
                useLeft += mLabelPerimeter.Width
                mFractionPerimeter.SetHorizontalLeft(useLeft)
                useLeft += mFractionPerimeter.Width + 4 + 4
                mLabelArea.Left = useLeft
                useLeft += mLabelArea.Width
                mFractionArea.SetHorizontalLeft(useLeft)
        End Select

        ' The answer line runs from the end of the numbering area to left plus columnWidth, so it
        ' ignores where the shape was placed.
        mLineAnswer.X1 = left + ExerciseNumberingAreaWidth
        mLineAnswer.X2 = left + columnWidth
    End Sub

    ''' <summary>
    ''' Both fractions share one top, 10 below the shape. The labels then copy the top of the
    ''' whole-number part, so the label text lines up with it rather than with the fraction's own
    ''' top.
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        mShape.SetLocationTop(top)
        mFractionPerimeter.SetLocationTop(top + mShape.Height + 10)
        mFractionArea.SetLocationTop(top + mShape.Height + 10)
        mLabelPerimeter.Top() = mFractionPerimeter.CardinalNumber.Top()
        mLabelArea.Top() = mFractionArea.CardinalNumber.Top()
        ' The line sits under the perimeter label even for an Area task. This works because both
        ' labels were given the same top just above.
        mLineAnswer.Y1 = mLabelPerimeter.Top + mLabelPerimeter.Height
        mLineAnswer.Y2 = mLineAnswer.Y1
    End Sub

    ''' <summary>
    ''' Only the answer key items are recolored; the shape and the answer line keep their colors.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As Color)
        mFractionPerimeter.SetColor(keyColor)
        mFractionArea.SetColor(keyColor)
        mLabelPerimeter.Color = keyColor
        mLabelArea.Color = keyColor
    End Sub
#End Region
    ''' <summary>
    ''' There is no editor for this exercise type. False tells the caller that nothing changed.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Utilities.ShowNoEditorMessage()
        Return False
    End Function
    ''' <summary>
    ''' Built from the cached strings. Example: PerimeterArea gives "P=" plus the perimeter, two
    ''' spaces, then "A=" plus the area. A Task outside the three cases returns an empty string.
    ''' </summary>
    Public Overrides Function AcquireFormattedSolution() As String
        Dim mySolution As String = String.Empty
        Select Case mValueSet.Task
            Case PerimeterAreaTaskEnumeration.Perimeter
                mySolution = "P=" & m_answerBankPerimeter
            Case PerimeterAreaTaskEnumeration.Area
                mySolution = "A=" & m_answerBankArea
            Case PerimeterAreaTaskEnumeration.PerimeterArea
                mySolution = "P=" & m_answerBankPerimeter & "  " & "A=" & m_answerBankArea
        End Select
        Return mySolution
    End Function

    ''' <summary>
    ''' The pen width set here feeds into InnerHeight, so the new value only counts in the height
    ''' once CalculateDimensions runs again.
    ''' </summary>
    Public Overloads Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        mLineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
        mLineAnswer.Color = answerLineOptions.MyAnswerLineColor
        mLineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        mLineAnswer.Width = answerLineOptions.MyAnswerLineWidth
    End Sub

#Region "Adjust-Location"
    ''' <summary>
    ''' Every element moves by the same amount, which keeps the layout built by SetLocationLeft.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        mShape.AdjustLocationLeft(leftAdjustment)
        mFractionPerimeter.AdjustLocationLeft(leftAdjustment)
        mFractionArea.AdjustLocationLeft(leftAdjustment)
        mLabelPerimeter.Left += leftAdjustment
        mLabelArea.Left += leftAdjustment
        mLineAnswer.X1 += leftAdjustment
        mLineAnswer.X2 += leftAdjustment
    End Sub

    ''' <summary>
    ''' The line's two Y values move together, so it stays horizontal.
    ''' </summary>
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        mShape.AdjustLocationTop(topAdjustment)
        mFractionPerimeter.AdjustLocationTop(topAdjustment)
        mFractionArea.AdjustLocationTop(topAdjustment)
        mLabelPerimeter.Top += topAdjustment
        mLabelArea.Top += topAdjustment
        mLineAnswer.Y1 += topAdjustment
        mLineAnswer.Y2 += topAdjustment
    End Sub

#End Region

    ''' <summary>
    ''' MemberwiseClone shares every reference field, so each mutable child is then replaced with
    ''' its own clone. Without this, moving the copy would also move the original. The answer
    ''' strings can stay shared because strings are immutable.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim NewExercise As PerimeterAreaExercise = DirectCast(Me.MemberwiseClone, PerimeterAreaExercise)
        NewExercise.mValueSet = DirectCast(mValueSet.Clone, PerimeterAreaValueSet)
        NewExercise.mShape = DirectCast(mShape.Clone, Shape)
        NewExercise.mFractionPerimeter = DirectCast(mFractionPerimeter.Clone, XFractionLabel)
        NewExercise.mFractionArea = DirectCast(mFractionArea.Clone, XFractionLabel)
        NewExercise.mLabelPerimeter = DirectCast(mLabelPerimeter.Clone, XLabel)
        NewExercise.mLabelArea = DirectCast(mLabelArea.Clone, XLabel)
        NewExercise.mLineAnswer = DirectCast(mLineAnswer.Clone, XLine)
        NewExercise.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
        Return NewExercise
    End Function

    ''' <summary>
    ''' Drawing order is exercise number, then shape, then the answer items. Labels and fractions
    ''' are drawn only for the key, and only those the Task asks for.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        mShape.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If drawKey Then
            If mValueSet.Task = PerimeterAreaTaskEnumeration.Perimeter Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                mLabelPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                mFractionPerimeter.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            If mValueSet.Task = PerimeterAreaTaskEnumeration.Area Or mValueSet.Task = PerimeterAreaTaskEnumeration.PerimeterArea Then
                mLabelArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                mFractionArea.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        End If

        ' The answer line is drawn whether or not the key is shown.
        If mLineAnswer.Visible Then
            mLineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
        End If

    End Sub

    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
End Class

''' <summary>
''' Settings for one exercise. WriteXml and ReadXml do not cover MaxWidth, MaxHeight, UnitValueLow
''' or UnitValueHigh, so these survive Clone but are not stored in XML.
''' </summary>
Public Class PerimeterAreaValueSet
    Implements ICloneable
    Public Property ShapeType As String
    Public Property ShapeWidth As Integer
    Public Property MaxWidth As Integer
    Public Property MaxHeight As Integer
    Public Property ShapeHeight As Integer
    Public Property ValuesAdjustment As Decimal
    Public Property UnitValueLow As Integer
    Public Property UnitValueHigh As Integer
    Public Property CutVertical As Decimal
    Public Property CutHorizontal As Decimal
    Public Property FractionalValues As PerimeterAreaFractionalEnumeration
    Public Property Denominator1 As Integer
    Public Property Numerator1 As Integer
    Public Property Denominator2 As Integer
    Public Property Numerator2 As Integer
    Public Property Denominator3 As Integer
    Public Property Numerator3 As Integer
    Public Property Denominator4 As Integer
    Public Property Numerator4 As Integer
    Public Property Task As PerimeterAreaTaskEnumeration
    ''' <summary>
    ''' Starts empty rather than Nothing because it is joined into the unit label text.
    ''' </summary>
    Public Property MeasurementUnit As String = String.Empty
    ''' <summary>
    ''' Numbers are written with the invariant culture so the decimal separator stays "." under any
    ''' locale. Enums are written as their integer values. A Nothing writer writes nothing and is
    ''' returned as is. ReadXml depends on this attribute order.
    ''' </summary>
    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("shapeType", ShapeType)
            writer.WriteAttributeString("shapeWidth", ShapeWidth.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("shapeHeight", ShapeHeight.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("valuesAdjustment", ValuesAdjustment.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("fractionalValues", CStr(CInt(FractionalValues)))
            writer.WriteAttributeString("task", CStr(CInt(Task)))
            writer.WriteAttributeString("measurementUnit", MeasurementUnit)
            writer.WriteAttributeString("num1", Numerator1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den1", Denominator1.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("num2", Numerator2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den2", Denominator2.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("num3", Numerator3.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den3", Denominator3.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("num4", Numerator4.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("den4", Denominator4.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("cutVertical", CutVertical.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteAttributeString("cutHorizontal", CutHorizontal.ToString(System.Globalization.CultureInfo.InvariantCulture))
            writer.WriteEndElement()
        End If
        Return writer
    End Function
    ''' <summary>
    ''' Attributes are read by position, not by name, so the order must match WriteXml exactly. A
    ''' missing or reordered attribute puts values into the wrong properties. The navigator is left
    ''' on the last attribute it reached.
    ''' </summary>
    Public Sub ReadXml(iterator As Xml.XPath.XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            ShapeType = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            ShapeWidth = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ShapeHeight = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ValuesAdjustment = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            ' The integer is cast with no range check, so an unknown number becomes an enum value
            ' with no named member.
            FractionalValues = CType(CInt(iterator.Current.Value), PerimeterAreaFractionalEnumeration)
            iterator.Current.MoveToNextAttribute()
            Task = CType(CInt(iterator.Current.Value), PerimeterAreaTaskEnumeration)
            iterator.Current.MoveToNextAttribute()
            MeasurementUnit = iterator.Current.Value
            iterator.Current.MoveToNextAttribute()
            Numerator1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Denominator1 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Numerator2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Denominator2 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Numerator3 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Denominator3 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Numerator4 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            Denominator4 = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            CutVertical = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
            iterator.Current.MoveToNextAttribute()
            CutHorizontal = Utilities.DecimalStringToInvariantDecimal(iterator.Current.Value)
        End If
    End Sub
    ''' <summary>
    ''' A shallow copy is enough because every property is a value type, an enum or an immutable
    ''' string.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim NewValueSet As PerimeterAreaValueSet = DirectCast(Me.MemberwiseClone, PerimeterAreaValueSet)
        Return NewValueSet
    End Function
End Class
''' <summary>
''' Base for each drawable figure. The exercise calls SetValues, then AcquirePerimeter and
''' AcquireArea, then RefreshStructureFormat and SetMeasurementUnit, then CalculateDimensions, the
''' location methods and Draw. After CalculateDimensions it reads Width and Height for its own
''' layout.
''' </summary>
Public MustInherit Class Shape
    Implements ICloneable
    Public Property Name As String
    Public Property OuterWidth As Integer
    Public Property OuterHeight As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property ShapeHeight As Integer
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Color As Color = Color.Black
    Public Property LineColor As Color = Color.Black
    Public Property FractionalValues As PerimeterAreaFractionalEnumeration
    ''' <summary>
    ''' Both flags are set by the exercise before it calls RefreshStructureFormat on the shape.
    ''' </summary>
    Public Property ShowHeightForArea As Boolean

    Public Property IsAreaTask As Boolean


    Public MustOverride Sub SetValues(valueSet As PerimeterAreaValueSet)
    Public MustOverride Sub SetMeasurementUnit(measurementUnit As String)

    Public MustOverride Sub RefreshStructureFormat(font As Font, reducedFont As Font, color As Color, keyColor As Color, lineColor As Color)
    Public MustOverride Sub CalculateDimensions()
    Public MustOverride Function AcquirePerimeter() As XFractionLabel
    Public MustOverride Function AcquireArea() As XFractionLabel
    Public MustOverride Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
    Public MustOverride Function Clone() As Object Implements ICloneable.Clone

    ''' <summary>
    ''' Takes only a left value. The exercise works out the column offset itself before calling
    ''' this.
    ''' </summary>
    Public MustOverride Overloads Sub SetLocationLeft(left As Integer)
    Public MustOverride Overloads Sub SetLocationTop(top As Integer)
    Public MustOverride Sub AdjustLocationLeft(leftAdjustment As Integer)
    Public MustOverride Sub AdjustLocationTop(topAdjustment As Integer)

    Public MustOverride Sub SetColor(color As Color)
End Class
End Namespace
