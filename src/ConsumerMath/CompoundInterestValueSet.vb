' Holds the inputs for one compound-interest problem, computes the final balance and the interest
' earned, builds the problem wording from a template and picks which formatted value is the
' answer. CreateQuestion must be called after the numeric inputs, template and SolveFor are set.
' Only the problem text and the solution go through WriteXml and ReadXml, so a value set read back
' carries its finished texts but none of the numeric inputs.
Option Strict On
Option Explicit On
Imports System.Xml.XPath
Imports System.Xml

Namespace ConsumerMath
Public Class CompoundInterestValueSet : Implements ICloneable, IWriteRead

#Region "Fields - Private"

    Private _itemIndex As Integer
    ''' <summary>
    ''' Answer selector: 0 interest, 1 principal, 2 time, 3 rate, 4 balance.
    ''' </summary>
    Private _solveFor As Integer
    Private _problemTemplate As String = String.Empty
    Private _problemText As String = String.Empty
    Private _time As Decimal
    Private _principal As Decimal
    Private _principalShowCents As Boolean
    ''' <summary>
    ''' A percentage, so 6 means 6 percent.
    ''' </summary>
    Private _rate As Decimal
    Private _interest As Decimal
    Private _balance As Decimal
    Private _solution As String = String.Empty
    ''' <summary>
    ''' A code that CompoundInterestUtilities turns into a period count and a wording.
    ''' </summary>
    Private _compoundingRate As Integer

#End Region

#Region "Properties"

    Public Property ItemIndex() As Integer
        Get
            Return _itemIndex
        End Get
        Set(ByVal value As Integer)
            _itemIndex = value
        End Set
    End Property

    Public Property SolveFor() As Integer
        Get
            Return _solveFor
        End Get
        Set(ByVal value As Integer)
            _solveFor = value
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

    Public Property ProblemText() As String
        Get
            Return _problemText
        End Get
        Set(ByVal value As String)
            _problemText = value
        End Set
    End Property

    Public Property Time() As Decimal
        Get
            Return _time
        End Get
        Set(ByVal value As Decimal)
            _time = value
        End Set
    End Property

    Public Property Principal() As Decimal
        Get
            Return _principal
        End Get
        Set(ByVal value As Decimal)
            _principal = value
        End Set
    End Property

    Public Property PrincipalShowCents() As Boolean
        Get
            Return _principalShowCents
        End Get
        Set(ByVal value As Boolean)
            _principalShowCents = value
        End Set
    End Property

    Public Property Rate() As Decimal
        Get
            Return _rate
        End Get
        Set(ByVal value As Decimal)
            _rate = value
        End Set
    End Property

    Public Property Interest() As Decimal
        Get
            Return _interest
        End Get
        Set(ByVal value As Decimal)
            _interest = value
        End Set
    End Property

    Public Property Balance() As Decimal
        Get
            Return _balance
        End Get
        Set(ByVal value As Decimal)
            _balance = value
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

    Public Property CompoundingRate() As Integer
        Get
            Return _compoundingRate
        End Get
        Set(ByVal value As Integer)
            _compoundingRate = value
        End Set
    End Property

#End Region

#Region "Public Methods - Create Question"

    ''' <summary>
    ''' Rate is divided by 100 and the periodic growth is compounded over the period count to get an
    ''' effective yearly factor, which is then raised to Time. Balance and Interest are overwritten
    ''' each call.
    ''' </summary>
    Public Sub CreateQuestion()
        Dim interestString, principleString, rateString, timeString, balanceString, compoundingModifierString As String
        interestString = String.Empty
        principleString = String.Empty
        rateString = String.Empty
        timeString = String.Empty
        balanceString = String.Empty
        compoundingModifierString = String.Empty

        Dim numberOfPeriods As Integer = CompoundInterestUtilities.GetNumberOfPeriods(CompoundingRate)
        Dim convertedRate As Decimal = CDec(Rate * 0.01)
        ' The ^ operator works in Double, and the result is converted back to Decimal. The period
        ' count must be nonzero, because a Decimal division by zero throws.
        Dim factor As Decimal = CDec((1 + convertedRate / numberOfPeriods) ^ numberOfPeriods - 1)

        ' With principal 1000, rate 6, four periods and Time 2, the factor is about 0.061364,
        ' Balance is about 1126.49 and Interest is about 126.49.
        Balance = CDec(Principal * (1 + factor) ^ Time)
        Interest = Balance - Principal

        If PrincipalShowCents Then
            ' FormatCurrency uses the current culture's symbol and separators. Interest and
            ' balance are always shown with two decimals, while the principal shows cents only
            ' when asked.
            principleString = FormatCurrency(Principal, 2)
        Else
            principleString = FormatCurrency(Principal, 0)
        End If

        compoundingModifierString = CompoundInterestUtilities.GetCompoundRate(CompoundingRate)

        ' Time is rounded to a whole number for the wording only; the balance above uses the
        ' unrounded value.
        timeString = StringUtilities.SmallNumToWord(CInt(Time)) + " " + StringUtilities.TimePluralityYears(CInt(Time))
        ' Rate 6 becomes "6%", written with the current culture's decimal separator.
        rateString = CStr(Rate) & "%"
        interestString = FormatCurrency(Interest, 2)
        balanceString = FormatCurrency(Balance, 2)

        ProblemText = CompoundInterestUtilities.GetProblemText(principleString, rateString, timeString, interestString, balanceString, compoundingModifierString, ProblemTemplate)

        'set solution:
        Select Case SolveFor
            Case 0 'solve for the interest
                Solution = interestString
                Exit Select
            Case 1 'solve for the principal
                Solution = principleString
                Exit Select
            Case 2 'solve for the time
                Solution = timeString
                Exit Select
            Case 3 'solve for the rate
                Solution = rateString
                Exit Select
            Case 4 'solve for the balance
                Solution = balanceString
                Exit Select
        End Select
    End Sub

