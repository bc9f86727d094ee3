// The TV display systems page's own script: what the code-behind runs through RunScript and the markup calls.

// Lets only digits through (the number fields' onkeypress).
function numOnly(e) {
    var key = e.which || e.keyCode;
    return key < 32 || (key >= 48 && key <= 57);
}

// Shows the message in the page's divErrorMessage.
function ShowError(kind, text) {
    $('#divErrorMessage').text(kind + ': ' + text).show();
}

// TV No can be typed while "IP Active" is ticked.
function checkIP() {
    $('#txtIPAddress').prop('disabled', !$('#chkIPActive').is(':checked'));
}

// The video fields can be set while "Show Video" is ticked.
function checkVideo() {
    $('#ddlselposition, #txtVideoWidth, #txtVideoHeight, #txtfontprptn, #chkShowHead').prop('disabled', !$('#chkShowVideo').is(':checked'));
}

// Copies the generated URL to the clipboard where the browser allows it.
function checkcopypossibility() {
    if (navigator.clipboard && window.isSecureContext) {
        navigator.clipboard.writeText($('#txtUrl').val()).catch(function () { });
    }
}

// The display unit list as a DataTable: paging and search.
function SetDatatable() {
    if ($('#tblDisplayUnits').length && !$.fn.dataTable.isDataTable('#tblDisplayUnits')) {
        $('#tblDisplayUnits').DataTable();
    }
}

$(document).on('change', '#chkIPActive', checkIP);
$(document).on('change', '#chkShowVideo', checkVideo);
$(document).on('click', '#btnVisibleSaveRoom', function () {
    $('#btnSaveRoom').click();
});

// The shortcuts the captions name: Alt+S saves the open form, Alt+O closes it, Alt+N adds a display unit
// (a room while the Manage box is open), Alt+G generates the common URL.
$(document).on('keydown', function (e) {
    if (!e.altKey) {
        return;
    }
    var open = function (id) { return $('#' + id).length > 0; };
    var button = {
        S: open('divManageEntry') ? '#btnSaveRoom' : '#btSave',
        O: open('divManageEntry') ? '#btnRoomClose' : open('divManage') ? '#btnManageClose' : '#btnClose',
        N: open('divManage') ? '#btnAddRooms' : '#btnAddDisplayUnit',
        G: '#IMGgenerateUrl'
    }[String.fromCharCode(e.which)];
    if (button && $(button).length) {
        e.preventDefault();
        $(button).click();
    }
});
