' Holds the settings for a page background image and passes them through XmlUtilities under the
' element name "Background". Clone makes a deep copy in which both images are duplicated, so a
' copy never shares an Image object with its source.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.Support

Public Class BackgroundProperties
    Implements ICloneable

#Region "Properties"

    <Browsable(True)>
    Property Visible As Boolean = True

    <Browsable(True)>
    Property FirstPageOnly As Boolean = True


    <Browsable(True)>
    Property OriginalImage As Image

    <Browsable(True)>
    Property MyBackgroundImage As Image

    <Browsable(True)>
    Property Opacity As Integer = 10

    <Browsable(True)>
    Property Stretch As Integer = 1

#End Region

#Region "Methods"

    Public Function WriteProperties(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            ' Nothing is written unless MyBackgroundImage is set, even when OriginalImage or the
            ' other settings differ from their defaults. The same writer is returned in either
            ' case so calls can be chained.
            If MyBackgroundImage IsNot Nothing Then
                XmlUtilities.WriteProperties(writer, Me, "Background")
            End If
        End If
        Return writer
    End Function

    Public Function ReadProperties(ByVal myIterator As XPathNodeIterator) As Boolean
        XmlUtilities.ReadProperties(myIterator, Me, "Background")
        ' The result is True regardless of what was read.
        Return True
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the flags and numbers, but the two images are then replaced with
        ' their own copies. Disposing one instance's images therefore leaves the other's intact.
        Dim newBackgroundProperties As BackgroundProperties = DirectCast(MemberwiseClone(), BackgroundProperties)
        If OriginalImage IsNot Nothing Then
            newBackgroundProperties.OriginalImage = CType(OriginalImage.Clone, Image)
        End If
        If MyBackgroundImage IsNot Nothing Then
            newBackgroundProperties.MyBackgroundImage = CType(MyBackgroundImage.Clone, Image)
        End If
        Return newBackgroundProperties
    End Function

#End Region

End Class
