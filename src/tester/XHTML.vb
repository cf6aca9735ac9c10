Imports System.Text.RegularExpressions
Imports System.Web

Namespace Tester
''' <summary>
''' xHTML class for parsing HTML with selectors as css and support for attributes, tags or OuterTEXT
''' </summary>
''' <remarks>
''' <para>Classes:  xHTML    The class</para>
''' <para>          xElementCollection IEnumerable class used to hold a collection of xElement</para>
''' <para>          xElement class used to hold of xElement</para>
''' </remarks>
Public Class xHTML

#Region " xElementCollection Class Definition "
    ''' <summary>
    ''' IEnumerable interface for holding a collection of xElements as an ArrayList
    ''' </summary>
    ''' <remarks></remarks>
    Public Class xElementCollection : Inherits xElement : Implements IEnumerable

        Private List As New ArrayList
        ''' <summary>
        ''' Cosntructor to create an empty xElementCollection
        ''' </summary>
        ''' <remarks></remarks>
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Cosntructor to initialize the collection with this ParentxElem xElement
        ''' </summary>
        ''' <param name="ParentxElem"></param>
        ''' <remarks></remarks>
        Sub New(ParentxElem As xElement)
            MyBase.New(ParentxElem)
        End Sub
        ''' <summary>
        ''' Cosntructor to initialize the collection with this ParentxElem xElement
        ''' </summary>
        ''' <param name="ParentxElem">Parent xElement to initialize the collection.  
        ''' If xElementArrayList is provided, it will set the parent as the first xElement.</param>
        ''' <param name="xElementArrayList">An ArrayList of xElements</param>
        ''' <remarks></remarks>
        Sub New(ParentxElem As xElement, xElementArrayList As ArrayList)
            ' When there are matches, the first one becomes the base element, so HTML, Attr and
            ' Selector on the collection act on that match. With no matches, the parent is used
            ' instead.
            MyBase.New(CType(If(xElementArrayList.Count > 0, xElementArrayList(0), ParentxElem), xElement))
            ' The given list is kept as it is and not copied.
            List = xElementArrayList
        End Sub
        ''' <summary>
        ''' Child xElement of IndexOrSelector if supplied.  If none is supplied, returns itself as the parent of the collection.  
        ''' If a number is supplied, returns that number of xElement or an empty xElement if that content does not exist.
        ''' Otherwise if a selector is supplied, looks into the collection with that CSS like selector and returns anything inside
        ''' of each xElement wrapped as a xElementCollection
        ''' </summary>
        ''' <param name="IndexOrSelector">Empty string, a number, or a CSS like Selector.</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public Shadows ReadOnly Property Child(IndexOrSelector As String) As xElementCollection
            Get
                If IsNumeric(IndexOrSelector) Then
                    ' With no items, any number returns this collection's own HTML wrapped again,
                    ' whatever the number is.
                    If List.Count = 0 Then Return New xElementCollection(New xElement(Me.HTML))
                    ' IsNumeric also accepts decimals, which are rounded when converted to an
                    ' Integer here.
                    Dim index As Integer = IndexOrSelector
                    ' An index past the end gives an empty collection rather than an error.
                    If index > List.Count - 1 Then Return New xElementCollection
                    Return New xElementCollection(DirectCast(List(index), xElement))
                Else
                    If List.Count = 0 Then
                        If IndexOrSelector = "" Then
                            Return New xElementCollection(New xElement(Me.HTML))
                        Else
                            Return MyBase.Selector(IndexOrSelector)
                        End If
                    Else
                        If IndexOrSelector = "" Then Return New xElementCollection(DirectCast(List(0), xElement))
                        Dim newE As xElement = DirectCast(List(0), xElement)
                        ' Only the first element of the list is searched, and later matches are
                        ' not.
                        Return newE.Selector(IndexOrSelector)
                    End If
                End If
            End Get
        End Property
        ''' <summary>
        ''' Counts only the matched items, not the base element.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return New xElementEnum(List)
        End Function
    End Class

#End Region

#Region " xElementEnum Class Defined "
    ''' <summary>
    ''' Enumerator for the ArrayList xElementCollection
    ''' </summary>
    ''' <remarks></remarks>
    Private Class xElementEnum : Implements IEnumerator

        ''' <summary>
        ''' The position starts before the first item, so MoveNext must be called before Current.
        ''' </summary>
        Dim position As Integer = -1
        Dim List As New ArrayList
        Public Sub New(List As ArrayList)
            ' The collection's list is used directly and not copied, so changes to it show in a
            ' running enumeration.
            Me.List = List
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Try
                    Return List(position)
                Catch ex As IndexOutOfRangeException
                    Throw New InvalidOperationException()
                End Try
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            position += 1
            Return (position < List.Count)
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            position = -1
        End Sub

    End Class
