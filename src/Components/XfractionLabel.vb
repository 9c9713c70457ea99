' Shows a mixed number (a whole part, a numerator over a denominator and an optional unit) as a
' group of drawable labels and a divider line, and lays that group out and paints it with
' System.Drawing. Callers set the texts with SetValues, apply fonts and colors with Update, and
' measure with CalculateDimensions. They then place the group with SetHorizontalLeft or
' SetVerticalLeft plus SetLocationTop, and finally call Draw or DrawRotated; each step reads what
' the step before it stored. Throughout, a label whose text is "#" counts as absent: without a
' numerator there is no fraction or divider, and without a whole part there is no integer. The
' Adjust methods shift a group that is already placed, and Clone copies each child so that the
' copies can move on their own.
Imports System.Drawing.Drawing2D
Imports System.Globalization

Namespace Components
Public Class XFractionLabel
    Implements ICloneable

    ''' <summary>
    ''' The child parts are created here, so the layout and draw methods can use them without null
    ''' checks unless a setter replaces them with Nothing.
    ''' </summary>
    Private _numerator As New XLabel
    Private _denominator As New XLabel
    Private _cardinalNumber As New XLabel
    Private _unit As New XLabel
    Private _dividerLine As New XLine
    ''' <summary>
    ''' Width and Height come from CalculateDimensions; Left and Top are set by the placement
    ''' methods and shifted by the Adjust methods.
    ''' </summary>
    Private _width As Integer
    Private _height As Integer
    Private _top As Integer
    Private _left As Integer
    ''' <summary>
    ''' When one of these is set, that part is drawn only when a key is drawn, and then in KeyColor.
    ''' </summary>
    Private _hideNumerator As Boolean
    Private _hideDenominator As Boolean
    Private _color As Color
    Private _keyColor As Color
    ''' <summary>
    ''' Starts True, so a new label draws until it is hidden.
    ''' </summary>
    Private _visible As Boolean = True
    Private _asPercent As Boolean
    Private _isKey As Boolean

    Private _tag1 As String
    Private _tag2 As Integer

    Public Property Numerator As XLabel
        Get
            Return _numerator
        End Get
        Set(ByVal value As XLabel)
            _numerator = value
        End Set
    End Property

    Public Property Denominator As XLabel
        Get
            Return _denominator
        End Get
        Set(ByVal value As XLabel)
            _denominator = value
        End Set
    End Property

    Public Property CardinalNumber As XLabel
        Get
            Return _cardinalNumber
        End Get
        Set(ByVal value As XLabel)
            _cardinalNumber = value
        End Set
    End Property

    Public Property Unit As XLabel
        Get
            Return _unit
        End Get
        Set(ByVal value As XLabel)
            _unit = value
        End Set
    End Property

    Public Property DividerLine As XLine
        Get
            Return _dividerLine
        End Get
        Set(ByVal value As XLine)
            _dividerLine = value
        End Set
    End Property

