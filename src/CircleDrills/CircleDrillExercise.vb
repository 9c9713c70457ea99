' Lays out and draws one circle-drill exercise: a metafile circle of a given diameter with the
' operation symbol and target at its centre, ten values on an inner ring and their ten solutions
' on an outer ring. CreateStructure builds the twenty ring labels. RefreshStructureFormat fills
' their text, font and colour from the value set and measures them, and CalculateDimensions sizes
' a square area. SetLocationLeft and then SetLocationTop position the labels, and the rings are
' placed from the Left and Top current at that moment. Draw paints the image under the labels and
' shows solutions only when the key is drawn.
Imports ZallaLor.MathResourceStudio6.My.Resources.Resources
Imports ZallaLor.MathResourceStudio6.Components
Imports System.Runtime.InteropServices


Namespace CircleDrills
Public Class CircleDrillExercise
    Inherits ZallaLor.MathResourceStudio6.Items.Exercise
#Region " MEMBERS "

    '#######################################################################################################################
    '### MEMBER VARIABLES
    '#######################################################################################################################

    Private m_valueSet As New CircleDrillValueSet

    ''' <summary>
    ''' Operand and target labels are centred horizontally on the circle and stacked around its
    ''' centre.
    ''' </summary>
    Private m_OperandLabel As New XLabel
    Private m_TargetLabel As New XLabel

    ''' <summary>
    ''' Both collections must hold exactly ten labels, because SetInnerLocations indexes them 0 to
    ''' 9.
    ''' </summary>
    Private m_InnerLabels As New XLabelCollection
    Private m_OuterLabels As New XLabelCollection

#End Region

#Region " PROPERTIES "

    '#######################################################################################################################
    '### PROPERTIES
    '#######################################################################################################################

    Friend Property CircleDrillImage As System.Drawing.Imaging.Metafile

    ''' <summary>
    ''' Side of the square the image and both rings scale from, in unzoomed units;
    ''' RefreshStructureFormat sets it.
    ''' </summary>
    Friend Property Diameter As Integer

#End Region

#Region " CONSTRUCTORS "

    '#######################################################################################################################
    '### CONSTRUCTORS
    '#######################################################################################################################

    ' Used for cloning.
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(valueSet As CircleDrillValueSet, operation As Integer)
        MyBase.New()
        m_valueSet = valueSet
        ' Each exercise loads its own metafile, which Clone copies and Dispose releases.
        CircleDrillImage = Utilities.GetMetaImageFromAssembly("circledrill.wmf")
    End Sub

#End Region

