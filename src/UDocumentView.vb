' Partial user control class whose Dispose override, on an explicit dispose, releases the designer
' component container, then the display, data and pages objects, the print document and the
' property grid, each only if it is not Nothing. It also declares designer toolbar items and
' private state fields used by the rest of the class.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports ZallaLor.MathResourceStudio6.DocData
Imports ZallaLor.General
Imports System.Drawing.Printing
Imports System.IO.IsolatedStorage
Imports ZallaLor.MathResourceStudio6.SharedVariables
Imports ZallaLor.MathResourceStudio6.Utilities.ImageUtilitiesUShared
Imports Keyoti.RapidSpell

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UDocumentView
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' Try/Finally guarantees the base UserControl still disposes even if one of the owned
		' objects throws while being released.
		Try
			' Owned objects are released only when disposing is True, so nothing here runs when
			' the argument is False.
			If disposing Then
				If components IsNot Nothing Then
					components.Dispose()
				End If
				If _documentDisplay IsNot Nothing Then
					_documentDisplay.Dispose()
				End If
				If _documentData IsNot Nothing Then
					_documentData.Dispose()
				End If
				If _documentPages IsNot Nothing Then
					_documentPages.Dispose()
				End If
				If MyPrintDocument IsNot Nothing Then
					MyPrintDocument.Dispose()
				End If
				If ElementPropertyGrid IsNot Nothing Then
					ElementPropertyGrid.Dispose()
				End If
			End If
		Finally
			' Runs last so the control's own handle and resources are freed after everything it
			' holds.
			MyBase.Dispose(disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents LabelItemGoTo As DevComponents.DotNetBar.LabelItem
	Friend WithEvents TextBoxItemGoTo As DevComponents.DotNetBar.TextBoxItem
	Friend WithEvents ButtonItemGoTo As DevComponents.DotNetBar.ButtonItem

#Region " Declarations "
	Private m_setNumbering() As String
	Private m_answerKey As Boolean
	Private m_myGraphics As Graphics
	Private m_isTemplate As Boolean
	Private m_evenOrOddPages As Boolean
	Private m_printPageCount As Integer
	Private m_printKey As Boolean

#End Region
#Region " Fields "
	Private _id As Long
	Private _openingSavedDocument As Boolean
	Private _currentPageIndex As Integer
	Private _blockUndoAdd As Boolean
	Private _documentIsChanged As Boolean

#End Region
End Class
