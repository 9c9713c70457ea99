Namespace Enumerations

    Public Enum AdvancedOpsComponentTypeEnumeration
        NumberInteger
        NumberDecimal
        Exponent
        ExpSymbol
        LeftParenthesis
        RightParenthesis
        LeftBracket
        RightBracket
        LeftCurlyBrace
        RightCurlyBrace
        SymbolMultiply
        SymbolDivision
        SymbolAddition
        SymbolSubtraction
        SymbolEquivalent
        Solution
    End Enum

    Public Enum AlgebraComponentTypeEnumeration
        NumberInteger
        NumberDecimal
        Variable
        Exponent
        LeftParenthesis
        RightParenthesis
        LeftBracket
        RightBracket
        LeftCurlyBrace
        RightCurlyBrace
        SymbolMultiply
        SymbolDivision
        SymbolAddition
        SymbolSubtraction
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

    Public Enum ColorChangeEnumeration
        Numbering
        Epigraphs
        NumberLines
        NumberLineLabels
        TextBlocks
        Titles
        TitleGroupFields
        TitleGroupTitle
        TitleGroupEpigraph
        TitleGroupInstructions
        GraphLines
        GridLabels
        GridLines
    End Enum

    Public Enum ComponentTypeEnumeration
        None
    End Enum

    Public Enum ConversionType
        FractionToDecimal
        DecimalToFraction
        Mixed
    End Enum

    Public Enum CountingHintsEnumeration
        None
    End Enum

    Public Enum CubesTaskDifficultyEnumeration
        Level1
        Level2
        Level3
    End Enum

    Public Enum DecimalRoundingEnumeration
        RoundTo1
        RoundTo2
        RoundTo3
        RoundTo4
        RoundTo5
        RoundTo6
    End Enum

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
        None
    End Enum

    <Flags()> _
    Public Enum FactFamiliesOperationEnumerations
        AdditionSubtraction = 1
        MultiplicationDivision = 2
    End Enum

    Public Enum FontChangeEnumeration
        Numbering
        Epigraphs
        NumberLineLabels
        TextBlocks
        Titles
        TitleGroupFields
        TitleGroupTitle
        TitleGroupEpigraph
        TitleGroupInstructions
        GridLabels
    End Enum

    <Flags()> _
    Public Enum FractionFormatEnumerations
        Proper = 1
        Improper = 2
        ImproperNoRemainder = 4
    End Enum

    Public Enum FractionGridsTaskEnumeration
        IdentifyFraction
        FractionGrids
    End Enum

    Public Enum FractionRectanglesTaskEnumeration
        IdentifyFraction
        ShadeFraction
    End Enum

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

    Public Enum HintsEnumeration
        None
        Percent10
        Percent20
        Percent25
        Percent33
        Percent50
        Percent100
    End Enum

    <Flags()> _
    Public Enum IncludeEnumerations
        Proper = 1
        Improper = 2
        Equivalent = 4
        WholeNumbers = 8
    End Enum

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

    Public Enum NumberOfFractionsEnumeration
        One
        Two
        Three
    End Enum

    Public Enum NumberingDirectionEnumeration
        ByRow
        ByColumn
    End Enum

    Public Enum NumberingSystemEnumeration
        Document
        ExerciseSet
        ExerciseSetLetterOnly
        None
    End Enum

    Public Enum ObjectTypeEnumeration
        Section
        Element
    End Enum

    Public Enum OperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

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

    Public Enum PropertyIdEnumeration
        ButtonEditElement1
        ButtonEditElement2
        ButtonEditElement3
        ButtonEditFont
        ButtonEditTitleGroupTitleFont
        ButtonEditTitleGroupFieldsFont
        ButtonEditTitleGroupEpigraphFont
        ButtonEditInstructionsFont
    End Enum

    Public Enum QuickFactsOperationEnumeration
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    <Flags()> _
    Public Enum QuickFactsOperationEnumerations
        Addition = 1
        Subtraction = 2
        Multiplication = 4
        Division = 8
    End Enum

    Public Enum RegroupingEnumeration
        No
        Yes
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

    <Flags()> _
    Public Enum RootTypeEnumerations
        Two = 1
        Three = 2
        Four = 4
        Five = 8
        Six = 16
    End Enum

    <Flags()> _
    Public Enum RoundingEnumerations
        Tens = 1
        Hundreds = 2
        Thousands = 4
        TenThousands = 8
    End Enum

    Public Enum RoundingMethodEnumeration
        Common
    End Enum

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
        Name
        NameMale
        NameFemale
        ProblemObject
        Number
        NumericValue
        Answer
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

    Public Enum NumberingStyle
        None
        Period
        Parenthesis
        Circle
        Upper_Case_Letter
        Lower_Case_Letter
    End Enum

    Public Enum FractionStyleEnumerationExpanded
        MixedNumber
        ImproperFraction
        StandAlone
    End Enum

    Public Enum AnswerBankColumnsEnumeration
        One
        Two
        Three
    End Enum

    Public Enum AnswerBankNumberingEnumeration
        Lowercase
        Uppercase
    End Enum

    Public Enum PropertyTagEnumeration
        None
        Category
        Refresh
        ExerciseSetGenerate
        ExerciseSetUpdate
        ExerciseSetUpdateSecondary
        ChangePage
    End Enum

End Namespace
