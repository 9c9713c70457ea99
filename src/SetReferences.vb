Imports System.IO
Imports System.Xml

''' <summary>
''' One entry of the activity list: the name shown in the list and the class below the
''' ZallaLor.MathResourceStudio6 namespace that UDocumentView.AddExerciseSetElement creates for it.
''' </summary>
Public Class SetReference

    Private _listName As String = String.Empty
    Private _className As String = String.Empty
    Private _category As String = String.Empty

    Public Property ListName() As String
        Get
            Return _listName
        End Get
        Set(ByVal value As String)
            _listName = value
        End Set
    End Property

    Public Property ClassName() As String
        Get
            Return _className
        End Get
        Set(ByVal value As String)
            _className = value
        End Set
    End Property

    ''' <summary>The folder of the activity list that holds the activity.</summary>
    Public Property Category() As String
        Get
            Return _category
        End Get
        Set(ByVal value As String)
            _category = value
        End Set
    End Property

End Class

''' <summary>
''' The activity list, read from SetReferences.xml, which is shipped beside the program. Each
''' SetReference element of the file carries a ListName, a ClassName and a Category attribute.
''' </summary>
Public Class SetReferences

    Private ReadOnly _items As New List(Of SetReference)

    Public ReadOnly Property Items() As List(Of SetReference)
        Get
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Reads the list from the file. A missing file leaves the list empty.
    ''' </summary>
    Public Sub Load(ByVal filePath As String)
        _items.Clear()
        If Not File.Exists(filePath) Then Exit Sub

        Dim doc As New XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(filePath)
        For Each node As XmlElement In doc.SelectNodes("/SetReferences/SetReference")
            _items.Add(New SetReference With {.ListName = node.GetAttribute("ListName"), .ClassName = node.GetAttribute("ClassName"), .Category = node.GetAttribute("Category")})
        Next
    End Sub

End Class
