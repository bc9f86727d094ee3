Imports AngleSharp.Dom
Imports AngleSharp.Html.Dom

' The jobs of TV/TVDisplaySystems.aspx, driven through the site as a browser posts them; each test has a clinic of its own.
Public Class PageTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' The shared site fixture; xUnit makes one instance for the whole class and hands it to each
    ''' test's constructor, so tests keep apart by taking a fresh clinic from NewClinic, not a fresh
    ''' site.
    ''' </summary>
    Private ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    ' Opens the add form and fills it as a user does: the page's script enables TV No when IP Active is ticked.
    Private Shared Async Function FillNewUnit(ByVal page As IHtmlDocument, ByVal code As String, ByVal tvNo As String) As Task(Of IHtmlDocument)
        ' Posts the Add button first, so the fields filled below exist in the returned page; the
        ' caller submits that returned document, not the list page it passed in.
        page = Await page.Click("#btnAddDisplayUnit")
        page.Field("txtCode").Value = code
        page.QuerySelector(Of IHtmlTextAreaElement)("#txtName").Value = "Unit " & code
        page.Field("txttitle").Value = "Title " & code
        page.Field("chkIPActive").IsChecked = True
        ' No script runs in the test document, so the attribute is dropped by hand; a disabled
        ' field is left out of the posted form data and the server would get no TV No.
        page.Field("txtIPAddress").RemoveAttribute("disabled")
        ' The value typed here is what the save compares with other units' values, as the
        ' duplicate case in SavingAUnitAnswersThePagesOwnChecks shows.
        page.Field("txtIPAddress").Value = tvNo
        ' These settings produce the "5" and the ticks that AddingAUnitListsItWithEveryColumn
        ' expects in the list row.
        page.Field("txttokens").Value = "5"
        page.Field("chkID").IsChecked = True
        page.Field("chkTokenView").IsChecked = True
        Return page
    End Function

    ''' <summary>
    ''' Fills and saves in one step; the result is the list page after the save, which later steps
    ''' chain on.
    ''' </summary>
    Private Async Function AddUnit(ByVal page As IHtmlDocument, ByVal code As String, ByVal tvNo As String) As Task(Of IHtmlDocument)
        page = Await FillNewUnit(page, code, tvNo)
        Return Await page.Click("#btSave")
    End Function

    <Fact>
    Public Async Function OpeningSignedInListsTheClinicsUnitsAndFixesTheClinic() As Task
        Dim clinic As String = site.NewClinic()
        Dim page As IHtmlDocument = Await site.SignIn(clinic)
        ' A fresh clinic has no units, so the list shows its empty message and the count reads 0
        ' against a limit of 10.
        Assert.Contains("No Data Found", page.QuerySelector("#DivNoContent").TextContent)
        Assert.Equal("0/10", page.QuerySelector("#lblDisplayCount").TextContent)
        page = Await page.Click("#btnAddDisplayUnit")
        Dim clinics As IHtmlSelectElement = page.QuerySelector(Of IHtmlSelectElement)("#ddlClinic")
        ' The add form's clinic list comes preselected with the signed-in clinic and disabled, so
        ' a unit can't be added to another clinic.
        Assert.Equal(clinic, clinics.Value)
        Assert.True(clinics.IsDisabled)
    End Function

    <Fact>
    Public Async Function NotSignedInIsSentToTheSignIn() As Task
        ' Redirects are not followed, so the 302 itself and its Location can be checked instead of
        ' the sign-in page it leads to.
        Using client As New Net.Http.HttpClient(New Net.Http.HttpClientHandler With {.AllowAutoRedirect = False})
            Dim response As Net.Http.HttpResponseMessage = Await client.GetAsync(site.BaseUrl & "TV/TVDisplaySystems.aspx")
            Assert.Equal(Net.HttpStatusCode.Found, response.StatusCode)
            ' OriginalString compares the header as sent, a root-relative path, without resolving
            ' it against the base URL.
            Assert.Equal("/SignIn.axd", response.Headers.Location.OriginalString)
        End Using
    End Function

    <Fact>
    Public Async Function AddingAUnitListsItWithEveryColumn() As Task
        Dim clinic As String = site.NewClinic()
        Dim page As IHtmlDocument = Await site.SignIn(clinic)
        page = Await FillNewUnit(page, "TV-A", "7")
        ' The type is changed after filling; RDR then shows in the list as "Radiology Room".
        page.QuerySelector(Of IHtmlSelectElement)("#ddltype").Value = "RDR"
        page = Await page.Click("#btSave")
        Assert.True(page.Shows("ShowError('Info','Data saved successfully')"))
        ' Each cell becomes its trimmed text, or "Y" when it holds an image, so tick images
        ' compare as Y and blank cells as "".
        Dim cells As String() = page.UnitRow("TV-A").Select(Function(cell) If(cell.QuerySelector("img") Is Nothing, cell.TextContent.Trim(), "Y")).ToArray()
        ' Serial 1, clinic, code and type name, then ticks and values; index 6 holds the token
        ' count, which the edit test also reads.
        Assert.Equal({"1", clinic, "TV-A", "Radiology Room", "Y", "7", "5", "Y", "Y", "", "", "", "", "", "Y", "", ""}, cells)
        Assert.Equal("1/10", page.QuerySelector("#lblDisplayCount").TextContent)
    End Function

    <Fact>
    Public Async Function SavingAUnitAnswersThePagesOwnChecks() As Task
        Dim page As IHtmlDocument = Await site.SignIn(site.NewClinic())
        page = Await AddUnit(page, "TV-A", "7")
        ' Each case is {code, tokens, TV No, expected warning}; TV-A was saved with TV No 7, so
        ' only the last case, reusing 7, reaches the duplicate check.
        For Each check As String() In {
                New String() {"", "5", "8", "Please enter a valid code"},
                New String() {"TV-B", "", "8", "Please give token greater than zero"},
                New String() {"TV-B", "0", "8", "Please give token greater than zero"},
                New String() {"TV-B", "5", "7", "IP address already mapped to another display system"}}
            ' Every case refills from the same list page, so a refused save leaves nothing behind
            ' for the next case.
            Dim form As IHtmlDocument = Await FillNewUnit(page, check(0), check(2))
            ' Overwrites the 5 set by FillNewUnit; both an empty count and 0 must be refused.
            form.Field("txttokens").Value = check(1)
            form = Await form.Click("#btSave")
            Assert.True(form.Shows("ShowError('Warning','" & check(3) & "')"), check(3))
            ' A refused save must add no row.
            Assert.Null(form.UnitRow("TV-B"))
        Next
        ' Opens TV-A for editing and closes without saving, so the duplicate check is also run
        ' after an edit was opened and closed.
        page = Await (Await page.Click("#DivViewRooms tbody tr input[name$='btnedit']")).Click("#btnClose")
        page = Await AddUnit(page, "TV-B", "7")
        Assert.True(page.Shows("ShowError('Warning','IP address already mapped to another display system')"), "after an edit")
    End Function

    <Fact>
    Public Async Function EditingAUnitFillsTheFormFromTheDatabaseAndUpdatesIt() As Task
        Dim clinic As String = site.NewClinic()
        Dim page As IHtmlDocument = Await site.SignIn(clinic)
        page = Await FillNewUnit(page, "TV-A", "7")
        page.Field("chkShowVideo").IsChecked = True
        page.QuerySelector(Of IHtmlSelectElement)("#ddlselposition").Value = "LFT"
        page.Field("txtVideoWidth").Value = "40"
        page.Field("txtdrduration").Value = "12"
        page = Await page.Click("#btSave")
        ' Set straight in the table, not through the form, so the edit form's ticks are shown to
        ' come from the stored row.
        site.Sql("UPDATE TV_DISPLAY_UNIT SET TDC_BILLNO = 'Y', TDC_TOKENSPEECH = 'Y' WHERE MH_CODE = @p0", clinic)
        ' The name$= selector matches the end of the name, since controls inside a grid row get a
        ' container prefix.
        page = Await page.Click("#DivViewRooms tbody tr input[name$='btnedit']")
        Assert.True(page.Field("chkBillno").IsChecked)
        Assert.Equal("TV-A", page.Field("txtCode").Value)
        Assert.Equal("Unit TV-A", page.QuerySelector(Of IHtmlTextAreaElement)("#txtName").Value)
        Assert.Equal("Title TV-A", page.Field("txttitle").Value)
        Assert.True(page.Field("chkIPActive").IsChecked)
        Assert.Equal("7", page.Field("txtIPAddress").Value)
        Assert.Equal("5", page.Field("txttokens").Value)
        Assert.True(page.Field("chkID").IsChecked)
        ' Never ticked when added, so it must come back unticked.
        Assert.False(page.Field("chkname").IsChecked)
        Assert.True(page.Field("chkShowVideo").IsChecked)
        Assert.Equal("LFT", page.QuerySelector(Of IHtmlSelectElement)("#ddlselposition").Value)
        Assert.Equal("40", page.Field("txtVideoWidth").Value)
        Assert.Equal("12", page.Field("txtdrduration").Value)
        ' Left empty when added and must come back empty, not as 0.
        Assert.Equal("", page.Field("txtmsgduration").Value)
        ' No type was chosen, so the saved type is the form's default, DRC.
        Assert.Equal("DRC", page.QuerySelector(Of IHtmlSelectElement)("#ddltype").Value)
        ' Enabled again before saving, as in FillNewUnit, so TV No is posted with the update.
        page.Field("txtIPAddress").RemoveAttribute("disabled")
        page.Field("txttokens").Value = "9"
        page = Await page.Click("#btSave")
        Assert.True(page.Shows("ShowError('Info','Data updated successfully')"))
        Assert.Equal("9", page.UnitRow("TV-A")(6).TextContent.Trim())
        ' The update must change the existing row, not add a second one.
        Assert.Single(page.QuerySelectorAll("#DivViewRooms tbody tr"))
        ' Reopening the edit form shows the Bill No flag set in the database survived the update.
        Assert.True((Await page.Click("#DivViewRooms tbody tr input[name$='btnedit']")).Field("chkBillno").IsChecked, "kept")
        page = Await page.Click("#btnAddDisplayUnit")
        ' After an edit, Add must clear the form; Or fails the check if either tick is left over.
        Assert.False(page.Field("chkBillno").IsChecked Or page.Field("chkspeech").IsChecked, "a new unit starts unticked")
    End Function

    ' Manage shows the unit and its rooms; Add Room offers the clinic's unmapped rooms of the unit's type.
    Private Async Function ManageFirstUnit(ByVal page As IHtmlDocument) As Task(Of IHtmlDocument)
        ' Posts the first row's Manage button.
        Return Await page.Click("#DivViewRooms tbody tr input[name$='btnManage']")
    End Function

    ''' <summary>
    ''' Option texts in page order, the "-Select-" placeholder first.
    ''' </summary>
    Private Shared Function RoomsOffered(ByVal page As IHtmlDocument) As String()
        Return page.QuerySelectorAll("#ddlRooms option").Select(Function(o) o.TextContent).ToArray()
    End Function

    Private Shared Sub ChooseRoom(ByVal page As IHtmlDocument, ByVal room As String)
        ' First throws when the room is not offered, failing the test at this point; the selected
        ' option is what the form then posts.
        page.QuerySelectorAll(Of IHtmlOptionElement)("#ddlRooms option").First(Function(o) o.Text = room).IsSelected = True
    End Sub

    Private Shared Function RoomsMapped(ByVal page As IHtmlDocument) As String()
        ' Cell 1 of each mapped-room row holds the room's name.
        Return page.QuerySelectorAll("#tblManageRooms tbody tr").Select(Function(row) row.Children(1).TextContent.Trim()).ToArray()
    End Function

    <Fact>
    Public Async Function ManagingAUnitShowsItAndItsRooms() As Task
        Dim page As IHtmlDocument = Await site.SignIn(site.NewClinic())
        page = Await AddUnit(page, "TV-A", "7")
        page = Await ManageFirstUnit(page)
        Assert.Equal("Unit TV-A", page.QuerySelector("#lblDisplaySystem").TextContent.Trim())
        Assert.Equal("TV-A", page.QuerySelector("#lblDisplayCode").TextContent.Trim())
        Assert.Equal("7", page.QuerySelector("#lblIPAddress").TextContent.Trim())
        ' A new unit has no rooms mapped.
        Assert.Empty(RoomsMapped(page))
    End Function

    <Fact>
    Public Async Function AddingARoomMapsItAndOffersOnlyTheOthers() As Task
        Dim page As IHtmlDocument = Await site.SignIn(site.NewClinic())
        page = Await ManageFirstUnit(Await AddUnit(page, "TV-A", "7"))
        page = Await page.Click("#btnAddRooms")
        Assert.Equal({"-Select-", "Room A", "Room B"}, RoomsOffered(page))
        ' Saving with the placeholder warns; that page is dropped and the earlier page, still
        ' showing the room form, is used to choose a room.
        Dim warned As IHtmlDocument = Await page.Click("#btnSaveRoom")
        Assert.True(warned.Shows("ShowError('Warning','Please select a room')"))
        ChooseRoom(page, "Room B")
        page = Await page.Click("#btnSaveRoom")
        Assert.True(page.Shows("ShowError('Info','Data saved successfully')"))
        Assert.Equal({"Room B"}, RoomsMapped(page))
        page = Await page.Click("#btnAddRooms")
        ' Room B, now mapped, is no longer offered.
        Assert.Equal({"-Select-", "Room A"}, RoomsOffered(page))
    End Function

    <Fact>
    Public Async Function RemovingARoomUnmapsItAndOffersItAgain() As Task
        Dim page As IHtmlDocument = Await site.SignIn(site.NewClinic())
        page = Await (Await ManageFirstUnit(Await AddUnit(page, "TV-A", "7"))).Click("#btnAddRooms")
        ChooseRoom(page, "Room A")
        page = Await page.Click("#btnSaveRoom")
        ' Removes the only mapped room through its row's delete button.
        page = Await page.Click("#tblManageRooms tbody tr input[name$='btnDelete']")
        Assert.True(page.Shows("ShowError('Info','Data deleted successfully')"))
        Assert.Empty(RoomsMapped(page))
        page = Await page.Click("#btnAddRooms")
        ' The removed room is offered again next to the other.
        Assert.Equal({"-Select-", "Room A", "Room B"}, RoomsOffered(page))
        Assert.Empty(RoomsMapped(Await page.Click("#btnRoomClose")))
    End Function

    <Fact>
    Public Async Function DeletingAUnitRemovesItFromTheList() As Task
        Dim page As IHtmlDocument = Await site.SignIn(site.NewClinic())
        ' Two units, so deleting one can be checked against the one left.
        page = Await AddUnit(Await AddUnit(page, "TV-A", "7"), "TV-B", "8")
        page = Await ManageFirstUnit(page)
        ' The delete control posts through __doPostBack, not as a submit button, so PostBack sets
        ' __EVENTTARGET to btndelete and posts the form.
        page = Await page.PostBack("btndelete")
        Assert.True(page.Shows("ShowError('Info','Data deleted successfully')"))
        Assert.Null(page.UnitRow("TV-A"))
        Assert.NotNull(page.UnitRow("TV-B"))
    End Function

    <Fact>
    Public Async Function GeneratingTheUrlsShowsTheAddressesWithAnEncryptedCode() As Task
        Dim clinic As String = site.NewClinic()
        Dim page As IHtmlDocument = Await site.SignIn(clinic)
        page = Await AddUnit(page, "TV-A", "7")
        ' The URL is read from the page the button returns, while the list page is kept for the
        ' next step.
        Dim common As String = (Await page.Click("#IMGgenerateUrl")).Field("txtUrl").Value
        ' Site base, the show-screens page and a code of 20 or more URL-safe characters.
        Assert.Matches("^" & site.BaseUrl & "tv/TVShowScreens\.aspx\?verificationcode=[A-Za-z0-9_-]{20,}$", common)
        ' The code must not hold "U1" followed by the clinic in plain text.
        Assert.DoesNotContain("U1" & clinic, common)
        page = Await page.Click("#DivViewRooms tbody tr input[name$='btnedit']")
        ' The edit form's hidden Slno, which the unit URL must carry.
        Dim slno As String = page.Field("hdnSlno").Value
        Dim unit As String = (Await page.Click("#IMGgenerateUnitUrl")).Field("txtUnitUrl").Value
        Assert.Matches("^" & site.BaseUrl & "tv/TVFullScreen\.aspx\?Slno=" & slno & "&type=DRC&verificationcode=[A-Za-z0-9_-]{20,}$", unit)
    End Function

    <Fact>
    Public Async Function AnErrorInAHandlerIsWrittenToTheLog() As Task
        Dim page As IHtmlDocument = Await site.SignIn(site.NewClinic())
        page = Await FillNewUnit(page, "TV-A", "7")
        ' A non-numeric duration makes the save fail; no row is added and the failure appears in
        ' the log under the save method.
        page.Field("txtdrduration").Value = "ten"
        page = Await page.Click("#btSave")
        Assert.Null(page.UnitRow("TV-A"))
        Assert.Contains("Method : save , Exception: ", site.LogText)
    End Function

    <Fact>
    Public Async Function TheAddButtonGoesAtTheClinicsUnitLimit() As Task
        Dim clinic As String = site.NewClinic()
        ' Nine units inserted directly with codes U1 to U9, one short of the limit of 10.
        For unit As Integer = 1 To 9
            site.Sql("INSERT INTO TV_DISPLAY_UNIT (MH_CODE, TDC_SHORTCODE, TDC_TYPE, TDN_NOTOKENS, TDC_IPTV, TDC_STATUS, TDC_PID, TDC_PNAME, " &
                     "TDC_PGENDERAGE, TDC_PPHOTO, TDC_PCALLROOM, TDC_SCROLLNEWS, TDC_TOKENVIEW) " &
                     "VALUES (@p0, @p1, 'DRC', 1, 'N', 'Y', 'N', 'N', 'N', 'N', 'N', 'N', 'N')", clinic, "U" & unit)
        Next
        Dim page As IHtmlDocument = Await site.SignIn(clinic)
        ' At 9 of 10 the Add button is still rendered.
        Assert.NotNull(page.QuerySelector("#btnAddDisplayUnit"))
        page = Await AddUnit(page, "TV-A", "7")
        Assert.NotNull(page.UnitRow("TV-A"))
        Assert.Equal("10/10", page.QuerySelector("#lblDisplayCount").TextContent)
        ' The tenth unit reaches the limit, and the Add button is no longer rendered at all.
        Assert.Null(page.QuerySelector("#btnAddDisplayUnit"))
    End Function

End Class