#Region " METHODS "

    '#######################################################################################################################
    '### METHODS
    '#######################################################################################################################

    Public Overrides Sub CreateStructure()
        ' Format the labels.
        m_TargetLabel.Alignment = StringAlignment.Center
        m_OperandLabel.Alignment = StringAlignment.Center
        ' Create and format inner labels.
        m_InnerLabels.Clear()
        ' Clearing first keeps a repeated call at ten labels instead of twenty.
        For i = 0 To 9
            Dim InnerLabel As New XLabel
            InnerLabel.Alignment = StringAlignment.Center
            m_InnerLabels.Add(InnerLabel)
        Next i
        ' Create and format outer labels.
        m_OuterLabels.Clear()
        For i = 0 To 9
            Dim OuterLabel As New XLabel
            OuterLabel.Alignment = StringAlignment.Center
            m_OuterLabels.Add(OuterLabel)
        Next i
    End Sub

    Public Sub RefreshStructureFormat(font As Font, color As Color, keyColor As Color, diameter As Integer)
        ' Sets all formatting elements of a CircleDrill exercises's structure.
        Me.Diameter = diameter
        Me.Font = font
        Me.Color = color
        '(op)
        Select Case m_valueSet.Operation
            Case OperationEnumeration.Addition
                m_OperandLabel.Text = SymbolAddition
            Case OperationEnumeration.Subtraction
                m_OperandLabel.Text = SymbolSubtraction
            Case OperationEnumeration.Multiplication
                m_OperandLabel.Text = SymbolMultiplication
            Case OperationEnumeration.Division
                m_OperandLabel.Text = MyMath.Utilities.GetHorizontalDivisionFormat()
        End Select
        m_OperandLabel.Font = font
        m_OperandLabel.Color = color
        m_OperandLabel.KeyColor = keyColor
        m_OperandLabel.CalculateDimensions()
        '(tar)
        m_TargetLabel.Text = m_valueSet.AcquireTarget()
        m_TargetLabel.Font = font
        m_TargetLabel.Color = color
        m_TargetLabel.KeyColor = keyColor
        m_TargetLabel.CalculateDimensions()
        '(inner labels)
        Dim index As Integer
        ' The index starts at zero, so inner label i shows AcquireValue(i) and outer label i shows
        ' AcquireSolution(i). SetInnerLocations gives both labels with index i the same angle, so
        ' each value sits directly inside its solution.
        For Each label As XLabel In m_InnerLabels
            label.Text = m_valueSet.AcquireValue(index)
            label.Font = font
            label.Color = color
            label.CalculateDimensions()
            index += 1
        Next label
        '(outer labels)
        index = 0
        For Each label As XLabel In m_OuterLabels
            label.Text = m_valueSet.AcquireSolution(index)
            label.Font = font
            ' Solutions take the key colour, which ApplyKeyColorChange can later replace without
            ' touching the other labels.
            label.Color = keyColor '!
            label.CalculateDimensions()
            index += 1
        Next label
    End Sub

    Public Overrides Sub CalculateDimensions()
        CalculateInnerWidthHorizontal()
        CalculateInnerHeightHorizontal()
    End Sub

    Private Sub CalculateInnerWidthHorizontal()
        ' The exercise occupies a Diameter-square area, and the outer width adds the numbering
        ' column to its left.
        Dim IW As Integer = Diameter
        Me.InnerWidth = IW
        Me.OuterWidth = IW + Me.ExerciseNumberingAreaWidth
    End Sub

    Private Sub CalculateInnerHeightHorizontal()
        Me.InnerHeight = Diameter
    End Sub

    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        Return 0
    End Function

    Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
        MyBase.SetLocationLeft(left, columnWidth)
        Dim X As Integer = left + Me.ExerciseNumberingAreaWidth
        ' Centres each label on the circle. For example, with left 10, numbering width 30,
        ' Diameter 200 and label width 21: X = 40, and Left = 40 + 100 - 10 = 130.
        m_TargetLabel.Left = X + Diameter \ 2 - m_TargetLabel.Width \ 2
        m_OperandLabel.Left = X + Diameter \ 2 - m_OperandLabel.Width \ 2
    End Sub

    Public Overrides Sub SetLocationTop(top As Integer)
        MyBase.SetLocationTop(top)
        Dim Y As Integer = top
        ' The Double products are converted to Integer on assignment. With Diameter 200, top 0 and
        ' label heights 20, this branch gives operand Top 82 and target Top 98, so the operand
        ' sits above the centre. The final branch gives target Top 84 and operand Top 100, placing
        ' the target above the centre.
        If m_valueSet.Operation = OperationEnumeration.Subtraction AndAlso m_valueSet.SubractionDirection = CircleDrillSubtraction.SubtractionDirectionEnumeration.SubtractTarget Then
            m_OperandLabel.Top = Y + Diameter \ 2 - m_OperandLabel.Height * 0.9
            m_TargetLabel.Top = Y + Diameter \ 2 - m_TargetLabel.Height * 0.1
        ElseIf m_valueSet.Operation = OperationEnumeration.Division Then
            m_OperandLabel.Top = Y + Diameter \ 2 - m_OperandLabel.Height * 0.9
            m_TargetLabel.Top = Y + Diameter \ 2 - m_TargetLabel.Height * 0.1
        Else
            m_TargetLabel.Top = Y + Diameter \ 2 - m_TargetLabel.Height * 0.8
            m_OperandLabel.Top = Y + Diameter \ 2
        End If
        ' Rings are placed last because SetInnerLocations reads the base Top just set and the
        ' label sizes measured in RefreshStructureFormat.
        SetInnerLocations()
    End Sub

    Private Sub SetInnerLocations()
        ' Circle centre: past the numbering column, half a diameter in from the left and top.
        Dim Left As Integer = MyBase.Left + Me.ExerciseNumberingAreaWidth + Diameter \ 2
        Dim Top As Integer = MyBase.Top + Diameter \ 2
        Dim Center As New Point(Left, Top)
        '(set location of "inner labels" and "outer labels")
        Dim radius As Double = Diameter * 0.23
        Dim degrees As Double = 18
        For i As Integer = 0 To 9
            ' Incrementing before use gives angles 54, 90, 126, … 378 (the same as 18), which are
            ' ten positions 36 degrees apart. Index 0 is upper right and index 1 is straight up.
            degrees = degrees + 36
            Dim m_LabelOutlinePoint As Point = GetPoint(degrees, radius, Center)
            ' Subtracting half the label size centres each label on its ring point.
            m_InnerLabels(i).Left = m_LabelOutlinePoint.X - (m_InnerLabels(i).Width \ 2)
            m_InnerLabels(i).Top = m_LabelOutlinePoint.Y - (m_InnerLabels(i).Height \ 2)
        Next i
        radius = Diameter * 0.4
        degrees = 18
        For i As Integer = 0 To 9
            degrees = degrees + 36
            Dim LabelOutlinePoint As Point = GetPoint(degrees, radius, Center)
            m_OuterLabels(i).Left = LabelOutlinePoint.X - (m_OuterLabels(i).Width \ 2)
            m_OuterLabels(i).Top = LabelOutlinePoint.Y - (m_OuterLabels(i).Height \ 2)
        Next i
    End Sub

    Private Shared Function GetPoint(Degrees As Double, Radius As Double, Center As Point) As Point
        ' Calculates the location of the specified point.
        Dim theta As Double
        theta = Degrees * (Math.PI / 180)
        Dim myPoint As New Point
        With myPoint
            .X = Center.X + Math.Round(Radius * Math.Cos(theta))
            ' Y is subtracted because screen Y grows downward. For example, at 90 degrees with
            ' radius 46, the point is 46 units straight above the centre.
            .Y = Center.Y - Math.Round(Radius * Math.Sin(theta))
        End With
        Return myPoint
    End Function

    ''' <summary>
    ''' Only the outer solution labels change; the KeyColor already given to the target and operand
    ''' labels stays as it was.
    ''' </summary>
    Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
        ' Changes the Color of the key (answers) in the labels.
        For Each label As XLabel In m_OuterLabels
            label.Color = keyColor
        Next label
    End Sub

    Public Overrides Function Edit() As Boolean
        Using myEditor As New CircleDrillEditor()
        myEditor.GroupBox1.Text = Me.ExerciseNumber.Text
        myEditor.TextBox1.Text = m_valueSet.Target
        ' The dialog's own closing check has already rejected non-numbers and values above 9999
        ' when the result is OK.
        Dim DialogResult As DialogResult = myEditor.ShowDialog()
        If DialogResult = Windows.Forms.DialogResult.OK Then
            If myEditor.TextBox1.Text <> String.Empty Then
                ' After the target changes, the solutions are recalculated. The labels show the
                ' new values only after RefreshStructureFormat runs again.
                m_valueSet.Target = CType(myEditor.TextBox1.Text.Trim, Decimal)
                m_valueSet.CalculateSolution()
                Return True
            End If
        End If
        End Using
        ' Returns False on Cancel or on empty text, leaving the value set unchanged.
        Return False
    End Function

    Public Overrides Function AcquireFormattedSolution() As String
        Return String.Empty
    End Function