#End Region

#Region "Public Methods - WriteXml"

    ''' <summary>
    ''' Writes one valueSet element holding only the problem text and solution as attributes. A
    ''' missing writer returns Nothing without writing.
    ''' </summary>
    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter Implements IWriteRead.WriteXml
        If writer Is Nothing Then Return Nothing
        writer.WriteStartElement("valueSet")
        writer.WriteAttributeString("problemText", ProblemText)
        writer.WriteAttributeString("solution", Solution)
        writer.WriteEndElement()
        Return writer
    End Function

#End Region

#Region "Public Methods - ReadXml"

    ''' <summary>
    ''' Reads the attributes of the iterator's current node, matching names case-insensitively and
    ''' accepting itemText as another name for problemText. Unknown attributes are ignored, and if a
    ''' name repeats, the later value wins.
    ''' </summary>
    Public Sub ReadXml(myIterator As XPathNodeIterator) Implements IWriteRead.ReadXml
        If myIterator Is Nothing Then Exit Sub
        ' The first attribute is handled here because the loop below starts from
        ' MoveToNextAttribute. If the node has no attributes, the name checked is the element's
        ' own name, which matches neither key.
        myIterator.Current.MoveToFirstAttribute()
        Dim attributeName As String = myIterator.Current.Name.ToLowerInvariant
        If attributeName = "itemText".ToLowerInvariant OrElse attributeName = "problemText".ToLowerInvariant Then
            ProblemText = myIterator.Current.Value
        ElseIf attributeName = "solution".ToLowerInvariant Then
            Solution = myIterator.Current.Value
        End If
        While myIterator.Current.MoveToNextAttribute
            attributeName = myIterator.Current.Name.ToLowerInvariant
            If attributeName = "itemText".ToLowerInvariant OrElse attributeName = "problemText".ToLowerInvariant Then
                ProblemText = myIterator.Current.Value
            ElseIf attributeName = "solution".ToLowerInvariant Then
                Solution = myIterator.Current.Value
            End If
        End While
    End Sub

#End Region

#Region "Public Methods - Clone"

    ''' <summary>
    ''' A memberwise copy is enough here because every field is a value type or an immutable string.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function


#End Region

End Class
End Namespace
