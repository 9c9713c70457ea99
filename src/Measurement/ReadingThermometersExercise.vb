' Builds, lays out and draws an exercise in reading a thermometer: a metafile thermometer scaled
' to a given height, with Fahrenheit and Celsius tick marks, scale numbers and titles, a mercury
' column, and an answer number over an answer line. The calls must follow a set order:
' CreateStructure builds the labels and ticks, RefreshStructureFormat sizes them and sets their
' texts, CalculateDimensions reports the size, SetLocationLeft and SetLocationTop place every
' element, the Adjust methods shift them, and Draw renders them. The value set drives the rest.
' Scale (0 for Fahrenheit, otherwise Celsius) picks the value the mercury and answer show.
' Activity decides whether the mercury or the answer number is hidden outside the key.
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath
Namespace Measurement
Public Class ReadingThermometersExercise
    Inherits Items.Exercise
    ''' <summary>
    ''' Read by formatting, layout, drawing and Edit; the parameterless constructor keeps this fresh
    ''' instance.
    ''' </summary>
    Private m_valueSet As New ReadingThermometersValueSet
    Private _thermometerImage As Imaging.Metafile
    ''' <summary>
    ''' RefreshStructureFormat and Draw need this set, and its aspect ratio sets m_thermometerWidth;
    ''' the two-argument constructor loads it and Dispose releases it.
    ''' </summary>
    Friend Property ThermometerImage As Imaging.Metafile
        Get
            Return _thermometerImage
        End Get
        Set(ByVal value As Imaging.Metafile)
            _thermometerImage = value
        End Set
    End Property
    Private m_fahrenheitTitleLabel As New Components.XLabel
    Private m_celsiusTitleLabel As New Components.XLabel
    ''' <summary>
    ''' SetLocationTop pairs these ten Celsius labels and the nine Fahrenheit labels below, in
    ''' order, with the extended-length ticks, so their counts must match those tick counts.
    ''' </summary>
    Private m_celsiusLabels As New Components.XLabelCollection
    Private m_fahrenheitLabels As New Components.XLabelCollection
    Private m_thermometerHeight As Integer
    Private m_thermometerWidth As Integer
    Private m_thermometerBulb As Integer
    ''' <summary>
    ''' The Fahrenheit list holds one increment per degree; the Celsius list holds one per degree
    ''' too.
    ''' </summary>
    Private m_fahrenheitIncrements As New MyCollections.TCollection(Of Increment)
    Private m_celsiusIncrements As New MyCollections.TCollection(Of Increment)
    ''' <summary>
    ''' Its top is set to the tick whose value equals the chosen reading, and it reaches down toward
    ''' the bulb.
    ''' </summary>
    Private m_mercury As New Mercury

    Private m_answerTitleLabel As New Components.XLabel
    Private m_answerLabel As New Components.XLabel
    Private m_answerLine As New Components.XLine
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal valueSet As ReadingThermometersValueSet, ByVal operation As Integer)
        MyBase.New()
        m_valueSet = valueSet
        ' Loads the thermometer picture from the assembly's resources.
        ThermometerImage = Utilities.GetMetaImageFromAssembly("thermometer.wmf")
    End Sub
    ''' <summary>
    ''' Must run before RefreshStructureFormat, which writes label items 0 to 9 and 0 to 8 by index.
    ''' </summary>
    Public Overrides Sub CreateStructure()
        m_celsiusLabels.Clear()
        For i = 0 To 9
            Dim myLabel As New Components.XLabel
            myLabel.Alignment = StringAlignment.Center
            m_celsiusLabels.Add(myLabel)
        Next

        m_fahrenheitLabels.Clear()
        For i = 0 To 8
            Dim myLabel As New Components.XLabel
            myLabel.Alignment = StringAlignment.Center
            m_fahrenheitLabels.Add(myLabel)
        Next

        Dim fValue As Integer = 120
        ' Index 0 is 120 and index 160 is -40, giving 161 increments; the odd indices are hidden,
        ' so visible ticks fall every 2°F (120, 118, …, -40), while the hidden ones still take up
        ' spacing.
        For i = 0 To 160
            Dim m_increment As New Increment
            m_increment.Value = fValue
            fValue -= 1
            If MyMath.Utilities.IsEven(i) = False Then
                m_increment.Visible = False
            End If
            m_fahrenheitIncrements.Add(m_increment)
        Next

        Dim cValue As Integer = 50
        ' 91 increments from 50 down to -40, all visible, one per °C.
        For i = 0 To 90
            Dim m_increment As New Increment
            m_increment.Value = cValue
            cValue -= 1
            m_celsiusIncrements.Add(m_increment)
        Next
    End Sub
    ''' <summary>
    ''' height is in layout pixels. The width keeps the image's aspect ratio and is rounded to an
    ''' Integer, e.g. a 100×400 image at height 300 gives width 75.
    ''' </summary>
    Public Sub RefreshStructureFormat(ByVal myFont As Font, ByVal myColor As Color, ByVal keyColor As Color, ByVal height As Integer)
        m_thermometerHeight = height
        m_thermometerWidth = ((m_thermometerHeight / ThermometerImage.Height) * ThermometerImage.Width)
        Font = myFont
        Color = myColor

        m_fahrenheitTitleLabel.Text = Chr(176) & "F"
        m_fahrenheitTitleLabel.Font = myFont
        m_fahrenheitTitleLabel.Color = myColor
        m_fahrenheitTitleLabel.CalculateDimensions()

        m_celsiusTitleLabel.Text = Chr(176) & "C"
        m_celsiusTitleLabel.Font = myFont
        m_celsiusTitleLabel.Color = myColor
        m_celsiusTitleLabel.CalculateDimensions()

        m_celsiusLabels.Item(0).Text = "50"
        m_celsiusLabels.Item(1).Text = "40"
        m_celsiusLabels.Item(2).Text = "30"
        m_celsiusLabels.Item(3).Text = "20"
        m_celsiusLabels.Item(4).Text = "10"
        m_celsiusLabels.Item(5).Text = "0"
        m_celsiusLabels.Item(6).Text = "-10"
        m_celsiusLabels.Item(7).Text = "-20"
        m_celsiusLabels.Item(8).Text = "-30"
        m_celsiusLabels.Item(9).Text = "-40"
        For Each myLabel In m_celsiusLabels
            myLabel.Font = myFont
            myLabel.Color = myColor
            myLabel.CalculateDimensions()
        Next

        m_fahrenheitLabels.Item(0).Text = "120"
        m_fahrenheitLabels.Item(1).Text = "100"
        m_fahrenheitLabels.Item(2).Text = "80"
        m_fahrenheitLabels.Item(3).Text = "60"
        m_fahrenheitLabels.Item(4).Text = "40"
        m_fahrenheitLabels.Item(5).Text = "20"
        m_fahrenheitLabels.Item(6).Text = "0"
        m_fahrenheitLabels.Item(7).Text = "-20"
        m_fahrenheitLabels.Item(8).Text = "-40"
        For Each myLabel In m_fahrenheitLabels
            myLabel.Font = myFont
            myLabel.Color = myColor
            myLabel.CalculateDimensions()
        Next

        ' The 160 Fahrenheit gaps share 80% of the height, e.g. height 400 gives 2 px per degree,
        ' so visible ticks are 4 px apart. The 90 Celsius gaps share 81%, giving 3.6 px per
        ' degree.
        Dim spacing As Single = m_thermometerHeight * 0.8 / 160
        For Each inc In m_fahrenheitIncrements
            inc.Spacing = spacing
        Next

        spacing = m_thermometerHeight * 0.81 / 90
        For Each inc In m_celsiusIncrements
            inc.Spacing = spacing
        Next

        ' Tick lengths scale with width; longLength (3%) is the shortest, midLength is 5% and
        ' extendedLength is 7%.
        Dim longLength As Single = m_thermometerWidth * 0.03
        Dim midLength As Single = m_thermometerWidth * 0.05
        Dim extendedLength As Single = m_thermometerWidth * 0.07

        ' extLenCount counts visible ticks modulo 10. Counts 0 and 5 get the extended and mid
        ' lengths. On the Fahrenheit scale that marks 120, 100, …, -40 as extended (9 ticks, one
        ' per label) and 110, 90, … as mid. On the Celsius scale the same count marks 50, 40, …,
        ' -40 as extended (10 ticks) and 45, 35, … as mid.
        Dim extLenCount As Integer
        For Each inc In m_fahrenheitIncrements
            If inc.Visible Then
                If extLenCount = 0 Then
                    inc.Length = extendedLength
                    inc.MyColor = Color.Black
                    inc.IsExtendedLength = True
                ElseIf extLenCount = 5 Then
                    inc.Length = midLength
                    inc.MyColor = Color.Black
                    inc.IsMidExtendedLength = True
                Else
                    inc.Length = longLength
                End If
                extLenCount += 1
                If extLenCount = 10 Then extLenCount = 0
            End If
        Next
        extLenCount = 0
        For Each inc In m_celsiusIncrements
            If extLenCount = 0 Then
                inc.Length = extendedLength
                inc.MyColor = Color.Black
                inc.IsExtendedLength = True
            ElseIf extLenCount = 5 Then
                inc.Length = midLength
                inc.MyColor = Color.Black
                inc.IsMidExtendedLength = True
            Else
                inc.Length = longLength
            End If
            extLenCount += 1
            If extLenCount = 10 Then extLenCount = 0
        Next

        ' The answer shows the value on the chosen scale; with Activity 0 it is drawn only in the
        ' key, so it takes the key colour.
        If m_valueSet.Scale = 0 Then
            m_answerLabel.Text = m_valueSet.FahrenheitValue
        Else
            m_answerLabel.Text = m_valueSet.CelsiusValue
        End If

        m_answerLabel.Font = myFont
        If m_valueSet.Activity = 0 Then
            m_answerLabel.Color = keyColor
        Else
            m_answerLabel.Color = myColor
        End If
        m_answerLabel.CalculateDimensions()

        m_answerTitleLabel.Font = myFont
        m_answerTitleLabel.Color = myColor
        If m_valueSet.Scale = 0 Then
            m_answerTitleLabel.Text = Chr(176) & "F"
        Else
            m_answerTitleLabel.Text = Chr(176) & "C"
        End If
        m_answerTitleLabel.CalculateDimensions()
        ' SetAnswerLineOptions can later replace this colour.
        m_answerLine.Color = Color
    End Sub
    ''' <summary>
    ''' Uses the width, height and answer label size set by RefreshStructureFormat, so formatting
    ''' must come first.
    ''' </summary>
    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidth()
        CalculateInnerHeight()
    End Sub
    Private Sub CalculateInnerWidth()
        Dim myWidth = m_thermometerWidth
        InnerWidth = myWidth
        OuterWidth = myWidth + ExerciseNumberingAreaWidth
    End Sub
    Private Sub CalculateInnerHeight()
        ' Thermometer height, then a 6 px gap, the answer label and the line thickness; this
        ' matches the vertical offsets used in SetLocationTop.
        InnerHeight = m_thermometerHeight + m_answerLabel.Height + 6 + m_answerLine.Width
    End Sub
    ''' <summary>
    ''' Reports no separate answer width; the answer label and line are placed within the exercise's
    ''' own width by SetLocationLeft.
    ''' </summary>
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function
    ''' <summary>
    ''' Places elements at fixed fractions of the thermometer width, measured from xLeft after the
    ''' numbering area. The mercury sits at 48% and is 3% wide. Fahrenheit ticks end at 40% and grow
    ''' leftward, and Celsius ticks start at 60% and grow rightward. For width 100, an extended
    ''' Fahrenheit tick spans 33 to 40.
    ''' </summary>
    Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim xLeft As Integer = left + ExerciseNumberingAreaWidth
        m_mercury.Left = xLeft + CSng(m_thermometerWidth * 0.48)
        m_mercury.Width = CSng(m_thermometerWidth * 0.03)

        Dim fahrenheitIncrementLeft As Single = xLeft + CSng(m_thermometerWidth * 0.34)
        Dim celsiusIncrementLeft As Single = xLeft + CSng(m_thermometerWidth * 0.67)

        For i = 0 To 9
            m_celsiusLabels.Item(i).Left = celsiusIncrementLeft
        Next
        For i = 0 To 8
            ' Right-aligns the Fahrenheit numbers to 34%; their widths come from
            ' CalculateDimensions in RefreshStructureFormat.
            m_fahrenheitLabels.Item(i).Left = fahrenheitIncrementLeft - m_fahrenheitLabels.Item(i).Width
        Next
        For Each inc In m_fahrenheitIncrements
            inc.Left = xLeft + CSng(m_thermometerWidth * 0.4) - inc.Length
        Next
        For Each inc In m_celsiusIncrements
            inc.Left = xLeft + CSng(m_thermometerWidth * 0.6)
        Next
        m_fahrenheitTitleLabel.Left = xLeft + CInt(m_thermometerWidth * 0.09)
        m_celsiusTitleLabel.Left = xLeft + CInt(m_thermometerWidth * 0.69)

        ' Centres the answer number at 35% of the width; the answer line runs from the numbering
        ' area edge to 60%.
        m_answerLabel.Left = left + ExerciseNumberingAreaWidth + CInt(m_thermometerWidth * 0.35) - CInt(m_answerLabel.Width / 2)
        m_answerTitleLabel.Left = left + ExerciseNumberingAreaWidth + CInt(m_thermometerWidth * 0.7)

        m_answerLine.X1 = left + ExerciseNumberingAreaWidth
        m_answerLine.X2 = m_answerLine.X1 + CInt(m_thermometerWidth * 0.6)
    End Sub
    ''' <summary>
    ''' Ticks are stacked downward by their spacing, Fahrenheit from 8% of the height and Celsius
    ''' from 7%. Both last ticks land at 88%, so the -40 marks line up (-40°F equals -40°C).
    ''' </summary>
    Public Overrides Sub SetLocationTop(ByVal top As Integer)
        MyBase.SetLocationTop(top)
        Dim y As Single = top
        Dim extendedLength As Single = m_thermometerHeight * 0.08

        Dim longLength As Single = m_thermometerHeight * 0.07
        Dim extendedlength2 As Single = m_thermometerHeight * 0.08

        Dim bulbTop As Single = top + m_thermometerHeight
        y = top + extendedLength
        Dim incCount As Integer
        For Each inc In m_fahrenheitIncrements
            inc.Top = y
            If m_valueSet.Scale = 0 Then
                ' Hidden odd-degree increments can match too. For height 400 and 70°F (index 50),
                ' y is top+132 and the height is 400−132−32 = 236. If no increment matches, the
                ' mercury keeps its earlier top and height.
                If inc.Value = m_valueSet.FahrenheitValue Then
                    m_mercury.Top = y
                    m_mercury.Height = bulbTop - y - extendedlength2
                End If
            End If
            y += inc.Spacing
        Next

        y = top + longLength
        For Each inc In m_celsiusIncrements
            inc.Top = y
            If m_valueSet.Scale = 1 Then
                If inc.Value = m_valueSet.CelsiusValue Then
                    m_mercury.Top = y
                    m_mercury.Height = bulbTop - y - extendedlength2
                End If
            End If
            y += inc.Spacing
        Next
        ' The nth extended tick gets the nth label, centred vertically on it. This relies on the 9
        ' and 10 extended ticks set in RefreshStructureFormat, and on incCount starting at zero.
        For Each inc In m_fahrenheitIncrements
            If inc.IsExtendedLength Then
                m_fahrenheitLabels(incCount).Top = inc.Top - m_fahrenheitLabels(incCount).Height / 2
                incCount += 1
            End If
        Next

        incCount = 0
        For Each inc In m_celsiusIncrements
            If inc.IsExtendedLength Then
                m_celsiusLabels(incCount).Top = inc.Top - m_celsiusLabels(incCount).Height / 2
                incCount += 1
            End If
        Next

        ' Both titles sit at 93% of the thermometer height from the top.
        m_fahrenheitTitleLabel.Top = bulbTop - m_thermometerHeight * 0.07

        m_celsiusTitleLabel.Top = bulbTop - m_thermometerHeight * 0.07

        ' Six pixels below the thermometer, matching the gap in CalculateInnerHeight; the line
        ' follows the label's bottom edge.
        m_answerLabel.Top = top + m_thermometerHeight + 6
        m_answerTitleLabel.Top = top + m_thermometerHeight + 6

        m_answerLine.Y1 = m_answerLabel.Top + m_answerLabel.Height
        m_answerLine.Y2 = m_answerLabel.Top + m_answerLabel.Height
    End Sub
    ''' <summary>
    ''' Shifts every positioned element by the same amount so their relative layout holds; any new
    ''' element needs shifting here and in AdjustLocationTop.
    ''' </summary>
    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        m_mercury.Left += leftAdjustment
        For Each l In m_celsiusLabels
            l.Left += leftAdjustment
        Next
        For Each l In m_fahrenheitLabels
            l.Left += leftAdjustment
        Next
        For Each inc In m_fahrenheitIncrements
            inc.Left += leftAdjustment
        Next
        For Each inc In m_celsiusIncrements
            inc.Left += leftAdjustment
        Next
        m_fahrenheitTitleLabel.Left += leftAdjustment
        m_celsiusTitleLabel.Left += leftAdjustment
        m_answerLabel.Left += leftAdjustment
        m_answerTitleLabel.Left += leftAdjustment
        m_answerLine.X1 += leftAdjustment
        m_answerLine.X2 += leftAdjustment
    End Sub
    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_mercury.Top += topAdjustment
        For Each l In m_celsiusLabels
            l.Top += topAdjustment
        Next
        For Each l In m_fahrenheitLabels
            l.Top += topAdjustment
        Next
        For Each inc In m_fahrenheitIncrements
            inc.Top += topAdjustment
        Next
        For Each inc In m_celsiusIncrements
            inc.Top += topAdjustment
        Next
        m_fahrenheitTitleLabel.Top += topAdjustment
        m_celsiusTitleLabel.Top += topAdjustment
        m_answerLabel.Top += topAdjustment
        m_answerTitleLabel.Top += topAdjustment
        m_answerLine.Y1 += topAdjustment
        m_answerLine.Y2 += topAdjustment
    End Sub
    ''' <summary>
    ''' The line width feeds CalculateInnerHeight, so calling this before CalculateDimensions lets
    ''' the height include it.
    ''' </summary>
    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As Properties.Common.AnswerLineProperties)
        m_answerLine.Visible = answerLineOptions.MyAnswerLineVisibility
        m_answerLine.Color = answerLineOptions.MyAnswerLineColor
        m_answerLine.DashStyle = answerLineOptions.MyAnswerLineDashStyle
        m_answerLine.Width = answerLineOptions.MyAnswerLineWidth
    End Sub
    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function
    ''' <summary>
    ''' Only Activity 0 draws the answer number as key text, so only then does it take the key
    ''' colour.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(ByVal keyColor As System.Drawing.Color)
        If m_valueSet.Activity = 0 Then
            m_answerLabel.Color = keyColor
        End If
    End Sub
    ''' <summary>
    ''' Prefills the Fahrenheit value and stores the trimmed text back only on OK with non-blank
    ''' input. It returns True only in that case and leaves the Celsius value untouched.
    ''' </summary>
    Public Overrides Function Edit() As Boolean
        Using editor As New ReadingThermometersEditor
            editor.GroupBox1.Text = ExerciseNumber.Text
            editor.TextBox1.Text = m_valueSet.FahrenheitValue

            Dim result As DialogResult = editor.ShowDialog
            If result = Windows.Forms.DialogResult.OK Then
                If editor.TextBox1.Text.Trim() <> String.Empty Then
                    m_valueSet.FahrenheitValue = editor.TextBox1.Text.Trim()
                    Return True
                End If
            End If
        End Using
        Return False
    End Function
    ''' <summary>
    ''' Each layout coordinate maps to the screen as value × zoom − offset. The exercise number is
    ''' drawn before the argument checks.
    ''' </summary>
    Public Overrides Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ExerciseNumber.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If myGraphics Is Nothing Then
            Throw New ArgumentNullException("graphics")
        End If
        If myStringFormat Is Nothing Then
            Throw New ArgumentNullException("stringFormat")
        End If
        Using myImage As Image = Nothing
            Dim desRect As RectangleF
            Dim myLeft As Single = (Left + ExerciseNumberingAreaWidth) * zoom - offsetLeft
            Dim myTop As Single = Top * zoom - offsetTop
            Dim myWidth As Single = m_thermometerWidth * zoom
            Dim myHeight As Single = m_thermometerHeight * zoom
            desRect = New RectangleF(myLeft, myTop, myWidth, myHeight)
            myGraphics.DrawImage(ThermometerImage, desRect)
            ' With ScaleForTask, only the scale chosen by Scale is drawn; otherwise both scales,
            ' all their labels and both titles appear.
            If m_valueSet.ScaleForTask Then
                If m_valueSet.Scale = 0 Then
                    For Each increment In m_fahrenheitIncrements
                        increment.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                    Next
                    For Each label In m_fahrenheitLabels
                        label.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    Next
                    m_fahrenheitTitleLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Else
                    For Each increment In m_celsiusIncrements
                        increment.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                    Next
                    For Each label In m_celsiusLabels
                        label.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                    Next
                    m_celsiusTitleLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                For Each increment In m_fahrenheitIncrements
                    increment.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
                For Each increment In m_celsiusIncrements
                    increment.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                Next
                For Each label In m_fahrenheitLabels
                    label.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
                For Each label In m_celsiusLabels
                    label.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                Next
                m_fahrenheitTitleLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                m_celsiusTitleLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            ' With Activity 0 the mercury is always shown and the number appears only in the key;
            ' otherwise the number is always shown and the mercury appears only in the key.
            If m_valueSet.Activity = 0 Then
                m_mercury.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            Else
                If drawKey Then
                    m_mercury.Draw(myGraphics, offsetLeft, offsetTop, zoom)
                End If
            End If

            If m_valueSet.Activity = 0 Then
                If drawKey Then
                    m_answerLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                m_answerLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If

            m_answerTitleLabel.Draw(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            ' The line must be both Visible and Active to be drawn.
            If m_answerLine.Visible = True And m_answerLine.Active = True Then
                m_answerLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
            End If
        End Using
    End Sub
    Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function
    ''' <summary>
    ''' MemberwiseClone shares references, so each owned object is cloned again. Layout or edits on
    ''' the copy then leave the original alone, and disposing one image leaves the other intact. New
    ''' reference fields need the same treatment.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim newObj As ReadingThermometersExercise
        newObj = MemberwiseClone()
        newObj.m_valueSet = m_valueSet.Clone()
        newObj.ThermometerImage = ThermometerImage.Clone()
        newObj.m_fahrenheitTitleLabel = m_fahrenheitTitleLabel.Clone
        newObj.m_celsiusTitleLabel = m_celsiusTitleLabel.Clone
        newObj.m_celsiusLabels = m_celsiusLabels.Clone
        newObj.m_fahrenheitLabels = m_fahrenheitLabels.Clone
        newObj.m_fahrenheitIncrements = m_fahrenheitIncrements.Clone
        newObj.m_celsiusIncrements = m_celsiusIncrements.Clone
        newObj.m_mercury = m_mercury.Clone
        newObj.m_answerTitleLabel = m_answerTitleLabel.Clone
        newObj.m_answerLabel = m_answerLabel.Clone
        newObj.m_answerLine = m_answerLine.Clone
        newObj.ExerciseNumber = ExerciseNumber.Clone
        Return newObj
    End Function
#Region "   IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases the image once, and only when called with disposing True; the Finally block
        ' runs the base cleanup even if that throws.
        Try
            If Not Me.disposedValue Then
                If disposing Then
                    If _thermometerImage IsNot Nothing Then _thermometerImage.Dispose()
                End If
            End If
            Me.disposedValue = True
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region
End Class
End Namespace