#End Region

#Region " METHODS : DRAWING "

    Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Shifts every label by the same amount, so the layout from SetLocationLeft and
        ' SetLocationTop moves without being recalculated.
        m_TargetLabel.Left += leftAdjustment
        m_OperandLabel.Left += leftAdjustment
        For Each label As XLabel In m_InnerLabels
            label.Left += leftAdjustment
        Next label
        For Each label As XLabel In m_OuterLabels
            label.Left += leftAdjustment
        Next label
    End Sub

    Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
        MyBase.AdjustLocationTop(topAdjustment)
        m_TargetLabel.Top += topAdjustment
        m_OperandLabel.Top += topAdjustment
        For Each label As XLabel In m_InnerLabels
            label.Top += topAdjustment
        Next label
        For Each label As XLabel In m_OuterLabels
            label.Top += topAdjustment
        Next label
    End Sub

    Public Overrides Function Clone() As Object
        ' Create new copy of current exercise.
        Dim CloneX As CircleDrillExercise = CType(MemberwiseClone(), CircleDrillExercise)
        ' The members below are reference types, and must be created 
        ' so the duplicate Exercise does not point to those of the subject.
        CloneX.m_valueSet = CType(Me.m_valueSet.Clone, CircleDrillValueSet)
        CloneX.CircleDrillImage = CType(Me.CircleDrillImage.Clone, System.Drawing.Imaging.Metafile)
        CloneX.m_OperandLabel = CType(Me.m_OperandLabel.Clone, XLabel)
        CloneX.m_TargetLabel = CType(Me.m_TargetLabel.Clone, XLabel)
        CloneX.m_InnerLabels = CType(Me.m_InnerLabels.Clone, XLabelCollection)
        CloneX.m_OuterLabels = CType(Me.m_OuterLabels.Clone, XLabelCollection)
        '(clone the exercise number label)
        CloneX.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return CloneX
    End Function

    Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
        ' Used to Draw() and print this Exercise() object.
        '(draw the exercise number)
        Me.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If myStringFormat Is Nothing Then Throw New ArgumentNullException("stringFormat")
        '(draw the image in the correct width/size)
        Dim location As New RectangleF() With {
            .X = (Me.Left + Me.ExerciseNumberingAreaWidth) * zoom - offsetLeft,
            .Y = Me.Top * zoom - offsetTop,
            .Width = Diameter * zoom,
            .Height = Diameter * zoom}
        ' Errors from drawing the metafile are swallowed so that the labels still draw.
        Try
            graphics.DrawImage(CircleDrillImage, location)
        Catch ex As ExternalException
            ' Eat this error that may throw with Metafile Images.
        Catch ex As ArgumentException
            ' Eat this error that may throw with Metafile Images.
        End Try

        ' Labels are drawn after the image so they appear on top of it.
        m_TargetLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        m_OperandLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        For Each Label As XLabel In m_InnerLabels
            Label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        Next Label
        ' Outer labels hold the solutions, so they appear only on the answer key.
        If drawKey Then
            For Each Label As XLabel In m_OuterLabels
                Label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next Label
        End If
    End Sub

#End Region

#Region " METHODS : DISK I/O "

    Public Overrides Function WriteXml(writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
        Return Nothing
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposedValue makes repeated calls dispose the metafile only once. _circleDrillImage
            ' is the backing field of the CircleDrillImage auto-property, and the Finally block
            ' always lets the base class dispose its own resources.
            If Not disposedValue Then
                If disposing Then
                    _circleDrillImage.Dispose()
                End If
            End If
            disposedValue = True
        Finally
            ' Do not change this line.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region
End Class
End Namespace
