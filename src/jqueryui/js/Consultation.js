/* The page's own scripts: the message box, the date pickers, the grid's paging and Close. */

// Shows a message in the page's message box, marked by its type: Warning, Error or Info
function ShowError(type, message) {
    var elm = document.getElementById('divMessage');
    elm.className = 'divNormalMessage ' + type;
    $(elm).text(type + ': ' + message);
    elm.style.display = 'block';
    setMessageWindowPosition(elm);
}

// Puts the message box in view, at the top of the window
function setMessageWindowPosition(elm) {
    $(elm).css({ position: 'fixed', top: '5px', left: Math.max(0, ($(window).width() - $(elm).outerWidth()) / 2) + 'px' });
}

function FromDatePicker() {
    $('#txtFromDate').datepicker({ dateFormat: 'dd/mm/yy' });
}

function ToDatePicker() {
    $('#txtToDate').datepicker({ dateFormat: 'dd/mm/yy' });
}

// Pages the grid when it has rows
function SetPagination() {
    var grid = $('#tblCancelGrid');
    if (grid.find('tbody tr').length > 0 && !$.fn.dataTable.isDataTable(grid)) {
        grid.dataTable({ ordering: false, searching: false, lengthChange: false });
    }
}

// Before the form is sent, every page of the grid goes back into it, so that ticks on other pages are sent too
document.addEventListener('submit', function () {
    if ($.fn.dataTable.isDataTable('#tblCancelGrid')) {
        $('#tblCancelGrid').DataTable().page.len(-1).draw(false);
    }
}, true);

$(document).on('click', '#btnclose', function () {
    window.close();
    return false;
});
