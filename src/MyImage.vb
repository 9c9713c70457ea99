Imports System.Drawing

''' <summary>
''' Holds an Image. Clone copies the image itself, so each copy can be disposed without
''' affecting the other.
''' </summary>
Public Class MyImage
	Implements ICloneable, IDisposable

	Public Property Image() As Image

	Public Function Clone() As Object Implements System.ICloneable.Clone
		Dim clonedImage As MyImage = CType(Me.MemberwiseClone, MyImage)
		clonedImage.Image = ImageUtilities.GetClonedImage(Me.Image)
		Return clonedImage
	End Function

	Private disposedValue As Boolean ' To detect redundant calls
	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' _image is the backing field of the Image property.
				If _image IsNot Nothing Then
					_image.Dispose()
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
