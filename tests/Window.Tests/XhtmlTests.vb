Imports Tester

' X: xHTML's selectors and helpers as public calls.
Public Class XhtmlTests
    Private Const Doc As String = "<body><div id=""m"" class=""c""><p name=""n"">A</p><div>B</div></div>" &
        "<ul><li>x<ul><li>y</li></ul></li><li>z</li></ul><input type=""text"" value=""Hi""/></body>"
    Private Const Main As String = "<div id=""m"" class=""c""><p name=""n"">A</p><div>B</div></div>"
    Private Const P As String = "<p name=""n"">A</p>"
    Private Shared ReadOnly Root As New xHTML.xElement(Doc)

    Private Shared Function Found(selector As String) As String
        Return String.Join("|", From e As xHTML.xElement In Root(selector) Select e.HTML)
    End Function

    ' Nested same-name tags: an element ends at its own closing tag, and a bare tag name also
    ' returns the nested ones, each after its parent, while ">" takes only the first level.
    <Theory>
    <InlineData("#m", Main)>
    <InlineData(".c", Main)>
    <InlineData("@name=n", P)>
    <InlineData("div#m", Main)>
    <InlineData("div.c", Main)>
    <InlineData("p@name=n", P)>
    <InlineData("p", P)>
    <InlineData("div", Main & "|<div>B</div>")>
    <InlineData(">li", "<li>x<ul><li>y</li></ul></li>|<li>z</li>")>
    <InlineData("li", "<li>x<ul><li>y</li></ul></li>|<li>y</li>|<li>z</li>")>
    Public Sub SelectorFindsItsElements(selector As String, expected As String)
        Assert.Equal(expected, Found(selector))
    End Sub

    <Fact>
    Public Sub IndexPicksAMatchAndPastTheEndOrNoMatchGivesNone()
        Dim items = Root("li")
        Assert.Equal("<li>y</li>", items("1").HTML)
        Assert.Equal(0, items("3").Count)
        Assert.True(items("3").IsEmpty)
        ' No match: nothing counted, and the collection stands on the parent.
        Dim none = Root("#nope")
        Assert.Equal({"0", Root.HTML, Root.HTML}, {CStr(none.Count), none.HTML, none("0").HTML})
    End Sub

    <Fact>
    Public Sub AttrReadsTheOpeningTagOrTheWholeString()
        Dim box = Root("#m")
        Assert.Equal({"c", ""}, {box.Attr("class"), box.Attr("name")}) ' the child's name is not read
        Assert.Equal("Hi", Root("input@type=text").Attr("value")) ' no closing tag
        Assert.Equal({"Up.html", ""}, {xHTML.Attr("<A HREF=""Up.html"">", "href"), xHTML.Attr("<a>", "href")})
    End Sub

    <Fact>
    Public Sub TextHelpers()
        Assert.Equal("One two", xHTML.SplitHTML("<p>One <b>two</b></p>"))
        Assert.Equal("a bc d", xHTML.TrimHTML("a  b" & vbLf & vbTab & "c   d"))
        Assert.Equal("abce", xHTML.CleanHTML("a<script>x()</script>b<style>p{}</style>c<!-- <p>d</p> -->e"))
        Assert.Equal({"b=c", "abc"}, {xHTML.PastHTML("a=b=c", "="), xHTML.PastHTML("abc", "=")})
    End Sub

    <Theory>
    <InlineData("a[b]c", "b")>
    <InlineData("abc", "0")>
    <InlineData("a[bc", "0")>
    Public Sub FindHtmlGivesTheTextBetweenOrZero(html As String, expected As String)
        Assert.Equal(expected, xHTML.FindHTML(html, "[", "]"))
    End Sub
End Class
