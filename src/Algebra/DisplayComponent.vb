' Lays out and draws algebra expressions as positioned pieces of text. DisplayComponent holds one
' piece of text with its font, colour, measured size and unzoomed position. ComponentGroup
' arranges its components either in one inline row or as a numerator stacked over a denominator,
' separated by a fraction line. The calls must run in order: Refresh measures every component,
' CalculateWidth and CalculateHeight cache the sizes, and SetLocationLeft and SetLocationTop read
' those cached values to place each piece. The Adjust methods then shift a placed group, and Draw
' scales the stored layout by zoom and subtracts the scroll offsets.
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Algebra
    ''' <summary>
    ''' One piece of rendered text, such as a number, variable, operator or exponent. Its Width and
    ''' Height are cached when Refresh runs, so they must be refreshed whenever Value or Font
    ''' changes.
    ''' </summary>
    Public Class DisplayComponent
        Implements ICloneable


#Region "Member Variables"
        Private _displaytype As AlgebraComponentTypeEnumeration
        ''' <summary>
        ''' When True, layout puts 4 units of space on each side of this component, so AcquireWidth
        ''' counts 8 extra units for it.
        ''' </summary>
        Private _symbol As Boolean
        ''' <summary>
        ''' This is the text that gets measured and drawn.
        ''' </summary>
        Private _value As String = String.Empty
        Private _displayValue As String = String.Empty
        Private _font As System.Drawing.Font
        Private _color As System.Drawing.Color
        ''' <summary>
        ''' Width and Height come from measuring Value in Font; they are not set by the caller
        ''' during normal layout.
        ''' </summary>
        Private _width As Int32
        Private _height As Int32
        ''' <summary>
        ''' Left and Top are layout coordinates at zoom 1. Draw scales them at paint time.
        ''' </summary>
        Private _left As Int32
        Private _top As Int32
        Private _group As Int32
        Private _level As Int32
#End Region

#Region "Properties"
        Public Property DisplayType() As AlgebraComponentTypeEnumeration
            Get
                Return _displaytype
            End Get
            Set
                _displaytype = Value
            End Set
        End Property

        Public Property Symbol() As Boolean
            Get
                Return _symbol
            End Get
            Set
                _symbol = Value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return _value
            End Get
            Set
                _value = Value
            End Set
        End Property

        Public Property DisplayValue() As String
            Get
                Return _displayValue
            End Get
            Set
                _displayValue = Value
            End Set
        End Property

        Public Property Font() As System.Drawing.Font
            Get
                Return _font
            End Get
            Set
                _font = Value
            End Set
        End Property

        Public Property Color() As System.Drawing.Color
            Get
                Return _color
            End Get
            Set
                _color = Value
            End Set
        End Property

        Public Property Width() As Int32
            Get
                Return _width
            End Get
            Set
                _width = Value
            End Set
        End Property

        Public Property Height() As Int32
            Get
                Return _height
            End Get
            Set
                _height = Value
            End Set
        End Property

        Public Property Left() As Int32
            Get
                Return _left
            End Get
            Set
                _left = Value
            End Set
        End Property

        Public Property Top() As Int32
            Get
                Return _top
            End Get
            Set
                _top = Value
            End Set
        End Property

        Public Property Group() As Int32
            Get
                Return _group
            End Get
            Set
                _group = Value
            End Set
        End Property

        Public Property Level() As Int32
            Get
                Return _level
            End Get
            Set
                _level = Value
            End Set
        End Property
#End Region

        'Constructors
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Font is still Nothing after this constructor, so Refresh must run before Draw, because
        ''' Draw reads Me.Font.Name.
        ''' </summary>
        Public Sub New(ByVal type As AlgebraComponentTypeEnumeration, ByVal value As String)
            DisplayType = type
            Me.Value = value
        End Sub

        ''' <summary>
        ''' Stores the font and colour before measuring, because CalculateDimensions reads Me.Font.
        ''' </summary>
        Public Sub Refresh(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color)
            Me.Font = font
            Me.Color = color
            CalculateDimensions()
        End Sub
        Private Sub CalculateDimensions()
            Me.Width = Utilities.GetStringWidthExact(Me.Value, Me.Font)
            ' Height is measured with a layout width derived from Width, so Width must be set
            ' first. For example, a Width of 20 passes 40.
            Me.Height = Utilities.GetStringHeight(Me.Value, Me.Font, CInt(Me.Width * 2))
        End Sub

        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            If myStringFormat Is Nothing Then
                Throw New ArgumentNullException("stringFormat")
            End If
            Dim brush As New System.Drawing.SolidBrush(Me.Color)
            ' A new font is created at the zoomed size, for example 12pt at zoom 1.5 gives 18pt.
            ' It is disposed at the end of the call.
            Dim drawFont As New System.Drawing.Font(Me.Font.Name, Me.Font.Size * zoom, Me.Font.Style)
            Dim rect As System.Drawing.RectangleF
            ' Screen position is the stored position times zoom, minus the scroll offset. For
            ' example, Left 100 at zoom 2 with offsetLeft 50 gives 150.
            Dim drawLeft As Single = (Me.Left * zoom) - offsetLeft
            Dim drawTop As Single = (Me.Top * zoom) - offsetTop
            Dim drawWidth As Single = Me.Width * zoom
            Dim drawHeight As Single = Me.Height * zoom
            rect = New System.Drawing.RectangleF(drawLeft, drawTop, drawWidth, drawHeight)
            ' Works on a copy so that forcing Near alignment does not change the caller's
            ' StringFormat, which is shared by every component drawn.
            Dim myStringFormat2 As System.Drawing.StringFormat = CType(myStringFormat.Clone(), System.Drawing.StringFormat)
            myStringFormat2.Alignment = System.Drawing.StringAlignment.Near
            myStringFormat2.LineAlignment = System.Drawing.StringAlignment.Near
            ' Text is anchored at its zoomed top-left point using the Near/Near format.
            graphics.DrawString(Me.Value, drawFont, brush, drawLeft, drawTop, myStringFormat2)
            ' The brush, font and format copy are created on every call, so they are released here
            ' to avoid leaking GDI handles.
            brush.Dispose()
            drawFont.Dispose()
            myStringFormat2.Dispose()
        End Sub

        'Interface functions
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Shallow copy: the copy shares the same Font object reference as the original.
            Return DirectCast(MyBase.MemberwiseClone(), DisplayComponent)
        End Function
    End Class

    ''' <summary>
    ''' One horizontal slot of an expression. It holds either an inline run of components, or a
    ''' numerator and denominator centred over each other across the group's Width.
    ''' </summary>
    Public Class ComponentGroup
        Implements ICloneable

