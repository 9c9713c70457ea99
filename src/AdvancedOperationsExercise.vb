' Holds the shared parts of an exercise built from a NumberGroup: a keyed collection of labels and
' a keyed collection of lines, which subclasses fill and style through RefreshStructureFormat.
' Layout moves first let the base class move its own parts, then shift every label and both ends
' of every line by the same amount. Draw renders the exercise number, then the labels, then the
' visible lines. The solution getters and WriteXml read the NumberGroup, so it must be set through
' the constructor or AddNumberGroup before they run, and Clone copies all of these parts into an
' instance the caller supplies.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyTypes
Imports ZallaLor.MathResourceStudio6.Properties
Imports ZallaLor.MathResourceStudio6.Properties.Common

Public MustInherit Class AdvancedOperationsExercise
    Inherits Exercise

#Region " Member Variables "
    ''' <summary>
    ''' Stays Nothing after the parameterless constructor until AddNumberGroup is called;
    ''' AcquireFormattedSolution, AcquireDecimalSolution, WriteXml and Clone all dereference it.
    ''' </summary>
    Private _numberGroup As NumberGroup
    Private _lines As XLineCollection = New XLineCollection
    Private _labels As XLabelCollection = New XLabelCollection
#End Region

#Region " Element creation rountines "
    ''' <summary>
    ''' Implemented by subclasses to style their labels and lines with the given font and colours.
    ''' </summary>
    Public MustOverride Sub RefreshStructureFormat(ByVal font As System.Drawing.Font, ByVal color As System.Drawing.Color, ByVal keyColor As System.Drawing.Color)

#End Region

#Region " Destructor "

#End Region

#Region " I Properties "

    Public ReadOnly Property NumberGroup() As NumberGroup
        Get
            Return _numberGroup
        End Get
    End Property


    Public ReadOnly Property Lines() As XLineCollection
        Get
            Return _lines
        End Get
    End Property

    Public ReadOnly Property Labels() As XLabelCollection
        Get
            Return _labels
        End Get
    End Property

#End Region

#Region " Constructors "
    Protected Sub New()
        MyBase.New()
    End Sub

    Protected Sub New(ByVal numberGroup As NumberGroup)
        MyBase.New()
        _numberGroup = numberGroup
    End Sub
#End Region

#Region " Methods - Add NumberGroup"
    Public Sub AddNumberGroup(ByVal numberGroup As NumberGroup)
        _numberGroup = numberGroup
    End Sub
#End Region

#Region " I Methods "
    Public Overrides Function AcquireAnswerLabelWidth() As Integer
        ' Needs a label keyed "answer" in Labels; QuickFacts compares this width across its
        ' exercises to size every answer line.
        Return _labels("answer").Width
    End Function

    Public Overrides Sub SetAnswerLineOptions(ByVal answerLineOptions As AnswerLineProperties)
        Try
            ' The line keyed "answerLine" takes its visibility, colour, dash style and width from
            ' the options. A NullReferenceException from any of these steps, for example when
            ' answerLineOptions is Nothing, is caught, and the method returns without raising it.
            If _lines.Contains(_lines("answerLine")) Then
                _lines("answerLine").Visible = answerLineOptions.MyAnswerLineVisibility
                _lines("answerLine").Color = answerLineOptions.MyAnswerLineColor
                _lines("answerLine").DashStyle = answerLineOptions.MyAnswerLineDashStyle
                _lines("answerLine").Width = answerLineOptions.MyAnswerLineWidth

            End If
        Catch e As NullReferenceException
        End Try
    End Sub


    Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
        MyBase.AdjustLocationLeft(leftAdjustment)
        ' Labels move by their Left. Lines need both X1 and X2 shifted so they keep their length:
        ' a line from 10 to 60 shifted by 5 runs from 15 to 65.
        For Each lbl As XLabel In _labels
            lbl.Left = lbl.Left + leftAdjustment
        Next
        For Each l As XLine In _lines
            l.X1 = l.X1 + leftAdjustment
            l.X2 = l.X2 + leftAdjustment
        Next
    End Sub

    Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
        ' Works like AdjustLocationLeft on the vertical axis, moving Y1 and Y2 together.
        MyBase.AdjustLocationTop(topAdjustment)
        For Each lbl As XLabel In _labels
            lbl.Top = lbl.Top + topAdjustment
        Next
        For Each l As XLine In _lines
            l.Y1 = l.Y1 + topAdjustment
            l.Y2 = l.Y2 + topAdjustment
        Next
    End Sub

    Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
        ' Only the exercise number comes from the base class; the labels and lines are drawn here.
        MyBase.ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)

        For Each lbl As XLabel In _labels
            ' The answer label is drawn only when drawKey is set, so output without the key omits
            ' the answer text while every other label still appears.
            If lbl.Key = "answer" Then
                If drawKey Then
                    lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
                End If
            Else
                lbl.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
        Next lbl
        For Each l As XLine In _lines
            If l.Visible Then l.Draw(graphics, offsetLeft, offsetTop, zoom)
        Next l
    End Sub

    Public Overrides Function AcquireFormattedSolution() As String
        Return Me.NumberGroup.Solution.FormattedValue
    End Function

    Public Overrides Function AcquireDecimalSolution() As Decimal
        Return Me.NumberGroup.Solution.DecimalValue
    End Function

    Public Overrides Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("exercise")
            ' Writes one number element per number in the group, and each element repeats the
            ' group's operation. A Nothing writer is returned unchanged without writing anything.
            For i As Integer = 0 To Me.NumberGroup.Numbers.Count - 1
                writer.WriteStartElement("number")
                ' Invariant culture keeps the decimal separator independent of the machine's
                ' locale.
                writer.WriteAttributeString("value", Me.NumberGroup.Numbers(i).GeneratedValue.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("decimalPlaces", Me.NumberGroup.Numbers(i).DecimalPlaces.ToString(Globalization.CultureInfo.InvariantCulture))
                writer.WriteAttributeString("operation", Me.NumberGroup.Operation)
                writer.WriteEndElement()
            Next
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    Public Overloads Function Clone(ByVal clonedExercise As AdvancedOperationsExercise) As AdvancedOperationsExercise
        If clonedExercise Is Nothing Then Throw New ArgumentNullException("clonedExercise")
        ' The caller passes in the new instance, so a subclass can create its own type and let
        ' this method copy the shared parts. Each collection and the NumberGroup is replaced by
        ' its own Clone result rather than a shared reference.
        clonedExercise._labels = CType(Me._labels.Clone, XLabelCollection)
        clonedExercise._lines = CType(Me._lines.Clone, XLineCollection)
        clonedExercise._numberGroup = CType(Me.NumberGroup.Clone, NumberGroup)
        clonedExercise.ExerciseNumber = CType(Me.ExerciseNumber.Clone, XLabel)
        Return clonedExercise
    End Function
#End Region

End Class
