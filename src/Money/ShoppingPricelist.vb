' Shows a boxed price list in which each shopping item becomes one text label of the form "name =
' price", laid out in one or two columns. CreateStructure builds the labels from the items.
' RefreshStructureFormat applies font and color, measures each label and decides how many labels
' go in the left column. CalculateDimensions and the SetLocation methods read that split and the
' measured label heights, so they must run after those two steps. Draw outlines the box and then
' draws each label.
Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.Components
Imports ZallaLor.MathResourceStudio6.Items
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace Money

    Public Class ShoppingPricelist : Inherits ReferenceList

        ''' <summary>
        ''' Labels are keyed by their running index, and list order decides the column: indexes
        ''' below m_columnSplit go in the left column, the rest in the right.
        ''' </summary>
        Private m_labels As XLabelCollection = New XLabelCollection
        Private m_shoppingItems As New TCollection(Of ShoppingItem)
        ''' <summary>
        ''' Number of labels in the left column. It stays zero until RefreshStructureFormat runs, so
        ''' a height calculated earlier covers only the padding.
        ''' </summary>
        Private m_columnSplit As Integer
        ''' <summary>
        ''' Inner margin added above the first label, below the last one and left of the left
        ''' column.
        ''' </summary>
        Private m_padding As Integer = 6

        Public Sub New(shoppingItems As TCollection(Of ShoppingItem))
            m_shoppingItems = shoppingItems
        End Sub

        '**********************
        ' Create contents
        '**********************

        Public Overrides Sub CreateStructure()
            ' Cleared first so that calling this again rebuilds the labels instead of adding
            ' duplicates.
            Me.m_labels.Clear()

            Dim count As Integer
            For Each item As ShoppingItem In Me.m_shoppingItems

                Dim xl As New XLabel
                xl.Alignment = StringAlignment.Near
                xl.Text = item.Singular + " = " + MyMath.Utilities.NumberToSystemCurrencyFormat(item.UnitPrice)
                ' The key is the running index as text, for example "0", "1", "2", so every key is
                ' unique.
                Me.m_labels.Add(xl, CStr(count))
                count += 1
            Next
        End Sub

        Public Sub RefreshStructureFormat(font As Font, color As Color, width As Integer)
            ' With no font given, a 12-point sans serif font is used.
            If font Is Nothing Then font = FontUtilities.GetFullStyleSansSerifFont(12)
            Me.Color = color
            Dim maxLabelWidth As Integer
            For Each xl As XLabel In Me.m_labels
                xl.Font = font
                xl.CalculateDimensions()
                If xl.Width > maxLabelWidth Then maxLabelWidth = xl.Width
                xl.Color = color
            Next

            ' If two of the widest labels cannot fit side by side, every label goes in one column.
            ' For example, a widest label of 120 with a width of 200 gives 240 > 200, so the split
            ' equals the count.
            If ((maxLabelWidth * 2) > width) Then
                Me.m_columnSplit = Me.m_labels.Count
            Else
                ' Otherwise the left column takes the extra label when the count is odd: 5 labels
                ' split 3 and 2, and 4 labels split 2 and 2.
                If MyMath.Utilities.IsEven(Me.m_labels.Count) Then
                    Me.m_columnSplit = Me.m_labels.Count \ 2
                Else
                    Me.m_columnSplit = (Me.m_labels.Count \ 2) + 1
                End If

            End If
        End Sub

        Public Shadows Sub CalculateDimensions()
            ' Only the left column is summed because it never holds fewer labels than the right
            ' column.
            Dim height As Integer 'set label locations before calcing
            For i As Integer = 0 To Me.m_columnSplit - 1
                height += Me.m_labels(i).Height
            Next
            ' Padding is added once above and once below.
            height += Me.m_padding * 2

            Me.Height = height
        End Sub


        '*********************
        ' Set location
        '*********************

        Public Overrides Sub SetLocationLeft(left As Integer, columnWidth As Integer)
            MyBase.SetLocationLeft(left, columnWidth)
            ' Left-column labels start at the padded left edge. Right-column labels start at the
            ' midpoint, so left 100 with columnWidth 400 places them at 300.
            For i As Integer = 0 To Me.m_columnSplit - 1
                Me.m_labels(i).Left = left + Me.m_padding 'align text in columns to left edge with padding
            Next
            For i As Integer = Me.m_columnSplit To Me.m_labels.Count - 1
                Me.m_labels(i).Left = left + columnWidth \ 2
            Next
        End Sub

        Public Overrides Sub SetLocationTop(top As Integer)
            MyBase.SetLocationTop(top)

            ' Each column restarts at the padded top and stacks its labels downward by their
            ' heights.
            Dim height As Integer = top + Me.m_padding
            For i As Integer = 0 To Me.m_columnSplit - 1
                Me.m_labels(i).Top = height
                height += Me.m_labels(i).Height
            Next

            height = top + Me.m_padding
            For i As Integer = Me.m_columnSplit To Me.m_labels.Count - 1
                Me.m_labels(i).Top = height
                height += Me.m_labels(i).Height
            Next
        End Sub


        '*********************
        ' Edit
        '*********************

        Public Overrides Function Edit() As Boolean
            ' Returns False because nothing was edited.
            Utilities.ShowNoEditorMessage()
            Return False
        End Function


        '*********************
        ' Font & Color
        '*********************

        Public Overrides Sub ApplyFontColorChange(newColor As Color)
            For Each label As XLabel In Me.m_labels
                label.Color = newColor
            Next
        End Sub


        '*************************
        ' helpers
        '*************************

        Public Overrides Sub AdjustLocationLeft(leftAdjustment As Integer)
            ' The box and every label move by the same amount, so they stay aligned without new
            ' layout calculations.
            MyBase.AdjustLocationLeft(leftAdjustment)
            For Each label As XLabel In Me.m_labels
                label.Left = label.Left + leftAdjustment
            Next
        End Sub

        Public Overrides Sub AdjustLocationTop(topAdjustment As Integer)
            MyBase.AdjustLocationTop(topAdjustment)
            For Each label As XLabel In Me.m_labels
                label.Top = label.Top + topAdjustment
            Next
        End Sub


        '****************************************************
        ' Clone, Copy, ComprisingCopy, Width
        '****************************************************

        Public Overrides Function Clone() As Object
            ' MemberwiseClone copies the fields, and the labels and items are then replaced with
            ' clones, so the copy does not share them with this list.
            Dim List As ShoppingPricelist = CType(MemberwiseClone(), ShoppingPricelist)

            List.m_labels = CType(Me.m_labels.Clone(), XLabelCollection)

            Dim shoppingItems As New TCollection(Of ShoppingItem)
            For Each item As ShoppingItem In Me.m_shoppingItems
                shoppingItems.Add(CType(item.Clone, ShoppingItem))
            Next
            list.m_shoppingItems = shoppingItems

            Return list
        End Function


        '*******************
        ' Draw
        '*******************

        Public Overrides Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, zoom As Single,
                                  myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

            ' The outline pen scales with zoom and is disposed after drawing.
            Dim pen As New Pen(Me.Color, 1 * zoom)

            'convert left, top, and zoom into an offset to draw properly. Then draw labesl in offset context
            Dim left As Single = Me.Left * zoom - CSng(offsetLeft)
            ' The box is scaled and then shifted by the offsets. Each label receives the raw
            ' offsets and zoom and positions itself.
            Dim top As Single = Me.Top * zoom - CSng(offsetTop)
            Dim width As Single = Me.Width * zoom
            Dim height As Single = Me.Height * zoom

            graphics.DrawRectangle(pen, left, top, width, height)

            For Each label As XLabel In Me.m_labels
                label.Draw(graphics, offsetLeft, offsetTop, zoom, myStringFormat, drawKey, toPrinter)
            Next

            pen.Dispose()
        End Sub


        '******************
        ' public Write XML
        '******************

        Public Overrides Function WriteXml(ByVal Writer As XmlTextWriter) As XmlTextWriter
            Return Nothing
        End Function

    End Class


End Namespace
