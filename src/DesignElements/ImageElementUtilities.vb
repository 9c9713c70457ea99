' Holds one module-wide collection of clipart items for the application run; the read-only
' property returns that same shared, changeable instance.
#Region "Option Statements"

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region "Imports Statements"

Imports ZallaLor.MathResourceStudio6.MyCollections

#End Region

Namespace DesignElements

Friend Module ImageElementUtilities

#Region "Shared Property"

  ' Clipart tracking collection:
  Private _clipartItems As New TCollection(Of ClipartItem)
  Public ReadOnly Property ClipartItems As TCollection(Of ClipartItem)
    Get
      Return _clipartItems
    End Get
  End Property

#End Region

End Module

End Namespace
