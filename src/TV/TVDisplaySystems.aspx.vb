Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Class DisplaySystem_TVDisplaySystem
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' One helper instance per page object; the helper keeps no state between calls.
    ''' </summary>
    Dim _GenFun As New GenFunction()
    ''' <summary>
    ''' The data class holds no instance state and opens a connection per call, so one instance
    ''' serves the whole request.
    ''' </summary>
    Dim _TVDisplaySystemBLL As New TVDisplaySystemBLL()
    ''' <summary>
    ''' Every request checks the session first. A first load then fills the unit list, the count
    ''' label and the clinic list, in that order. Every request, postbacks included, registers the
    ''' client table script again.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' For a visitor without a session, the redirect suppresses the response content, but
            ' execution still continues through the rest of this handler.
            _GenFun.CheckTVSession()
            ' Postbacks keep the repeater and list contents from view state, so the first-load
            ' fills are not repeated here.
            If IsPostBack = False Then
                FillDisplayUnitRepeater()
                ' CheckDisplaySystemcount reads RptView.Items.Count, so it must follow the bind.
                ' When units exist it has already run inside FillDisplayUnitRepeater and gives the
                ' same result again.
                CheckDisplaySystemcount()
                FillSpecificClinics()
                ' "0" seeds the comma list of mapped rooms that FillDdlRooms builds.
                hdnSelRoom.Value = 0
                txtUrl.Visible = False
            End If
            ' Registered on every request, so the client table setup is applied again to the
            ' markup of each full load and each UpdatePanel postback.
            _GenFun.RunScript(Me, "SetDatatable();", True)
        Catch ex As Exception
            ' The Catch logs and swallows the error so the page still renders. GetCurrentMethod
            ' puts this handler's name in the log entry.
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Shows used against limit, e.g. 3 units with a limit of 5 as "3/5"; at 5 of 5 the add-unit
    ''' section is hidden. It never shows the section again; FillDisplayUnitRepeater makes it
    ''' visible before calling here.
    ''' </summary>
    Sub CheckDisplaySystemcount()
        lblDisplayCount.Text = RptView.Items.Count & "/" & _GenFun.CheckTVDisplayCount()
        If RptView.Items.Count >= _GenFun.CheckTVDisplayCount() Then
            divDisplayUnit.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the manage panel's header for one unit under the session's clinic. A NULL description
    ''' or TV No leaves its label as it was. There is no Catch here, so errors reach the Manage
    ''' command's handler.
    ''' </summary>
    Sub FillDisplayDetails(ByVal DisplaySlno As Integer)
        Dim dtData As DataTable

        dtData = _TVDisplaySystemBLL.LoadDisplayUnit(Session("HoCode"), DisplaySlno)
        If Not IsNothing(dtData) AndAlso dtData.Rows.Count > 0 Then
            If Not IsDBNull(dtData.Rows(0)("TDC_DESC")) Then
                lblDisplaySystem.InnerText = dtData.Rows(0)("TDC_DESC")
            End If
            lblDisplayCode.InnerText = dtData.Rows(0)("TDC_SHORTCODE")

            ' The TV No is shown only for a unit marked IPTV "Y" that has a stored number.
            If dtData.Rows(0)("TDC_IPTV") = "Y" And Not IsDBNull(dtData.Rows(0)("TDC_IPADDRESS")) Then
                lblIPAddress.InnerText = dtData.Rows(0)("TDC_IPADDRESS")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Binds every clinic. With a clinic in the session, the list is pinned to it and disabled, so
    ''' saves use that clinic.
    ''' </summary>
    Sub FillSpecificClinics()
        Try
            Dim dtdata As DataTable
            dtdata = _TVDisplaySystemBLL.GetMultiClinic()
            If Not IsNothing(dtdata) AndAlso dtdata.Rows.Count > 0 Then
                ddlClinic.Items.Clear()
                ddlClinic.DataSource = dtdata
                ddlClinic.DataTextField = "MHC_DESC"
                ddlClinic.DataValueField = "MH_CODE"
                ddlClinic.DataBind()

                If Not IsNothing(Session("HoCode")) Then
                    ' The session code is trimmed before matching. A code missing from the list
                    ' makes this assignment throw; the Catch logs it and the list stays enabled.
                    ddlClinic.SelectedValue = Session("HoCode").ToString.Trim()
                    ddlClinic.Enabled = False
                End If

            End If
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Lists the rooms still free for the unit. hdnSelRoom becomes the mapped rooms after a leading
    ''' 0, e.g. rooms 4 and 7 give "0,4,7". GetDisplayRoomForEqAndDoc then returns the clinic's
    ''' rooms of hidtype's type outside that list. hdnHoCode and hidtype come from the Manage
    ''' command, so that command must have run first.
    ''' </summary>
    Sub FillDdlRooms(ByVal DisplayslNo As Integer)
        Try
            Dim dtRooms As DataTable
            Dim dt As DataTable
            ddlRooms.Items.Clear()
            ' Reset on each call so numbers from an earlier unit or an earlier opening do not pile
            ' up. The leading 0 also keeps the list from being empty, which would bind as NULL and
            ' match no room.
            hdnSelRoom.Value = 0
            dt = _TVDisplaySystemBLL.GetManageDisplay(hdnHoCode.Value, DisplayslNo)
            If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    hdnSelRoom.Value = hdnSelRoom.Value + "," + dr("TRN_SLNO").ToString()
                Next
            End If

            dtRooms = _TVDisplaySystemBLL.GetDisplayRoomForEqAndDoc(hdnHoCode.Value, "", hdnSelRoom.Value.Trim(), hidtype.Value.Trim(), "")
            ' "-Select-" goes first in both branches so btnSaveRoom_Click can tell that no choice
            ' was made. With no free room, the list holds only this entry.
            If dtRooms.Rows.Count > 0 Then
                ddlRooms.DataSource = dtRooms
                ddlRooms.DataTextField = "TRC_DISPLAYNAME"
                ddlRooms.DataValueField = "TRN_SLNO"
                ddlRooms.DataBind()
                ddlRooms.Items.Insert(0, "-Select-")
            Else
                ddlRooms.Items.Insert(0, "-Select-")
            End If
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Reloads every unit of the session's clinic; slno 0 asks for all of them. Both branches make
    ''' the list panel and the add-unit section visible. The data branch then lets the count check
    ''' hide the add-unit section again at the limit.
    ''' </summary>
    Sub FillDisplayUnitRepeater()
        Try
            Dim dtData As DataTable

            dtData = _TVDisplaySystemBLL.LoadDisplayUnit(Session("HoCode"), 0)
            If Not IsNothing(dtData) AndAlso dtData.Rows.Count > 0 Then
                DivViewRooms.Visible = True
                DivNoContent.Visible = False
                divDisplayUnit.Visible = True
                RptView.DataSource = dtData
                RptView.DataBind()
                CheckDisplaySystemcount()
            Else
                ' With MonoRepeater mapped over asp:Repeater, binding Nothing drops the earlier
                ' item count, so the list shows empty instead of blank rows.
                RptView.DataSource = Nothing
                RptView.DataBind()
                DivNoContent.Visible = True
                DivViewRooms.Visible = True
                divDisplayUnit.Visible = True

            End If
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Lists the rooms mapped to the unit, read under the session's clinic. When rooms exist it
    ''' also refreshes the count label from RptView's items.
    ''' </summary>
    Sub FillManageDisplayRepeater(ByVal DisplayslNo As Integer)

        Try
            Dim dtdata As DataTable
            dtdata = _TVDisplaySystemBLL.GetManageDisplay(Session("HoCode"), DisplayslNo)
            If Not IsNothing(dtdata) AndAlso dtdata.Rows.Count > 0 Then
                DivViewRooms.Visible = True
                divNoContentManage.Visible = False
                rptManageDisplay.DataSource = dtdata
                rptManageDisplay.DataBind()
                lblDisplayCount.Text = RptView.Items.Count & "/" & _GenFun.CheckTVDisplayCount()
            Else
                DivViewRooms.Visible = True
                ' Binding Nothing empties the list once the last room has been unmapped.
                rptManageDisplay.DataSource = Nothing
                rptManageDisplay.DataBind()
            End If
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Opens a blank entry form for a new unit. Mode "" makes the save an insert, and an empty
    ''' hdnSlno becomes 0 through Val. An empty hdnipadd means any TV No entered is checked for
    ''' duplicates.
    ''' </summary>
    Protected Sub btnAddDisplayUnit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddDisplayUnit.Click
        Try
            divDisplayUnitEntry.Visible = True
            divBackground.Visible = True
            hdnmode.Value = ""
            hdnSlno.Value = ""
            hdnipadd.Value = ""
            ' Set before clear(), which does not touch chkActive, so a new unit starts active.
            chkActive.Checked = True
            clear()
            DivNoContent.Visible = False
            ' False runs the focus at once rather than after document ready.
            _GenFun.RunScript(Me, "$('#txtCode').focus();", False)
            If chkShowVideo.Checked Then
                _GenFun.RunScript(Me, "$('#spnVideo').show();", True)

            Else
                _GenFun.RunScript(Me, "$('#spnVideo').hide();", True)
            End If

        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the manage panel for the room entry panel and fills the free-room list for the unit
    ''' held in hdnSlno. The trimmed text converts implicitly to the Integer parameter, so an empty
    ''' value throws and is logged.
    ''' </summary>
    Protected Sub btnAddRooms_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAddRooms.Click
        Try
            divManage.Visible = False
            divManageEntry.Visible = True
            divBackground.Visible = True
            FillDdlRooms(hdnSlno.Value.Trim())
            _GenFun.RunScript(Me, "$('#ddlRooms').focus();", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Blanks the entry form for a new unit. ddltype returns to its first entry, and chkActive is
    ''' left for the caller to set.
    ''' </summary>
    Protected Sub clear()
        txtCode.Value = ""
        txtIPAddress.Value = ""
        txtName.Value = ""
        txttokens.Value = ""
        chkID.Checked = False
        chkIPActive.Checked = False
        chkgender.Checked = False
        chkname.Checked = False
        chknews.Checked = False
        chkPhoto.Checked = False
        chkRoom.Checked = False
        txtVideoHeight.Value = ""
        txtVideoWidth.Value = ""
        txtdrduration.Value = ""
        txtmsgduration.Value = ""
        chkShowHead.Checked = False
        chkShowVideo.Checked = False
        ddltype.SelectedIndex = 0
        txttitle.Value = ""
        chkDoctorView.Checked = False
        chkTokenView.Checked = False
        chkspeech.Checked = False
        chkBillno.Checked = False
    End Sub
    ''' <summary>
    ''' Closes the entry form and reloads the list from the database so it shows what was saved.
    ''' btnCloseRemarks_Click does the same for the image button.
    ''' </summary>
    Protected Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            divDisplayUnitEntry.Visible = False
            divBackground.Visible = False
            FillDisplayUnitRepeater()
            _GenFun.RunScript(Me, "$('#btnAddDisplayUnit').focus();", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    Protected Sub btnCloseRemarks_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCloseRemarks.Click
        Try
            divDisplayUnitEntry.Visible = False
            divBackground.Visible = False
            FillDisplayUnitRepeater()
            _GenFun.RunScript(Me, "$('#btnAddDisplayUnit').focus();", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Returns from room entry to the manage panel. The background stays visible because that panel
    ''' is still open.
    ''' </summary>
    Protected Sub btnRoomClose_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRoomClose.Click
        Try
            divManageEntry.Visible = False
            divManage.Visible = True
            divBackground.Visible = True
            _GenFun.RunScript(Me, "$('#btnAddRooms').focus();", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Closes the manage panel without reloading the unit list, since room mappings are not part of
    ''' the unit query.
    ''' </summary>
    Protected Sub btnCloseManage_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnCloseManage.Click
        Try
            divManage.Visible = False
            divBackground.Visible = False
            _GenFun.RunScript(Me, "$('#btnAddDisplayUnit').focus();", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Same as btnCloseManage_Click, for the button that raises a plain EventArgs.
    ''' </summary>
    Protected Sub btnManageClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnManageClose.Click
        Try
            divManage.Visible = False
            divBackground.Visible = False
            _GenFun.RunScript(Me, "$('#btnAddDisplayUnit').focus();", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' save() catches its own errors and shows its own messages. The focus script is registered
    ''' whatever the outcome.
    ''' </summary>
    Protected Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        Try
            save()
            _GenFun.RunScript(Me, "$('#btnAddDisplayUnit').focus()", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' In both commands, CommandArgument carries the unit number. Edit fills the entry form from
    ''' the stored unit and sets mode "E"; Manage opens the room panel for the unit.
    ''' </summary>
    Protected Sub RptView_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptView.ItemCommand
        Dim slno As String = ""
        Try
            If e.CommandName = "Edit" Then
                ' Cleared so a URL generated for a unit edited earlier does not linger.
                txtUnitUrl.Value = ""
                slno = e.CommandArgument.ToString()
                hdnSlno.Value = e.CommandArgument.ToString()
                hdnmode.Value = "E"
                Dim dtData As DataTable
                ' The clinic comes from the row's hidden field, not the session. The string slno
                ' converts implicitly to the Integer parameter.
                dtData = _TVDisplaySystemBLL.LoadDisplayUnit(DirectCast(e.Item.FindControl("hdnmhcode"), HtmlControls.HtmlInputHidden).Value, slno)
                If Not IsNothing(dtData) AndAlso dtData.Rows.Count > 0 Then
                    If Not IsDBNull(dtData.Rows(0)("TDC_SHORTCODE")) Then
                        txtCode.Value = dtData.Rows(0)("TDC_SHORTCODE").ToString
                    End If
                    If dtData.Rows(0)("TDC_SHORTCODE").ToString = "Y" Then
                        chkIPActive.Checked = True
                    End If
                    ' A NULL TV No gives "" through ToString. hdnipadd keeps the stored value so
                    ' that save checks for duplicates only when the TV No is changed.
                    If Not IsDBNull(dtData.Rows(0)("TDC_IPADDRESS")) Then
                        txtIPAddress.Value = dtData.Rows(0)("TDC_IPADDRESS").ToString
                        hdnipadd.Value = dtData.Rows(0)("TDC_IPADDRESS").ToString
                    Else
                        txtIPAddress.Value = dtData.Rows(0)("TDC_IPADDRESS").ToString
                        hdnipadd.Value = dtData.Rows(0)("TDC_IPADDRESS").ToString
                    End If

                    If Not IsDBNull(dtData.Rows(0)("TDC_DESC")) Then
                        txtName.Value = dtData.Rows(0)("TDC_DESC").ToString
                    End If
                    If Not IsDBNull(dtData.Rows(0)("TDN_NOTOKENS")) Then
                        txttokens.Value = dtData.Rows(0)("TDN_NOTOKENS").ToString
                    End If


                    ' TDC_IPTV sets the checkbox and enables or disables the TV No box in the
                    ' browser. checkVideo runs either way so the video section matches.
                    If dtData.Rows(0)("TDC_IPTV").ToString = "Y" Then
                        chkIPActive.Checked = True
                        _GenFun.RunScript(Me, " $('#txtIPAddress').attr('disabled', false);", True)
                        _GenFun.RunScript(Me, "checkVideo();", True)
                    Else
                        chkIPActive.Checked = False
                        _GenFun.RunScript(Me, " $('#txtIPAddress').attr('disabled', true);", True)
                        _GenFun.RunScript(Me, "checkVideo();", True)
                    End If
                    ' Each Y/N column maps to a checkbox. "Y" checks it; anything else, including
                    ' NULL (whose ToString gives ""), clears it.
                    If dtData.Rows(0)("TDC_STATUS").ToString = "Y" Then
                        chkActive.Checked = True
                    Else
                        chkActive.Checked = False
                    End If

                    If dtData.Rows(0)("TDC_PID").ToString = "Y" Then
                        chkID.Checked = True
                    Else
                        chkID.Checked = False
                    End If

                    If dtData.Rows(0)("TDC_PNAME").ToString = "Y" Then
                        chkname.Checked = True
                    Else
                        chkname.Checked = False
                    End If
                    If dtData.Rows(0)("TDC_PPHOTO").ToString = "Y" Then
                        chkPhoto.Checked = True
                    Else
                        chkPhoto.Checked = False
                    End If
                    If dtData.Rows(0)("TDC_PGENDERAGE").ToString = "Y" Then
                        chkgender.Checked = True
                    Else
                        chkgender.Checked = False
                    End If
                    If dtData.Rows(0)("TDC_PCALLROOM").ToString = "Y" Then
                        chkRoom.Checked = True
                    Else
                        chkRoom.Checked = False
                    End If
                    If dtData.Rows(0)("TDC_SCROLLNEWS").ToString = "Y" Then
                        chknews.Checked = True

                    Else
                        chknews.Checked = False
                    End If
                    If dtData.Rows(0)("TDC_TOKENVIEW").ToString = "Y" Then
                        chkTokenView.Checked = True

                    Else
                        chkTokenView.Checked = False
                    End If
                    If Not IsDBNull(dtData.Rows(0)("MH_CODE").ToString()) Then
                        ' The clinic list is pinned to the unit's clinic for the edit.
                        ddlClinic.SelectedValue = dtData.Rows(0)("MH_CODE")
                        ddlClinic.Enabled = False
                    End If
                    ' Type is NULL for a TDC_TYPE code outside the six named in the query, and
                    ' ddltype then keeps its current value.
                    If Not IsDBNull(dtData.Rows(0)("Type")) Then
                        ddltype.Value = dtData.Rows(0)("TDC_Type")

                    End If
                    If Not IsDBNull(dtData.Rows(0)("TDN_MSGSCROLLDURATION")) Then
                        ' A stored 0 shows as an empty box, and save turns an empty box back into
                        ' 0, so an unset duration round-trips as 0.
                        txtmsgduration.Value = IIf(dtData.Rows(0)("TDN_MSGSCROLLDURATION") = 0, "", dtData.Rows(0)("TDN_MSGSCROLLDURATION"))
                    End If
                    If Not IsDBNull(dtData.Rows(0)("TDN_DOCTORSCROLLDURATION")) Then
                        txtdrduration.Value = IIf(dtData.Rows(0)("TDN_DOCTORSCROLLDURATION") = 0, "", dtData.Rows(0)("TDN_DOCTORSCROLLDURATION"))
                    End If
                    ' DataTable matches column names without regard to case, so "tdc_videodisplay"
                    ' finds TDC_VIDEODISPLAY. The video details load only for a unit with video
                    ' on.
                    If dtData.Rows(0)("tdc_videodisplay").ToString = "Y" Then
                        chkShowVideo.Checked = True
                        If Not IsDBNull(dtData.Rows(0)("Tdc_videopos")) Then
                            ddlselposition.Value = dtData.Rows(0)("Tdc_videopos")
                        End If
                        If Not IsDBNull(dtData.Rows(0)("tdn_videowidthperc")) Then
                            txtVideoWidth.Value = dtData.Rows(0)("tdn_videowidthperc")
                        End If
                        If Not IsDBNull(dtData.Rows(0)("TDN_VIDEOHEIGHTPERC")) Then
                            txtVideoHeight.Value = dtData.Rows(0)("TDN_VIDEOHEIGHTPERC")
                        End If
                        If Not IsDBNull(dtData.Rows(0)("TDN_FONTSIZEPROPORTION")) Then
                            txtfontprptn.Value = dtData.Rows(0)("TDN_FONTSIZEPROPORTION")
                        End If
                        If Not IsDBNull(dtData.Rows(0)("tdc_showheader")) Then

                            ' Compared only after the DBNull test above, so a NULL header flag
                            ' leaves the checkbox as it was.
                            If dtData.Rows(0)("tdc_showheader") = "Y" Then
                                chkShowHead.Checked = True
                            Else
                                chkShowHead.Checked = False

                            End If
                        End If

                    Else
                        chkShowVideo.Checked = False
                        txtVideoWidth.Value = ""
                    End If
                    If dtData.Rows(0)("TDC_TOKENSPEECH").ToString = "Y" Then
                        chkspeech.Checked = True
                    Else
                        chkspeech.Checked = False
                    End If
                    If dtData.Rows(0)("TDC_BILLNO").ToString = "Y" Then
                        chkBillno.Checked = True
                    Else
                        chkBillno.Checked = False
                    End If
                    If Not IsDBNull(dtData.Rows(0)("TDC_DISPLAYTITLE")) Then
                        txttitle.Value = dtData.Rows(0)("TDC_DISPLAYTITLE").ToString
                    End If
                    If dtData.Rows(0)("TDC_DOCTORVIEW").ToString = "Y" Then
                        chkDoctorView.Checked = True

                    Else
                        chkDoctorView.Checked = False
                    End If
                End If
                ' The form opens even when no row came back, still holding the values it had
                ' before.
                divDisplayUnitEntry.Visible = True
                divBackground.Visible = True
                ' At the unit limit this hides the add-unit section while the form is open.
                CheckDisplaySystemcount()
                _GenFun.RunScript(Me, "$('#txtCode').focus();", True)
            ElseIf e.CommandName = "Manage" Then
                ' The unit number, clinic and type go into hidden fields so that later room
                ' postbacks act on this unit. hdnmode "M" marks room management.
                hdnSlno.Value = e.CommandArgument.ToString()
                hdnHoCode.Value = DirectCast(e.Item.FindControl("hdnmhcode"), HtmlControls.HtmlInputHidden).Value
                hidtype.Value = DirectCast(e.Item.FindControl("hdntdcType"), HtmlControls.HtmlInputHidden).Value
                hdnmode.Value = "M"
                divManage.Visible = True
                divBackground.Visible = True
                divDisplayUnitEntry.Visible = False
                ' The header and room list read the session's clinic, while FillDdlRooms later
                ' reads the hdnHoCode set above.
                FillDisplayDetails(hdnSlno.Value.Trim())
                FillManageDisplayRepeater(hdnSlno.Value.Trim())

                _GenFun.RunScript(Me, "$('#btnAddRooms').focus();", True)
            End If
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Validates code, clinic, token count and TV No in that order, stopping at the first failure
    ''' with a warning; then it builds the DTO and saves by hdnmode. checkIP and checkVideo run
    ''' again after ready so the browser state of the TV No box and the video section comes back
    ''' after the postback.
    ''' </summary>
    Private Sub save()
        Dim result As Boolean
        Dim objTvDisplayUnitDto As TVDisplayUnitDto
        Dim data As DataTable
        Try
            If txtCode.Value = "" Then
                _GenFun.RunScript(Me, "ShowError('Warning','Please enter a valid code');", False)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                Exit Sub
            End If
            If ddlClinic.SelectedValue = "" Then
                _GenFun.RunScript(Me, "ShowError('Warning','Please select Clinic');", False)
                Exit Sub
            End If
            ' Only the texts "0" and empty are refused here. Val later turns the text into the
            ' number stored.
            If txttokens.Value = "0" Or txttokens.Value = "" Then
                _GenFun.RunScript(Me, "ShowError('Warning','Please give token greater than zero');", False)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                txttokens.Focus()

                Exit Sub
            End If
            If chkIPActive.Checked = True Then
                ' Runs only for an IPTV unit whose TV No differs from the one loaded. Editing unit
                ' 3 with TV No 12 unchanged skips the check, so the unit does not clash with
                ' itself. A new unit has hdnipadd "" and is checked. The search covers the
                ' session's clinic.
                If hdnipadd.Value <> txtIPAddress.Value Then
                    data = _TVDisplaySystemBLL.CheckIPAddress(Session("HoCode"), txtIPAddress.Value.Trim)
                    If data.Rows.Count > 0 Then
                        _GenFun.RunScript(Me, "ShowError('Warning','IP address already mapped to another display system');", False)
                        _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                        txtIPAddress.Focus()
                        Exit Sub
                    End If
                End If
            End If
            objTvDisplayUnitDto = New TVDisplayUnitDto


            With objTvDisplayUnitDto

                ' Val turns "" into 0 for a new unit; the insert does not store TDN_SLNO in any
                ' case.
                If Not IsDBNull(Trim(hdnSlno.Value)) Then
                    .TDN_SLNO = CInt(Val(hdnSlno.Value))
                End If
                ' Apostrophes are removed from the description and the code, e.g. "Room 'A'" is
                ' stored as "Room A".
                .TDC_DESC = txtName.Value.Replace("'", "")
                ' The signed-in user and the current time are stored with the unit.
                .US_CODE = Session("UserCode")
                .MHCode = ddlClinic.SelectedValue
                .EDD_Date = Date.Now()
                .TDC_SHORTCODE = txtCode.Value.Replace("'", "")
                ' With IPTV off the TV No is "", which the data class stores as NULL.
                If chkIPActive.Checked Then
                    .TDC_IPTV = "Y"
                    .TDC_IPADDRESS = txtIPAddress.Value
                Else
                    .TDC_IPTV = "N"
                    .TDC_IPADDRESS = ""
                End If
                ' Val reads the leading number, so "12" gives 12.
                .TDN_NOTOKENS = Val(txttokens.Value)
                If chkID.Checked = True Then
                    .TDC_PID = "Y"
                Else
                    .TDC_PID = "N"
                End If
                If chkname.Checked = True Then
                    .TDC_PNAME = "Y"
                Else
                    .TDC_PNAME = "N"
                End If
                If chkPhoto.Checked = True Then
                    .TDC_PPHOTO = "Y"
                Else
                    .TDC_PPHOTO = "N"
                End If
                If chkgender.Checked = True Then
                    .TDC_PGENDERAGE = "Y"
                Else
                    .TDC_PGENDERAGE = "N"
                End If
                If chkRoom.Checked = True Then
                    .TDC_PCALLROOM = "Y"
                Else
                    .TDC_PCALLROOM = "N"
                End If
                If chknews.Checked = True Then
                    .TDC_SCROLLNEWS = "Y"
                Else
                    .TDC_SCROLLNEWS = "N"
                End If
                If chkActive.Checked = True Then
                    .TDC_STATUS = "Y"
                Else
                    .TDC_STATUS = "N"
                End If
                If chkTokenView.Checked = True Then
                    .TDC_TOKENVIEW = "Y"
                Else
                    .TDC_TOKENVIEW = "N"
                End If
                If chkspeech.Checked = True Then
                    .TDC_TOKENSPEECH = "Y"
                Else
                    .TDC_TOKENSPEECH = "N"
                End If
                If chkBillno.Checked = True Then
                    .TDC_BILLNO = "Y"
                Else
                    .TDC_BILLNO = "N"
                End If
                .TDC_TYPE = ddltype.Value
                If chkShowVideo.Checked = True Then
                    .tdc_videodisplay = "Y"
                    .Tdc_videopos = ddlselposition.Value
                    .tdn_videowidthperc = txtVideoWidth.Value
                    .TDN_FONTSIZEPROPORTION = txtfontprptn.Value
                    .TDN_VIDEOHEIGHTPERC = txtVideoHeight.Value
                    If chkShowHead.Checked = True Then

                        .tdc_showheader = "Y"

                    Else
                        .tdc_showheader = "N"
                    End If

                Else
                    ' With video off the video texts are "" and reach the database as NULL. The
                    ' header flag is forced to "N".
                    .tdc_videodisplay = "N"
                    .Tdc_videopos = ""
                    .tdn_videowidthperc = ""
                    .TDN_FONTSIZEPROPORTION = ""
                    .TDN_VIDEOHEIGHTPERC = ""
                    .tdc_showheader = "N"
                End If
                If txtdrduration.Value <> "" Then
                    ' The text converts implicitly to the Integer property. A non-numeric entry
                    ' such as "abc" throws, and the Catch reports "Failed to save".
                    .TDN_DOCTORSCROLLDURATION = txtdrduration.Value
                Else
                    .TDN_DOCTORSCROLLDURATION = 0
                End If
                If txtmsgduration.Value <> "" Then
                    .TDN_MSGSCROLLDURATION = txtmsgduration.Value
                Else
                    .TDN_MSGSCROLLDURATION = 0
                End If
                ' The title is trimmed, and an empty one is stored as NULL.
                If txttitle.Value <> "" Then
                    .TDC_DISPLAYTITLE = txttitle.Value.Trim()
                Else
                    .TDC_DISPLAYTITLE = ""
                End If
                If chkDoctorView.Checked = True Then
                    .TDC_DOCTORVIEW = "Y"
                Else
                    .TDC_DOCTORVIEW = "N"
                End If

            End With
            ' After trimming, hdnmode "" inserts and "E" updates.
            result = _TVDisplaySystemBLL.SaveTVDisplayUnit(objTvDisplayUnitDto, Trim(hdnmode.Value))
            ' On success the form closes and the list reloads from the database. The count check
            ' may then hide the add section once the limit is reached.
            If result Then
                divDisplayUnitEntry.Visible = False
                DivViewRooms.Visible = True
                divBackground.Visible = False
                FillDisplayUnitRepeater()
                CheckDisplaySystemcount()
                ' hdnmode still holds this save's mode, which picks the message.
                If hdnmode.Value = "E" Then
                    _GenFun.RunScript(Me, "ShowError('Info','Data updated successfully');", False)
                    _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                Else
                    _GenFun.RunScript(Me, "ShowError('Info','Data saved successfully');", False)
                    _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                End If

            Else
                ' False comes back when no row changed, e.g. on an update of a unit number that no
                ' longer exists.
                _GenFun.RunScript(Me, "ShowError('Error','Failed to save');", True)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
            End If
        Catch ex As Exception
            ' Database and conversion errors land here. They are logged and shown as the same
            ' failure message.
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _GenFun.RunScript(Me, "ShowError('Error','Failed to save');", True)
            _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
        End Try
    End Sub
    ''' <summary>
    ''' Maps the chosen room to the unit in hdnSlno. The list starts with "-Select-", which marks no
    ''' choice.
    ''' </summary>
    Protected Sub btnSaveRoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveRoom.Click
        Try
            If ddlRooms.SelectedItem.Text = "-Select-" Then
                _GenFun.RunScript(Me, "ShowError('Warning','Please select a room');", False)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                _GenFun.RunScript(Me, "$('#ddlRooms').focus();", True)
                Exit Sub
            End If
            Dim result As Boolean
            ' The trimmed texts convert implicitly to the Integer parameters.
            result = _TVDisplaySystemBLL.SaveRoomMapping(ddlRooms.SelectedValue.Trim, hdnSlno.Value.Trim)
            If result Then
                _GenFun.RunScript(Me, "ShowError('Info','Data saved successfully');", False)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                divManageEntry.Visible = False
                divManage.Visible = True
                divBackground.Visible = True
                ' Returns to the manage panel and reloads its room list. The new room shows there
                ' and is gone from the free-room list the next time it is filled.
                FillManageDisplayRepeater(hdnSlno.Value.Trim)
                _GenFun.RunScript(Me, "$('#btnAddRooms').focus();", True)
            Else
                _GenFun.RunScript(Me, "ShowError('Error','Failed to save');", True)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
            End If
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Finds the repeater row whose slnohidden equals the command argument and reads that row's
    ''' room and unit numbers. With no match both stay "", the conversion to Integer throws, and the
    ''' Catch logs it.
    ''' </summary>
    Protected Sub rptManageDisplay_ItemCommand(ByVal source As System.Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptManageDisplay.ItemCommand
        Try
            If e.CommandName = "Delete" Then
                Dim TrnSlno As String = ""
                Dim Tdnslno As String = ""
                For i As Integer = 0 To rptManageDisplay.Items.Count - 1
                    If e.CommandArgument = DirectCast(rptManageDisplay.Items(i).FindControl("slnohidden"), HtmlControls.HtmlInputHidden).Value Then
                        TrnSlno = DirectCast(rptManageDisplay.Items(i).FindControl("hidTrnSlno"), HtmlControls.HtmlInputHidden).Value
                        Tdnslno = DirectCast(rptManageDisplay.Items(i).FindControl("hidTdnSlno"), HtmlControls.HtmlInputHidden).Value
                    End If
                Next
                Dim result As Boolean
                result = _TVDisplaySystemBLL.DeleteManageDispaly(TrnSlno, Tdnslno, Session("UserCode"))
                If result Then
                    _GenFun.RunScript(Me, "ShowError('Info','Data deleted successfully');", False)
                    _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                    FillManageDisplayRepeater(hdnSlno.Value.Trim)
                Else
                    _GenFun.RunScript(Me, "ShowError('Error','Failed to delete');", True)
                    _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
                End If
            End If
            ' Registered after any command, Delete or not.
            _GenFun.RunScript(Me, "$('#btnAddRooms').focus();", True)
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the unit in hdnSlno together with its room mappings. The clinic comes from
    ''' hdnHoCode, set by the Manage command, and the delete succeeds only when it matches the
    ''' unit's clinic.
    ''' </summary>
    Protected Sub btndelete_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btndelete.ServerClick
        Dim result As Boolean
        Dim objTvDisplayUnitDto As TVDisplayUnitDto
        Try
            ' "D" is the delete mode of SaveTVDisplayUnit.
            hdnmode.Value = "D"

            objTvDisplayUnitDto = New TVDisplayUnitDto

            With objTvDisplayUnitDto

                If Not IsDBNull(Trim(hdnSlno.Value)) Then
                    .TDN_SLNO = CInt(Val(hdnSlno.Value))
                End If
                .MHCode = hdnHoCode.Value

            End With
            result = _TVDisplaySystemBLL.SaveTVDisplayUnit(objTvDisplayUnitDto, Trim(hdnmode.Value))
            If result Then
                divDisplayUnitEntry.Visible = False
                DivViewRooms.Visible = True
                FillDisplayUnitRepeater()
                _GenFun.RunScript(Me, "ShowError('Info','Data deleted successfully');", False)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)

            Else
                _GenFun.RunScript(Me, "ShowError('Error','Failed to save');", True)
                _GenFun.RunScript(Me, "checkIP();checkVideo();", True)
            End If
        Catch ex As Exception
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the show-screens URL, carrying an encrypted token of the user code followed by the
    ''' clinic code. For example, "U01" and "H1" are joined to "U01H1" before encryption.
    ''' </summary>
    Protected Sub IMGgenerateUrl_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles IMGgenerateUrl.Click
        Try
            Dim uparam As String
            Dim str As String

            Dim strUrl As String
            Dim intIndex As Integer

            ' With both session values as text, + joins them. The token is URL-safe, so it goes
            ' into the query string as it stands.
            uparam = _GenFun.GetEncriptData(Session("UserCode") + Session("HoCode"), "A")

            strUrl = Request.Url.AbsoluteUri()

            ' The base URL is cut before the first "TV": a path of /app/TV/TVDisplaySystems.aspx
            ' keeps everything before TV/, and tv/TVShowScreens.aspx is appended. Without "TV" in
            ' the URL, IndexOf gives -1, Left throws, and the Catch shows the error.
            intIndex = strUrl.IndexOf("TV")
            str = Microsoft.VisualBasic.Left(strUrl, intIndex) & "tv/TVShowScreens.aspx?verificationcode=" & uparam
            txtUrl.Value = str
            If Microsoft.VisualBasic.Len(Trim(str)) > 0 Then
                txtUrl.Visible = True
                txtUrl.Value = Trim(str)
                ' Runs at once rather than after document ready, so the copy check and the
                ' selection come with the response.
                _GenFun.RunScript(Me, "checkcopypossibility();$('#txtUrl').select();", False)
            End If
        Catch ex As Exception
            _GenFun.RunScript(Me, "ShowError('Error','Failed to generate URL');", True)
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the full-screen URL for the unit in the form. Slno comes from hdnSlno through Val, so
    ''' an empty value gives 0, and type comes from ddltype; the token is the same as in the
    ''' show-screens URL. For unit 5 of type DRC the query reads
    ''' Slno=5&amp;type=DRC&amp;verificationcode= followed by the token.
    ''' </summary>
    Protected Sub IMGgenerateUnitUrl_ServerClick(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles IMGgenerateUnitUrl.ServerClick
        Try

            Dim uparam As String
            Dim str As String

            Dim strUrl As String
            Dim intIndex As Integer

            uparam = _GenFun.GetEncriptData(Session("UserCode") + Session("HoCode"), "A")


            strUrl = Request.Url.AbsoluteUri()

            ' Same base cut as in IMGgenerateUrl_Click, with the same failure when the URL holds
            ' no "TV".
            intIndex = strUrl.IndexOf("TV")
            str = Microsoft.VisualBasic.Left(strUrl, intIndex) & "tv/TVFullScreen.aspx?Slno=" & Val(Trim(hdnSlno.Value)).ToString() & "&type=" & Trim(ddltype.Value) & "&verificationcode=" & uparam

            txtUnitUrl.Value = str
            If Microsoft.VisualBasic.Len(Trim(str)) > 0 Then
                txtUnitUrl.Visible = True
                txtUnitUrl.Value = Trim(str)
                _GenFun.RunScript(Me, "$('#txtUnitUrl').select();", False)
            End If
            ' The entry form is still open, so the video section is shown or hidden again to match
            ' chkShowVideo after the postback.
            If chkShowVideo.Checked Then
                _GenFun.RunScript(Me, "$('#spnVideo').show();", True)

            Else
                _GenFun.RunScript(Me, "$('#spnVideo').hide();", True)
            End If
        Catch ex As Exception
            _GenFun.RunScript(Me, "ShowError('Error','Failed to generate URL');", True)
            _GenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
End Class
