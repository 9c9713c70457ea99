Imports System.Windows.Forms
Imports System.Drawing

Namespace Items
	''' <summary>
	''' Disposing the collection disposes every line and empties it. Clone copies each line through
	''' its own Clone.
	''' </summary>
	Public Class RichTextLineCollection
		Inherits System.Collections.ObjectModel.Collection(Of RichTextLineItem)
		Implements IDisposable
		Implements ICloneable
		Public Property Height() As Integer
		Public Sub New()

		End Sub

		Private disposedValue As Boolean ' To detect redundant calls

		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					' Collection(Of T) accepts Nothing, so empty slots are skipped.
					For Each myLine As RichTextLineItem In Me
						If myLine IsNot Nothing Then
							myLine.Dispose()
						End If
					Next
					Me.Clear()
				End If
			End If
			Me.disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim myNewList As RichTextLineCollection = New RichTextLineCollection
			For Each myLine As RichTextLineItem In Me
				' Unlike Dispose, this loop does not skip Nothing entries.
				myNewList.Add(CType(myLine.Clone, RichTextLineItem))
			Next
			myNewList.Height = Me.Height
			Return myNewList
		End Function

	End Class

	''' <summary>
	''' The measured layout and formatting of one character. Disposing it disposes its Font.
	''' </summary>
	Public Class RichTextCharacter
		Implements IDisposable
		Implements ICloneable
		Public Property Text() As String = String.Empty
		Public Property CharOffset() As Integer
		Public Property HangingIndent() As Integer
		Public Property Indent() As Integer

		Public Property FontAscentHeight() As Integer

		Public Property Font() As Font
		Public Property IsBulleted() As Boolean
		Public Property BulletedFont() As Font
		Public Property BulletedLeft() As Integer
		Public Property BulletedTop() As Integer
		Public Property Color() As Color
		Public Property KeyColor() As Color
		Public Property IsHidden() As Boolean
		Public Property Left() As Single
		Public Property Top() As Integer
		Public Property Width() As Single
		Public Property Height() As Integer

		''' <summary>
		''' These are pixel X positions reported by the RichTextBox for this character and the next
		''' one.
		''' </summary>
		Public Property StartPositionFromCharacterIndex() As Integer
		Public Property EndPositionFromCharacterIndex() As Integer

		Public Function Clone() As Object Implements System.ICloneable.Clone
			' The clone gets its own copy of Font, so disposing either one leaves the other's
			' font usable.
			Dim myRTCharacter As RichTextCharacter = CType(Me.MemberwiseClone, RichTextCharacter)
			If Me.Font IsNot Nothing Then myRTCharacter.Font = CType(Me.Font.Clone, Font)
			Return myRTCharacter
		End Function

		Private disposedValue As Boolean ' To detect redundant calls

		' IDisposable
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If Not Me.disposedValue Then
				If disposing Then
					If _font IsNot Nothing Then
						_font.Dispose()
						_font = Nothing
					End If
				End If
			End If
			Me.disposedValue = True
		End Sub

		' This code added by Visual Basic to correctly implement the disposable pattern.
		Public Sub Dispose() Implements IDisposable.Dispose
			' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

	End Class
End Namespace
