' Holds the inputs and results of one simple interest question and builds its text. Callers set
' Principal, Rate, Time, PrincipalShowCents, ProblemTemplate and SolveFor, then call
' CreateQuestion. It computes Interest and Balance, formats each quantity, fills ProblemText from
' the template and copies one formatted quantity into Solution. Only ProblemText and Solution go
' through XML, so a loaded set can be shown and answered but carries none of the numeric inputs.
Imports System.Xml
Imports System.Xml.XPath

Namespace ConsumerMath
Public Class SimpleInterestValueSet
    Implements ICloneable, IWriteRead

    Sub New()

    End Sub


#Region "public properties"

    Private _itemIndex As Integer
    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Picks the quantity that CreateQuestion copies into Solution: 0 interest, 1 principal, 2
    ''' time, 3 rate, 4 balance. Any other value leaves Solution as it was.
    ''' </summary>
    Private _solveFor As Integer
    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
        End Set
    End Property

    ''' <summary>
    ''' Passed as the last argument to SimpleInterestUtilities.GetProblemText, together with the
    ''' formatted quantities, to build ProblemText.
    ''' </summary>
    Private _problemTemplate As String = String.Empty
    Public Property ProblemTemplate() As String
        Get
            Return _problemTemplate
        End Get
        Set(ByVal value As String)
            _problemTemplate = value
        End Set
    End Property

    Private _problemText As String = String.Empty
    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property

    Private _time As Decimal
    Public Property Time() As Decimal
        Get
            Return _time
        End Get
        Set(ByVal value As Decimal)
            _time = value
        End Set
    End Property

    Private _principal As Decimal
    Public Property Principal() As Decimal
        Get
            Return _principal
        End Get
        Set(ByVal value As Decimal)
            _principal = value
        End Set
    End Property

    ''' <summary>
    ''' When False the principal is formatted with no decimals, so cents are rounded away in the
    ''' text; interest and balance always show two decimals.
    ''' </summary>
    Private _principalShowCents As Boolean
    Public Property PrincipalShowCents() As Boolean
        Get
            Return _principalShowCents
        End Get
        Set(ByVal value As Boolean)
            _principalShowCents = value
        End Set
    End Property

    ''' <summary>
    ''' A percentage, so 5 means five percent; CreateQuestion multiplies it by 0.01 before use.
    ''' </summary>
    Private _rate As Decimal
    Public Property Rate() As Decimal
        Get
            Return _rate
        End Get
        Set(ByVal value As Decimal)
            _rate = value
        End Set
    End Property

    Private _interest As Decimal
    Public Property Interest() As Decimal
        Get
            Return _interest
        End Get
        Set(ByVal value As Decimal)
            _interest = value
        End Set
    End Property

    Private _balance As Decimal
    Public Property Balance() As Decimal
        Get
            Return _balance
        End Get
        Set(ByVal value As Decimal)
            _balance = value
        End Set
    End Property

    Private _solution As String = String.Empty
    Public Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

#End Region

    Sub CreateQuestion()
        Dim myInterestString As String = String.Empty
        Dim myPrincipalString As String = String.Empty
        Dim myRateString As String = String.Empty
        Dim myTimeString As String = String.Empty
        Dim myBalanceString As String = String.Empty

        ' Simple interest is principal times rate times years: 1000 at 5 percent for 3 years gives
        ' 1000 * 0.05 * 3 = 150 interest and a balance of 1150.
        Interest = Principal * (Rate * 0.01) * Time
        Balance = Principal + Interest

        If PrincipalShowCents Then
            myPrincipalString = FormatCurrency(Principal, 2)
        Else
            myPrincipalString = FormatCurrency(Principal, 0)
        End If

        ' Time goes through CInt before it is put into words, so a fractional term is rounded to
        ' whole years in the text (2.5 becomes 2 under CInt's round-half-to-even), while the
        ' interest above still uses the exact value.
        myTimeString = StringUtilities.SmallNumToWord(CInt(Time)) & " " & StringUtilities.TimePluralityYears(CInt(Time))
        ' The rate is joined to the percent sign without currency or decimal formatting, so 5
        ' shows as 5%.
        myRateString = Rate & "%"
        ' FormatCurrency follows the current culture, so the symbol and separators in ProblemText
        ' and Solution depend on the culture in effect when the question is created.
        myInterestString = FormatCurrency(Interest, 2)
        myBalanceString = FormatCurrency(Balance, 2)

        ProblemText = SimpleInterestUtilities.GetProblemText(myPrincipalString, myRateString, myTimeString, myInterestString, myBalanceString, ProblemTemplate)

        Select Case SolveFor
            Case 0
                Solution = myInterestString
            Case 1
                Solution = myPrincipalString
            Case 2
                Solution = myTimeString
            Case 3
                Solution = myRateString
            Case 4
                Solution = myBalanceString
        End Select

    End Sub

    ''' <summary>
    ''' Writes a valueSet element with problemText and solution attributes; a null writer is
    ''' returned without writing anything.
    ''' </summary>
    Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As System.Xml.XmlTextWriter Implements IWriteRead.WriteXml
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("problemText", ProblemText)
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If
        Return writer
    End Function

    ''' <summary>
    ''' Reads the current element's attributes, matching names without regard to case and accepting
    ''' itemText as another name for problemText. The first attribute is handled before the loop
    ''' because MoveToFirstAttribute already lands on it. An element with no attributes sets
    ''' nothing, and other attributes are ignored.
    ''' </summary>
    Public Sub ReadXml(ByVal myIterator As System.Xml.XPath.XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator IsNot Nothing Then

            myIterator.Current.MoveToFirstAttribute()
            Dim name As String = myIterator.Current.Name.ToLowerInvariant()

            If name = "itemText".ToLowerInvariant() OrElse name = "problemText".ToLowerInvariant() Then
                ProblemText = myIterator.Current.Value
            ElseIf name = "solution".ToLowerInvariant() Then
                Solution = myIterator.Current.Value
            End If

            While myIterator.Current.MoveToNextAttribute()
                name = myIterator.Current.Name.ToLowerInvariant()

                If name = "itemText".ToLowerInvariant() OrElse name = "problemText".ToLowerInvariant() Then
                    ProblemText = myIterator.Current.Value
                ElseIf name = "solution".ToLowerInvariant() Then
                    Solution = myIterator.Current.Value
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' A member copy gives an independent set here, because every field is a number, a Boolean or
    ''' an immutable string.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone()
    End Function

End Class
End Namespace
