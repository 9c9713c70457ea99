' Represents one exercise of a ratio conversion set: the value set it was created from and a
' RatioConversionsTable built from that set's rows. CreateStructure fills the table,
' RefreshStructureFormat styles it, and CalculateDimensions then reads its size. The placement
' overrides pass every move on to the table, shifted right by the numbering area so the exercise
' number sits to its left.
Imports System.Drawing
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Xml.XPath
Imports System.Xml

Namespace RatioPercent

    Public Class RatioConversionsExercise
        Inherits Exercise

#Region "Constructor and Destructor"

        Public Sub New(valueSet As RatioConversionsValueSet)
            _valueSet = valueSet
        End Sub

#End Region
#Region "Members"

        ''' <summary>
        ''' Owned by this exercise; Clone gives the copy its own table.
        ''' </summary>
        Private _table As New RatioConversionsTable

        ''' <summary>
        ''' The constructor replaces this with the caller's instance rather than a copy, so rows
        ''' updated through RatioConversions.ValueSets are the ones this exercise holds.
        ''' </summary>
        Private _valueSet As New RatioConversionsValueSet

#End Region
#Region "Public Overridable Methods"

        Public Overrides Sub CreateStructure()
            ' Builds the table at 5 by one more than the number of ratio rows, then places the
            ' rows in it. Must run again whenever the row count changes.
            _table.Build(5, _valueSet.RatioValues.Count + 1)
            _table.ApplyItems(_valueSet.RatioValues)
        End Sub

        Public Sub RefreshStructureFormat(font As Font,
                                          color As Color,
                                          keyColor As Color,
                                          tableWidth As Integer)
            ' With no font given, falls back to GetFullStyleSansSerifFont(12) so the table can
            ' still be formatted.
            If font Is Nothing Then
                font = FontUtilities.GetFullStyleSansSerifFont(12)
            End If

            _table.Refresh(font,
                           color,
                           keyColor,
                           tableWidth)
        End Sub

        ''' <summary>
        ''' Meaningful only after RefreshStructureFormat has formatted the table. The outer width
        ''' adds the numbering area that SetLocationLeft leaves to the left of the table.
        ''' </summary>
        Public Overrides Sub CalculateDimensions()
            InnerHeight = _table.Height
            InnerWidth = _table.Width
            OuterWidth = _table.Width + ExerciseNumberingAreaWidth
        End Sub

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            _table.SetLocationLeft(left + ExerciseNumberingAreaWidth)
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            ' Reads Me.Top after the base call so the table lines up with the position the base
            ' class has just set.
            _table.SetLocationTop(Me.Top)
        End Sub

        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            _table.RefreshKeyColor(keyColor)
        End Sub

        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        ''' <summary>
        ''' Both adjust methods move the table by the same amount as the exercise, keeping the
        ''' offset set by SetLocationLeft.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            _table.AdjustLocationLeft(leftAdjustment)
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            _table.AdjustLocationTop(topAdjustment)
        End Sub

#End Region
#Region "Cloning"

        ''' <summary>
        ''' MemberwiseClone would share the value set, table and number label with the original, so
        ''' each is replaced with its own clone.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim copy As RatioConversionsExercise = DirectCast(MyBase.MemberwiseClone, RatioConversionsExercise)
            copy._valueSet = CType(_valueSet.Clone, RatioConversionsValueSet)
            copy._table = CType(_table.Clone, RatioConversionsTable)
            copy.ExerciseNumber = CType(ExerciseNumber.Clone, XLabel)
            Return copy
        End Function
#End Region
#Region "Draw"

        ''' <summary>
        ''' Draws the number and then the table with the same offsets, zoom and key flag.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics,
                                  offsetLeft As Integer,
                                  offsetTop As Integer,
                                  zoom As Single,
                                  myStringFormat As StringFormat,
                                  drawKey As Boolean,
                                  toPrinter As Boolean)
            ExerciseNumber.Draw(graphics,
                                offsetLeft,
                                offsetTop,
                                zoom,
                                myStringFormat,
                                drawKey,
                                toPrinter)
            _table.Draw(graphics,
                        offsetLeft,
                        offsetTop,
                        zoom,
                        myStringFormat,
                        drawKey,
                        toPrinter)
        End Sub


#End Region
#Region "IO"

        Public Overrides Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function
#End Region

    End Class


End Namespace
