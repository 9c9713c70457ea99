' Holds an angle exercise's data: the base and sweep angles in degrees, the task type, and the
' answer text derived from them. CalculateSolution rebuilds the answer from the sweep and the
' task, and must be rerun after either changes. WriteXml and ReadXml store the base, the sweep and
' the solution as attributes of a valueSet element; the task is not stored.
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.XPath

Public Class AnglesValueSet
    Implements ICloneable

#Region "Class Level Variables"
    Private _angleBase As Integer
    Property AngleBase() As Integer
        Get
            Return _angleBase
        End Get
        Set(ByVal value As Integer)
            _angleBase = value
        End Set
    End Property

    Private _angleSweep As Integer
    Property AngleSweep() As Integer
        Get
            Return _angleSweep
        End Get
        Set(ByVal value As Integer)
            _angleSweep = value
        End Set
    End Property

    Private _solution As String
    Property Solution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
        End Set
    End Property

    Private _task As AnglesTaskEnumeration
    Property Task() As AnglesTaskEnumeration
        Get
            Return _task
        End Get
        Set(ByVal value As AnglesTaskEnumeration)
            _task = value
        End Set
    End Property
#End Region

#Region "Class Functions"
    ''' <summary>
    ''' The sweep is classified by cases tried in order: exactly 90 is Right, anything below 90
    ''' (including zero and negative values) is Acute, 91 to 179 is Obtuse, 180 is Straight and
    ''' anything above 180 is Reflex. For sweep 120 and ClassifyAndMeasure, the result is 120
    ''' followed by Chr(186), a space and Obtuse. A task that matches no case leaves Solution
    ''' unchanged.
    ''' </summary>
    Public Sub CalculateSolution()
        Dim angleClassification As String = String.Empty

        Select Case AngleSweep
            Case 90
                angleClassification = "Right"
            Case Is < 90
                angleClassification = "Acute"
            Case 91 To 179
                angleClassification = "Obtuse"
            Case 180
                angleClassification = "Straight"
            Case Is > 180
                angleClassification = "Reflex"
        End Select

        Select Case Task
            Case AnglesTaskEnumeration.Classify
                Solution = angleClassification
            Case AnglesTaskEnumeration.Measure
                Solution = AngleSweep & Chr(186)
            Case AnglesTaskEnumeration.ClassifyAndMeasure
                Solution = AngleSweep & Chr(186) & " " & angleClassification
        End Select
    End Sub

    Public Function WriteXml(ByVal writer As XmlTextWriter) As XmlTextWriter
        If writer IsNot Nothing Then
            writer.WriteStartElement("valueSet")
            writer.WriteAttributeString("angleBase", AngleBase.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("angleSweep", AngleSweep.ToString(CultureInfo.InvariantCulture))
            writer.WriteAttributeString("solution", Solution)
            writer.WriteEndElement()
        End If

        Return writer
    End Function
    ''' <summary>
    ''' Attributes are read by position, not by name, so they must arrive in the order WriteXml
    ''' writes them: base, then sweep, then solution.
    ''' </summary>
    Public Sub ReadXml(ByVal iterator As XPathNodeIterator)
        If iterator IsNot Nothing Then
            iterator.Current.MoveToFirstAttribute()
            AngleBase = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            AngleSweep = MyMath.Utilities.IntegerStringToInvariantInteger(iterator.Current.Value)

            iterator.Current.MoveToNextAttribute()
            Solution = iterator.Current.Value
        End If
    End Sub

    ''' <summary>
    ''' All fields are value types or immutable strings, so the memberwise copy is independent of
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return DirectCast(MyBase.MemberwiseClone(), AnglesValueSet)
    End Function
#End Region

End Class
