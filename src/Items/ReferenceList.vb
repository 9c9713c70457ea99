' Abstract base for reference-list items: it sets the item type, stores a font and a color, and
' moves only its own Left and Top when placed. Sizing and color changes are empty overridable
' hooks for derived lists to fill in.
Imports ZallaLor.MathResourceStudio6.Enumerations

Namespace Items

    Public MustInherit Class ReferenceList
        Inherits Item

#Region " Constants "

        ''' <summary>
        ''' Named spacing amounts whose values match their names.
        ''' </summary>
        Public Const Spacing1 As Integer = 1
        Public Const Spacing2 As Integer = 2
        Public Const Spacing3 As Integer = 3
        Public Const Spacing4 As Integer = 4

#End Region

#Region " Properties "

        Public Property Font As Font

        Public Property Color() As Color

#End Region

#Region " Constructor "

        Protected Sub New()
            MyBase.New()
            ItemType = ItemTypeEnumeration.ReferenceList
        End Sub

#End Region

#Region " MustOverride Implementations "

        Public Overridable Sub CalculateDimensions()

        End Sub

        Public Overridable Sub ApplyFontColorChange(ByVal newColor As Color)
        End Sub

        ''' <summary>
        ''' columnWidth is not used. There are no child visuals to realign, so placement sets only
        ''' the item's own coordinates.
        ''' </summary>
        Public Overrides Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)
            Me.Left = left
        End Sub

        Public Overrides Sub SetLocationTop(ByVal top As Integer)
            Me.Top = top
        End Sub

        Public Overrides Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)
            Left += leftAdjustment
        End Sub

        Public Overrides Sub AdjustLocationTop(ByVal topAdjustment As Integer)
            Top += topAdjustment
        End Sub

#End Region

#Region " Methods "


#End Region

    End Class

End Namespace