#Region "Properties"
    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
        End Set
    End Property

    Public Property Top As Integer
        Get
            Return _top
        End Get
        Set(ByVal value As Integer)
            _top = value
        End Set
    End Property

    Public Property Left As Integer
        Get
            Return _left
        End Get
        Set(ByVal value As Integer)
            _left = value
        End Set
    End Property

    Public Property HideNumerator As Boolean
        Get
            Return _hideNumerator
        End Get
        Set(ByVal value As Boolean)
            _hideNumerator = value
        End Set
    End Property

    Public Property HideDenominator As Boolean
        Get
            Return _hideDenominator
        End Get
        Set(ByVal value As Boolean)
            _hideDenominator = value
        End Set
    End Property

    Public Property Color As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property

    Public Property KeyColor As Color
        Get
            Return _keyColor
        End Get
        Set(ByVal value As Color)
            _keyColor = value
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
        End Set
    End Property

    Public Property AsPercent As Boolean
        Get
            Return _asPercent
        End Get
        Set(ByVal value As Boolean)
            _asPercent = value
        End Set
    End Property

    Public Property IsKey As Boolean
        Get
            Return _isKey
        End Get
        Set(ByVal value As Boolean)
            _isKey = value
        End Set
    End Property

    Public Property Tag1 As String
        Get
            Return _tag1
        End Get
        Set(ByVal value As String)
            _tag1 = value
        End Set
    End Property

    Public Property Tag2 As Integer
        Get
            Return _tag2
        End Get
        Set(ByVal value As Integer)
            _tag2 = value
        End Set
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Decimal Nothing is zero, so each test below is really a test against 0. A zero value gets
    ''' the placeholder resource instead of a number, and the Decimal is turned into text by
    ''' implicit conversion. For example, SetValues(3, 4, 0) gives numerator "3", denominator "4"
    ''' and a whole part of 0, because the numerator is below 1.
    ''' </summary>
    Public Sub SetValues(ByVal numerator As Decimal, ByVal denominator As Decimal, ByVal wholeNumber As Decimal)
        If (numerator <> Nothing) Then
            Me.Numerator.Text = numerator
        Else
            Me.Numerator.Text = My.Resources.SymbolNumber
        End If
        If (denominator <> Nothing) Then
            Me.Denominator.Text = denominator
        Else
            Me.Denominator.Text = My.Resources.SymbolNumber
        End If
        If (wholeNumber <> Nothing) Then
            Me.CardinalNumber.Text = MyMath.Utilities.NumberToCurrentCultureFormat(wholeNumber)
        Else
            ' Below 1 includes a numerator of 0, so SetValues(0, 0, 0) shows the whole part as 0
            ' and not the placeholder.
            If (numerator < 1) Then
                Me.CardinalNumber.Text = 0
            Else
                Me.CardinalNumber.Text = My.Resources.SymbolNumber
            End If

        End If
    End Sub

    ''' <summary>
    ''' Each fraction member is compared with Nothing, the default value of its type, so a default
    ''' numerator, denominator or whole part shows the placeholder resource. When the whole part is
    ''' missing, AllowCardinalNumberZero decides between 0 and the placeholder.
    ''' </summary>
    Public Sub SetValues(ByVal fraction As Fractions.Fraction)
        If (fraction.Numerator <> Nothing) Then
            Me.Numerator.Text = fraction.Numerator
        Else
            Me.Numerator.Text = My.Resources.SymbolNumber
        End If
        If (fraction.Denominator <> Nothing) Then
            Me.Denominator.Text = fraction.Denominator
        Else
            Me.Denominator.Text = My.Resources.SymbolNumber
        End If
        If (fraction.CardinalNumber <> Nothing) Then
            Me.CardinalNumber.Text = MyMath.Utilities.NumberToCurrentCultureFormat(fraction.CardinalNumber)
        Else
            ' Without a numerator the whole part becomes 0, so the label still shows a number.
            If (fraction.Numerator = Nothing) Then
                Me.CardinalNumber.Text = 0
            Else
                If Not fraction.AllowCardinalNumberZero Then
                    Me.CardinalNumber.Text = My.Resources.SymbolNumber
                Else
                    Me.CardinalNumber.Text = 0

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Call this after SetValues, because the alignment of the whole part depends on the numerator
    ''' text. The numerator and denominator take the smaller font; the whole part and the unit keep
    ''' the full font.
    ''' </summary>
    Public Sub Update(ByVal font As Font, ByVal reducedFont As Font, ByVal color As Color, ByVal keyColor As Color)
        Me.Color = color
        Me.KeyColor = keyColor
        Me.Numerator.Font = reducedFont
        Me.Numerator.Color = color
        Me.Numerator.Alignment = StringAlignment.Center
        Me.Denominator.Font = reducedFont
        Me.Denominator.Color = color
        Me.Denominator.Alignment = StringAlignment.Center
        Me.CardinalNumber.Font = font
        Me.CardinalNumber.Color = color
        ' With no fraction the whole number is centred; otherwise it is aligned toward the
        ' fraction on its right.
        If Me.Numerator.Text = "#" Then
            Me.CardinalNumber.Alignment = StringAlignment.Center
        Else
            Me.CardinalNumber.Alignment = StringAlignment.Far
        End If
        Me.Unit.Font = font
        Me.Unit.Color = color
        Me.Unit.Alignment = StringAlignment.Center
        Me.DividerLine.Color = color
    End Sub

    ''' <summary>
    ''' The children must be measured first, because CalculateWidth and CalculateHeight read their
    ''' Width and Height.
    ''' </summary>
    Public Sub CalculateDimensions()
        Me.Numerator.CalculateDimensions()
        Me.Denominator.CalculateDimensions()
        Me.CardinalNumber.CalculateDimensions()
        Me.Unit.CalculateDimensions()
        Me.CalculateWidth()
        Me.CalculateHeight()
    End Sub

    ''' <summary>
    ''' The width adds up the whole part, the wider of the numerator and denominator, and the unit.
    ''' For example, a whole part 20 wide with no fraction gives 20 - 2 = 18. With no whole part and
    ''' a fraction whose parts are 12 and 15 wide, it gives 2 + 15 = 17, plus the unit width if
    ''' there is a unit.
    ''' </summary>
    Private Sub CalculateWidth()
        Dim tempWidth As Integer
        If Not (Me.CardinalNumber.Text = "#") Then
            tempWidth += Me.CardinalNumber.Width
            If Me.Numerator.Text = "#" Then
                tempWidth -= 2
            End If
        Else
            tempWidth += 2
        End If
        tempWidth += Me.MaxFractionWidth
        If (Me.Unit.Text <> String.Empty) Then
            tempWidth += Me.Unit.Width
        End If
        Me.Width = tempWidth
    End Sub

    ''' <summary>
    ''' DividerLine.Width is used as the line thickness between the numerator and denominator. A
    ''' whole number with no fraction still gets the full fraction height, so it lines up with rows
    ''' that have fractions. When both parts are absent the height is 0.
    ''' </summary>
    Private Sub CalculateHeight()
        Dim tempHeight As Integer
        If Not (Me.Numerator.Text = "#") Then
            tempHeight += Me.Numerator.Height
            tempHeight += Me.DividerLine.Width
            tempHeight += Me.Denominator.Height
        Else
            If Not (Me.CardinalNumber.Text = "#") Then
                tempHeight += Me.Numerator.Height
                tempHeight += Me.DividerLine.Width
                tempHeight += Me.Denominator.Height
            End If
        End If
        Me.Height = tempHeight
    End Sub

    ''' <summary>
    ''' This aligns many labels in a column. The whole part is right-aligned on
    ''' wholeNumberRightAlign, and the numerator and denominator are centred on fractionCenterAlign.
    ''' The divider is 2 px shorter at each end: with a centre of 100 and a widest part of 20, X1 =
    ''' 100 - 10 + 2 = 92 and X2 = 100 + 10 - 2 = 108.
    ''' </summary>
    Public Sub SetVerticalLeft(ByVal wholeNumberRightAlign As Integer, ByVal fractionCenterAlign As Integer)
        Me.Left = Me.Left
        Me.CardinalNumber.Left = wholeNumberRightAlign - Me.CardinalNumber.Width
        If Not (Me.Numerator.Text = "#") Then
            Me.Numerator.Left = fractionCenterAlign - (Me.Numerator.Width \ 2)
            Me.Denominator.Left = fractionCenterAlign - (Me.Denominator.Width \ 2)
            Dim maxFractionWidth As Integer = Me.MaxFractionWidth
            Me.DividerLine.X1 = fractionCenterAlign - (maxFractionWidth \ 2) + 2
            Me.DividerLine.X2 = fractionCenterAlign + (maxFractionWidth \ 2) - 2
        End If
    End Sub

    ''' <summary>
    ''' This lays the parts out left to right from left. For example, with left 10, a whole part 20
    ''' wide, a widest fraction part of 16 and a numerator 10 wide: the cursor moves to 30, the
    ''' numerator goes to 30 + 8 - 5 = 33, the divider runs from 32 to 44, and the unit starts at
    ''' 46.
    ''' </summary>
    Public Sub SetHorizontalLeft(ByVal left As Integer)
        Me.Left = left
        Dim tempLeft As Integer = left
        If Not (Me.CardinalNumber.Text = "#") Then
            Me.CardinalNumber.Left = tempLeft
            tempLeft += Me.CardinalNumber.Width
        Else
            ' With no whole part, the cursor moves only 1 px before the fraction.
            tempLeft += 1
        End If
        Dim maxFractionWidth As Integer = Me.MaxFractionWidth
        If Not (Me.Numerator.Text = "#") Then
            Me.Numerator.Left = tempLeft + (maxFractionWidth \ 2) - (Me.Numerator.Width \ 2)
            Me.Denominator.Left = tempLeft + (maxFractionWidth \ 2) - (Me.Denominator.Width \ 2)
            maxFractionWidth = Me.MaxFractionWidth
            Me.DividerLine.X1 = tempLeft + 2
            Me.DividerLine.X2 = tempLeft + maxFractionWidth - 2
        End If
        If (Me.Unit.Text <> String.Empty) Then

            ' With a fraction, the unit follows the divider end plus 2 px; otherwise it sits at
            ' the cursor, just after the whole part.
            If Not (Me.Numerator.Text = "#") Then
                Me.Unit.Left = Me.DividerLine.X2 + 2
            Else
                Me.Unit.Left = tempLeft
            End If
        End If
    End Sub

    Public Sub SetLocationTop(ByVal top As Integer)
        Me.Top = top
        If Not (Me.Numerator.Text = "#") Then
            Me.Numerator.Top = top
            Me.DividerLine.Y1 = Me.Numerator.Top + Me.Numerator.Height
            Me.DividerLine.Y2 = Me.Numerator.Top + Me.Numerator.Height
            Me.Denominator.Top = Me.DividerLine.Y1 + Me.DividerLine.Width
            Me.CardinalNumber.Top = Me.DividerLine.Y1 - (Me.CardinalNumber.Height \ 2)
            If (Me.Unit.Text <> String.Empty) Then
                Me.Unit.Top = Me.DividerLine.Y1 - (Me.Unit.Height \ 2)
            End If
        Else
            If Not (Me.CardinalNumber.Text = "#") Then
                ' With no fraction, the numerator's measured height still sets the centre line, so
                ' a plain whole number lines up with the dividers of mixed numbers placed at the
                ' same top.
                Me.CardinalNumber.Top = top + Me.Numerator.Height - (Me.CardinalNumber.Height \ 2)
                If (Me.Unit.Text <> String.Empty) Then
                    Me.Unit.Top = top + Me.Numerator.Height - (Me.Unit.Height \ 2)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the larger of the numerator and denominator widths, or 0 when there is no fraction.
    ''' Both widths are only valid after CalculateDimensions.
    ''' </summary>
    Public Function MaxFractionWidth() As Integer
        If (Me.Numerator.Text <> "#") Then
            Return If(Me.Numerator.Width > Me.Denominator.Width, Me.Numerator.Width, Me.Denominator.Width)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Every part moves, absent ones too, so the layout inside the group stays the same and later
    ''' placement or drawing stays consistent.
    ''' </summary>
    Public Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        Me.Left += leftAdjustment
        Me.CardinalNumber.Left += leftAdjustment
        Me.Numerator.Left += leftAdjustment
        Me.Denominator.Left += leftAdjustment
        Me.DividerLine.X1 += leftAdjustment
        Me.DividerLine.X2 += leftAdjustment
        Me.Unit.Left += leftAdjustment
    End Sub

    ''' <summary>
    ''' Like AdjustLocationLeft, but vertical: every part moves by the same amount.
    ''' </summary>
    Public Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        Me.Top += topAdjustment
        Me.CardinalNumber.Top += topAdjustment
        Me.Numerator.Top += topAdjustment
        Me.Denominator.Top += topAdjustment
        Me.DividerLine.Y1 += topAdjustment
        Me.DividerLine.Y2 += topAdjustment
        Me.Unit.Top += topAdjustment
    End Sub

    ''' <summary>
    ''' Draw sets the child colors again from Color or KeyColor on each call, so the stored Color is
    ''' what lasts.
    ''' </summary>
    Public Sub SetColor(ByVal newColor As Color)
        Me.Color = newColor
        Me.CardinalNumber.Color = newColor
        Me.Numerator.Color = newColor
        Me.Denominator.Color = newColor
        Me.DividerLine.Color = newColor
        Me.DividerLine.Color = newColor
        Me.Unit.Color = newColor
    End Sub

    Public Sub SetKeyColor(ByVal keyColor As Color)
        Me.KeyColor = keyColor
    End Sub

    ''' <summary>
    ''' First each child is colored: KeyColor when a key is being drawn and this label is marked as
    ''' key, Color otherwise. Then the fraction parts are drawn only when a numerator exists, and
    ''' the whole part and the unit only when they have text. The offsets and zoom go unchanged to
    ''' each child, which scales and shifts its own stored position.
    ''' </summary>
    Public Sub Draw(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        If Not Me.Visible Then Exit Sub
        If drawKey AndAlso Me.IsKey Then
            Me.CardinalNumber.Color = Me.KeyColor
            Me.Numerator.Color = Me.KeyColor
            Me.Denominator.Color = Me.KeyColor
            Me.DividerLine.Color = Me.KeyColor
            Me.DividerLine.Color = Me.KeyColor
            Me.Unit.Color = Me.KeyColor
        Else
            Me.CardinalNumber.Color = Me.Color
            Me.Numerator.Color = Me.Color
            Me.Denominator.Color = Me.Color
            Me.DividerLine.Color = Me.Color
            Me.DividerLine.Color = Me.Color
            Me.Unit.Color = Me.Color
        End If

        If Not Me.Numerator.Text = "#" Then
            If Not Me.HideNumerator Then
                Me.Numerator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                ' A hidden numerator is skipped unless a key is drawn; then it is drawn in
                ' KeyColor. That color stays on the child until the next Draw sets it again.
                If drawKey Then
                    Me.Numerator.Color = Me.KeyColor
                    Me.Numerator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If
            If Not Me.HideDenominator Then
                Me.Denominator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Else
                If drawKey Then
                    Me.Denominator.Color = Me.KeyColor
                    Me.Denominator.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            End If
            Me.DividerLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
        End If
        If Not Me.CardinalNumber.Text = "#" Then
            Me.CardinalNumber.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
        If (Me.Unit.Text <> String.Empty) Then
            Me.Unit.DrawSansRectangle(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same coloring and visibility rules as Draw, but each label is drawn rotated by
    ''' angle. The divider goes through the same XLine.Draw call as in Draw, with no angle.
    ''' </summary>
    Public Sub DrawRotated(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal angle As Single, ByVal toPrinter As Boolean)
        If Not Me.Visible Then Exit Sub
        If drawKey AndAlso Me.IsKey Then
            Me.CardinalNumber.Color = Me.KeyColor
            Me.Numerator.Color = Me.KeyColor
            Me.Denominator.Color = Me.KeyColor
            Me.DividerLine.Color = Me.KeyColor
            Me.DividerLine.Color = Me.KeyColor
            Me.Unit.Color = Me.KeyColor
        Else
            Me.CardinalNumber.Color = Me.Color
            Me.Numerator.Color = Me.Color
            Me.Denominator.Color = Me.Color
            Me.DividerLine.Color = Me.Color
            Me.DividerLine.Color = Me.Color
            Me.Unit.Color = Me.Color
        End If

        If Not Me.Numerator.Text = "#" Then
            If Not Me.HideNumerator Then
                Me.Numerator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
            Else
                If drawKey Then
                    Me.Numerator.Color = Me.KeyColor
                    Me.Numerator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
                End If
            End If
            If Not Me.HideDenominator Then
                Me.Denominator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
            Else
                If drawKey Then
                    Me.Denominator.Color = Me.KeyColor
                    Me.Denominator.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
                End If
            End If
            Me.DividerLine.Draw(myGraphics, offsetLeft, offsetTop, zoom)
        End If
        If Not Me.CardinalNumber.Text = "#" Then
            Me.CardinalNumber.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
        End If
        If (Me.Unit.Text <> String.Empty) Then
            Me.Unit.DrawRotated(myGraphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, angle, toPrinter)
        End If
    End Sub

#End Region

#Region "Object Overrides"
    ''' <summary>
    ''' MemberwiseClone copies the value fields and the child references. Each child is then swapped
    ''' for its own clone, so moving or recoloring the copy leaves the original alone.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim xLabel As XFractionLabel = DirectCast(Me.MemberwiseClone, XFractionLabel)
        xLabel.CardinalNumber = DirectCast(Me.CardinalNumber.Clone, XLabel)
        xLabel.Numerator = DirectCast(Me.Numerator.Clone, XLabel)
        xLabel.Denominator = DirectCast(Me.Denominator.Clone, XLabel)
        xLabel.DividerLine = DirectCast(Me.DividerLine.Clone, XLine)
        xLabel.Unit = DirectCast(Me.Unit.Clone, XLabel)
        Return xLabel
    End Function

    ''' <summary>
    ''' Builds plain text from the label texts. With a whole part 2, numerator 3, denominator 4 and
    ''' unit cm, the result is "2 3/4 cm". With no numerator or no denominator, only the whole part
    ''' text is given, and with no whole part only "3/4". A format or null-argument error is passed
    ''' to Exceptions.Handle, and the method then returns an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Try
            Dim myString As String = String.Empty
            If Me.Numerator.Text = "#" Then
                myString = String.Format(CultureInfo.InvariantCulture, "{0}", Me.CardinalNumber.Text)
            ElseIf Me.Denominator.Text = "#" Then
                myString = String.Format(CultureInfo.InvariantCulture, "{0}", Me.CardinalNumber.Text)
            ElseIf Me.CardinalNumber.Text = "#" Then
                myString = String.Format(CultureInfo.InvariantCulture, "{0}/{1}", Me.Numerator.Text, Me.Denominator.Text)
            Else
                myString = String.Format(CultureInfo.InvariantCulture, "{0} {1}/{2}", Me.CardinalNumber.Text, Me.Numerator.Text, Me.Denominator.Text)
            End If
            If (Me.Unit.Text <> String.Empty) Then
                myString += " " + Me.Unit.Text
            End If
            Return myString
        Catch ex As System.ArgumentNullException
            Exceptions.Handle(ex)
            Return String.Empty
        Catch ex As System.FormatException
            Exceptions.Handle(ex)
            Return String.Empty
        End Try
    End Function
#End Region

End Class
End Namespace
