Imports System.Runtime.CompilerServices
Imports AngleSharp.Dom
Imports AngleSharp.Html.Dom

' Posts the page back as a browser does: the form's fields, view state and event validation, and the clicked button.
Public Module Browser

    <Extension>
    Public Async Function Click(ByVal page As IHtmlDocument, ByVal selector As String) As Task(Of IHtmlDocument)
        Dim button As IHtmlElement = page.QuerySelector(Of IHtmlElement)(selector)
        Assert.NotNull(button)
        Return CType(Await Submit(page, button), IHtmlDocument)
    End Function

    ' What __doPostBack(target, '') posts.
    <Extension>
    Public Async Function PostBack(ByVal page As IHtmlDocument, ByVal target As String) As Task(Of IHtmlDocument)
        page.QuerySelector(Of IHtmlInputElement)("#__EVENTTARGET").Value = target
        Return CType(Await Submit(page, Nothing), IHtmlDocument)
    End Function

    ' A browser posts no plain (type=button) input; AngleSharp would, and the server would take it for a click.
    Private Function Submit(ByVal page As IHtmlDocument, ByVal button As IHtmlElement) As Task(Of IDocument)
        For Each plain As IElement In page.QuerySelectorAll("input[type=button]")
            plain.RemoveAttribute("name")
        Next
        Return If(button Is Nothing, page.Forms(0).SubmitAsync(), page.Forms(0).SubmitAsync(button))
    End Function

    <Extension>
    Public Function Field(ByVal page As IHtmlDocument, ByVal id As String) As IHtmlInputElement
        Return page.QuerySelector(Of IHtmlInputElement)("#" & id)
    End Function

    ' The cells of the display unit list's row whose code cell holds the code; Nothing when there is none.
    <Extension>
    Public Function UnitRow(ByVal page As IHtmlDocument, ByVal code As String) As IElement()
        For Each row As IElement In page.QuerySelectorAll("#DivViewRooms tbody tr")
            Dim cells As IElement() = row.QuerySelectorAll("td").ToArray()
            If cells.Length > 2 AndAlso cells(2).TextContent.Trim() = code Then Return cells
        Next
        Return Nothing
    End Function

    <Extension>
    Public Function Shows(ByVal page As IHtmlDocument, ByVal text As String) As Boolean
        Return page.Source.Text.Contains(text)
    End Function

End Module
