Imports ZallaLor.MathResourceStudio6.MyCollections

Namespace WordProblems
Friend Module ProblemUtilities

    ''' <summary>
    ''' Loads objects from an XML data file. An empty path, an unreadable document, a file of
    ''' another type, or a file that yields no objects all give the default objects instead.
    ''' </summary>
    Public Function LoadObjects(filePath As String) As TCollection(Of ProblemObject)

        Dim result As New TCollection(Of ProblemObject)

        If filePath = String.Empty Then
            Return GetDefaultObjects()
        End If

        'Reading from file does not require changing file attributes.
        Dim doc As New Xml.XmlDocument
        doc = GetNewXmlDocumentForRead(filePath)

        If doc Is Nothing Then
            Return GetDefaultObjects()
        End If

        Dim nav As Xml.XPath.XPathNavigator = doc.CreateNavigator

        ' Both type names are accepted as object files.
        If Not DataFileTypeIsMatch(nav, "ProblemObjects") AndAlso
            Not DataFileTypeIsMatch(nav, "WordProblemObjects") Then
            Return GetDefaultObjects()
        End If

        Dim iterator As Xml.XPath.XPathNodeIterator = nav.SelectDescendants("Objects", "http://www.zallalor.com", True)
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If iterator.Count > 0 Then
            Dim problemObject As ProblemObject
            While iterator.MoveNext
                ' An entry that throws InvalidCastException while reading is skipped, and the
                ' remaining entries still load.
                Try
                    problemObject = New ProblemObject
                    problemObject.ReadXml(iterator)
                    result.Add(problemObject)
                Catch ex As InvalidCastException
                    'Do not fail to load app because of a problem with one object.
                End Try
                iterator.Current.MoveToParent()
            End While
        End If

        If result.Count = 0 Then
            Return GetDefaultObjects()
        End If

        Return DirectCast(result.Clone(), TCollection(Of ProblemObject))

    End Function

    Public Function GetDefaultObjects() As TCollection(Of ProblemObject)

        Dim result As New TCollection(Of ProblemObject)

        Dim problemObject As ProblemObject

        problemObject = New ProblemObject
        problemObject.Singular = "apple"
        problemObject.Plural = "apples"
        result.Add(problemObject)

        problemObject = New ProblemObject
        problemObject.Singular = "pear"
        problemObject.Plural = "pears"
        result.Add(problemObject)

        problemObject = New ProblemObject
        problemObject.Singular = "ball"
        problemObject.Plural = "balls"
        result.Add(problemObject)

        problemObject = New ProblemObject
        problemObject.Singular = "marble"
        problemObject.Plural = "marbles"
        result.Add(problemObject)

        problemObject = New ProblemObject
        problemObject.Singular = "peach"
        problemObject.Plural = "peaches"
        result.Add(problemObject)

        problemObject = New ProblemObject
        problemObject.Singular = "plum"
        problemObject.Plural = "plums"
        result.Add(problemObject)

        problemObject = New ProblemObject
        problemObject.Singular = "orange"
        problemObject.Plural = "oranges"
        result.Add(problemObject)

        Return DirectCast(result.Clone(), TCollection(Of ProblemObject))

    End Function

    Public Function GetSafetyProblemObject() As ProblemObject

        'This guarantees there is at least one problem object so a template question will never
        'fail because of problem objects datasource being empty.

        Dim problemObject As New ProblemObject
        problemObject.Singular = "apple"
        problemObject.Plural = "apples"

        Return problemObject

    End Function

    Public Function LoadNames(filePath As String) As TCollection(Of ProblemName)

        filePath = VerifyFilePath(filePath)

        If filePath = String.Empty Then
            Return GetDefaultNames()
        End If

        Dim problemNames As New TCollection(Of ProblemName)

        Dim doc As New Xml.XmlDocument
        doc = GetNewXmlDocumentForRead(filePath)

        If doc Is Nothing Then
            Return GetDefaultNames()
        End If

        Dim dataFileTypeMatchFound As Boolean

        Dim nav As Xml.XPath.XPathNavigator = doc.CreateNavigator
        If Not DataFileTypeIsMatch(nav, "WordProblemNames") Then
            ' ShoppersCollection files are also accepted as name files. Their entries are read
            ' from the "Shoppers" element instead of "Names".
            If DataFileTypeIsMatch(nav, "ShoppersCollection") Then
                dataFileTypeMatchFound = True
            Else
                ' An unrecognized file type returns Nothing rather than the default names, unlike
                ' the other failure paths here, so callers must handle Nothing.
                Return Nothing
            End If
        End If

        Dim iterator As Xml.XPath.XPathNodeIterator
        If dataFileTypeMatchFound Then
            iterator = nav.SelectDescendants("Shoppers", "http://www.zallalor.com", True)
        Else
            iterator = nav.SelectDescendants("Names", "http://www.zallalor.com", True)
        End If
        iterator.MoveNext()
        iterator = iterator.Current.SelectChildren(Xml.XPath.XPathNodeType.Element)

        If iterator.Count > 0 Then
            Dim problemName As ProblemName
            While iterator.MoveNext
                ' An entry that throws InvalidCastException while reading is skipped, and the
                ' remaining entries still load.
                Try
                    problemName = New ProblemName
                    problemName.ReadXml(iterator)
                    problemNames.Add(problemName)
                Catch ex As InvalidCastException
                    'Do not fail to load app because of a problem with one name.
                End Try
                iterator.Current.MoveToParent()
            End While
        End If

        ' The defaults are also used when every entry failed to read or the list element had no
        ' children.
        If problemNames.Count = 0 Then
            Return GetDefaultNames()
        End If

        Return DirectCast(problemNames.Clone(), TCollection(Of ProblemName))

    End Function

    ''' <summary>
    ''' Every default entry is active and uses the lowercase gender string "male" or "female", which
    ''' GetActiveNamesCollection compares exactly. The list holds 11 female and 9 male entries.
    ''' </summary>
    Public Function GetDefaultNames() As TCollection(Of ProblemName)

        Dim problemNames As New TCollection(Of ProblemName)

        Dim problemName As ProblemName

        problemName = New ProblemName
        problemName.Name = "Marin"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Brian"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Amy"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Billy"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Steven"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Marcie"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Jennifer"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Jake"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Sharon"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Adam"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Jackie"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Michele"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Donald"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Allan"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Sandra"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "David"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Ellen"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Paul"
        problemName.Gender = "male"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Janet"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        problemName = New ProblemName
        problemName.Name = "Audrey"
        problemName.Gender = "female"
        problemName.Active = True

        problemNames.Add(problemName)

        Return DirectCast(problemNames.Clone(), TCollection(Of ProblemName))

    End Function


    Public Function GetSafetyProblemFemaleName1() As ProblemName

        'This guarantees there is always a female name so a template question will never fail
        'because of problem name datasource being empty. This is used when names are gender specific.

        Dim problemName As New ProblemName
        problemName.Name = "Audrey"
        problemName.Gender = "female"
        problemName.Active = True

        Return problemName

    End Function

    Public Function GetSafetyProblemFemaleName2() As ProblemName

        'This guarantees there is always at least one female name so a template question will 
        'never fail because of problem name datasource being empty. This is used when the
        'problem has two names available and both must be used but the available female name
        'set has been depleted by using it for the first name.

        'It is not likely Jane will be depleted also. But if this happened the problem will 
        'still run without crashing.

        Dim problemName As New ProblemName
        problemName.Name = "Jane"
        problemName.Gender = "female"
        problemName.Active = True

        Return problemName

    End Function

    Public Function GetSafetyProblemMaleName1() As ProblemName

        'This guarantees there is always at least one male name so a template question will 
        'never fail because of problem name datasource being empty. This is used when names
        'are gender specific.

        Dim problemName As New ProblemName
        problemName.Name = "John"
        problemName.Gender = "male"
        problemName.Active = True

        Return problemName

    End Function

    Public Function GetSafetyProblemMaleName2() As ProblemName

        'This guarantees there is always at least one male name so a template question will 
        'never fail because of problem name datasource being empty. This is used when the
        'problem has two names available and both must be used but the available male name
        'set has been depleted by using it for the first name.

        'It is not likely Paul will be depleted also. But if this happened the problem will 
        'still run without crashing.

        Dim problemName As New ProblemName
        problemName.Name = "Paul"
        problemName.Gender = "male"
        problemName.Active = True

        Return problemName

    End Function

    ''' <summary>
    ''' Values 0 to 20 are looked up by position in the active number words, so Numbers(n) must hold
    ''' the word for n. Words come back with a trailing space. Numerals do not, and they are used
    ''' for values over 20, for negatives, and when the list is too short for the value.
    ''' </summary>
    Public Function SmallNumToWord(number As Integer) As String

        Select Case number
            Case 0 To 20
                If number < FormWorkspace.AppSettings.NumberWordsActive.Numbers.Count AndAlso number >= 0 Then
                    Return FormWorkspace.AppSettings.NumberWordsActive.Numbers(number).Word + " "
                Else
                    Return CType(number, String)
                End If
            Case Else
                Return CType(number, String)
        End Select

    End Function

    ''' <summary>
    ''' Spells 0 to 999,999 as English words with a trailing space. For example, 342 gives "three
    ''' hundred forty-two " and 12345 gives "twelve thousand three hundred forty-five ". Negative
    ''' values and values of a million or more come back as numerals.
    ''' </summary>
    Public Function NumberToWords(number As Long) As String

        Select Case number
            Case 0
                Return "zero"
            Case 1 To 19
                Dim arr() As String = {"one", "two", "three", "four",
        "five", "six", "seven", "eight", "nine", "ten", "eleven", "twelve",
        "thirteen", "fourteen", "fifteen", "sixteen", "seventeen",
        "eighteen", "nineteen"}
                Return arr(CInt(number - 1)) + " "
            Case 20 To 99
                Dim arr() As String = {"twenty", "thirty", "forty",
        "fifty", "sixty", "seventy", "eighty", "ninety"}
                ' The tens digit minus two indexes the tens array. For 47 that is 4 - 2 = 2, which
                ' is "forty".
                Dim tensIndex As Integer = CInt(Fix(number / 10)) - 2
                Dim numberString As String = CType(number, String)
                ' Every value here has two digits, so the second character is the ones digit. A
                ' zero ones digit gives the tens word alone, so 40 becomes "forty ".
                If numberString.Substring(1, 1) <> "0" Then
                    Return arr(tensIndex) + "-" + NumberToWords(number Mod 10)
                Else
                    Return arr(tensIndex) + " "
                End If
            Case 100 To 999
                Return NumberToWords(number \ 100) + "hundred " + If(number Mod 100 = 0, String.Empty, NumberToWords(number Mod 100))
            Case 1000 To 999999
                Return NumberToWords(number \ 1000) + "thousand " + If(number Mod 1000 = 0, String.Empty, NumberToWords(number Mod 1000))
            Case Else
                Return CType(number, String)
        End Select

    End Function

    Public Function InsertObjects(text As String, singularObject As String, pluralObject As String, numberFormat As NumberFormatType) As String

        Dim tagIndex As Integer
        Dim indexOld As Integer
        Dim indexStart As Integer
        Dim objPos As Integer
        Dim indexSingular As Integer
        Dim objCount As Integer

        'Insert singular object
        While indexOld > -1
            ' Counts the "<obj>" tags. The loop stops once IndexOf returns -1 and sets indexOld
            ' below zero.
            Try
                indexOld = text.IndexOf("<obj>", indexOld + 1)

                If indexOld <> -1 Then
                    objCount += 1
                End If
            Catch ex As ArgumentOutOfRangeException
                Exit While
            End Try
        End While

        Dim singularPhrase As String = String.Empty
        Dim singular As String
        Dim singularPhraseTest As String

        If numberFormat = NumberFormatType.AllNumbersAsNumerals Then
            ' The spaces on both sides limit the match to a whole number, so the "1" inside "21"
            ' or "10" is not taken as singular.
            singular = " 1 "
        Else
            singular = " " + FormWorkspace.AppSettings.NumberWordsActive.Numbers(1).Word.Trim + " "
        End If

        singularPhraseTest = String.Empty

        ' With no tags, objCount is 0, the loop is skipped, and only the agreement fixes below
        ' apply.
        For index As Integer = 0 To objCount - 1
            tagIndex = text.IndexOf("<obj>", objPos)
            ' Only for the first tag, the number may also open the text with no leading space. It
            ' counts only when found at index 0.
            If objPos = 0 Then
                singularPhraseTest = singular.Substring(1)
                indexSingular = text.IndexOf(singularPhraseTest, objPos)
                If indexSingular = 0 Then
                    indexStart = indexSingular
                Else
                    indexStart = text.IndexOf(singular, objPos)
                End If
            Else
                indexStart = text.IndexOf(singular, objPos)
            End If


            ' Marks this tag singular only when the singular number phrase starts at or after
            ' objPos, before the tag, and the tag begins fewer than 15 characters after it. For
            ' "Sam has 1 red <obj>." the phrase " 1 " starts at 7 and the tag at 14. Since 14 < 7
            ' + 15 = 22, the tag becomes <sng>.
            If indexStart >= objPos AndAlso indexStart < tagIndex AndAlso tagIndex < indexStart + 15 Then
                singularPhrase = text.Substring(objPos, tagIndex + 5 - objPos)
                singularPhrase = System.Text.RegularExpressions.Regex.Replace(singularPhrase, "<obj>", "<sng>")
                ' "<obj>" and "<sng>" are both five characters, so swapping them keeps the text
                ' length unchanged. Every later index in text stays valid.
                text = text.Remove(objPos, tagIndex + 5 - objPos)
                text = text.Insert(objPos, singularPhrase)
            End If

            ' Five is the length of "<obj>", so the next search starts just past this tag.
            objPos = tagIndex + 5
        Next

        ' These agreement fixes match the "<sng>" tag and the literal "one" and "1". They must run
        ' before the tags are swapped for object names below.
        text = System.Text.RegularExpressions.Regex.Replace(text, "<sng> were", "<sng> was")
        text = System.Text.RegularExpressions.Regex.Replace(text, "<sng> are", "<sng> is")
        text = System.Text.RegularExpressions.Regex.Replace(text, "one are", "one is")
        text = System.Text.RegularExpressions.Regex.Replace(text, "one were", "one was")
        text = System.Text.RegularExpressions.Regex.Replace(text, "are one", "is one")
        text = System.Text.RegularExpressions.Regex.Replace(text, " 1 are", " 1 is")
        text = System.Text.RegularExpressions.Regex.Replace(text, " 1 were", " 1 was")
        text = System.Text.RegularExpressions.Regex.Replace(text, "are 1 ", "is 1 ")

        ' singularObject and pluralObject are passed as Regex replacement strings, so a "$" in
        ' them is read as a substitution token, not literal text.
        text = System.Text.RegularExpressions.Regex.Replace(text, "<sng>", singularObject)
        text = System.Text.RegularExpressions.Regex.Replace(text, "<obj>", pluralObject)
        Return text

    End Function

    Public Function GetActiveNamesCollection(problemNames As TCollection(Of ProblemName), gender As String) As TCollection(Of ProblemName)

        'This method gets the set of names that can be used to substitute into a problem currently being generated.
        'If gender is not specified and the gender specification tag is used in the template, gender must be provided.
        'When gender is not specified in the template, optional safety names will not be added to the list. The safety
        'name exists in case none are flagged as active (highly unlikely this could happen) or there are no names that
        'match the gender of the critical name, or there is only one name in the set that matches the gender of the 
        'critical name and the other name has to come from some group of names of the opposite gender. This insures 
        'the current question will not fail to generate because there are no problem names to substitute in. 

        Dim filteredSet As New TCollection(Of ProblemName)

        ' gender must be exactly "mixed", "male" or "female". Any other value matches no case and
        ' returns an empty set.
        Select Case gender
            Case "mixed" ' include female and male names
                For Each problemName As ProblemName In problemNames
                    If problemName.Active Then
                        ' Names that are blank after trimming are never offered.
                        If problemName.Name.Trim <> String.Empty Then
                            filteredSet.Add(DirectCast(problemName.Clone(), ProblemName))
                        End If
                    End If
                Next
                ' With fewer than two usable names, two fallback names are appended to whatever
                ' was found, so a set of one becomes three entries.
                If filteredSet.Count < 2 Then
                    filteredSet.Add(GetSafetyProblemFemaleName1())
                    filteredSet.Add(GetSafetyProblemMaleName1())
                End If
            Case "male" ' include male names
                For Each problemName As ProblemName In problemNames
                    If problemName.Active Then
                        If problemName.Name.Trim <> String.Empty Then
                            If problemName.Gender = "male" Then
                                filteredSet.Add(DirectCast(problemName.Clone(), ProblemName))
                            End If
                        End If
                    End If
                Next
                ' Two male fallbacks are appended, so a question needing two male names still has
                ' two to draw from.
                If filteredSet.Count < 2 Then
                    filteredSet.Add(GetSafetyProblemMaleName1())
                    filteredSet.Add(GetSafetyProblemMaleName2())
                End If
            Case "female" ' include female names
                For Each problemName As ProblemName In problemNames
                    If problemName.Active Then
                        If problemName.Name.Trim <> String.Empty Then
                            If problemName.Gender = "female" Then
                                filteredSet.Add(DirectCast(problemName.Clone(), ProblemName))
                            End If
                        End If
                    End If
                Next
                ' Two female fallbacks are appended, so a question needing two female names still
                ' has two to draw from.
                If filteredSet.Count < 2 Then
                    filteredSet.Add(GetSafetyProblemFemaleName1())
                    filteredSet.Add(GetSafetyProblemFemaleName2())
                End If
        End Select

        Return filteredSet

    End Function

    Public Function GetActiveObjectsCollection(problemObjects As TCollection(Of ProblemObject)) As TCollection(Of ProblemObject)

        'This method gets the set of objects that can be used to substitute into a problem currently being generated.

        Dim filteredSet As New TCollection(Of ProblemObject)

        For Each problemObject As ProblemObject In problemObjects
            ' Unlike names, objects are not checked for blank text and are added without calling
            ' Clone.
            If problemObject.Active Then
                filteredSet.Add(problemObject)
            End If

        Next

        If filteredSet.Count = 0 Then
            'This guarantees there is at least one problem object so a template question will never
            'fail because of problem objects datasource being empty.
            filteredSet.Add(GetSafetyProblemObject)
        End If

        Return filteredSet

    End Function

    Public Function GetActiveTemplatesCollection(problemTemplates As TCollection(Of BasicOpsProblemTemplate)) As TCollection(Of BasicOpsProblemTemplate)

        'This method gets the set of active templates users have selected to include in a printout. 


        Dim filteredSet As New TCollection(Of BasicOpsProblemTemplate)

        For Each problemTemplate As BasicOpsProblemTemplate In problemTemplates
            ' No fallback is added here, so the result is empty when no template is active.
            If problemTemplate.Active Then filteredSet.Add(problemTemplate)
        Next

        Return filteredSet

    End Function

End Module
End Namespace
