// The project's own client functions, called by the scripts that the server code writes into
// the pages.

// A notice that hides itself after iSeconds.
function ShowNotify(sText, iSeconds, iType) {
    var n = $('<div class="notify"></div>').text(sText).appendTo('body');
    setTimeout(function () { n.fadeOut(400, function () { n.remove(); }); }, iSeconds * 1000);
}

// A covering message while the next page loads or a form is saved.
function ShowPopInfo(sText) {
    HidePopInfo();
    $('<div class="popinfo"><div></div></div>').appendTo('body').children().text(sText);
}

function HidePopInfo() {
    $('.popinfo').remove();
}

// Asks before a delete, then goes to the delete address.
function ConfirmDelete(sTitle, sText, sUrl, sConfirm, sCancel) {
    swal({
        title: sTitle,
        text: sText,
        type: 'warning',
        showCancelButton: true,
        confirmButtonText: sConfirm || 'Odstranit',
        cancelButtonText: sCancel || 'Storno'
    }, function () {
        ShowPopInfo('Probíhá odstraňování...');
        location.href = sUrl;
    });
}

// Rows and items whose id is "sort" + record id are dragged into a new order, which goes to
// the hidden field hSort and back to the server through the panel ajaxSort, in the background
// as the panel's AJAX request does, so that the page keeps the dragged order.
function SortItems(sContainer, sItems) {
    $(function () {
        $(sContainer).sortable({
            items: sItems,
            update: function () {
                var ids = $(sContainer).find(sItems).map(function () { return this.id; }).get();
                $('#hSort').val(ids.join(','));
                ShowPopInfo('Probíhá ukládání pořadí...');
                var form = document.forms[0];
                form.__EVENTTARGET.value = 'ajaxSort';
                var data = $(form).serialize();
                form.__EVENTTARGET.value = '';
                $.post(form.action, data).always(HidePopInfo);
            }
        });
    });
}

function SortTable() {
    SortItems('tbody:has(tr[id^=sort])', 'tr[id^=sort]');
}

function SortUL() {
    SortItems('ul#sort', 'li[id^=sort]');
}

// Sends the chosen files at once.
function fUploaded() {
    ShowPopInfo('Probíhá nahrávání souborů...');
    document.forms[0].submit();
}
