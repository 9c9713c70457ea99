' Wraps an XLabel so a piece of text can be placed as a layout item, sizing the item from the
' label's measured width and height. Each positioning call updates both the item's Left/Top and
' the label's, keeping the two equal. Drawing is handed entirely to the label, and Clone gives the
' copy a label of its own.
Imports ZallaLor.MathResourceStudio6.Components

Namespace Items
    Public Class TextItem
        Inherits Item

#Region "Properties"

        Private _textLabel As New XLabel
        Public Property TextLabel() As XLabel
            Get
                Return _textLabel
            End Get
            Set(ByVal value As XLabel)
                _textLabel = value
            End Set
        End Property

#End Region

#Region "Constructors"

        Public Sub New(ByVal text As String, ByVal font As Font, ByVal color As Color)
            ItemType = Enumerations.ItemTypeEnumeration.Text
            ' Text, font and colour are set first because the width and height are read from the
            ' label only after it has all three.
            TextLabel.Text = text
            TextLabel.Font = font
            TextLabel.Color = color
            Width = TextLabel.CalculateWidth
            Height = TextLabel.CalculateHeight
        End Sub

#End Region

#Region "Methods"

        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
            ' The label carries its own coordinates, so they are set alongside the item's to keep
            ' the pair equal.
            TextLabel.Left = Me.Left
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Me.Left += leftAdjustment
            TextLabel.Left += leftAdjustment
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
            TextLabel.Top = Me.Top
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Me.Top += topAdjustment
            TextLabel.Top += topAdjustment
        End Sub

        Public Overrides Function Clone() As Object
            ' A plain MemberwiseClone would leave both items pointing at one XLabel. The label is
            ' therefore cloned and swapped in so the copy can be moved or changed on its own.
            Dim newTextItem As TextItem = DirectCast(MemberwiseClone(), TextItem)
            Dim newLabel As XLabel = DirectCast(TextLabel.Clone(), XLabel)
            newTextItem.TextLabel = newLabel
            Return newTextItem
        End Function

        Public Overrides Sub Draw(ByVal graphics As System.Drawing.Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As System.Drawing.StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)
            ' There is no null check here; graphics, zoom, offsets and the format go straight to
            ' the label.
            TextLabel.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
        End Sub

        Public Overrides Function Edit() As Boolean
            Return False
        End Function

        Public Overrides Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter
            Return writer
        End Function

#End Region
    End Class
End Namespace
