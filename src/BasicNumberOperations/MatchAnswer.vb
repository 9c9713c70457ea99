' Lays out and draws one answer entry of a matching exercise: an optional letter, an equals symbol
' and the numeric solution, plus a small filled circle where a connecting line attaches. Callers
' build the labels with CreateStructure, set their text and font with RefreshStructureFormat,
' measure with CalculateDimensions, then place the entry with SetLocationLeft and SetLocationTop
' before drawing. SetLocationTop reads the height found by CalculateDimensions, so measuring must
' come first. MatchingOptions decides whether the letter and equals labels are positioned and
' drawn, and the Adjust methods shift an entry that is already placed.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls

Namespace BasicNumberOperations
Public Class MatchAnswer
    'object instantiation------------------------------------------------------------------------------------------------
#Region "Object Instantiation"
    Private _labels As New Components.XLabelCollection
    Private _operationValues As New OperationValues
    Private _left As Integer
    Private _top As Integer
    Private _color As Color = Color.Black
    Private _width As Integer
    Private _height As Integer
    ''' <summary>
    ''' Centre of the connection circle, in unzoomed layout coordinates, so Draw can scale it with
    ''' the labels.
    ''' </summary>
    Private _connectionPoint As New Point
    Private _matchingOptions As MatchingEnumeration

#End Region

    'construction / deconstruction---------------------------------------------------------------------------------------
#Region "Construction and Deconstruction"
    Public Sub New(operationValues As OperationValues)
        _operationValues = operationValues
    End Sub

#End Region

    'interface-----------------------------------------------------------------------------------------------------------
