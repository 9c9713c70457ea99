Imports System.Xml
Imports System.Xml.XPath

Namespace Coordinates
    ''' <summary>
    ''' The line settings (axis maxima, slope and intercept) and the coordinates whose solutions
    ''' fill a PlotLinesTable.
    ''' </summary>
    Public Class PlotLinesValueSet
        Implements ICloneable

        '''<summary>
        ''' Gets or sets the y-axis maximum value.
        '''</summary>
        Public Property YAxisMaxValue As Integer

        '''<summary>
        ''' Gets or sets the x-axis maximum value.
        '''</summary>
        Public Property XAxisMaxValue As Integer

        '''<summary>
        ''' Gets or sets the slope.
        '''</summary>
        Public Property Slope As Single

        '''<summary>
        ''' Gets or sets the intercept.
        '''</summary>
        Public Property Intercept As Integer

        '''<summary>
        ''' Gets or sets the coordinates.
        '''</summary>
        Public Property Coordinates As New MyCollections.TCollection(Of PlotLinesCoordinate)

        '''<summary>
        ''' Calculates the table's equation solutions.
        '''</summary>
        Public Sub CalculateSolution()
            '***
            'Purpose: determines and sets the table's coordiantes and their solutions
            '
            '***
            For index As Integer = 0 To Me.Coordinates.Count - 1
                Me.Coordinates(index).CalculateSolution()
                ' Labels follow position, with index 0 getting the letter for 1. Reordering or
                ' removing coordinates therefore changes the labels on the next call.
                Me.Coordinates(index).Label = MyMath.Utilities.GetLetterForNumber(index + 1)
            Next
        End Sub

        '''<summary>
        ''' Writes the value set to the XML element.
        '''</summary>
        Public Function WriteXml(ByVal writer As System.Xml.XmlTextWriter) As XmlTextWriter
            '***
            'Purpose: writes the value set as an XML element
            '
            '***
            If Not writer Is Nothing Then
                writer.WriteStartElement("valueSet")
                writer.WriteAttributeString("xAxisMaxValue", Me.XAxisMaxValue)
                writer.WriteAttributeString("yAxisMaxValue", Me.YAxisMaxValue)
                writer.WriteAttributeString("intercept", Me.Intercept)
                ' Slope is written with the invariant culture, so its decimal separator is always
                ' a period.
                writer.WriteAttributeString("slope", Me.Slope.ToString(System.Globalization.CultureInfo.InvariantCulture))

                Me.Coordinates.WriteXml(writer, "Coordinates")

                writer.WriteEndElement()
            End If
            ' The same writer is returned for chaining. With a null writer nothing is written and
            ' Nothing is returned.
            Return writer

        End Function

        '''<summary>
        ''' Reads the value set from the XML element.
        '''</summary>
        Public Sub ReadXml(ByVal myIterator As XPathNodeIterator)
            '***
            'Purpose: reads the value set from an XML element
            '
            '***
            If Not myIterator Is Nothing Then
                Dim fValue As Single = 1.0

                ' MoveToFirstAttribute puts the navigator on the first attribute, so that
                ' attribute is handled here and the loop then moves through the rest.
                myIterator.Current.MoveToFirstAttribute()
                ' Names are compared in lower case, so attribute case does not matter. Unknown
                ' attributes are ignored, and any that are missing keep their current values.
                Select Case myIterator.Current.Name.ToLowerInvariant
                    Case "xAxisMaxValue".ToLowerInvariant
                        ' The implicit conversion from string to Integer throws on text that is
                        ' not numeric.
                        Me.XAxisMaxValue = myIterator.Current.Value
                    Case "yAxisMaxValue".ToLowerInvariant
                        Me.YAxisMaxValue = myIterator.Current.Value
                    Case "intercept".ToLowerInvariant
                        Me.Intercept = myIterator.Current.Value
                    Case "slope".ToLowerInvariant
                        ' An unparsable slope leaves Slope unchanged.
                        If Single.TryParse(myIterator.Current.Value, System.Globalization.NumberStyles.Float Or System.Globalization.NumberStyles.AllowThousands, System.Globalization.CultureInfo.InvariantCulture, fValue) = True Then
                            Me.Slope = fValue
                        End If
                End Select
                Do While myIterator.Current.MoveToNextAttribute()
                    Select Case myIterator.Current.Name.ToLowerInvariant
                        Case "xAxisMaxValue".ToLowerInvariant
                            Me.XAxisMaxValue = myIterator.Current.Value
                        Case "yAxisMaxValue".ToLowerInvariant
                            Me.YAxisMaxValue = myIterator.Current.Value
                        Case "intercept".ToLowerInvariant
                            Me.Intercept = myIterator.Current.Value
                        Case "slope".ToLowerInvariant
                            If Single.TryParse(myIterator.Current.Value, System.Globalization.NumberStyles.Float Or System.Globalization.NumberStyles.AllowThousands, System.Globalization.CultureInfo.InvariantCulture, fValue) = True Then
                                Me.Slope = fValue
                            End If
                    End Select
                Loop
                ' This goes back from the attribute to the element, so the Coordinates are read
                ' from its children.
                myIterator.Current.MoveToParent()

                Me.Coordinates.ReadXml(myIterator, "Coordinates", "Coordinates.PlotLinesCoordinate")
            End If

        End Sub

        ''' <summary>
        ''' Copies the value set
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            '***
            'Purpose: copies the value set
            '
            '***
            ' This is a shallow copy, so the clone shares the Coordinates collection with this
            ' set.
            Return MyBase.MemberwiseClone
        End Function

    End Class
End Namespace
