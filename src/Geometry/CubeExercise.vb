' Lays out and draws an exercise showing a stack of cubes, with an answer label and an answer line
' underneath, and holds the stack's design and the solution it yields. CubesExercise takes a
' CubesValueSet, which owns a CubeStackDesign, which in turn owns a collection of CubeLayerDesign
' layers. Callers run RefreshStructureFormat first, to build the stack and measure the label. Then
' CalculateDimensions sizes the exercise, and SetLocationLeft and SetLocationTop place it, or the
' Adjust methods shift it. Draw comes last. The value set, design and layers serialize to XML and
' clone deeply, so copied exercises do not share layer collections.
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.Items

Namespace Geometry
    ''' <summary>
    ''' An exercise made of three drawn parts, the cube stack, the answer label and the answer line,
    ''' all laid out below one another.
    ''' </summary>
    Public Class CubesExercise
        Inherits Exercise
        ''' <summary>
        ''' Holds the solution text plus unit, and is drawn only when the answer key is drawn.
        ''' </summary>
        Private m_labelAnswer As New XLabel
        ''' <summary>
        ''' The rule under the answer label; its Width is the pen thickness taken from the answer
        ''' line options and is also counted in the exercise height.
        ''' </summary>
        Private m_lineAnswer As New XLine
        ''' <summary>
        ''' Rebuilt from the value set's StackDesign in each RefreshStructureFormat call, so its
        ''' size depends on the cube size passed there.
        ''' </summary>
        Private m_stack As New CubeStack
        Private m_valueSet As New CubesValueSet

        ''' <summary>
        ''' The passed value set replaces the default instance, so the exercise reads its design and
        ''' solution from the caller's object.
        ''' </summary>
        Sub New(valueSet As CubesValueSet)
            MyBase.New
            m_valueSet = valueSet
        End Sub

        Overrides Sub CreateStructure()
            ' (re)define Structure of Task
            m_labelAnswer.Alignment = StringAlignment.Near
        End Sub

        ''' <summary>
        ''' Must run before CalculateDimensions, because the inner width and height read the built
        ''' stack's size and the measured label. For example, with a Solution of "14" and a
        ''' unitLabel of "cubes", the label text becomes "14 cubes".
        ''' </summary>
        Sub RefreshStructureFormat(myFont As Font, color As Color, keyColor As Color, cubeSize As Integer, unitLabel As String)
            m_stack.Build(m_valueSet.StackDesign, cubeSize)
            ' set unit and label for background
            m_labelAnswer.Text = m_valueSet.Solution + " " + unitLabel
            ' A new Font is built from the passed font's name, size and style, so the label holds
            ' its own font object rather than the caller's.
            m_labelAnswer.Font = New Font(myFont.Name, myFont.Size, myFont.Style)
            m_labelAnswer.Color = keyColor
            ' The label is measured here so that its Width and Height are ready for
            ' CalculateInnerWidth and for SetLocationTop.
            m_labelAnswer.CalculateDimensions()
            ' The answer line takes the normal color, while the label takes the key color.
            m_lineAnswer.Color = color
        End Sub

        Public Overrides Sub CalculateDimensions()
            CalculateInnerWidth()
            CalculateInnerHeight()
        End Sub

        ''' <summary>
        ''' The content width is the wider of the stack and the label. For example, a stack 120 wide
        ''' and a label 80 wide give an InnerWidth of 120, and an OuterWidth of 120 plus the
        ''' numbering area.
        ''' </summary>
        Private Sub CalculateInnerWidth()
            Dim myMaxWidth As Integer
            If m_stack.Width > m_labelAnswer.Width Then
                myMaxWidth = m_stack.Width
            Else
                myMaxWidth = m_labelAnswer.Width
            End If

            InnerWidth = myMaxWidth
            OuterWidth = myMaxWidth + ExerciseNumberingAreaWidth
        End Sub

        Private Sub CalculateInnerHeight()
            ' The height is the stack, a fixed gap of 2, the label, and the answer line's
            ' thickness. The gap must match the 2 used in SetLocationTop, or the layout and the
            ' measured size disagree.
            InnerHeight = m_stack.Height + 2 + m_labelAnswer.Height + m_lineAnswer.Width
        End Sub

        Public Overrides Function AcquireAnswerLabelWidth() As Integer
            Return m_labelAnswer.Width
        End Function

        ''' <summary>
        ''' The stack and the label are indented past the numbering area, while the line runs to the
        ''' column's right edge. For example, left 100, numbering width 30 and columnWidth 200 put
        ''' the stack and the label at 130, and the line from 130 to 300.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            Dim myIndent As Integer = left + ExerciseNumberingAreaWidth
            m_stack.SetLocationLeft(myIndent)
            m_labelAnswer.Left = left + ExerciseNumberingAreaWidth
            m_lineAnswer.X1 = left + ExerciseNumberingAreaWidth
            m_lineAnswer.X2 = left + columnWidth
        End Sub

        ''' <summary>
        ''' The stack sits at top, the label 2 below the stack, and the line is drawn horizontally
        ''' along the label's bottom edge.
        ''' </summary>
        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)
            m_stack.SetLocationTop(top)
            m_labelAnswer.Top = top + m_stack.Height + 2
            m_lineAnswer.Y1 = m_labelAnswer.Top + m_labelAnswer.Height
            m_lineAnswer.Y2 = m_labelAnswer.Top + m_labelAnswer.Height
        End Sub

        ''' <summary>
        ''' Only the answer label uses the key color, so it is the only part recolored.
        ''' </summary>
        Public Overrides Sub ApplyKeyColorChange(keyColor As Color)
            m_labelAnswer.Color = keyColor
        End Sub

        ''' <summary>
        ''' No editor exists for this exercise type: the user is told so, and False reports that
        ''' nothing changed.
        ''' </summary>
        Public Overrides Function Edit() As Boolean
            Utilities.ShowNoEditorMessage()
            Return False
        End Function

        Public Overrides Function AcquireFormattedSolution() As String

            Return m_valueSet.Solution
        End Function

        Public Overrides Sub SetAnswerLineOptions(answerLineOptions As Properties.Common.AnswerLineProperties)
            m_lineAnswer.Visible = answerLineOptions.MyAnswerLineVisibility
            m_lineAnswer.Color = answerLineOptions.MyAnswerLineColor
            m_lineAnswer.DashStyle = answerLineOptions.MyAnswerLineDashStyle
            m_lineAnswer.Width = answerLineOptions.MyAnswerLineWidth
        End Sub

        ''' <summary>
        ''' Each part is shifted by the same amount as the base, so their relative layout from
        ''' SetLocationLeft is kept.
        ''' </summary>
        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            MyBase.AdjustLocationLeft(leftAdjustment)
            m_stack.AdjustLocationLeft(leftAdjustment)
            m_labelAnswer.Left += leftAdjustment
            m_lineAnswer.X1 += leftAdjustment
            m_lineAnswer.X2 += leftAdjustment
        End Sub

        ''' <summary>
        ''' Vertical counterpart of AdjustLocationLeft: the stack, label and both line ends move
        ''' together with the base.
        ''' </summary>
        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            m_stack.AdjustLocationTop(topAdjustment)
            m_labelAnswer.Top += topAdjustment
            m_lineAnswer.Y1 += topAdjustment
            m_lineAnswer.Y2 += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies references only, so each reference-type part is cloned
            ' separately. Without this, the copy and the original would share and move the same
            ' stack, label, line and number.
            Dim myCopy As CubesExercise = DirectCast(MemberwiseClone(), CubesExercise)
            myCopy.m_valueSet = DirectCast(m_valueSet.Clone(), CubesValueSet)
            myCopy.m_stack = DirectCast(m_stack.Clone(), CubeStack)
            myCopy.m_labelAnswer = DirectCast(m_labelAnswer.Clone(), XLabel)
            myCopy.m_lineAnswer = DirectCast(m_lineAnswer.Clone(), XLine)
            myCopy.ExerciseNumber = DirectCast(ExerciseNumber.Clone(), XLabel)
            Return myCopy
        End Function

        ''' <summary>
        ''' The exercise number and the stack are always drawn. The solution label appears only in
        ''' key mode, and the line only when it is both visible and active.
        ''' </summary>
        Public Overrides Sub Draw(graphics As Graphics, offsetLeft As Integer, offsetTop As Integer, zoom As Single, myStringFormat As StringFormat, drawKey As Boolean, toPrinter As Boolean)
            ExerciseNumber.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            m_stack.Draw(graphics, zoom, offsetLeft, offsetTop, myStringFormat)
            If drawKey Then
                m_labelAnswer.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            End If
            If m_lineAnswer.Visible = True And m_lineAnswer.Active = True Then
                m_lineAnswer.Draw(graphics, offsetLeft, offsetTop, zoom)
            End If
        End Sub

        Public Overrides Function WriteXml(writer As Xml.XmlTextWriter) As Xml.XmlTextWriter
            Return Nothing
        End Function