#Region "Interface"

    Public Sub CreateStructure()
        ' Clearing first lets the structure be rebuilt without adding a second label under the
        ' same key.
        _labels.Clear()
        'answer letter
        Dim answerLetter As New Components.XLabel
        answerLetter.Alignment = StringAlignment.Near
        _labels.Add(answerLetter, "answerLetter")
        'equals
        Dim equals As New Components.XLabel
        equals.Alignment = StringAlignment.Near
        _labels.Add(equals, "equals")
        'answer
        Dim answer As New Components.XLabel
        answer.Alignment = StringAlignment.Near
        _labels.Add(answer, "answer")
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color)
        _color = color
        For Each label As Components.XLabel In _labels
            Select Case label.Key
                Case "answerLetter"
                    ' The letter and the solution come from the shared OperationValues, so the
                    ' text follows any change made to it before a refresh.
                    label.Text = _operationValues.MatchLetter
                Case "equals"
                    label.Text = My.Resources.SymbolEquivalent
                Case "answer"
                    label.Text = MyMath.Utilities.NumberToCurrentCultureFormat(_operationValues.Solution)
                Case Else
            End Select
            label.Font = font
            label.Color = color
            ' Each label is measured here, after its text and font are set, so its Width is ready
            ' for CalculateInnerWidthHorizontal and SetLocationLeft.
            label.CalculateDimensions()
        Next
    End Sub

    Public Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        Dim innerWidth As Integer
        For Each label As Components.XLabel In _labels
            innerWidth += label.Width
        Next
        ' The extra 12 pixels match the left offset used in SetLocationLeft, which leaves room for
        ' the connection circle.
        _width = innerWidth + 12
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        ' Height is taken from the answer label alone, since it is the only label drawn in every
        ' matching mode.
        _height = _labels("answer").Height
    End Sub

    Public Sub SetLocationLeft(leftAlign As Integer)
        _left = leftAlign
        ' The circle sits in the first 12 pixels; for example, leftAlign 100 puts the circle
        ' centre at X 103, spanning 100 to 106, and the text starts at 112.
        Dim targetLeft As Integer = leftAlign + 12
        ' In Lines mode the letter and equals labels keep their old Left, and the answer label
        ' starts right after the margin.
        If MatchingOptions = MatchingEnumeration.Letters Or MatchingOptions = MatchingEnumeration.LettersAndLines Then
            _labels("answerLetter").Left = targetLeft
            targetLeft += _labels("answerLetter").Width
            _labels("equals").Left = targetLeft
            targetLeft += _labels("equals").Width
        End If
        _labels("answer").Left = targetLeft
        _connectionPoint.X = _left + 3
    End Sub

    Public Sub SetLocationTop(top As Integer)
        _top = top
        For Each label As Components.XLabel In _labels
            label.Top = top
        Next
        ' The circle is vertically centred on the row; for example, top 50 and height 20 give Y
        ' 60, using integer division.
        _connectionPoint.Y = _top + _height \ 2
    End Sub

    Public Sub RefreshKeyColor(keyColor As Color)
        For Each label As Components.XLabel In _labels
            label.KeyColor = keyColor
        Next
    End Sub

    Public Sub ApplyFontColorChange(newColor As Color)
        For Each label As Components.XLabel In _labels
            label.Color = newColor
        Next
    End Sub

    ''' <summary>
    ''' Shifts the entry, its labels and its circle by the same amount so that they stay aligned
    ''' without another layout pass.
    ''' </summary>
    Public Sub AdjustLocationLeft(leftAdjustment As Integer)
        _left += leftAdjustment
        For Each label As Components.XLabel In _labels
            label.Left += leftAdjustment
        Next
        _connectionPoint.X += leftAdjustment
    End Sub

    Public Sub AdjustLocationTop(topAdjustment As Integer)
        _top += topAdjustment
        For Each label As Components.XLabel In _labels
            label.Top += topAdjustment
        Next
        _connectionPoint.Y += topAdjustment
    End Sub

    Public Overloads Function Clone() As Object
        ' MemberwiseClone copies the value fields, including the Point; the values and the labels
        ' are then replaced with their own Clone results so the copy does not share those
        ' references.
        Dim _clone As MatchAnswer = CType(MemberwiseClone(), MatchAnswer)
        _clone._operationValues = CType(_operationValues.Clone(), OperationValues)
        _clone._labels = CType(_labels.Clone(), Components.XLabelCollection)
        Return _clone
    End Function

    Public Sub Draw(graphics As Graphics,
                    offsetLeft As Integer, offsetTop As Integer, zoom As Single,
                    myStringFormat As StringFormat,
                    drawKey As Boolean, toPrinter As Boolean)

        'account for the fact that we may not want to draw the letters for the answer
        For Each label As Components.XLabel In _labels
            ' The letter and equals labels are skipped in Lines mode, where only the solution and
            ' the circle show.
            If label.Key = "answerLetter" Or label.Key = "equals" Then
                If MatchingOptions <> MatchingEnumeration.Lines Then
                    label.Draw(graphics,
                               offsetLeft, offsetTop, zoom,
                               myStringFormat,
                               False, toPrinter)
                End If
            Else
                label.Draw(graphics,
                           offsetLeft, offsetTop, zoom,
                           myStringFormat,
                           False, toPrinter)
            End If
        Next
        'draw the little connection circles
        DrawCircle(graphics, zoom, offsetLeft, offsetTop)
    End Sub

    Public Sub DrawCircle(graphics As Graphics, zoom As Single, offsetLeft As Integer, offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException(NameOf(graphics))
        'no key visible on child objects
        Dim drawBrush As New SolidBrush(_color)
        ' The 6-pixel square around the connection point is scaled by zoom before the offsets are
        ' subtracted; for example, point (103, 60) at zoom 2 with no offset gives a rectangle at
        ' (200, 114), sized 12 by 12.
        Dim drawigRect As New Rectangle(CInt((_connectionPoint.X - 3) * zoom) - offsetLeft,
                                        CInt((_connectionPoint.Y - 3) * zoom) - offsetTop,
                                        CInt(6.0F * zoom),
                                        CInt(6.0F * zoom)
        )
        ' The circle uses the last colour given to RefreshStructureFormat, not a key colour.
        graphics.FillEllipse(drawBrush, drawigRect)
        drawBrush.Dispose()
    End Sub

#End Region

    'properties----------------------------------------------------------------------------------------------------------
#Region "Properties"

    Public Property Width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
        End Set
    End Property
    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
        End Set
    End Property
    Public Property ConnectionPoint As Point
        Get
            Return _connectionPoint
        End Get
        Set(value As Point)
            _connectionPoint = value
        End Set
    End Property
    Public Property MatchingOptions As MatchingEnumeration
        Get
            Return _matchingOptions
        End Get
        Set(value As MatchingEnumeration)
            _matchingOptions = value
        End Set
    End Property

#End Region

End Class
End Namespace
