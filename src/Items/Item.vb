' Abstract base for every positioned page element. It holds the index, type, page, column,
' position and size that all items share, and it declares the placement, drawing, cloning, editing
' and XML-writing members that each kind of item must supply. Placement is split into Set methods,
' which take absolute coordinates, and Adjust methods, which take deltas, so that derived items
' can keep their child visuals in step with their own Left and Top.
Imports ZallaLor.MathResourceStudio6.Enumerations
Imports System.Xml


Namespace Items

    Public MustInherit Class Item
        Implements ICloneable
        Implements IDisposable


#Region " Properties "
        Public Property Index As Integer

        Public Property ItemType As ItemTypeEnumeration

        Public Property ElementIndex As Integer

        Public Property SectionIndex As Integer

        Public Property Width As Integer

        Public Property Height As Integer

        Public Property Left As Integer

        Public Property Top As Integer

        Public Property PageNumber As Integer

        Public Property ColumnNumber As Integer

        Public Property Visible As Boolean

      
#End Region

#Region " MustOverride Implementations "

        Public MustOverride Sub SetLocationLeft(ByVal left As Integer, ByVal columnWidth As Integer)

        Public MustOverride Sub SetLocationTop(ByVal top As Integer)

        Public MustOverride Sub AdjustLocationLeft(ByVal leftAdjustment As Integer)

        Public MustOverride Sub AdjustLocationTop(ByVal topAdjustment As Integer)

        Public MustOverride Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter

        Public MustOverride Function Edit() As Boolean

        Public MustOverride Overloads Function Clone() As Object Implements System.ICloneable.Clone

        Public MustOverride Sub Draw(ByVal graphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal zoom As Single, ByVal myStringFormat As StringFormat, ByVal drawKey As Boolean, ByVal toPrinter As Boolean)

#End Region

#Region " Functions "

        ''' <summary>
        ''' Overridable defaults: the height is 0, and both CreateStructure overloads do nothing,
        ''' for items that have no structure to build.
        ''' </summary>
        Public Overridable Function CalculateHeight() As Integer
        End Function

        Public Overridable Sub CreateStructure()
        End Sub

        Public Overridable Sub CreateStructure(ByVal orientation As OrientationEnumeration)
        End Sub

        ''' <summary>
        ''' Records that Dispose has run. The base class releases nothing, so this flag is its only
        ''' disposal state.
        ''' </summary>
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            ' This is set outside the check, so repeated calls simply set it again.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            ' Keeps a finalizer declared in a derived class from running after explicit disposal.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
