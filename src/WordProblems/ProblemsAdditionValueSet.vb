' Holds one addition word problem: its two addends, sum, template, object words, names and number
' format, plus the problem text and solution derived from them. CreateQuestion builds ProblemText
' and Solution from the other fields through ProblemsAdditionUtilities, so it must run after those
' fields are set and again whenever they change. WriteXml saves only the finished text and
' solution. ReadXml restores those two, or, when both come back blank, reads the generating values
' from the parent element's attributes and calls CreateQuestion to rebuild them.
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyMath

Namespace WordProblems
Public Class ProblemsAdditionValueSet
    Implements ICloneable, IWriteRead

    ''' <summary>
    ''' Set by ReadXml from the parent element's first attribute; CreateQuestion does not use it.
    ''' </summary>
    Private _itemIndex As Integer
    Private _value1 As Integer
    Private _value2 As Integer
    ''' <summary>
    ''' Result is not computed from Value1 and Value2. Whichever of the three the template leaves
    ''' out becomes the solution.
    ''' </summary>
    Private _result As Integer
    Private _problemText As String = String.Empty
    Private _problemTemplate As String = String.Empty
    Private _solution As String = String.Empty
    Private _singularObject As String = String.Empty
    Private _pluralObject As String = String.Empty
    Private _name1 As String = String.Empty
    Private _name2 As String = String.Empty
    Private _nameMale1 As String = String.Empty
    Private _nameMale2 As String = String.Empty
    Private _nameFemale1 As String = String.Empty
    Private _nameFemale2 As String = String.Empty
    ''' <summary>
    ''' Value sets start with only numbers below 10 written as words.
    ''' </summary>
    Private _numberFormat As NumberFormatType = NumberFormatType.NumbersLessThanTenAsWords

    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property

    Public Property Value1() As Integer
        Get
            Return _value1
        End Get
        Set(ByVal value As Integer)
            _value1 = value
        End Set
    End Property

    Public Property Value2() As Integer
        Get
            Return _value2
        End Get
        Set(ByVal value As Integer)
            _value2 = value
        End Set
    End Property

    Public Property Result() As Integer
        Get
            Return _result
        End Get
        Set(ByVal value As Integer)
            _result = value
        End Set
    End Property

    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property

    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal value As String)
            _problemTemplate = value
        End Set
    End Property

    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Public Property SingularObject() As String
        Get
            Return _singularObject
        End Get
        Set(ByVal value As String)
            _singularObject = value
        End Set
    End Property

    Public Property PluralObject() As String
        Get
            Return _pluralObject
        End Get
        Set(ByVal value As String)
            _pluralObject = value
        End Set
    End Property
    Public Property Name1() As String
        Get
            Return _name1
        End Get
        Set(ByVal value As String)
            _name1 = value
        End Set
    End Property
    Public Property Name2() As String
        Get
            Return _name2
        End Get
        Set(ByVal value As String)
            _name2 = value
        End Set
    End Property
    Public Property NameMale1() As String
        Get
            Return _nameMale1
        End Get
        Set(ByVal value As String)
            _nameMale1 = value
        End Set
    End Property
    Public Property NameMale2() As String
        Get
            Return _nameMale2
        End Get
        Set(ByVal value As String)
            _nameMale2 = value
        End Set
    End Property
    Public Property NameFemale1() As String
        Get
            Return _nameFemale1
        End Get
        Set(ByVal value As String)
            _nameFemale1 = value
        End Set
    End Property
    Public Property NameFemale2() As String
        Get
            Return _nameFemale2
        End Get
        Set(ByVal value As String)
            _nameFemale2 = value
        End Set
    End Property
    Public Property NumberFormat() As NumberFormatType
        Get
            Return _numberFormat
        End Get
        Set(ByVal value As NumberFormatType)
            _numberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites both derived strings from the current inputs; ItemIndex plays no part.
    ''' </summary>
    Public Sub CreateQuestion()
        Solution = ProblemsAdditionUtilities.GetSolution(ProblemTemplate, Value1, Value2, Result)
        ProblemText = ProblemsAdditionUtilities.GetProblemText(Value1, Value2, Result, ProblemTemplate, Name1, Name2, NameMale1, NameMale2, NameFemale1, NameFemale2, SingularObject, PluralObject, NumberFormat)
    End Sub

    ''' <summary>
    ''' Writes one valueSet element carrying only problemText and solution as attributes, so the
    ''' numbers, template, objects and names are not saved. A null writer is returned without
    ''' anything written.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml

        If writer Is Nothing = False Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", Me.ProblemText)
            writer.WriteAttributeString("solution", Me.Solution)
            writer.WriteEndElement() '  group

        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the first attribute, then each following one. Names match case-insensitively, and any
    ''' other attribute is ignored.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator Is Nothing = False Then
            myIterator.Current.MoveToFirstAttribute()
            Select Case myIterator.Current.Name.ToLowerInvariant
                Case "problemText".ToLowerInvariant
                    Me.ProblemText = myIterator.Current.Value
                Case "solution".ToLowerInvariant
                    Me.Solution = myIterator.Current.Value
            End Select
            Do Until myIterator.Current.MoveToNextAttribute = False
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "problemText".ToLowerInvariant
                        Me.ProblemText = myIterator.Current.Value
                    Case "solution".ToLowerInvariant
                        Me.Solution = myIterator.Current.Value
                End Select
            Loop

            ' process responseText and solutiontext to geet valueset information if that is how it was entered.
        End If

        ' This fallback runs when neither text nor solution was read. The parent's first attribute
        ' becomes ItemIndex whatever its name, and the remaining attributes supply the inputs.
        ' CreateQuestion then rebuilds the text and solution. Attributes not listed, such as the
        ' male or female names, leave their fields unchanged. CType and CInt throw on non-numeric
        ' text.
        If Me.ProblemText.Trim = String.Empty AndAlso Me.Solution.Trim = String.Empty Then
            myIterator.Current.MoveToParent()
            If myIterator Is Nothing = False Then
                myIterator.Current.MoveToFirstAttribute()
                Me.ItemIndex = Utilities.IntegerStringToInvariantInteger(myIterator.Current.Value)
                Do Until myIterator.Current.MoveToNextAttribute = False
                    Select Case myIterator.Current.Name.ToLowerInvariant
                        Case "value1".ToLowerInvariant
                            Me.Value1 = CType(myIterator.Current.Value, Integer)
                        Case "value2".ToLowerInvariant
                            Me.Value2 = CType(myIterator.Current.Value, Integer)
                        Case "result".ToLowerInvariant
                            Me.Result = CType(myIterator.Current.Value, Integer)
                        Case "problemtemplate".ToLowerInvariant
                            Me.ProblemTemplate = myIterator.Current.Value
                        Case "singularobject".ToLowerInvariant
                            Me.SingularObject = myIterator.Current.Value
                        Case "pluralobject".ToLowerInvariant
                            Me.PluralObject = myIterator.Current.Value
                        Case "name1".ToLowerInvariant
                            Me.Name1 = myIterator.Current.Value
                        Case "name2".ToLowerInvariant
                            Me.Name2 = myIterator.Current.Value
                        Case "numberformat".ToLowerInvariant
                            ' The number format is stored as the enum's integer value.
                            Me.NumberFormat = CType(CInt(myIterator.Current.Value), NumberFormatType)
                    End Select

                Loop

            End If
            Me.CreateQuestion()
        End If
    End Sub

    ''' <summary>
    ''' A shallow copy is enough here, because the fields are integers, an enum and immutable
    ''' strings, so the copy shares nothing changeable with the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim c As ProblemsAdditionValueSet
        c = MyBase.MemberwiseClone()
        Return c
    End Function

End Class
End Namespace
