<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="TVDisplaySystems.aspx.vb" Inherits="DisplaySystem_TVDisplaySystem" %>

<!DOCTYPE html>
<html xmlns="http://www.w3.org/1999/xhtml">

<head runat="server">
    <title>TV display systems</title>
    <%--css files for design pupose --%>

    <%--common css--%>
    <link href="../TV/css/style.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="Img/favicon.ico" rel="shortcut icon" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />

    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet"
        type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/jquery-DT-pagination.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/Store.css" rel="stylesheet" type="text/css" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/datatables.net/js/dataTables.min.js" type="text/javascript"></script>
    <script src="TVDisplaySystems.js" type="text/javascript"></script>

</head>

<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server">
        </asp:ScriptManager>

        <div>
            <asp:UpdateProgress ID="divLoadMessage" runat="server">
                <ProgressTemplate>
                    <div class="divNormalMessage" style="top: 40px;">
                        Processing.. Please Wait...
                    </div>
                </ProgressTemplate>
            </asp:UpdateProgress>

            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
                <ContentTemplate>
                    <div id="divSummary" class="SummaryInfo LGBorder">
                        

                        <div id="DivViewRooms" class="ContentDiv LGBorder" runat="server" visible="false">
                            <div class="MaindivDisplay">
                                <asp:Repeater ID="RptView" runat="server">
                                    <HeaderTemplate>
                                        <table id="tblDisplayUnits" class="display">
                                            <thead>
                                                <tr>
                                                    <th>Sl No</th><th>Clinic</th><th>Code</th><th>Type</th><th>IP TV</th><th>TV No</th><th>Tokens</th><th>Active</th>
                                                    <th>ID</th><th>Name</th><th>Gender</th><th>Photo</th><th>Room</th><th>News</th><th>Token No</th><th>Manage</th><th>Edit</th>
                                                </tr>
                                            </thead>
                                    </HeaderTemplate>
                                    <ItemTemplate>
                                        <tr bgcolor="#f0efef" id="lstrow">
                                            <td>
                                                <input id="slnohidden" type="hidden" value='<%# Convert.ToString(Container.ItemIndex + 1) %>' runat="server" />
                                                <%#Container.ItemIndex + 1%>
                                                <input id="hdnslno" type="hidden" value='<%# Convert.ToString(Container.ItemIndex + 1) %>' runat="server" />
                                            </td>
                                            <td style=" cursor: pointer;" title='<%# Container.DataItem("MHC_DESC") %>'>
                                                <%# Container.DataItem("MH_CODE") %>
                                                <input id="hdnmhcode" type="hidden" value='<%# Container.DataItem("MH_CODE") %>' runat="server" />
                                            </td>
                                            <td title=" <%# Container.DataItem("TDC_SHORTCODE") %>">
                                             <span style="max-width:80% !important;text-overflow:ellipsis;overflow: hidden;display:inline-block;">   <%# Container.DataItem("TDC_SHORTCODE") %></span>
                                            </td>
                                            <td title="<%# Container.DataItem("Type") %>" >
                                             <span style="max-width:80% !important;text-overflow:ellipsis;overflow: hidden;display:inline-block;">    <%# Container.DataItem("Type") %>
                                                <input id="hdntdcType" type="hidden" value='<%# Container.DataItem("TDC_TYPE") %>' runat="server" /></span>
                                            </td>
                                            <td>
                                                <%# IIf(Container.DataItem("TDC_IPTV") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <%# Container.DataItem("TDC_IPADDRESS") %>
                                            </td>
                                            <td >
                                                <%# Container.DataItem("TDN_NOTOKENS") %>
                                            </td>
                                            <td >
                                                <%# IIf(Container.DataItem("TDC_STATUS") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <%# IIf(Container.DataItem("TDC_PID") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td>
                                                <%# IIf(Container.DataItem("TDC_PNAME") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <%# IIf(Container.DataItem("TDC_PGENDERAGE") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <%# IIf(Container.DataItem("TDC_PPHOTO") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <%# IIf(Container.DataItem("TDC_PCALLROOM") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <%# IIf(Container.DataItem("TDC_SCROLLNEWS") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <%# IIf(Container.DataItem("TDC_TOKENVIEW") = "Y", "<img src='../Img/Confirm.png' title='' style='float: left;' >", "") %>
                                            </td>
                                            <td >
                                                <asp:Button ID="btnManage" CommandArgument='<%# Container.DataItem("TDN_SLNO") %>' data-slno='<%# Container.DataItem("TDN_SLNO") %>'
                                                    Style="padding: 1px; margin-top: 0px;" runat="server" CommandName="Manage" CssClass="NewButton" ToolTip="Manage" Text="Manage" />
                                            </td>
                                            <td >
                                                <asp:ImageButton ID="btnedit" CommandArgument='<%# Container.DataItem("TDN_SLNO") %>' data-slno='<%# Container.DataItem("TDN_SLNO") %>'
                                                    Style="padding: 1px; margin-top: 0px;" CommandName="Edit" CssClass="NewButton EditView" ImageUrl="../Img/edit.png" ToolTip="Edit" runat="server" />
                                            </td>
                                            <!--  <td class='' style="width: 5%;">
                                            <asp:ImageButton ID="btnDelete" CommandArgument='<%# Container.DataItem("TDN_SLNO") %>' data-slno='<%# Container.DataItem("TDN_SLNO") %>'
                                                Style="padding: 1px; margin-top: 0px;" CommandName="Delete" CssClass="NewButton DeleteView" ImageUrl="../Img/Clear.png" ToolTip="Delete" runat="server" />
                                        </td>-->
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        </table>
                                    </FooterTemplate>
                                </asp:Repeater>
                            </div>
                            <div id="DivNoContent" style="display: block" class="cssNoContent" runat="server">
                                No Data Found 
                            </div>
                        </div>

                        <div id="divBackground" class="BackGroundDiv" runat="server" visible="false">
                        </div>

                        <div id="divDisplayUnitEntry" class="LGBorder DisplayUnitEntryDiv" runat="server" visible="false">
                            <div id="divCloseRemarks" class="divCloseRemarksDisp">
                                <asp:ImageButton ID="btnCloseRemarks" Style="height: 27px; width: 72%;" runat="server" ImageUrl="../Img/whiteclose.png" />
                            </div>
                            <div>
                                <table>
                                    <tr style="width: 100%">
                                        <td>Code&nbsp; <span class="Mandatory">*</span>
                                        </td>
                                        <td>
                                            <input type="text" id="txtCode" style="width: 90%;" autocomplete="off" class="Mandatory" tabindex="7" runat="server" maxlength="30" />
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkIPActive" tabindex="7" runat="server" />
                                            IP Active 
                                        </td>
                                        <td>
                                            TV No
                                            <input type="text" id="txtIPAddress" style="width: 89%;" disabled="disabled" tabindex="7" runat="server" maxlength="20" />

                                        </td>
                                        <td>Name
                                        </td>
                                        <td>
                                            <textarea id="txtName" style="width: 96%;" runat="server" maxlength="250" tabindex="7"></textarea>
                                        </td>
                                    </tr>

                                    <tr>

                                        <td>Title
                                        </td>
                                        <td>
                                            <input type="text" id="txttitle" style="width: 96%;" runat="server" maxlength="95" tabindex="7" />
                                        </td>

                                        <td>Clinic 
                                        </td>
                                        <td>
                                            <asp:DropDownList ID="ddlClinic" Style="width: 94%;" runat="server" class="Mandatory" AutoPostBack="false" TabIndex="7"></asp:DropDownList>
                                        </td>
                                        <td>Device Type
                                        </td>
                                        <td colspan="2">
                                            <select id="ddltype" style="width: 78%;" runat="server" tabindex="7">
                                                <option value="DRC">Dr Consulting</option>
                                                <option value="RDR">Radiology Room</option>
                                                <option value="PDR">Pharmacy Dispensing</option>
                                                <option value="PBR">Pharmacy Billing</option>
                                                <option value="LRD">Lab Result Delivery</option>
                                                <option value="OPR">OP Reception</option>
                                            </select>
                                        </td>
                                    </tr>

                                    <tr>

                                        <td>Doctor Duration (sec)
                                        </td>
                                        <td>
                                            <input type="text" id="txtdrduration" maxlength="10" onkeypress="return numOnly(event);" runat="server" tabindex="7" />

                                        </td>

                                        <td>Message Duration (sec)
                                        </td>
                                        <td>
                                            <input type="text" id="txtmsgduration" maxlength="10" onkeypress="return numOnly(event);" runat="server" tabindex="7" />

                                        </td>

                                        <td>Speech
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkspeech" tabindex="7" runat="server" />

                                        </td>
                                        <td>No of Tokens 
                                        </td>
                                        <td>
                                            <input type="text" id="txttokens" class="Mandatory" style="width: 10%;" runat="server" maxlength="2" onkeypress="return numOnly(event);" tabindex="7" />
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkActive" tabindex="7" runat="server" />
                                            Active 
                                        </td>

                                    </tr>

                                    <tr>
                                        <td>
                                            <input type="checkbox" id="chkShowVideo" checked="checked" tabindex="7" runat="server" />
                                            Show Video 
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkShowHead" tabindex="7" runat="server" />
                                            Show Head 
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkID" tabindex="7" runat="server" />
                                            ID
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkname" tabindex="7" runat="server" />
                                            Name
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkgender" tabindex="7" runat="server" />
                                            Gender
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkPhoto" tabindex="7" runat="server" />
                                            Photo
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkBillno" tabindex="7" runat="server" />
                                            Bill No
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkRoom" tabindex="7" runat="server" />
                                            Room
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chknews" tabindex="7" runat="server" />
                                            News
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkTokenView" tabindex="7" runat="server" />
                                            Token No
                                        </td>
                                        <td>
                                            <input type="checkbox" id="chkDoctorView" tabindex="7" runat="server" />
                                            Doctor View
                                        </td>
                                    </tr>
                                    <tr>
                                        <td>Position 
                                        </td>
                                        <td>
                                            <select id="ddlselposition" style="width: 80%;" runat="server" tabindex="7">
                                                <option value="TOP">Top</option>
                                                <option value="BOT">Bottom</option>
                                                <option value="LFT">Left</option>
                                                <option value="RHT">Right</option>
                                            </select>
                                        </td>
                                        <td>Video Width 
                                        </td>
                                        <td  colspan="2">
                                            <input type="text" id="txtVideoWidth" autocomplete="off" style="width: 76%;" runat="server" maxlength="3" tabindex="7" />
                                        </td>
                                        <td>Video Height 
                                        </td>
                                        <td colspan="2">
                                            <input type="text" id="txtVideoHeight" autocomplete="off" style="width: 76%;" runat="server" maxlength="3" tabindex="7" />
                                        </td>
                                       
                                        <td>Font Proportion 
                                        </td>
                                        <td colspan="2">
                                            <input type="text" id="txtfontprptn" autocomplete="off" style="width: 76%;" runat="server" maxlength="2" tabindex="7" />
                                        </td>
                                    </tr>
                                </table>

                                <asp:Button ID="btnClose" CssClass="NewButton FooterButton" runat="server" Text="Close [Alt+O]" Style="margin-right: 5px;" ToolTip="Close" TabIndex="10" />

                                <asp:Button ID="btSave" CssClass="NewButton FooterButton" runat="server" Text="Save [Alt+S]" Style="margin-right: 5px;" ToolTip="Save" TabIndex="8" />

                                <asp:Button ID="btntempsave" CssClass="NewButton FooterButton" runat="server" Text=" Save " Style="margin-right: 5px; display: none;" ToolTip="Save" />

                                <div id="divGenLinkSysDetl" class="NewButton FooterButton" style="margin-right: 5px; padding: 1px;">
                                    <input type="image" name="IMGgenerateUnitUrl" title="Generate URL for selected TV" id="IMGgenerateUnitUrl" runat="server" src="img/url.png"
                                        style="vertical-align: middle; width: 14px;" tabindex="9" />
                                </div>

                                <input type="text" id="txtUnitUrl" autocomplete="off" class="UrlBox" runat="server" tabindex="11" />
                            </div>
                        </div>

                        

                        <%-- divManage --%>
                        <div id="divManage" class="LGBorder MsgEntryDiv" runat="server" visible="false">
                            <div id="divCloseManage">
                                <asp:ImageButton ID="btnCloseManage" Style="height: 27px; width: 72%;" runat="server" ImageUrl="../Img/whiteclose.png" />
                            </div>
                            <div>
                                <div>
                                    <table>
                                        <tr style="width: 100%">
                                            <td>Display System&nbsp; 
                                                <label id="lblDisplaySystem" style="margin-left: 7px;" runat="server">
                                                </label>
                                            </td>
                                            <td>
                                                <label id="lblDisplayCode" runat="server">
                                                </label>
                                            </td>
                                            <td>
                                                <label id="lblIPAddress" runat="server">
                                                </label>
                                            </td>
                                        </tr>
                                    </table>
                                </div>
                                <%-- Repeater --%>
                                <asp:Repeater ID="rptManageDisplay" runat="server">
                                    <HeaderTemplate>
                                        <table id="tblManageRooms">
                                            <thead>
                                                <tr><th>Sl No</th><th>Room</th><th>Delete</th></tr>
                                            </thead>
                                    </HeaderTemplate>
                                    <ItemTemplate>
                                        <tr bgcolor="#f0efef" id="lstrow">
                                            <td style="width: 5%;">
                                                <input id="slnohidden" type="hidden" value='<%# Convert.ToString(Container.ItemIndex + 1) %>' runat="server" />
                                                <%#Container.ItemIndex + 1%>
                                            </td>
                                            <td style="width: 10%;">
                                                <%# Container.DataItem("TRC_DISPLAYNAME") %>
                                                <input id="hidTrnSlno" type="hidden" value='<%# Container.DataItem("TRN_SLNO") %>' runat="server" />
                                                <input id="hidTdnSlno" type="hidden" value='<%# Container.DataItem("TDN_SLNO") %>' runat="server" />
                                            </td>
                                            <td >
                                                <asp:ImageButton ID="btnDelete" CommandArgument='<%# Convert.ToString(Container.ItemIndex + 1) %>'
                                                    Style="padding: 1px; margin-top: 1px;" CommandName="Delete" CssClass="NewButton" ImageUrl="../Img/Clear.png" ToolTip="Delete" runat="server" />
                                            </td>
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        </table>
                                    </FooterTemplate>
                                </asp:Repeater>

                                <div id="divNoContentManage" style="margin-top: 6%; display: none" class="cssNoContent" runat="server">
                                    No Data Found 
                                </div>
                            </div>

                            <div id="divFooterTools" class="LGBorder FooterToolsInner" runat="server">
                                <asp:Button ID="btnManageClose" CssClass="NewButton FooterButton FooterButtonInner" runat="server" Text="Close [Alt+O]" ToolTip="Close" TabIndex="13" />

                                <div id="divAddRoom" title="Add Room" class="FooterButton NewButton FooterButtonInner" style="margin-right: 3px; padding: 1px;">
                                    <asp:ImageButton ID="btnAddRooms" class="btnaddimageManage" ImageUrl="img/add.png" Style="width: 16px;" AlternateText="Add Room [Alt+N]" runat="server" TabIndex="12" />
                                </div>
                            </div>
                        </div>

                        <div id="divManageEntry" class="LGBorder MsgEntryDiv ManageEntryDiv" runat="server" visible="false">
                            <div id="divCloseRoom" class="divcloseRoomManage">
                                <asp:ImageButton ID="btnRoomClose" Style="height: 27px; width: 72%;" runat="server" ImageUrl="../Img/whiteclose.png" />
                            </div>
                            <div>
                                <table>
                                    <tr >
                                        <td>Rooms&nbsp; 
                                            <asp:DropDownList ID="ddlRooms" Width="92%" runat="server" CssClass="Mandatory" TabIndex="14"></asp:DropDownList>
                                        </td>
                                    </tr>
                                </table>

                                <asp:Button ID="btnSaveRoom" CssClass="NewButton FooterButton" runat="server" Text="Save [Alt+S]" ToolTip="Save" style="display: none;" TabIndex="15" />

                                <input type="button" id="btnVisibleSaveRoom" class="NewButton FooterButton" value="Save [Alt+S]" title="Save Room" tabindex="15" />
                            </div>
                        </div>

                        <div id="divcancel" style="display: none; font-size: 14px;">
                            Are you sure want to delete?
                        </div>

                        <input type="hidden" id="hdnSelRoom" runat="server" />
                        <input type="hidden" id="hdnmode" runat="server" />
                        <input type="hidden" id="hdnSlno" runat="server" />
                        <input type="hidden" id="hdnHoCode" runat="server" />
                        <input type="hidden" id="hidtype" runat="server" />
                        <input type="hidden" id="hdnipadd" runat="server" />
                        <input type="button" id="btndelete" style="display: none;" runat="server" />
                    </div>

                    <%-- footer --%>
                    <div id="divFooter" class="LGBorder FooterTools" runat="server">
                        <div id="divCount" class="BottomCountDiv" style="display:none;">
                            Count&nbsp;: &nbsp;
                            <asp:Label ID="lblDisplayCount" runat="server"></asp:Label>
                        </div>

                        <div id="divDisplayUnit" title="Add Display Unit[Alt+N]" class="NewButton FooterButton" runat="server">
                            <asp:ImageButton ID="btnAddDisplayUnit" Style="vertical-align: middle; width: 16px; border: none;" TabIndex="6" autofocus="" ImageUrl="img/add.png" runat="server" />
                        </div>

                        <div class="NewButton FooterButton" style="margin-right: 5px;">
                            <asp:ImageButton ID="IMGgenerateUrl" ToolTip="Generate Common URL for tv selection [Alt+G]" Style="vertical-align: middle; width: 14px;" runat="server" ImageUrl="img/url.png" TabIndex="5" />
                        </div>

                        <input type="text" id="txtUrl" autocomplete="off" class="UrlBox" runat="server" />

                        
                    </div>
                </ContentTemplate>
            </asp:UpdatePanel>
        </div>

        <div id="divErrorMessage" style="">
        </div>
    </form>
</body>
</html>
