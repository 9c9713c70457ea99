Option Strict On
Option Explicit On
Namespace Structures
''' <summary>
''' As a Structure it is copied on assignment, so setting a flag on a copy leaves the original
''' unchanged. All nine flags start False.
''' </summary>
Public Structure ApplyFormatChange

  ''' <summary>
  ''' Backing fields for the nine flags; the properties below read and write them with no checks, so
  ''' all 512 (2^9) combinations of flags are valid values.
  ''' </summary>
  Private _exercises As Boolean
  Private _numbering As Boolean
  Private _instructions As Boolean
  Private _answerBanks As Boolean
  Private _textBlocks As Boolean
  Private _quotes As Boolean
  Private _titles As Boolean
  Private _dividerLines As Boolean
  Private _layoutTables As Boolean

  ''' <summary>
  ''' Each property is a plain pass-through to its field. Assigning through it needs a variable or
  ''' field holding the structure, because Visual Basic rejects setting a property on a structure
  ''' value returned by another property.
  ''' </summary>
  Public Property Exercises() As Boolean
    Get
      Return _exercises
    End Get
    Set(ByVal Value As Boolean)
      _exercises = Value
    End Set
  End Property

  Public Property Numbering() As Boolean
    Get
      Return _numbering
    End Get
    Set(ByVal Value As Boolean)
      _numbering = Value
    End Set
  End Property

  Public Property Instructions() As Boolean
    Get
      Return _instructions
    End Get
    Set(ByVal Value As Boolean)
      _instructions = Value
    End Set
  End Property

  Public Property AnswerBanks() As Boolean
    Get
      Return _answerBanks
    End Get
    Set(ByVal Value As Boolean)
      _answerBanks = Value
    End Set
  End Property

  Public Property TextBlocks() As Boolean
    Get
      Return _textBlocks
    End Get
    Set(ByVal Value As Boolean)
      _textBlocks = Value
    End Set
  End Property

  Public Property Quotes() As Boolean
    Get
      Return _quotes
    End Get
    Set(ByVal Value As Boolean)
      _quotes = Value
    End Set
  End Property

  Public Property Titles() As Boolean
    Get
      Return _titles
    End Get
    Set(ByVal Value As Boolean)
      _titles = Value
    End Set
  End Property

  Public Property DividerLines() As Boolean
    Get
      Return _dividerLines
    End Get
    Set(ByVal Value As Boolean)
      _dividerLines = Value
    End Set
  End Property

  Public Property LayoutTables() As Boolean
    Get
      Return _layoutTables
    End Get
    Set(ByVal Value As Boolean)
      _layoutTables = Value
    End Set
  End Property


  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    ' Nothing or any other runtime type gives False; once the types match, obj is a boxed
    ' ApplyFormatChange, so the DirectCast below cannot throw.
    If obj Is Nothing OrElse Not Me.GetType().Equals(obj.GetType()) Then
      Return False
    Else
      ' Delegating to the = operator keeps Equals and = in agreement for every pair of values.
      Return Me = DirectCast(obj, ApplyFormatChange)
    End If
  End Function

  ''' <summary>
  ''' A constant keeps hashing consistent with Equals, since any two equal values both get 0.
  ''' </summary>
  Public Overrides Function GetHashCode() As Int32
    ' stop getting warning messages
    Return 0
  End Function

  ''' <summary>
  ''' And evaluates all nine comparisons without stopping early, but the result matches a
  ''' short-circuit test. For example, values that differ only in Quotes give False.
  ''' </summary>
  Public Shared Operator =(ByVal obj1 As ApplyFormatChange, ByVal obj2 As ApplyFormatChange) As Boolean
    ' Two values are equal only when all nine flags match.
    If obj1.Exercises = obj2.Exercises And _
      obj1.Numbering = obj2.Numbering And _
      obj1.Instructions = obj2.Instructions And _
      obj1.AnswerBanks = obj2.AnswerBanks And _
      obj1.TextBlocks = obj2.TextBlocks And _
      obj1.Quotes = obj2.Quotes And _
      obj1.Titles = obj2.Titles And _
      obj1.DividerLines = obj2.DividerLines And _
      obj1.LayoutTables = obj2.LayoutTables Then
      Return True
    Else
      Return False
    End If
  End Operator

  ''' <summary>
  ''' AndAlso stops at the first differing flag and returns True. Two default values, with all flags
  ''' False, match on every flag and return False.
  ''' </summary>
  Public Shared Operator <>(ByVal obj1 As ApplyFormatChange, ByVal obj2 As ApplyFormatChange) As Boolean
    ' This must stay the exact negation of =. A flag added to the structure has to be compared in
    ' both operators, or = and <> can disagree.
    If obj1.Exercises = obj2.Exercises AndAlso _
        obj1.Numbering = obj2.Numbering AndAlso _
        obj1.Instructions = obj2.Instructions AndAlso _
        obj1.AnswerBanks = obj2.AnswerBanks AndAlso _
        obj1.TextBlocks = obj2.TextBlocks AndAlso _
        obj1.Quotes = obj2.Quotes AndAlso _
        obj1.Titles = obj2.Titles AndAlso _
        obj1.DividerLines = obj2.DividerLines AndAlso _
        obj1.LayoutTables = obj2.LayoutTables Then
      Return False
    Else
      Return True
    End If
  End Operator

End Structure
End Namespace