#Region "Member Variables"

        ''' <summary>
        ''' Height of the first component of the last non-empty list that CalculateHeight checks.
        ''' SetLocationTop uses it to split the numerator and denominator around the line.
        ''' </summary>
        Private _componentHeight As Int32

        ''' <summary>
        ''' Cached by CalculateWidth and read by SetLocationLeft to centre the numerator and
        ''' denominator, so CalculateWidth must run first.
        ''' </summary>
        Private _nonFractionalWidth As Int32
        Private _numeratorWidth As Int32
        Private _denominatorWidth As Int32
        ''' <summary>
        ''' The fraction line. Its Width is added to the denominator's height and top offset as
        ''' vertical space below the line.
        ''' </summary>
        Private _fractionLine As Components.XLine = New Components.XLine
        Private _nonFractionalComponents As TCollection(Of DisplayComponent) = New TCollection(Of DisplayComponent)
        Private _numeratorComponents As TCollection(Of DisplayComponent) = New TCollection(Of DisplayComponent)
        Private _denominatorComponents As TCollection(Of DisplayComponent) = New TCollection(Of DisplayComponent)
        Private _left As Int32
        Private _width As Int32
        Private _height As Int32
        Private _top As Int32

#End Region

#Region "Properties"

        Public ReadOnly Property NonFractionalComponents() As TCollection(Of DisplayComponent)
            Get
                Return _nonFractionalComponents
            End Get
        End Property

        Public ReadOnly Property NumeratorComponents() As TCollection(Of DisplayComponent)
            Get
                Return _numeratorComponents
            End Get
        End Property

        Public ReadOnly Property DenominatorComponents() As TCollection(Of DisplayComponent)
            Get
                Return _denominatorComponents
            End Get
        End Property

        Public Property Left() As Int32
            Get
                Return _left
            End Get
            Set
                _left = Value
            End Set
        End Property

        Public Property Width() As Int32
            Get
                Return _width
            End Get
            Set
                _width = Value
            End Set
        End Property

        Public Property Height() As Int32
            Get
                Return _height
            End Get
            Set
                _height = Value
            End Set
        End Property

        Public Property Top() As Int32
            Get
                Return _top
            End Get
            Set
                _top = Value
            End Set
        End Property

