' Holds one equivalent-fractions exercise: a base fraction, randomly scaled multiples of it, which
' numerators or denominators are hidden, and the hidden answers. AddEquivalents has to run before
' SetHiddenValues, because the hiding step works on the Fractions collection that AddEquivalents
' fills. AcquireFormattedSolution then lists the hidden numbers. WriteXml and ReadXml store the
' two settings and every fraction by position, and Clone returns a copy whose Fractions collection
' comes from TCollection.Clone.
Imports System.Xml
Imports ZallaLor.MathResourceStudio6.MyMath
Imports System.Globalization
Imports ZallaLor.MathResourceStudio6.MyCollections
Imports System.Xml.XPath

Namespace Fractions

Public Class EquivalentFractionsValueSet : Implements ICloneable

    Private _baseFraction As Fraction
    ''' <summary>
    ''' Created along with the object, so Fractions is never Nothing; ReadXml appends to it without
    ''' clearing it first.
    ''' </summary>
    Private _fractions As New TCollection(Of Fraction)()
    Private _numberOfEquivalents As Integer 'want 2 equivalents
    Private _hiddenValues As Integer 'want 1

    Public Property BaseFraction() As Fraction
        Get
            Return _BaseFraction
        End Get
        Set(ByVal value As Fraction)
            _BaseFraction = value
        End Set
    End Property

    Public ReadOnly Property Fractions() As TCollection(Of Fraction)
        Get
            Return _Fractions
        End Get
    End Property

    Public Property NumberOfEquivalents() As Integer
        Get
            Return _NumberOfEquivalents
        End Get
        Set(ByVal value As Integer)
            _NumberOfEquivalents = Value
        End Set
    End Property

    Public Property HiddenValues() As Integer
        Get
            Return _HiddenValues
        End Get
        Set(ByVal value As Integer)
            _HiddenValues = Value
        End Set
    End Property

    Public Sub AddEquivalents()
        Dim fraction As Fraction
        Dim baseNum As Integer = Me.BaseFraction.Numerator
        Dim baseDen As Integer = Me.BaseFraction.Denominator
        Dim equivNum, equivDen As Integer

        ' Element 0 is always a copy of the base, and the inclusive loop bounds then add
        ' NumberOfEquivalents + 1 multiples after it.
        Fractions.Clear()
        fraction = New Fraction(baseNum, baseDen, 0)
        Fractions.Add(fraction)

        Dim multiplier As Integer = 0
        Dim lastMultiplier As Integer
        For i As Integer = 0 To NumberOfEquivalents Step 1
            ' Both variables start at 0, so the first pass always draws; after that they are
            ' equal, so drawing repeats until the value differs from the previous one. Only
            ' consecutive multipliers are kept apart, so 3, 5, 3 can occur.
            Do Until multiplier <> lastMultiplier
                multiplier = Utilities.GetRandomInteger(2, 11)
            Loop
            lastMultiplier = multiplier
            ' For base 2/3 and multiplier 4 this gives 8/12.
            equivNum = baseNum * lastMultiplier
            equivDen = baseDen * lastMultiplier
            fraction = New Fraction(equivNum, equivDen, 0)
            Fractions.Add(fraction)
        Next
    End Sub

    Public Sub SetHiddenValues()
        'clear all hidden values
        For Each fraction In Fractions
            ' Flags are reset first, so calling this again replaces earlier choices instead of
            ' adding to them.
            fraction.HiddenNumerator = False
            fraction.HiddenDenominator = False
        Next

        'single equivalent
        'NOTE: if want 2 hidden values look would need to change
        If Fractions.Count = 2 Then
            'decide if numerator or denominator
            If Utilities.GetRandomInteger(0, 2) = 0 Then
                ' A count of two means the base plus one multiple, and a random pick decides which
                ' of the two gets a hidden value, so the base itself may be the one asked for.
                SetHiddenValue(Fractions(0))
            Else
                SetHiddenValue(Fractions(1))
            End If
        Else
            'multiple equivalents
            'set hidden values random to Base fraction
            'don't set equivFractions.item(0)  this is the base fraction
            For i As Integer = 1 To Fractions.Count - 1
                ' Index 0 is skipped, so the base stays fully shown while each multiple gets its
                ' own hidden value.
                SetHiddenValue(Fractions(i))
            Next
        End If
    End Sub

    Private Sub SetHiddenValue(fraction As Fraction)
        Dim intType As Integer

        'decide what type of value (neither = 2, numerator=0 , denominator=1)
        If HiddenValues = 2 Then
            ' HiddenValues 0 hides the numerator and 1 the denominator, while 2 draws the choice
            ' anew for each fraction; any value other than 0 or 1 leaves the fraction unhidden.
            intType = Utilities.GetRandomInteger(0, 2)
        Else
            intType = HiddenValues
        End If
        Select Case intType
            Case 0
                'set numerator
                fraction.HiddenNumerator = True
            Case 1
                'set denominator
                fraction.HiddenDenominator = True
            Case 2
                'nothing to do
        End Select

    End Sub

    Public Function AcquireFormattedSolution() As String
        Dim solution As String = String.Empty
        For Each frac As Fraction In Fractions
            ' A fraction with both flags set contributes only its numerator.
            If frac.HiddenNumerator Then
                solution += frac.Numerator & ", "
            ElseIf frac.HiddenDenominator Then
                solution += frac.Denominator & ", "
            End If
        Next
        ' Removes the trailing ", ". For example, a hidden 8 in 8/12 and a hidden 15 in 10/15 give
        ' "8, 15", and with nothing hidden the empty string is returned.
        If solution.Length > 1 Then solution = solution.Substring(0, solution.Length - 2)
        Return solution
    End Function

    Public Function WriteXml(writer As XmlTextWriter) As XmlTextWriter
        If writer Is Nothing Then Return writer
        writer.WriteStartElement("valueSet")

        'write attributes
        writer.WriteAttributeString("numberOfEquivalents", NumberOfEquivalents.ToString(CultureInfo.InvariantCulture))
        writer.WriteAttributeString("hiddenValues", HiddenValues.ToString(CultureInfo.InvariantCulture))

        'write fractions
        writer = BaseFraction.WriteXml(writer)
        For Each fraction In Fractions
            writer = fraction.WriteXml(writer)
        Next

        writer.WriteEndElement()
        Return writer
    End Function

    Public Sub ReadXml(iterator As XPathNodeIterator)
        If iterator Is Nothing Then Return

        'read attributes
        '--numberOfEquivalents
        iterator.Current.MoveToFirstAttribute()
        Me.NumberOfEquivalents = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        '--hiddenValues
        iterator.Current.MoveToNextAttribute()
        Me.HiddenValues = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToParent()

        'read Fractions
        Dim subtemplateValueSetIterator As XPathNodeIterator = iterator.Current.SelectChildren(XPathNodeType.Element)
        subtemplateValueSetIterator.MoveNext()
        ' The first child element becomes BaseFraction, and every following one is appended to
        ' Fractions.
        Me.BaseFraction = ReadFraction(subtemplateValueSetIterator)
        While subtemplateValueSetIterator.MoveNext
            Me.Fractions.Add(ReadFraction(subtemplateValueSetIterator))
        End While
    End Sub

    Private Shared Function ReadFraction(iterator As XPathNodeIterator) As Fraction
        Dim num As Integer
        Dim den As Integer
        Dim order As Integer
        Dim hiddenNum As Boolean
        Dim hiddenDen As Boolean

        ' Also positional: each fraction element must carry order, numerator, denominator,
        ' hidden-numerator and hidden-denominator attributes in that order, and the last two must
        ' be text that CBool accepts, such as True or False.
        iterator.Current.MoveToFirstAttribute()
        order = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        num = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        den = Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        hiddenNum = CBool(iterator.Current.Value)
        iterator.Current.MoveToNextAttribute()
        hiddenDen = CBool(iterator.Current.Value)
        iterator.Current.MoveToParent()

        Dim fraction As New Fraction(num, den, order)
        fraction.HiddenNumerator = hiddenNum
        fraction.HiddenDenominator = hiddenDen
        Return fraction
    End Function

#Region "ICloneable Members"

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim clonedValueSet As EquivalentFractionsValueSet = DirectCast(MemberwiseClone(), EquivalentFractionsValueSet)
        ' MemberwiseClone copies only references, so BaseFraction stays the same object in both
        ' sets, while Fractions is replaced by whatever TCollection.Clone returns.
        clonedValueSet._Fractions = DirectCast(Me.Fractions.Clone(), TCollection(Of Fraction))
        Return clonedValueSet
    End Function

#End Region
End Class
End Namespace
