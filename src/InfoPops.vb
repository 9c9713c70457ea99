Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Which one-time information messages the user chose to hide; saved with the application
''' settings.
''' </summary>
Public Class InfoPops

    ''' <summary>
    ''' Backing field for HidePrintWarning, False by default; because the property is Browsable it
    ''' can appear in a property grid, and ReadProperties can set it from saved settings.
    ''' </summary>
    Private _hidePrintWarning As Boolean
    <System.ComponentModel.Browsable(True)>
    Public Property HidePrintWarning As Boolean
        Get
            Return _hidePrintWarning
        End Get
        Set(value As Boolean)
            _hidePrintWarning = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the properties under an "InfoPops" name through XmlUtilities, and returns Nothing
    ''' when given no writer, otherwise the writer that call hands back, so callers can keep
    ''' chaining.
    ''' </summary>
    Public Function WriteProperties(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return Nothing
        writer = XmlUtilities.WriteProperties(writer, Me, "InfoPops")
        Return writer
    End Function

    Public Sub ReadProperties(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Exit Sub
        XmlUtilities.ReadProperties(iterator, Me, "InfoPops")
    End Sub

End Class