#End Region

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Exponent components get a font at 60% of the base size, for example 10pt becomes 6pt.
        ''' All other components get the base font.
        ''' </summary>
        Public Sub Refresh(ByVal myFont As System.Drawing.Font, ByVal myColor As System.Drawing.Color)
            Dim newSize As Single = CSng(myFont.Size * 0.6)
            ' This single font instance is passed to every exponent component in all three lists.
            Dim newFont As New System.Drawing.Font(myFont.Name, newSize, myFont.Style)
            Dim myComponent As DisplayComponent
            For Each myComponent In Me.NonFractionalComponents
                If myComponent.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    myComponent.Refresh(newFont, myColor)
                Else
                    myComponent.Refresh(myFont, myColor)
                End If
            Next
            For Each myComponent In Me.NumeratorComponents
                If myComponent.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    myComponent.Refresh(newFont, myColor)
                Else
                    myComponent.Refresh(myFont, myColor)
                End If
            Next
            For Each myComponent In Me.DenominatorComponents
                If myComponent.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                    myComponent.Refresh(newFont, myColor)
                Else
                    myComponent.Refresh(myFont, myColor)
                End If
            Next
            ' The line takes the same colour as the text so that it matches when drawn.
            _fractionLine.Color = myColor
            newFont.Dispose()
        End Sub
        ''' <summary>
        ''' The group is as wide as its widest part. For example, numerator 30, denominator 50 and
        ''' no inline parts give a Width of 50.
        ''' </summary>
        Public Function CalculateWidth() As Int32
            Me._nonFractionalWidth = Me.AcquireWidth(NonFractionalComponents)
            Me._numeratorWidth = Me.AcquireWidth(NumeratorComponents)
            Me._denominatorWidth = Me.AcquireWidth(DenominatorComponents)
            Dim groupWidth As Int32 = Me._denominatorWidth
            If _numeratorWidth > groupWidth Then
                groupWidth = Me._numeratorWidth
            End If
            If Me._nonFractionalWidth > groupWidth Then
                groupWidth = Me._nonFractionalWidth
            End If
            Me.Width = groupWidth
            Return groupWidth
        End Function

        ''' <summary>
        ''' Adds component widths plus the spacing that SetComponentsLocationLeft inserts: 8 per
        ''' symbol and 2 per exponent. For example, 3(10), +(8, symbol), x(10) and exponent 2(6)
        ''' give 10+16+10+8 = 44.
        ''' </summary>
        Private Shared Function AcquireWidth(ByVal components As TCollection(Of DisplayComponent)) As Int32
            Dim totalWidth As Int32
            For Each existingComponent As DisplayComponent In components
                If existingComponent.Symbol Then
                    totalWidth += existingComponent.Width + 8
                Else
                    If existingComponent.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                        totalWidth += existingComponent.Width + 2
                    Else
                        totalWidth += existingComponent.Width
                    End If
                End If
            Next
            Return totalWidth
        End Function
        ''' <summary>
        ''' Only the first component of each list is measured. The stacked numerator plus
        ''' denominator height is compared with the inline height, and the larger one wins.
        ''' </summary>
        Public Function CalculateHeight() As Int32
            Dim nonFractionalHeight As Int32
            If NonFractionalComponents.Count > 0 Then
                nonFractionalHeight = NonFractionalComponents(0).Height
                Me._componentHeight = nonFractionalHeight
            End If
            Dim numeratorHeight As Int32
            If NumeratorComponents.Count > 0 Then
                numeratorHeight = NumeratorComponents(0).Height
                Me._componentHeight = numeratorHeight
            End If
            Dim denominatorHeight As Int32
            If DenominatorComponents.Count > 0 Then
                ' The denominator includes the line width. For example, numerator 20 plus
                ' denominator 20 with a line width of 1 gives a group height of 41.
                denominatorHeight = DenominatorComponents(0).Height + _fractionLine.Width
                ' Checked last, so a non-empty denominator decides _componentHeight ahead of the
                ' numerator and the inline parts.
                Me._componentHeight = denominatorHeight
            End If
            Dim groupHeight As Int32
            If numeratorHeight + denominatorHeight > nonFractionalHeight Then
                groupHeight = numeratorHeight + denominatorHeight
            Else
                groupHeight = nonFractionalHeight
            End If
            Me.Height = groupHeight
            Return groupHeight
        End Function

        ''' <summary>
        ''' Requires CalculateWidth first. Inline parts start at left, while the numerator and
        ''' denominator are centred using integer halves. For example, left 100, Width 50 and
        ''' numerator 30 give numLeft 100+25-15 = 110.
        ''' </summary>
        Public Sub SetLocationLeft(ByVal left As Int32)
            Me.Left = left
            SetComponentsLocationLeft(left, Me.NonFractionalComponents)
            Dim numLeft As Int32 = left + Me.Width \ 2 - Me._numeratorWidth \ 2
            Dim denLeft As Int32 = left + Me.Width \ 2 - Me._denominatorWidth \ 2
            SetComponentsLocationLeft(numLeft, Me.NumeratorComponents)
            SetComponentsLocationLeft(denLeft, Me.DenominatorComponents)
            _fractionLine.X1 = left
            ' The line runs from the group's left edge to 3 units past its right edge.
            _fractionLine.X2 = left + Me.Width + 3
        End Sub

        ''' <summary>
        ''' Walks a cursor left to right. A symbol gets 4 units before and after it, an exponent
        ''' gets 2 before it, and each component then moves the cursor on by its own Width.
        ''' </summary>
        Private Shared Sub SetComponentsLocationLeft(ByVal left As Int32, ByVal components As TCollection(Of DisplayComponent))
            Dim myLeft As Int32 = left
            For Each existingComponent As DisplayComponent In components
                If existingComponent.Symbol Then
                    myLeft += 4
                    existingComponent.Left = myLeft
                    myLeft += 4
                Else
                    If existingComponent.DisplayType = AlgebraComponentTypeEnumeration.Exponent Then
                        myLeft += 2
                        existingComponent.Left = myLeft
                    Else
                        existingComponent.Left = myLeft
                    End If
                End If
                myLeft += existingComponent.Width
            Next
        End Sub
        ''' <summary>
        ''' Requires CalculateHeight first. With _componentHeight 21, numTop is top+10-21 = top-11,
        ''' so the numerator sits above the line and the denominator starts at top+10.
        ''' </summary>
        Public Sub SetLocationTop(ByVal top As Int32)
            Me.Top = top
            Dim numTop As Int32 = top + Me._componentHeight \ 2 - Me._componentHeight
            Dim denTop As Int32 = top + Me._componentHeight \ 2
            For Each existingComponent As DisplayComponent In Me.NonFractionalComponents
                existingComponent.Top = top
            Next
            For Each existingComponent As DisplayComponent In Me.NumeratorComponents
                existingComponent.Top = numTop
            Next
            For Each existingComponent As DisplayComponent In Me.DenominatorComponents
                ' The denominator begins one line-width below the line so that it does not touch
                ' it.
                existingComponent.Top = denTop + _fractionLine.Width
            Next
            ' The line is horizontal, so both ends share the same y value.
            _fractionLine.Y1 = denTop
            _fractionLine.Y2 = denTop
        End Sub
        ''' <summary>
        ''' Shifts an already placed group and everything in it without redoing the layout. Repeated
        ''' calls add up.
        ''' </summary>
        Public Sub AdjustLocationLeft(ByVal leftAdjustment As Int32)
            Me.Left += leftAdjustment
            For Each existingComponent As DisplayComponent In Me.NumeratorComponents
                existingComponent.Left += leftAdjustment
            Next
            For Each existingComponent As DisplayComponent In Me.DenominatorComponents
                existingComponent.Left += leftAdjustment
            Next
            For Each existingComponent As DisplayComponent In Me.NonFractionalComponents
                existingComponent.Left += leftAdjustment
            Next
            _fractionLine.X1 += leftAdjustment
            _fractionLine.X2 += leftAdjustment
        End Sub
        ''' <summary>
        ''' The vertical counterpart of AdjustLocationLeft. It also moves the fraction line so the
        ''' line stays between the numerator and denominator.
        ''' </summary>
        Public Sub AdjustLocationTop(ByVal topAdjustment As Int32)
            Me.Top += topAdjustment
            For Each existingComponent As DisplayComponent In Me.NumeratorComponents
                existingComponent.Top += topAdjustment
            Next
            For Each existingComponent As DisplayComponent In Me.DenominatorComponents
                existingComponent.Top += topAdjustment
            Next
            For Each existingComponent As DisplayComponent In Me.NonFractionalComponents
                existingComponent.Top += topAdjustment
            Next
            _fractionLine.Y1 += topAdjustment
            _fractionLine.Y2 += topAdjustment
        End Sub

        ''' <summary>
        ''' Changes colour only. Sizes and positions stay as they are, since colour does not affect
        ''' measurement.
        ''' </summary>
        Public Sub ApplyFontColorChange(ByVal color As System.Drawing.Color)
            For Each existingComponent As DisplayComponent In Me.NumeratorComponents
                existingComponent.Color = color
            Next
            For Each existingComponent As DisplayComponent In Me.DenominatorComponents
                existingComponent.Color = color
            Next
            For Each existingComponent As DisplayComponent In Me.NonFractionalComponents
                existingComponent.Color = color
            Next
            _fractionLine.Color = color
        End Sub

        ''' <summary>
        ''' A Nothing myStringFormat is not checked here; DisplayComponent.Draw rejects it at the
        ''' first component drawn. Only numerator components receive the caller's drawKey, and all
        ''' others get False.
        ''' </summary>
        Public Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            If graphics Is Nothing Then
                Throw New ArgumentNullException("graphics")
            End If
            For Each existingComponent As DisplayComponent In Me.NumeratorComponents
                existingComponent.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next
            For Each existingComponent As DisplayComponent In Me.DenominatorComponents
                existingComponent.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
            Next
            For Each existingComponent As DisplayComponent In Me.NonFractionalComponents
                existingComponent.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, False, toPrinter)
            Next
            ' The fraction line is drawn only when there is a denominator, so inline-only groups
            ' show no line.
            If Me.DenominatorComponents.Count > 0 Then
                _fractionLine.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        End Sub

        'interface methods
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' MemberwiseClone would leave the copy sharing the three lists and the line, so each
            ' one is replaced with its own Clone result. Moving the copy's line, or adding to or
            ' removing from its lists, then leaves the original unchanged.
            Dim copy As ComponentGroup = DirectCast(MyBase.MemberwiseClone, ComponentGroup)
            copy._nonFractionalComponents = DirectCast(Me.NonFractionalComponents.Clone, TCollection(Of DisplayComponent))
            copy._numeratorComponents = DirectCast(Me.NumeratorComponents.Clone, TCollection(Of DisplayComponent))
            copy._denominatorComponents = DirectCast(Me.DenominatorComponents.Clone, TCollection(Of DisplayComponent))
            copy._fractionLine = DirectCast(Me._fractionLine.Clone, Components.XLine)
            Return copy
        End Function
    End Class

End Namespace
