''' <summary>
''' The value sets of the program's options, activities and document parts.
''' </summary>
Namespace Enumerations

    ''' <summary>
    ''' Saved as the number of each member; "1" is read back as a decimal. The numbers match
    ''' AlgebraComponentTypeEnumeration and ComponentTypeEnumeration, so a component keeps its kind
    ''' when passed between them.
    ''' </summary>
    Public Enum AdvancedOpsComponentTypeEnumeration
        NumberInteger = 0
        NumberDecimal = 1
        Exponent = 3
        ExpSymbol = 4
        LeftParenthesis = 5
        RightParenthesis = 6
        LeftBracket = 7
        RightBracket = 8
        LeftCurlyBrace = 9
        RightCurlyBrace = 10
        SymbolMultiply = 11
        SymbolDivision = 12
        SymbolAddition = 13
        SymbolSubtraction = 14
        SymbolEquivalent = 15
        Solution = 16
    End Enum

    ''' <summary>
    ''' Same numbers as AdvancedOpsComponentTypeEnumeration for the kinds both have.
    ''' </summary>
    Public Enum AlgebraComponentTypeEnumeration
        NumberInteger = 0
        NumberDecimal = 1
        Variable = 2
        Exponent = 3
        LeftParenthesis = 5
        RightParenthesis = 6
        LeftBracket = 7
        RightBracket = 8
        LeftCurlyBrace = 9
        RightCurlyBrace = 10
        SymbolMultiply = 11
        SymbolDivision = 12
        SymbolAddition = 13
        SymbolSubtraction = 14
    End Enum

    Public Enum AlignmentEnumeration
        Left
        Center
        Right
    End Enum

    Public Enum AnglesEnumeration
        Inside
        Outside
        InsideAndOutside
    End Enum

    Public Enum AnglesIncrementEnumeration
        Degrees1
        Degrees5
        Degrees10
        Degrees15
    End Enum

    Public Enum AnglesTaskEnumeration
        Classify
        Measure
        ClassifyAndMeasure
    End Enum

    ''' <summary>
    ''' Read back by name from older saved answer banks.
    ''' </summary>
    Public Enum AnswerBankColumnsEnumeration
        One
        Two
        Three
        Four
    End Enum

    ''' <summary>
    ''' Letters of the answer bank entries. The values are those of NumberingStyle, which the
    ''' entries compare their numbering with.
    ''' </summary>
    Public Enum AnswerBankNumberingEnumeration
        Lowercase = NumberingStyle.Lower_Case_Letter
        Uppercase = NumberingStyle.Upper_Case_Letter
    End Enum

    ''' <summary>
    ''' Bit flags: several activity types can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum BeforeAfterBetweenActivityTypeEnumerations
        Before = 1
        After = 2
        BeforeAfter = 4
        Between = 8
    End Enum

    Public Enum CircleNumbersEnumeration
        Smallest
        Biggest
        SmallestBiggest
        Odd
        Even
    End Enum

    Public Enum CircleNumbersGroupingEnumeration
        Mixed
        Matched
    End Enum

    Public Enum CirclesDisplayedValuesEnumeration
        Radius
        Diameter
        RadiusAndDiameter
    End Enum

    Public Enum CirclesTaskEnumeration
        Circumference
        Area
        CircumferenceAndArea
    End Enum

    ''' <summary>
    ''' One member per row of the global color dialog, in its order.
    ''' </summary>
    Public Enum ColorChangeEnumeration
        Exercises
        AnswerBanks
        Numbering
        Instructions
        Titles
        TextBlocks
        Epigraphs
        TitleGroupFields
        TitleGroupTitle
        TitleGroupEpigraph
        TitleGroupInstructions
        GridLabels
        GridLines
        GraphLines
        NumberLines
        NumberLineLabels
    End Enum

    ''' <summary>
    ''' The kinds of a General.Component, numbered as in AlgebraComponentTypeEnumeration and
    ''' AdvancedOpsComponentTypeEnumeration.
    ''' </summary>
    Public Enum ComponentTypeEnumeration
        NumberInteger = 0
        NumberDecimal = 1
        Variable = 2
        Exponent = 3
        ExpSymbol = 4
        LeftParenthesis = 5
        RightParenthesis = 6
        LeftBracket = 7
        RightBracket = 8
        LeftCurlyBrace = 9
        RightCurlyBrace = 10
        SymbolMultiply = 11
        SymbolDivision = 12
        SymbolAddition = 13
        SymbolSubtraction = 14
        SymbolEquivalent = 15
        Solution = 16
    End Enum

    Public Enum ConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum

    Public Enum CubesTaskDifficultyEnumeration
        Level1
        Level2
        Level3
    End Enum

    ''' <summary>
    ''' RoundTo1 is 0, so the value plus 1 is the number of decimal places.
    ''' </summary>
    Public Enum DecimalRoundingEnumeration
        RoundTo1
        RoundTo2
        RoundTo3
        RoundTo4
        RoundTo5
        RoundTo6
    End Enum

    ''' <summary>
    ''' RoundTo2 is 0, so the value plus 2 is the number of decimal places.
    ''' </summary>
    Public Enum DecimalRoundingPercentEnumeration
        RoundTo2
        RoundTo3
        RoundTo4
        RoundTo5
        RoundTo6
    End Enum

    Public Enum DecimalsEnumeration
        None
        Decimals
        Mixed
    End Enum

    Public Enum DistributionEnumeration
        Normal
        Balanced
    End Enum

    Public Enum ElementTypeEnumeration
        ExerciseSet
        DesignElement
    End Enum

    Public Enum EncloseNegativesEnumeration
        None
        All
        Random
    End Enum

    Public Enum ExerciseFormatStyleEnumeration
        Standard
    End Enum

    ''' <summary>
    ''' Bit flags: several operations can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum FactFamiliesOperationEnumerations
        AdditionSubtraction = 1
        MultiplicationDivision = 2
    End Enum

    ''' <summary>
    ''' One member per row of the global font dialog, in its order.
    ''' </summary>
    Public Enum FontChangeEnumeration
        Exercises
        AnswerBanks
        Numbering
        Instructions
        Titles
        TextBlocks
        Epigraphs
        TitleGroupFields
        TitleGroupTitle
        TitleGroupEpigraph
        TitleGroupInstructions
        GridLabels
        NumberLineLabels
    End Enum

    ''' <summary>
    ''' Bit flags: 1 proper, 2 improper, 4 improper with no remainder.
    ''' </summary>
    <Flags()> _
    Public Enum FractionFormatEnumerations
        Proper = 1
        Improper = 2
        ImproperNoRemainder = 4
    End Enum

    ''' <summary>
    ''' FractionGrids shades the grid and asks for the fraction (shown as "Identify Fraction");
    ''' IdentifyFraction gives the fraction and the key shades it (shown as "Shade Fraction").
    ''' </summary>
    Public Enum FractionGridsTaskEnumeration
        FractionGrids
        IdentifyFraction
    End Enum

    Public Enum FractionRectanglesTaskEnumeration
        IdentifyFraction
        ShadeFraction
    End Enum

    Public Enum FractionStyleEnumerationExpanded
        MixedNumber
        ImproperFraction
        StandAlone
    End Enum

    ''' <summary>
    ''' Shown as Easy, Medium, Hard and Expert.
    ''' </summary>
    Public Enum GameLevelEnum
        VeryEasy
        Easy
        Medium
        Hard
    End Enum

    Public Enum HiddenValueDisplayStyleEnumeration
        Line
        Box
        Blank
    End Enum

    Public Enum HiddenValuesEnumeration
        Numerators
        Denominators
        Mixed
    End Enum

    ''' <summary>
    ''' The share of table cells given as hints: none, 10%, 20%, 25%, 33%, 50% or all of them.
    ''' </summary>
    Public Enum HintsEnumeration
        None
        Percent10
        Percent20
        Percent25
        Percent33
        Percent50
        Percent100
    End Enum

    ''' <summary>
    ''' Bit flags: 1 proper, 2 improper, 4 equivalent, 8 whole numbers.
    ''' </summary>
    <Flags()> _
    Public Enum IncludeEnumerations
        Proper = 1
        Improper = 2
        Equivalent = 4
        WholeNumbers = 8
    End Enum

    ''' <summary>
    ''' Bit flags: several operations can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum InequalitiesOperationsEnumeration
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    Public Enum InequalitiesVariableSideEnumeration
        LeftSide
        RightSide
        Mixed
    End Enum

    Public Enum InputOutputOperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>
    ''' Bit flags: 1 Addition, 2 Subtraction, 4 Multiplication, 8 Division.
    ''' </summary>
    <Flags()> _
    Public Enum InputOutputOperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    Public Enum ItemTypeEnumeration
        Exercise
        AnswerBank
        Instructions
        NumberLine
        Image
        ReferenceList
        TextLine
        Line
        Text
    End Enum

    Public Enum MagicSquaresSizeEnumeration
        ThreeXThree
        FourXFour
    End Enum

    Public Enum MatchingEnumeration
        Lines
        Letters
        LettersAndLines
    End Enum

    ''' <summary>
    ''' Bit flags: several tasks can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum MeanMedianModeEnumerations
        Mean = 1
        Median = 2
        Mode = 4
        Range = 8
    End Enum

    Public Enum MetricCategoryEnumeration
        Length
        Mass
        Capacity
    End Enum

    Public Enum MetricConversionDirectionEnumeration
        SmallToLarge
        SmallToLargest
        LargeToSmall
        LargeToSmallest
        Mixed
    End Enum

    Public Enum MetricLiterFormatEnumeration
        Lowercase
        Uppercase
    End Enum

    ''' <summary>
    ''' Bit flags: several operations can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum MixedBasicOpsEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    Public Enum MultiplicationTaskEnumeration
        FractionsOfWholeNumbers
        WholeNumbersXFractions
        Mixed
    End Enum

    Public Enum NumberingDirectionEnumeration
        ByRow
        ByColumn
    End Enum

    ''' <summary>
    ''' Period is 0, the default of a new exercise and of the document.
    ''' </summary>
    Public Enum NumberingStyle
        Period
        Parenthesis
        Circle
        None
        Lower_Case_Letter
        Upper_Case_Letter
    End Enum

    Public Enum NumberingSystemEnumeration
        None
        Document
        ExerciseSet
        ExerciseSetLetterOnly
    End Enum

    Public Enum NumberOfFractionsEnumeration
        One
        Two
        Three
    End Enum

    Public Enum ObjectTypeEnumeration
        Section
        Element
    End Enum

    ''' <summary>
    ''' Addition is 0, Subtraction 1, Multiplication 2 and Division 3, the codes the circle drills
    ''' and matching exercises store.
    ''' </summary>
    Public Enum OperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>
    ''' Bit flags: several operations can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum OperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
        MultiplicationAddition = 16
        MultiplicationSubtraction = 32
    End Enum

    Public Enum OrderEnumeration
        Random
        Ascending
        Descending
    End Enum

    Public Enum OrderingNumbersGroupingEnumeration
        Mixed
        Matched
    End Enum

    Public Enum OrderingNumbersOrderEnumeration
        LeastToGreatest
        GreatestToLeast
    End Enum

    Public Enum OrientationEnumeration
        Horizontal
        Vertical
    End Enum

    Public Enum PastePositionEnumeration
        PasteBefore
        PasteAfter
    End Enum

    Public Enum PercentAdvancedHiddenValueType
        Percent
        Number
        Answer
        Random
    End Enum

    Public Enum PercentBasicHiddenValueType
        Percent
        Number
        Answer
        Random
    End Enum

    ''' <summary>
    ''' Shown as Percent to Decimal, Decimal to Percent and Mixed.
    ''' </summary>
    Public Enum PercentDecimalConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum

    Public Enum PerimeterAreaFractionalEnumeration
        None
        Decimals
        Common
    End Enum

    ''' <summary>
    ''' Bit flags: several kinds of polygon can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum PerimeterAreaPolygonEnumerations
        Rectangles = 1
        RightTriangles = 2
        EquilateralTriangles = 4
        IsoscelesTriangles = 8
        ScaleneTriangles = 16
        LShapes = 32
        Parallelograms = 64
        Trapezoids = 128
    End Enum

    Public Enum PerimeterAreaTaskEnumeration
        Perimeter
        Area
        PerimeterArea
    End Enum

    Public Enum PerimeterAreaUnitSizeEnumeration
        Small
        Medium
        Large
    End Enum

    Public Enum PictureAlignmentEnumeration
        Left
        Right
    End Enum

    Public Enum PictureSizeModeEnumeration
        Normal
        Stretch
    End Enum

    ''' <summary>
    ''' In IdentifyPoints the table asks for the coordinates of the drawn points; in PlotPoints it
    ''' gives them.
    ''' </summary>
    Public Enum PlotLinesTaskEnumeration
        IdentifyPoints
        PlotPoints
    End Enum

    Public Enum PolygonsTaskEnumeration
        Identify
        IdentifySidesVertices
    End Enum

    Public Enum PreAlgebraVariableSideEnumeration
        Left
        Right
        Mixed
    End Enum

    ''' <summary>
    ''' Grid property ids of the edit buttons. The grid passes the id of the clicked row, so each
    ''' value must match the id given to AppendProperty.
    ''' </summary>
    Public Enum PropertyIdEnumeration
        ButtonEditInstructionsFont = 7
        ButtonEditElement1 = 12
        ButtonEditElement2 = 13
        ButtonEditElement3 = 14
        ButtonEditFont = 15
        ButtonEditTitleGroupFieldsFont = 16
        ButtonEditTitleGroupTitleFont = 17
        ButtonEditTitleGroupEpigraphFont = 18
    End Enum

    ''' <summary>
    ''' Grid property ids as the other exercise sets give them: 1 a plain or list row, 2 a checkbox,
    ''' 3 radio buttons, 4 an up/down that steps by 1, 12 an edit button.
    ''' </summary>
    Public Enum PropertyItemType
        List = 1
        SubCategory = 1
        CheckBox = 2
        RadioButtonList = 3
        Updown = 4
        Font = 12
    End Enum

    ''' <summary>
    ''' Compared by name (ToString) when a grid value changes.
    ''' </summary>
    Public Enum PropertyTagEnumeration
        ExerciseSetGenerate
        ExerciseSetUpdate
        ExerciseSetUpdateSecondary
        Refresh
        ChangePage
        Category
    End Enum

    ''' <summary>
    ''' Grid property ids as the other exercise sets give them: 1 a plain row, 3 radio buttons, 12
    ''' an edit button, 8001 the decimals editor.
    ''' </summary>
    Public Enum PropertyType
        Numeric = 1
        ListItem = 3
        [Default] = 12
        TextEdit = 8001
    End Enum

    Public Enum QuickFactsOperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>
    ''' Bit flags: 1 Addition, 2 Subtraction, 4 Multiplication, 8 Division.
    ''' </summary>
    <Flags()> _
    Public Enum QuickFactsOperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    ''' <summary>
    ''' Regrouping in one column: No, Yes or Random (the grid shows three choices per column).
    ''' </summary>
    Public Enum RegroupingEnumeration
        No
        Yes
        Random
    End Enum

    Public Enum RegroupingMultiplicationEnumeration
        None
        TwoByOne
        ThreeByOne
        FourByOne
    End Enum

    Public Enum RomanNumeralsConversionType
        ArabicToRoman
        RomanToArabic
        Mixed
    End Enum

    ''' <summary>
    ''' Bit flags: 1 square, 2 cube, 4 fourth, 8 fifth and 16 sixth roots.
    ''' </summary>
    <Flags()> _
    Public Enum RootTypeEnumerations
        Two = 1
        Three = 2
        Four = 4
        Five = 8
        Six = 16
    End Enum

    ''' <summary>
    ''' Bit flags: 1 tens, 2 hundreds, 4 thousands, 8 ten thousands.
    ''' </summary>
    <Flags()> _
    Public Enum RoundingEnumerations
        Tens = 1
        Hundreds = 2
        Thousands = 4
        TenThousands = 8
    End Enum

    ''' <summary>
    ''' Common rounds the midpoint away from zero; Unbiased rounds it to the nearest even digit.
    ''' </summary>
    Public Enum RoundingMethodEnumeration
        Common
        Unbiased
    End Enum

    ''' <summary>
    ''' The two single tasks are 0 and 1, so Mixed can draw one of them at random.
    ''' </summary>
    Public Enum ScientificNotationTaskEnumeration
        NotationToNumber
        NumberToNotation
        Mixed
    End Enum

    Public Enum SectionTypeEnumeration
        OneColumn
        TwoColumn
        AutoColumn
    End Enum

    Public Enum TagTypeEnumeration
        None
        NameMale
        NameFemale
        ProblemObject
        Number
        Answer
        Name
        NumericValue
        Symbol
        Pi
        Exponent
        LeftParenthesis
        RightParenthesis
        LeftBracket
        RightBracket
    End Enum

    Public Enum TaskEnumeration
        WholeNumbersByFractions
        FractionsByWholeNumbers
        Mixed
    End Enum

    ''' <summary>
    ''' Bit flags: several clock faces can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum TellingTimeClockFaceEnumerations
        Standard = 1
        Minimal = 2
        RomanNumeral = 4
        NoMinuteTicks = 8
    End Enum

    Public Enum TellingTimeConversionEnumeration
        DigitalToAnalog
        AnalogToDigital
        Mixed
    End Enum

    Public Enum TellingTimeIncrementEnumeration
        Minute1
        Minutes5
        Minutes10
        Minutes15
        Minutes30
        Minutes60
    End Enum

    Public Enum TimeClockEnumeration
        Hour12
        Hour24
    End Enum

    Public Enum TimeConversionRemaindersEnumeration
        Remainders
        NoRemainders
        DecimalRemainders
    End Enum

    Public Enum TimeFormat24HourEnumeration
        Colon
        NoColon
    End Enum

    ''' <summary>
    ''' Bit flags: several clock faces can be ticked at once.
    ''' </summary>
    <Flags()> _
    Public Enum TimePassagesClockFaceEnumerations
        Standard = 1
        Minimal = 2
        RomanNumeral = 4
        NoMinuteTicks = 8
    End Enum

    Public Enum TimePassagesIncrementEnumeration
        Minute1
        Minutes5
        Minutes10
        Minutes15
        Minutes30
        Minutes60
    End Enum

    ''' <summary>
    ''' The two single tasks are 0 and 1, so Mixed can draw one of them at random.
    ''' </summary>
    Public Enum TimePassagesTaskEnumeration
        TimeFuture
        TimePast
        Mixed
    End Enum

    Public Enum USMeasureConversionDirectionEnumeration
        SmallLarge
        LargeSmall
        Mixed
    End Enum

    Public Enum USMeasureRemaindersEnumeration
        Remainders
        NoRemainders
        DecimalRemainders
    End Enum

    ''' <summary>
    ''' The stored VerticalDivisionFormat: 0 standard, 1 the Spanish layout.
    ''' </summary>
    Public Enum VerticalDivisionEnum
        Standard
        Spanish
    End Enum

    Public Enum VolumeFractionalEnumeration
        None
        Decimals
        Common
    End Enum

    Public Enum VolumeTaskEnumeration
        Volume
        SurfaceArea
        Both
    End Enum

End Namespace