#End Region

#Region " xElement Class Definition "
    ''' <summary>
    ''' xElement object to hold the HTML string and provide tag attriibutes as properties
    ''' </summary>
    ''' <remarks></remarks>
    Public Class xElement
        Private _HTML As String = ""
        Private _IsEmpty As Boolean = True
        Private _TagName As String = ""
        Private _id As String = ""
        Private _name As String = ""
        Private _type As String = ""
        Private _class As String = ""
        Private _title As String = ""
        Private _href As String = ""
        Private _text As String = ""
        Private _value As String = ""

        ''' <summary>
        ''' HTML string in this xElement (after splitting from parent)
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property HTML As String
            Get
                Return _HTML
            End Get
        End Property
        ''' <summary>
        ''' Returns true if this xElement contains no string data
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return _IsEmpty
            End Get
        End Property

        ''' <summary>
        ''' HTML Tag of this xElement 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TagName As String
            Get
                ' The tag name is the run after the first '<' up to a space, '>', '|', '(' or ')'.
                ' For `<div class="x">` it is "div".
                If _TagName = "" Then _TagName = New Regex("<[^(>| )]+").Match(Me.HTML).ToString().Replace("<", "")
                Return _TagName
            End Get
        End Property
        ReadOnly Property id As String
            Get
                ' An empty value means the attribute has not been read yet, so a missing attribute
                ' is looked up again on every access.
                If _id = "" Then _id = Attr("id")
                Return _id
            End Get
        End Property
        ReadOnly Property name As String
            Get
                If _name = "" Then _name = Attr("name")
                Return _name
            End Get
        End Property
        ReadOnly Property type As String
            Get
                If _type = "" Then _type = Attr("type")
                Return _type
            End Get
        End Property
        ReadOnly Property [class] As String
            Get
                If _class = "" Then _class = Attr("class")
                Return _class
            End Get
        End Property
        ReadOnly Property title As String
            Get
                If _title = "" Then _title = Attr("title")
                Return _title
            End Get
        End Property
        ReadOnly Property href As String
            Get
                If _href = "" Then _href = Attr("href")
                Return _href
            End Get
        End Property
        Public ReadOnly Property value As String
            Get
                If _value = "" Then _value = Attr("value")
                Return _value
            End Get
        End Property
        Public ReadOnly Property text As String
            Get
                ' Tags are removed, then entities are decoded and the result is trimmed.
                If _text = "" Then _text = HttpUtility.HtmlDecode(xHTML.SplitHTML(HTML)).Trim
                Return _text
            End Get
        End Property

        ''' <summary>
        ''' Default constructor for an empty xElement
        ''' </summary>
        ''' <remarks></remarks>
        Sub New()
            MyBase.New()
            _HTML = ""
            _IsEmpty = True
        End Sub
        ''' <summary>
        ''' Constructor for new xElement from given HTML string
        ''' </summary>
        ''' <param name="htmlText"></param>
        ''' <remarks></remarks>
        Sub New(htmlText As String)
            MyBase.New()
            ' Nothing compares equal to "" in Visual Basic, so it also gives an empty element.
            If htmlText <> "" Then
                _IsEmpty = False
                ' Only whitespace is collapsed; entities stay until text or Attr reads them out.
                _HTML = xHTML.TrimHTML(htmlText)
            Else
                _IsEmpty = True
            End If
        End Sub
        ''' <summary>
        ''' Constructor for new xElement from a byVal xElement object
        ''' </summary>
        ''' <param name="xElem"></param>
        ''' <remarks></remarks>
        Sub New(xElem As xElement)
            MyBase.New()
            ' The cached lazy values are copied as well, so they are not computed again.
            _class = xElem._class
            _href = xElem._href
            _HTML = xElem._HTML
            _id = xElem._id
            _IsEmpty = xElem._IsEmpty
            _name = xElem._name
            _TagName = xElem._TagName
            _text = xElem._text
            _title = xElem._title
            _type = xElem._type
            _value = xElem._value
        End Sub

        Public Function Clone() As xElement
            ' All fields are strings and a Boolean, so the shallow copy shares nothing that can
            ' change.
            Return DirectCast(Me.MemberwiseClone(), xElement)
        End Function

        ''' <summary>
        ''' Returns the value of this attribute from the xElement
        ''' </summary>
        ''' <param name="ID">Attribute name</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function Attr(ID As String) As String
            Dim tagHtml As String = Me.HTML
            tagHtml = tagHtml.Trim
            ' Only the opening tag is searched, and its '>' is dropped, so attributes of child
            ' tags are never read here.
            If tagHtml.IndexOf(">") > -1 Then tagHtml = Left(tagHtml, tagHtml.IndexOf(">"))
            ' The name is matched case-sensitively as a whole word, after a space. The value must
            ' follow as name="value", with a double quote right after the '='.
            If tagHtml.IndexOf(" " & ID & "=""") > -1 Then
                ' Mid is 1-based and IndexOf is 0-based, so +4 covers that shift plus the space, the
                ' '=' and the opening quote. For `<a href="x"` and "href", IndexOf is 2, so Mid starts
                ' at 2+4+4 = 10, which is the x.
                tagHtml = Mid(tagHtml, tagHtml.IndexOf(" " & ID & "=""") + ID.Length + 4)
                tagHtml = Left(tagHtml, tagHtml.IndexOf(""""))
                Return HttpUtility.HtmlDecode(tagHtml)
            Else
                Return ""
            End If
        End Function
        ''' <summary>
        ''' Finds the AttrName with value of AttrValue within this xElement and returns the first such xElement wrapped in a collection
        ''' </summary>
        ''' <param name="AttrName"></param>
        ''' <param name="AttrValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetByAttr(AttrName As String, AttrValue As String) As xElementCollection
            Return xHTML.GetByAttr(Me.HTML, AttrName, AttrValue)
        End Function
        ''' <summary>
        ''' Finds the TagName withthe AttrName with value of AttrValue within this xElement and returns the first such xElement wrapped in a collection
        ''' </summary>
        ''' <param name="TagName"></param>
        ''' <param name="AttrName"></param>
        ''' <param name="AttrValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetByAttr(TagName As String, AttrName As String, AttrValue As String) As xElementCollection
            Return xHTML.GetByAttr(Me.HTML, TagName, AttrName, AttrValue)
        End Function
        ''' <summary>
        ''' Finds first child tag of "TagName" within this xElement and returns the first such xElement wrapped in a collection.
        ''' If FirstChildOnly is chosen, it will only search down 1 level, otherwise, all levels (tags with the same name as the parent tag) are returned.
        ''' </summary>
        ''' <param name="TagName"></param>
        ''' <param name="FirstChildOnly"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetByTag(TagName As String, Optional FirstChildOnly As Boolean = False) As xElementCollection
            Return xHTML.GetByTag(Me.HTML, TagName, FirstChildOnly)
        End Function
        ''' <summary>
        ''' Returns the xElementCollection of criteria within this xElement. 
        ''' If the selector string starts with "#", returns any tag with an id of the text portion of this selector.
        ''' If the selector string starts with ".", returns any tag with the class of the text portion of this selector.
        ''' If the selector string starts with "@", duplicates the functionality into the GetByAttr(name,value) function
        ''' If the selector string starts with ">", returns the first child level tags with this tag name from this xElement wrapped in a collection.
        ''' If the selector string doesn't start with anything, returns tags for all child level tags with this tag name from this xElement wrapped in a collection.
        ''' </summary>
        ''' <param name="xSelector"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public ReadOnly Property Selector(xSelector As String) As xElementCollection
            Get
                Dim S As String = Mid(xSelector, 2)
                Select Case True
                    ' Prefix forms are tested before embedded ones, and "#" is checked before "."
                    ' and "@". So in "div#a.b" the id searched for is "a.b".
                    Case xSelector.StartsWith("#") : Return GetByAttr("id", S)
                    Case xSelector.StartsWith(".") : Return GetByAttr("class", S)
                    Case xSelector.StartsWith("@")
                        ' An "@" selector needs name=value: "@type=text" gives NV {"type",
                        ' "text"}. Without an '=', NV(1) does not exist and an exception is
                        ' raised.
                        Dim NV() As String = S.Split("=")
                        Return GetByAttr(NV(0), NV(1))
                    ' ">li" returns li tags not nested in another match, while a bare "li" returns
                    ' the nested ones too.
                    Case xSelector.StartsWith(">") : Return GetByTag(S, True)
                    ' The test is > 0 rather than >= 0 because a leading symbol was handled above.
                    ' For example, "input.x" searches input tags with class "x".
                    Case xSelector.IndexOf("#") > 0
                        Dim TI() As String = xSelector.Split("#")
                        Return GetByAttr(TI(0), "id", TI(1))
                    Case xSelector.IndexOf(".") > 0
                        Dim TC() As String = xSelector.Split(".")
                        Return GetByAttr(TC(0), "class", TC(1))
                    Case xSelector.IndexOf("@") > 0
                        Dim TA() As String = xSelector.Split("@")
                        Dim NV() As String = TA(1).Split("=")
                        Return GetByAttr(TA(0), NV(0), NV(1))
                    Case Else : Return GetByTag(xSelector, False)
                End Select
            End Get
        End Property
    End Class
#End Region

    ''' <summary>
    ''' Function to search for attribute name with value (ID) within this html and return the repective xElementCollection object
    ''' </summary>
    ''' <param name="html"></param>
    ''' <param name="AttrName"></param>
    ''' <param name="AttrValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetByAttr(html As String, AttrName As String, AttrValue As String) As xElementCollection
        ' Any runtime error gives an empty collection instead of an exception.
        On Error GoTo Show
        Dim List As New ArrayList

        AttrName = RegexReplace(AttrName.ToLower)
        AttrValue = RegexReplace(AttrValue.ToLower)
        ' Scripts, styles and comments are removed first, so tags inside them are never matched.
        html = CleanHTML(TrimHTML(html))
        ' Matching runs on a lowered copy while pieces are cut from the original, so both strings
        ' must keep the same length for positions to line up.
        Dim Html2 As String = html.ToLower

        ' Only an exact name="value" after whitespace, with double quotes and no spaces around '='
        ' matches, so ".a" does not find class="a b" and "#a" does not find data-id="a".
        Dim RS As String = "<[^>]*\s(" & AttrName & "=""" & AttrValue & """)[^>]*>"
        Dim RX As New Regex(RS)
        For Each M As Match In RX.Matches(Html2)
            ' Regex indexes are 0-based while Mid and InStr are 1-based, hence the +1.
            Dim iMin As Integer = (M.Index + 1)
            Dim TagName As String = GetTagName(M.Value) '  "<div"
            Dim sMin As String = "<" & TagName
            Dim sMax As String = "</" & TagName & ">"
            ' This is the length of the span from the opening '<' to the end of the first closing
            ' tag. For `<div id="a">x</div>` at iMin 1, InStr gives 14, and 14+6-1 = 19, the whole
            ' element.
            Dim iMax As Integer = InStr(Mid(Html2, iMin), sMax) + sMax.Length - 1
            Dim sOuter As String = ""
            Do
                ' With no closing tag at all (an input or img), the element is its opening tag.
                If iMax = sMax.Length - 1 Then sOuter = Mid(html, iMin, M.Length) : Exit Do
                sOuter = Mid(html, iMin)
                sOuter = Left(sOuter, iMax)
                ' Balance check: count the opening tags of just this name, in any case (self-closing
                ' ones included), against the self-closing plus closing ones. For
                ' `<div id="a"><div>x</div></div>` the first cut holds 2 openers and 1 closer, so the
                ' span grows to the next "</div>".
                Dim CMin As Integer = (New Regex("<(" & TagName & ")(?=[\s/>])[^>]*>", RegexOptions.IgnoreCase)).Matches(sOuter).Count
                Dim CMax As Integer = (New Regex("(<(" & TagName & ")(?=[\s/>])[^>]*\/>|<(\/){1}(" & TagName & ")(?=[\s>])[^>]*>)", RegexOptions.IgnoreCase)).Matches(sOuter).Count
                If CMin <> CMax Then
                    ' With no closing tag left, the element runs to the end.
                    If InStr(Mid(Html2, iMin + sOuter.Length), sMax) = 0 Then sOuter = Mid(html, iMin) : Exit Do
                    ' Searching resumes right after the current span, and the distance to the end
                    ' of the next closing tag is added.
                    iMax = iMax + (InStr(Mid(Html2, iMin + sOuter.Length), sMax) + sMax.Length - 1)
                Else
                    Exit Do
                End If
            Loop
            List.Add(New xElement(sOuter))
        Next

        Return New xElementCollection(New xElement(html), List)
Show:
        Return New xElementCollection
    End Function
    ''' <summary>
    ''' Function to search for tag ("TagName") containing the attribute name with value (ID) within this html and return the repective xElementCollection object
    ''' </summary>
    ''' <param name="html"></param>
    ''' <param name="TagName"></param>
    ''' <param name="AttrName"></param>
    ''' <param name="AttrValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function GetByAttr(html As String, TagName As String, AttrName As String, AttrValue As String) As xElementCollection
        On Error GoTo Show
        Dim List As New ArrayList

        AttrName = RegexReplace(AttrName.ToLower)
        AttrValue = RegexReplace(AttrValue.ToLower)
        html = CleanHTML(TrimHTML(html))
        Dim Html2 As String = html.ToLower

        ' TagName is lowered (not escaped), as the match runs on the lowered copy, and must end
        ' there: "p#a" does not find <pre id="a">.
        Dim RS As String = "<" & TagName.ToLower & "(?=\s)[^>]*\s(" & AttrName & "=""" & AttrValue & """)[^>]*>"
        Dim RX As New Regex(RS)
        For Each M As Match In RX.Matches(Html2)
            Dim iMin As Integer = (M.Index + 1)
            Dim TN As String = GetTagName(M.Value) '  "<div"
            Dim sMin As String = "<" & TN
            Dim sMax As String = "</" & TN & ">"
            Dim iMax As Integer = InStr(Mid(Html2, iMin), sMax) + sMax.Length - 1
            Dim sOuter As String = ""
            Do
                If iMax = sMax.Length - 1 Then sOuter = Mid(html, iMin, M.Length) : Exit Do
                sOuter = Mid(html, iMin)
                sOuter = Left(sOuter, iMax)
                Dim CMin As Integer = (New Regex("<(" & TN & ")(?=[\s/>])[^>]*>", RegexOptions.IgnoreCase)).Matches(sOuter).Count
                Dim CMax As Integer = (New Regex("(<(" & TN & ")(?=[\s/>])[^>]*\/>|<(\/){1}(" & TN & ")(?=[\s>])[^>]*>)", RegexOptions.IgnoreCase)).Matches(sOuter).Count
                If CMin <> CMax Then
                    If InStr(Mid(Html2, iMin + sOuter.Length), sMax) = 0 Then sOuter = Mid(html, iMin) : Exit Do
                    iMax = iMax + (InStr(Mid(Html2, iMin + sOuter.Length), sMax) + sMax.Length - 1)
                Else
                    Exit Do
                End If
            Loop
            List.Add(New xElement(sOuter))
        Next
        Return New xElementCollection(New xElement(html), List)
Show:
        Return New xElementCollection
    End Function

#Region "Supporting Functions"
    Private Shared Function RegexReplace(OStr As String) As String
        ' The backslash goes first, so the escapes added for the others are not escaped again.
        Dim Ss As String = "\ ^ $ * + ? { } [ ] ( ) / |"
        Dim STr() As String = Ss.Split(" ")
        For Each S As String In STr
            OStr = OStr.Replace(S, "\" & S)
        Next S
        Return OStr
    End Function
    Private Shared Function GetTagName(html As String) As String
        Dim ATag As New Regex("<[^(>| )]+", RegexOptions.None)
        Return ATag.Match(html).ToString().Replace("<", "")
    End Function
    ''' <summary>
    ''' Function to return a collection of xElements containing the TagName provided
    ''' </summary>
    ''' <param name="html">HTML text to search</param>
    ''' <param name="TagName">HTML tag name to find</param>
    ''' <returns>xElementCollection of the HTML content containing the specific tag name</returns>
    ''' <remarks>By default, this will find all HTML with the specific tag.  An optional setting exists to get the 
    ''' first level tags within this HTML.</remarks>
    Public Shared Function GetByTag(html As String, TagName As String, Optional FirstChildOnly As Boolean = False) As xElementCollection
        On Error GoTo Show
        Dim List As New ArrayList
        Dim ReCheck As Boolean = False
        Dim tagOpen As Integer = 0
        Dim tagClose As Integer = 0

        html = CleanHTML(TrimHTML(html))
        Dim html1 As String = html
        ' An empty input, or one that cleaning reduces to nothing, returns an empty collection
        ' without searching.
        If html = "" Then Return New xElementCollection(New xElement(), List)
        'Find 1st level Tag
        Dim ATag As New Regex("<[^(>| )]+", RegexOptions.None)
        Dim Tag As String = ATag.Match(html).ToString().Replace("<", "")
        tagOpen = html.IndexOf(">") : tagClose = html.LastIndexOf("<")
        ' Keeps only what lies between the first '>' and the last '<', which drops the wrapping
        ' element itself. For `<ul><li>a</li></ul>`, tagOpen is 3 and tagClose is 14, so Mid from
        ' 5 for 10 characters gives `<li>a</li>`.
        html = Mid(html, tagOpen + 2, tagClose - tagOpen - 1)

        Do
            Dim html2 As String = html.ToLower
            Dim resultString As String = ""
            Dim sMin As String = "<" & TagName.ToLower
            Dim sMax As String = "</" & TagName.ToLower & ">"
            ' The whole tag name: "<b" does not find <br> or <body>. MT is the opening tag.
            Dim MT As Match = New Regex(sMin & "(?=[\s/>])[^>]*>?").Match(html2)
            Dim iMin As Integer = If(MT.Success, MT.Index + 1, 0)
            If iMin = 0 Then Exit Do
            Dim iMax As Integer = InStr(Mid(html2, iMin), sMax) + sMax.Length - 1
            Do
                If iMax = sMax.Length - 1 Then resultString = Mid(html, iMin, MT.Length) : Exit Do
                resultString = Mid(html, iMin)
                resultString = Left(resultString, iMax)
                Dim CMin As Integer = (New Regex("<(" & TagName & ")(?=[\s/>])[^>]*>", RegexOptions.IgnoreCase)).Matches(resultString).Count
                Dim CMax As Integer = (New Regex("(<(" & TagName & ")(?=[\s/>])[^>]*\/>|<(\/){1}(" & TagName & ")(?=[\s>])[^>]*>)", RegexOptions.IgnoreCase)).Matches(resultString).Count
                If CMin <> CMax Then
                    If InStr(Mid(html2, iMin + resultString.Length), sMax) = 0 Then resultString = Mid(html, iMin) : Exit Do
                    iMax = iMax + InStr(Mid(html2, iMin + resultString.Length), sMax) + sMax.Length - 1
                Else
                    Exit Do
                End If
            Loop
            List.Add(New xElement(resultString))
            ' First-child mode resumes after the whole match, so same-name tags nested in it are
            ' skipped. Tags of that name under other elements are still found.
            If FirstChildOnly Then
                html = Mid(html, iMin + resultString.Length)
            Else
                ' Otherwise the search resumes just past the '<' and the tag name, so nested tags
                ' of the same name are returned too, each one after its parent.
                html = Mid(html, iMin + TagName.Length + 2)
            End If
        Loop

        ' The parent element gets the cleaned HTML as it was before the outer tag was stripped.
        Return New xElementCollection(New xElement(html1), List)
Show:
        Return New xElementCollection
    End Function
    ''' <summary>
    ''' Get the value of this ID within the html provided
    ''' </summary>
    ''' <param name="html">html to search</param>
    ''' <param name="ID">Attribute ID to search for and return</param>
    ''' <returns>attribute string value</returns>
    ''' <remarks>
    ''' <para>Examples:</para>
    ''' <para> strType = Attr(html, "type")</para>
    ''' <para> strname = Attr(html, "name")</para>
    ''' </remarks>
    Public Shared Function Attr(html As String, ID As String) As String
        html = html.Trim
        ID = ID.ToLower
        Dim html2 As String = html.ToLower
        ' The name is matched whole, after whitespace, and case-insensitively on a lowered copy,
        ' but the value is cut from the original, so its case is kept. Unlike xElement.Attr, this
        ' searches the whole string and not just the opening tag.
        Dim at As Match = New Regex("\s" & ID & "=""").Match(html2)
        If at.Success Then
            html = Mid(html, at.Index + ID.Length + 4)
            html = Left(html, html.IndexOf(""""))
            Return html
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Retuns only the text inside HTML tags
    ''' </summary>
    ''' <param name="Html">html to search</param>
    ''' <returns>string containing only the plain text without HTML tags</returns>
    ''' <remarks></remarks>
    Public Shared Function SplitHTML(Html As String) As String
        Dim Ht As String = Html
        Dim HR As New Regex("<[^>]+>|]+>")
        Ht = HR.Replace(Ht, "")
        Return Ht
    End Function
    ''' <summary>
    ''' Remove duplicate and tabbed/special character spaces from html and return
    ''' </summary>
    ''' <param name="Html">html to trim</param>
    ''' <returns>string containing HTML trimmed</returns>
    ''' <remarks></remarks>
    Public Shared Function TrimHTML(Html As String) As String
        ' Collapses every run of whitespace (newlines and tabs too) into one space. "a  b" and
        ' "a\nb" both become "a b".
        Dim rgx As New Regex("\s+")
        Html = rgx.Replace(Html, " ")
        Return Html
    End Function
    ''' <summary>
    ''' Removes comments, scripts and style elements
    ''' </summary>
    ''' <param name="Html">Html to clean</param>
    ''' <returns>Html string without scripts, style, or comments</returns>
    ''' <remarks></remarks>
    Public Shared Function CleanHTML(Html As String) As String
        Dim rgx As New Regex("(<script[\S\s]+?<\/script>|<style[\S\s]+?<\/style>|<\!\-\-[\S\s]+?\-\->)")
        Html = rgx.Replace(Html, "")
        Return Html
    End Function

    ''' <summary>
    ''' Search from left to right for first html containing start and returning to first instance of stop
    ''' </summary>
    ''' <param name="html">html to search</param>
    ''' <param name="start">string specifing the start of the search</param>
    ''' <param name="stop">string specicying the end of the search</param>
    ''' <returns>string containing the html if found, or "0" if not found</returns>
    ''' <remarks></remarks>
    Public Shared Function FindHTML(html As String, start As String, [stop] As String) As String
        On Error GoTo EH
        Dim min As Integer = InStr(html, start)
        ' "0" is the not-found result, so a found text of exactly "0" looks the same.
        If min = 0 Then Return "0"
        Dim html2 As String = Mid(html, min + start.Length)
        Dim max As Integer = InStr(html2, [stop])
        If max < 0 Then Return "0"
        ' The stop text is excluded, so FindHTML("a[b]c", "[", "]") gives "b". If stop is missing,
        ' max is 0 and Left gets -1, which raises an error that the handler turns into "0".
        Return Left(html2, max - 1)

EH:
        Return "0"
    End Function
    ''' <summary>
    ''' Searches for str1 and returns html after the last instance of it
    ''' </summary>
    ''' <param name="html">html string to search</param>
    ''' <param name="str1">start of html to look for</param>
    ''' <returns>portion of html past str1</returns>
    ''' <remarks></remarks>
    Public Shared Function PastHTML(html As String, str1 As String) As String
        ' InStr finds the first occurrence, so this returns the text after the first str1. For
        ' example, "a=b=c" with "=" gives "b=c". Without str1 there is nothing past it.
        If InStr(html, str1) = 0 Then Return ""
        Return Mid(html, InStr(html, str1) + str1.Length)
    End Function
#End Region

End Class
End Namespace
