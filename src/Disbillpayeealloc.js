// Script of Disbillpayeealloc.aspx: totals, buttons, dialogs, the date and customer pick and the staff credit.

function ShowError(kind, text) {
    $('#divMessage').attr('class', kind === 'Info' ? 'divNormalMessage' : 'divWarningMessage').text(text).show();
}

function num(value) {
    var n = parseFloat(value);
    return isNaN(n) ? 0 : n;
}

function showTotal(label, hidden, value, decimals) {
    $('#' + label).text(value.toFixed(decimals));
    $('#' + hidden).val(value.toFixed(decimals));
}

// Works out the totals and sets up what an UpdatePanel refresh replaces; pageLoad runs it after every load and refresh.
function setPageNation() {
    var decimals = parseInt($('#hfDecimalCount').val(), 10) || 0;
    var left = 0, right = 0, advance = 0;
    $('.custamntclass').each(function () { left += num($(this).val()); });
    $('.advamnt').each(function () {
        var balance = num($(this).text());
        right += balance;
        if ($(this).closest('tr').find('.chkadvclass').is(':checked')) advance += balance;
    });
    var bill = num($('#hdntotlblAmnval').val());
    var payable = num((bill - left - advance).toFixed(parseInt($('#hfRoundFigure').val(), 10) || 0));
    showTotal('lbltotleftval', 'hidlbltotleftval', left, decimals);
    showTotal('lbltotrightval', 'hidlbltotrightval', right, decimals);
    showTotal('lbltotAdvVal', 'hidlbltotAdvVal', advance, decimals);
    showTotal('botlblcusamtval', 'hidbotlblcusamtval', left, decimals);
    showTotal('botlbladvamtval', 'hidbotlbladvamtval', advance, decimals);
    showTotal('botlblpatpayamtval', 'hidbotlblpatpayamtval', payable, decimals);
    showTotal('toplblpatpayval', 'hidtoplblpatpayval', payable, decimals);

    $('[id$=txtcustfoot]').autocomplete({
        source: function (request, response) {
            callPage('CustomerSearch', { prefix: request.term }, function (customers) {
                response($.map(customers, function (name, code) { return { label: name, value: name, code: code }; }));
            });
        },
        select: function (e, ui) { $('[id$=hidcustfoot]').val(ui.item.code); },
        // A name typed but not picked has no customer code: it is cleared, so that Add asks for a customer.
        change: function (e, ui) { if (!ui.item) $(this).val(''); }
    });
    $('#divEmployeeDetails').toggle($('#chkstaffcredit').is(':checked'));
}

// ASP.NET AJAX calls pageLoad after the first load and after each UpdatePanel refresh.
function pageLoad() {
    setPageNation();
}

function callPage(method, paramData, done) {
    $.ajax({
        type: 'POST', url: 'Disbillpayeealloc.aspx/' + method, contentType: 'application/json; charset=utf-8',
        dataType: 'json', data: JSON.stringify({ paramData: paramData })
    }).done(function (r) { done(r.d); });
}

function NewCal(id, format) {
    $('#' + id).datepicker({ dateFormat: format === 'ddmmyyyy' ? 'dd/mm/yy' : format }).datepicker('show');
}

// Lets digits and one decimal point in.
function NumbersOnly(e) {
    var key = e.which || e.keyCode;
    if (key === 46) return e.target.value.indexOf('.') < 0;
    return key < 32 || (key >= 48 && key <= 57);
}

function showconfirmrecp() {
    var close = function () { $(this).dialog('close'); };
    $('#DivRecpConfm').dialog({ modal: true, buttons: { Yes: close, No: close } });
}

function clearstaffcredit() {
    $('#txtstaffcredit, #txtstaffcode, #txtstaffname, #txtage, #txtstaffdoj, #txtstaffdsgnatn, #txtstaffdprtmnt').val('');
    $('#lblstaffcom').text('');
    $('#chkstaffcredit').prop('checked', false);
    $('#divEmployeeDetails').hide();
}

function SaveAlloc() {
    setPageNation();
    if (num($('#hidlbltotleftval').val()) > num($('#hdntotlblAmnval').val())) {
        ShowError('Warning', 'Credit amount cannot be greater than bill amount');
    } else {
        $('#BtnsevrSave').click();
    }
    return false;
}

function fillStaff(alias, name, age, doj, designation, department) {
    $('#txtstaffcredit, #txtstaffcode').val(alias);
    $('#txtstaffname').val(name);
    $('#txtage').val(age);
    $('#txtstaffdoj').val(doj);
    $('#txtstaffdsgnatn').val(designation);
    $('#txtstaffdprtmnt').val(department);
    $('[id$=txtcustfoot]').val($('#hidopccrname').val());
    $('[id$=hidcustfoot]').val($('#hidopccrcode').val());
}

$(document).on('keyup change', '.custamntclass', setPageNation);
$(document).on('change', '.chkadvclass', setPageNation);
$(document).on('keydown', '#toptxtbillval', function (e) {
    if (e.which === 13) { $('#BtntxtclickServr').click(); return false; }
});
$(document).on('click', '#BtnSearch', function () { $('#BtntxtclickServr').click(); });

$(document).on('click', '#BtnCancel', function () {
    if ($('#hidClaimStatus').val() === 'Y') {
        ShowError('Warning', 'Cannot delete this bill.Claim submission had started');
        return;
    }
    $('#DivCancelConfm').dialog({
        modal: true, buttons: {
            Yes: function () {
                $(this).dialog('close');
                $('#divCancel').dialog({
                    modal: true, width: 400, buttons: {
                        OK: function () {
                            var reason = $.trim($('#txtCancelRemarks').val());
                            if (reason === '') { ShowError('Warning', 'Enter the reason for cancellation'); return; }
                            $('#hidReason').val(reason);
                            $(this).dialog('close');
                            $('#BtndeleteServr').click();
                        },
                        Cancel: function () { $(this).dialog('close'); }
                    }
                });
            },
            No: function () { $(this).dialog('close'); }
        }
    });
});

$(document).on('change', '#chkstaffcredit', function () {
    if ($(this).is(':checked')) $('#divEmployeeDetails').show(); else clearstaffcredit();
});
$(document).on('click', '#btsearch', function () {
    callPage('EmployeeSearch', { empcode: $('#txtempcode').val(), empname: $('#txtemployeename').val() }, function (d) {
        $('#divEmpList').remove();
        $('#divEmployeeDetails').append($('<div id="divEmpList"></div>').html(d.emplist));
    });
});
$(document).on('click', '#grdemployee tbody tr', function () {
    callPage('GetEmployeedetails', { emcalias: $(this).children('td').eq(1).text() }, function (d) {
        if (d.emcalias === '0') { ShowError('Warning', 'No such staff'); return; }
        fillStaff(d.emcalias, d.name, d.age, d.doj, d.designation, d.department);
        $('#divEmpList').remove();
    });
});
$(document).on('keydown', '#txtstaffcode', function (e) {
    if (e.which !== 13) return;
    var alias = $(this).val();
    callPage('Staffcredit', { alias: alias }, function (d) {
        if (d.success !== 'True') { ShowError('Warning', d.success); return; }
        fillStaff(alias, d.stname, d.stage, d.stdoj, d.stdesignation, d.stdepartment);
        $('#lblstaffcom').text(d.stcompany);
    });
    return false;
});