#Region "IDisposable Support"
        ''' <summary>
        ''' Set once Dispose has run, so that the owned parts are disposed no more than once.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ''' <summary>
        ''' Disposes the stack, label and line only on an explicit dispose (disposing True), and
        ''' skips any part that is Nothing.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not m_stack Is Nothing Then
                        m_stack.Dispose()
                    End If
                    If Not m_labelAnswer Is Nothing Then
                        m_labelAnswer.Dispose()
                    End If
                    If Not m_lineAnswer Is Nothing Then
                        m_lineAnswer.Dispose()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

#End Region

    End Class
    ''' <summary>
    ''' Describes a cube stack as a list of layers plus overall width, depth and height in cubes;
    ''' the Browsable properties are the ones shown in property grids.
    ''' </summary>
    Public Class CubeStackDesign
        Implements ICloneable
        Private _layers As New TCollection(Of CubeLayerDesign)
        Private _heightInCubes As Integer
        Private _depthInCubes As Integer
        Private _widthInCubes As Integer

        Public Property Layers As TCollection(Of CubeLayerDesign)
            Get
                Return _layers
            End Get
            Set(value As TCollection(Of CubeLayerDesign))
                _layers = value
            End Set
        End Property

        <Browsable(True)>
        Public Property HeightInCubes As Integer
            Get
                Return _heightInCubes
            End Get
            Set(value As Integer)
                _heightInCubes = value
            End Set
        End Property

        <Browsable(True)>
        Public Property DepthInCubes As Integer
            Get
                Return _depthInCubes
            End Get
            Set(value As Integer)
                _depthInCubes = value
            End Set
        End Property

        <Browsable(True)>
        Public Property WidthInCubes As Integer
            Get
                Return _widthInCubes
            End Get
            Set(value As Integer)
                _widthInCubes = value
            End Set
        End Property

        ''' <summary>
        ''' Fills the Browsable properties from the current node, then the layer collection from its
        ''' "Layers" element, creating items by the type name given. A Nothing iterator leaves the
        ''' design unchanged.
        ''' </summary>
        Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator)
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me)
                Layers.ReadXml(myIterator, "Layers", "Geometry.CubeLayerDesign")
            End If
        End Sub

        ''' <summary>
        ''' Writes a CubeStackDesign element holding the properties followed by the Layers
        ''' collection, which is the shape ReadXml expects.
        ''' </summary>
        Friend Function WriteXml(myWriter As Xml.XmlTextWriter) As Xml.XmlTextWriter
            myWriter.WriteStartElement("CubeStackDesign")
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, String.Empty)
            myWriter = Layers.WriteXml(myWriter, "Layers")
            myWriter.WriteEndElement()

            Return myWriter
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The layer list is cloned so that the copy's layers can change without touching the
            ' original.
            Dim myCopy As CubeStackDesign = DirectCast(MemberwiseClone(), CubeStackDesign)
            myCopy.Layers = DirectCast(Layers.Clone(), TCollection(Of CubeLayerDesign))
            Return myCopy
        End Function

    End Class
    ''' <summary>
    ''' One horizontal layer of the stack: its footprint in cubes, an indent, an optional
    ''' rectangular cut-out, and two collections of top lines.
    ''' </summary>
    Public Class CubeLayerDesign
        Implements IWriteRead, ICloneable

        Private _topDepthLines As New TCollection(Of TopCubeLine)
        Private _topWidthLines As New TCollection(Of TopCubeLine)
        Private _widthInCubes As Integer
        Private _depthInCubes As Integer
        Private _isTopLayer As Boolean
        Private _leftIndentInCubes As Integer
        ''' <summary>
        ''' Starts True, so a new layer reports a cut-out until this is cleared or read from XML.
        ''' </summary>
        Private _hasCutOut As Boolean = True
        Private _cutOutWidthInCubes As Integer
        Private _cutOutDepthInCubes As Integer


        Public Property TopDepthLines As TCollection(Of TopCubeLine)
            Get
                Return _topDepthLines
            End Get
            Set(value As TCollection(Of TopCubeLine))
                _topDepthLines = value
            End Set
        End Property

        Public Property TopWidthLines As TCollection(Of TopCubeLine)
            Get
                Return _topWidthLines
            End Get
            Set(value As TCollection(Of TopCubeLine))
                _topWidthLines = value
            End Set
        End Property

        <Browsable(True)>
        Public Property WidthInCubes As Integer
            Get
                Return _widthInCubes
            End Get
            Set(value As Integer)
                _widthInCubes = value
            End Set
        End Property

        <Browsable(True)>
        Public Property DepthInCubes As Integer
            Get
                Return _depthInCubes
            End Get
            Set(value As Integer)
                _depthInCubes = value
            End Set
        End Property

        <Browsable(True)>
        Public Property IsTopLayer As Boolean
            Get
                Return _isTopLayer
            End Get
            Set(value As Boolean)
                _isTopLayer = value
            End Set
        End Property
        <Browsable(True)>
        Public Property LeftIndentInCubes As Integer
            Get
                Return _leftIndentInCubes
            End Get
            Set(value As Integer)
                _leftIndentInCubes = value
            End Set
        End Property

        <Browsable(True)>
        Public Property HasCutOut As Boolean
            Get
                Return _hasCutOut
            End Get
            Set(value As Boolean)
                _hasCutOut = value
            End Set
        End Property

        <Browsable(True)>
        Public Property CutOutWidthInCubes As Integer
            Get
                Return _cutOutWidthInCubes
            End Get
            Set(value As Integer)
                _cutOutWidthInCubes = value
            End Set
        End Property

        <Browsable(True)>
        Public Property CutOutDepthInCubes As Integer
            Get
                Return _cutOutDepthInCubes
            End Get
            Set(value As Integer)
                _cutOutDepthInCubes = value
            End Set
        End Property


        ''' <summary>
        ''' Reads the scalar properties, then the two TopCubeLine collections, each from its own
        ''' named element.
        ''' </summary>
        Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
            If Not myIterator Is Nothing Then
                XmlUtilities.ReadProperties(myIterator, Me)
                TopDepthLines.ReadXml(myIterator, "TopDepthLines", "Geometry.TopCubeLine")
                TopWidthLines.ReadXml(myIterator, "TopWidthLines", "Geometry.TopCubeLine")
            End If
        End Sub

        Friend Overloads Function WriteXml(myWriter As Xml.XmlTextWriter) As Xml.XmlTextWriter Implements IWriteRead.WriteXml
            myWriter.WriteStartElement("CubeLayerDesign")
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, String.Empty)
            myWriter = TopWidthLines.WriteXml(myWriter, "TopWidthLines")
            myWriter = TopDepthLines.WriteXml(myWriter, "TopDepthLines")
            myWriter.WriteEndElement()

            Return myWriter
        End Function

        Public Function Clone() As Object Implements ICloneable.Clone
            ' Both line collections are cloned, so the copy owns separate lists.
            Dim myCopy As CubeLayerDesign = DirectCast(MemberwiseClone(), CubeLayerDesign)
            myCopy.TopDepthLines = DirectCast(TopDepthLines.Clone(), TCollection(Of TopCubeLine))
            myCopy.TopWidthLines = DirectCast(TopWidthLines.Clone(), TCollection(Of TopCubeLine))
            Return myCopy
        End Function
    End Class
    ''' <summary>
    ''' Pairs a stack design with its solution text. The solution is either read from XML or
    ''' produced by CalculateSolution.
    ''' </summary>
    Public Class CubesValueSet
        Implements ICloneable

        Private _stackDesign As New CubeStackDesign
        Private _solution As String

        Public Property StackDesign As CubeStackDesign
            Get
                Return _stackDesign
            End Get
            Set(value As CubeStackDesign)
                _stackDesign = value
            End Set
        End Property

        <Browsable(True)>
        Public Property Solution As String
            Get
                Return _solution
            End Get
            Set(value As String)
                _solution = value
            End Set
        End Property

        ''' <summary>
        ''' Counts cubes as each layer's width × depth minus its cut-out width × cut-out depth;
        ''' HasCutOut is not consulted, and zero cut-out sizes subtract nothing. For example, a 3×4
        ''' layer with a 1×2 cut-out (10) plus a 2×2 layer (4) gives 14, which is stored as the
        ''' string "14".
        ''' </summary>
        Public Sub CalculateSolution()
            Dim myTotal As Integer
            For Each mylayer As CubeLayerDesign In StackDesign.Layers
                Dim myLayerTotal = (mylayer.WidthInCubes * mylayer.DepthInCubes) - (mylayer.CutOutWidthInCubes * mylayer.CutOutDepthInCubes)
                myTotal += myLayerTotal
            Next
            Solution = myTotal
        End Sub

        ''' <summary>
        ''' Writes the Browsable properties under the "General" category, then the nested stack
        ''' design inside a ValueSet element.
        ''' </summary>
        Public Function WriteXml(myWriter As Xml.XmlTextWriter) As Xml.XmlTextWriter
            myWriter.WriteStartElement("ValueSet")
            myWriter = XmlUtilities.WriteProperties(myWriter, Me, "General")
            myWriter = StackDesign.WriteXml(myWriter)
            myWriter.WriteEndElement()
            Return myWriter
        End Function

        Public Sub ReadXml(myIterator As Xml.XPath.XPathNodeIterator)
            If Not myIterator Is Nothing Then
                ' Reads the "General" properties, then moves the iterator forward two nodes before
                ' handing it to the stack design. This order mirrors the layout that WriteXml
                ' produces.
                XmlUtilities.ReadProperties(myIterator, Me, "General")
                myIterator.MoveNext()
                myIterator.MoveNext()
                StackDesign.ReadXml(myIterator)
            End If
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' The stack design is cloned, so copies do not share layers with the original.
            Dim myCopy As CubesValueSet = DirectCast(MemberwiseClone(), CubesValueSet)
            myCopy.StackDesign = DirectCast(StackDesign.Clone(), CubeStackDesign)
            Return myCopy
        End Function
    End Class
End Namespace
