Imports Tester

' xHTML's selectors and helpers as public calls.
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

    ' An element ends at its own closing tag, or is its opening tag when there is none; tag and
    ' attribute names match whole, in any case. Each search must end: a hang fails after 5 s.
    <Theory>
    <InlineData("<b id=""a"">x<br>y</b><i>z</i>", "#a", "<b id=""a"">x<br>y</b>")>
    <InlineData("<div id=""a""><div>x</div><i>z</i>", "#a", "<div id=""a""><div>x</div><i>z</i>")>
    <InlineData("<div><b>x<br>y</b></div>", "b", "<b>x<br>y</b>")>
    <InlineData("<div><p>a<p>b</p></div>", "p", "<p>a<p>b</p>|<p>b</p>")>
    <InlineData("<div><pre>x</pre><p>y</p></div>", "p", "<p>y</p>")>
    <InlineData("<div><pre id=""a"">x</pre><p id=""a"">y</p></div>", "p#a", "<p id=""a"">y</p>")>
    <InlineData("<div data-id=""a"">x</div><p id=""a"">y</p>", "#a", "<p id=""a"">y</p>")>
    <InlineData("<form><input id=""a""><p>x</p></form>", "#a", "<input id=""a"">")>
    <InlineData("<form><input id=""a""><p>x</p></form>", "input", "<input id=""a"">")>
    <InlineData("<UL><LI>x<UL><LI>y</LI></UL></LI></UL>", ">li", "<LI>x<UL><LI>y</LI></UL></LI>")>
    <InlineData("<p title=""f(x)"">y</p>", "@title=f(x)", "<p title=""f(x)"">y</p>")>
    Public Sub SelectorTakesTheWholeElementAndEnds(doc As String, selector As String, expected As String)
        Dim search = Task.Run(Function() String.Join("|", From e As xHTML.xElement In New xHTML.xElement(doc).Selector(selector) Select e.HTML))
        Assert.True(search.Wait(5000), "no end")
        Assert.Equal(expected, search.Result)
    End Sub

    ' The HTML is kept as given; entities are decoded only in the text and attribute values.
    <Fact>
    Public Sub AttrTakesTheWholeNameAndTheHtmlStaysAsGiven()
        Dim html = "<input type=""hidden"" id=""k"" value=""1+1 &lt;b&gt; 50%25"">"
        Dim box As New xHTML.xElement(html)
        Assert.Equal({"k", "k", html, "1+1 <b> 50%25"}, {box.id, xHTML.Attr(html, "id"), box.HTML, box.value})
        Assert.Equal("1+1 <b> 50%25", New xHTML.xElement("<p>1+1 &lt;b&gt; 50%25</p>").text)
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
        Assert.Equal("a b c d", xHTML.TrimHTML("a  b" & vbLf & vbTab & "c   d"))
        Assert.Equal("abce", xHTML.CleanHTML("a<script>x()</script>b<style>p{}</style>c<!-- <p>d</p> -->e"))
        Assert.Equal({"b=c", ""}, {xHTML.PastHTML("a=b=c", "="), xHTML.PastHTML("abc", "=")})
    End Sub

    <Theory>
    <InlineData("a[b]c", "b")>
    <InlineData("abc", "0")>
    <InlineData("a[bc", "0")>
    Public Sub FindHtmlGivesTheTextBetweenOrZero(html As String, expected As String)
        Assert.Equal(expected, xHTML.FindHTML(html, "[", "]"))
    End Sub
End Class
