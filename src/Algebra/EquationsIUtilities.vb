' Shared helpers for loading equation resources: path checking, XML file loading, a built-in list
' of equation patterns, and checking a file's declared activity type. A caller can run a path
' through VerifyFilePath, pass the result to GetXmlDocument, and give a navigator over the loaded
' document to FileIsMatch. None of these helpers keeps state between calls.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace Algebra
    Module EquationsIUtilities

        ''' <summary>
        ''' Returns the path unchanged only when it is non-empty and names an existing file, and
        ''' returns String.Empty otherwise. In VB a Nothing string also equals String.Empty, so
        ''' Nothing returns String.Empty here as well.
        ''' </summary>
        Public Function VerifyFilePath(ByVal filePath As String) As String
            If filePath = String.Empty Then Return String.Empty
            If Not System.IO.File.Exists(filePath) Then Return String.Empty
            Return filePath
        End Function

        ''' <summary>
        ''' Returns Nothing instead of throwing when the file cannot be opened or is not well-formed
        ''' XML, so every caller must check the result.
        ''' </summary>
        Public Function GetXmlDocument(ByVal filePath As String) As XmlDocument
            Dim xResource As New XmlDocument
            ' With no resolver, loading does not fetch external DTDs or entities referenced by the
            ' file.
            xResource.XmlResolver = Nothing
            Dim filestream As IO.FileStream
            Try
                ' FileShare.None opens the file exclusively, so the open fails with an
                ' IOException, and this returns Nothing, while another process has it open.
                filestream = IO.File.Open(filePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Catch ae As ArgumentNullException
                Return Nothing
            Catch aoore As ArgumentOutOfRangeException
                Return Nothing
            Catch iae As ArgumentException
                Return Nothing
            Catch uae As UnauthorizedAccessException
                Return Nothing
            Catch nse As NotSupportedException
                Return Nothing
            Catch dnfe As IO.DirectoryNotFoundException
                Return Nothing
            Catch pte As IO.PathTooLongException
                Return Nothing
            Catch fnfe As IO.FileNotFoundException
                Return Nothing
            Catch ie As IO.IOException
                Return Nothing
            End Try
            Try
                xResource.Load(filestream)
            Catch xe As XmlException
                filestream.Close()
                Return Nothing
            End Try
            filestream.Close()
            Return xResource
        End Function

        ''' <summary>
        ''' Builds a fresh list of pattern templates on every call. Callers can edit the result
        ''' without affecting later calls.
        ''' </summary>
        Public Function GetDefaultPatterns() As TCollection(Of PatternItem)
            Dim defaultPatterns As New TCollection(Of PatternItem)
            ' Each pattern gets its own new PatternItem before Add. Reusing one instance would put
            ' the same object in the list several times.
            Dim pItem As New PatternItem()

            pItem.Value = "v + n"
            ' Only the first four patterns set Active explicitly. Every later item keeps whatever
            ' Active value a new PatternItem starts with.
            pItem.Active = True
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "v - n"
            pItem.Active = True
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n + v"
            pItem.Active = True
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n - v"
            pItem.Active = True
            defaultPatterns.Add(pItem)

            'Two step equations
            pItem = New PatternItem()
            pItem.Value = "n * v + n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v - n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n + n * v"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n + v * n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v + v"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v - v"
            defaultPatterns.Add(pItem)

            'Two step equations - containing parenthesis
            pItem = New PatternItem()
            pItem.Value = "n * (n + v)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * (n - v)"
            defaultPatterns.Add(pItem)

            'Two step equations - containing decimals
            pItem = New PatternItem()
            pItem.Value = "n * v + d"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "d * v + d"
            defaultPatterns.Add(pItem)

            'Three step equations
            pItem = New PatternItem()
            pItem.Value = "v + d + n * v"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v + n * v - n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v + n - n * v"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v + n * v + n * v"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v - n + n * v"
            defaultPatterns.Add(pItem)

            'Three step equations - containing parenthesis
            pItem = New PatternItem()
            pItem.Value = "n + (n * v + n)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * v + n + (n * v - n)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n * (n * v - n) + n * (n + v)"
            defaultPatterns.Add(pItem)

            'Four step equations
            pItem = New PatternItem()
            pItem.Value = "(n * v + n) + (n * v - n)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "(n * v + n) + (n * v + n)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n + (n * v + n) - n + (n * v)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "(n + n * v) + (n * v - n) - (n + n * v)"
            defaultPatterns.Add(pItem)

            'Level1, containing exponents
            pItem = New PatternItem()
            pItem.Value = "ne + ve"
            defaultPatterns.Add(pItem)

            'Level1, containing exponents
            pItem = New PatternItem()
            pItem.Value = "ve + v - n"
            defaultPatterns.Add(pItem)

            'Level2, containing exponents on multiple variables with +
            pItem = New PatternItem()
            pItem.Value = "n * ve + n * ve"
            defaultPatterns.Add(pItem)

            'Level2, containing exponents and parenthesis
            pItem = New PatternItem()
            pItem.Value = "(ve + n) - n * (n + v)"
            defaultPatterns.Add(pItem)

            'Patterns with implied operators
            pItem = New PatternItem()
            pItem.Value = "nv + n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "v(n + v)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n(vn)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "(vn)(nv)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n / v + n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "(vn)e"
            defaultPatterns.Add(pItem)

            'New Patterns for Fractions
            pItem = New PatternItem()
            pItem.Value = "n / v"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "v / n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n / (v + n)"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "(v + n) / n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            ' Braces group whole numerator and denominator expressions around the " / " in this
            ' and the following fraction patterns.
            pItem.Value = "{n + v} / {v + n}"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "{n + n } / {v + n}"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n + {n} / {v} + ne"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n + {n + v} / {v * n} - n"
            defaultPatterns.Add(pItem)

            ' more fraction patterns

            pItem = New PatternItem()
            pItem.Value = "{n} / {v}"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "{v} / {n}"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "{v} / {n} + n"
            defaultPatterns.Add(pItem)

            pItem = New PatternItem()
            pItem.Value = "n + {v} / {n}"
            defaultPatterns.Add(pItem)

            ' Items come back in the order they were added above.
            Return defaultPatterns
        End Function

        ''' <summary>
        ''' Reads the activity element under the first Info element in the given namespace and
        ''' reports whether its text equals matchFileType.
        ''' </summary>
        Public Function FileIsMatch(ByVal navigator As XPathNavigator, ByVal matchFileType As String) As Boolean
            ' Passing True for matchSelf lets the navigator's own node count as the Info element
            ' when it is one.
            Dim iterator As XPathNodeIterator = navigator.SelectDescendants("Info", "http://www.zallalor.com", True)
            iterator.MoveNext()
            ' Replaces the iterator with one over the Info element's child elements only, so text
            ' and comment nodes are skipped.
            iterator = iterator.Current.SelectChildren(XPathNodeType.Element)
            Dim activity As String = String.Empty
            If iterator.Count > 0 Then
                While iterator.MoveNext()
                    ' Name is the qualified name, so only an unprefixed activity element matches.
                    ' If there are several, the last one's value wins.
                    Select Case iterator.Current.Name
                        Case "activity"
                            activity = iterator.Current.Value
                    End Select
                End While
            End If
            ' Comparison uses VB's = operator on strings. When no activity element is found,
            ' activity is still String.Empty at this point.
            If Not (activity = matchFileType) Then Return False
            Return True
        End Function
    End Module
End Namespace
