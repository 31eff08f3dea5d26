<%@ Page Title="" MasterPageFile="~/CRM/CRMHome.master" Language="VB" AutoEventWireup="false" CodeBehind="CRMTickets.aspx.vb" Inherits="CRM_CRMTickets" %>

<asp:Content ID="Content1" ContentPlaceHolderID="head" runat="Server">
    <script src="../Script/jquery.inputmask.bundle.js"></script>
    <script>

        var week = 2592000000;
        var day = 86400000;
        $(document).ready(function () {

            $('#ContentPlaceHolder1_txtFrom').val('<%= System.DateTime.Now.AddMonths(-2).ToString("dd/MM/yyyy",System.Globalization.CultureInfo.InvariantCulture)%>');
                $('#ContentPlaceHolder1_txtToDate').val('<%= System.DateTime.Now.ToString("dd/MM/yyyy",System.Globalization.CultureInfo.InvariantCulture)%>');

            $('#ContentPlaceHolder1_txtFrom').datepicker({ minDate: new Date(new Date() - week) });
            $('#ContentPlaceHolder1_txtToDate').datepicker({ minDate: new Date(new Date() - week) });


            if (getQuerystring('task') == 'PendingFollowUp') {
                $('#ContentPlaceHolder1_txtFrom').val('');
                $('#ContentPlaceHolder1_txtToDate').val('');
            }

            <%=BTNSearchtkt.ClientID%>.click();

            if (getQuerystring('Path') != '') {
                $('#hdnIDToSelect').val(getQuerystring('Path'));
            }

            if (getQuerystring('TypeID') != '') {
                $('#ContentPlaceHolder1_ddlTicketType').val(getQuerystring('TypeID'));
            }

            if (getQuerystring('task') == 'PendingFollowUp') {
                $('#ContentPlaceHolder1_txtStatusText').val(-7);

            }

            $("#ContentPlaceHolder1_txtFrom").inputmask("dd/MM/yyyy", {
                onincomplete: function () {

                    if ($(this).val().length == 10 || $(this).val().length == 0) { return false; }
                    alert('From Date not complete');
                    $(this).val('');
                    $(this).focus();

                },
                oncomplete: function () {
                    if ($(this).val().length == 10 || $(this).val().length == 0) { return false; }
                    alert('From Date not complete');
                    $(this).val('');
                    $(this).focus();
                    return true;
                },
            });


            $("#ContentPlaceHolder1_txtToDate").inputmask("dd/MM/yyyy", {
                onincomplete: function () {

                    if ($(this).val().length == 10 || $(this).val().length == 0) { return false; }
                    alert('To Date not complete');
                    $(this).val('');
                    $(this).focus();

                },
                oncomplete: function () {
                    if ($(this).val().length == 10 || $(this).val().length == 0) { return false; }
                    alert('To Date not complete');
                    $(this).val('');
                    $(this).focus();
                    return true;
                },
            });


            $('#ContentPlaceHolder1_txtDactor').autocomplete({

                source: function (request, response) {
                    jQuery.ajaxSetup({ cache: false });
                    $.ajax({
                        type: "POST",
                        url: "CrmTickets.aspx/GetDoctor",
                        data: JSON.stringify({ pre_Text: $('#ContentPlaceHolder1_txtDactor').val() }),
                        contentType: "application/json; charset=utf-8",
                        dataType: "json",
                        success: function (data) {
                            response(data.d);
                        },
                        error: function (result) {
                        }

                    });

                },
                select: function (event, ui) {
                    $('#ContentPlaceHolder1_txtDactor').val(ui.item.label);
                    BTNSearchtkt.click();
                }, minLength: 3, //Here you specify that atleast 3 characters should be typed to initiate the search
                delay: 400 //delay of 400 milliscends which means thatif the search parameter remains 
                //unchanged for 400 milliscends then only your ajax call will initiate.
            });

            $('#ContentPlaceHolder1_txtpatientAutocomplete').autocomplete({

                source: function (request, response) {
                    jQuery.ajaxSetup({ cache: false });
                    $.ajax({
                        type: "POST",
                        url: "CrmTickets.aspx/GetPatient",
                        data: JSON.stringify({ pre_Text: $('#ContentPlaceHolder1_txtpatientAutocomplete').val() }),
                        contentType: "application/json; charset=utf-8",
                        dataType: "json",
                        success: function (data) {
                            response(data.d);
                        },
                        error: function (result) {
                        }

                    });

                },
                select: function (event, ui) {
                    $('#ContentPlaceHolder1_txtpatientAutocomplete').val(ui.item.label);

                    BTNSearchtkt.click();
                }, minLength: 3, //Here you specify that atleast 3 characters should be typed to initiate the search
                delay: 400 //delay of 400 milliscends which means thatif the search parameter remains 
                //unchanged for 400 milliscends then only your ajax call will initiate.
            });
        });

        function ClearDoctorBox() {

            $('#ContentPlaceHolder1_txtDactor').val('');
        }

        function ClearPatientBox() {

            $('#ContentPlaceHolder1_txtpatientAutocomplete').val('');
        }


        function HidClear() {

            document.getElementById('btnHidClear').click();

        }

    </script>

    <style type="text/css">
        #ui-datepicker-div {
            font-size: 68%;
        }
    </style>


</asp:Content>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="Server">
    <asp:UpdateProgress ID="UpdateProgress1" runat="server" AssociatedUpdatePanelID="UpdHome">
        <ProgressTemplate>
            <div style="width: 61%; margin-top: -3%;" class="divNormalMessage">
                Processing.. Please Wait...
            </div>
        </ProgressTemplate>
    </asp:UpdateProgress>

    <asp:UpdatePanel ID="UpdHome" runat="server">
        <Triggers>
            <asp:AsyncPostBackTrigger ControlID="btnTempLoadMenu" />
        </Triggers>
        <ContentTemplate>
            <div id="divLoadStatus" class="divLoadStatus" style="display: none;">
                Refreshing....
            </div>
            <div runat="server" class="bedshift_popup_lft LGShadow" style="width: 99%; float: left; top: 11em;">
                <div id="DivMenu" runat="server" class="bedshift_popup_lft " style="width: 25%; float: left; top: 11em;">

                </div>
              
                <div id="divSearch">
                      <div id="AppSearch" runat="server" style="width:70%;top: 11em;">
                  
                        <div>
                            <table>
                                <tr>
                                    <td class="tktTdSub">From
                                    </td>
                                    <td>
                        <input type="text" name="txtFrom" placeholder="From Date" style="font-size: 12px; text-align: left; width: 95px; color: black; height:15px;" readonly="" maxlength="10" id="txtFrom" runat="server" />
                                    </td>
                                    <td class="tktTdSub">To
                                    </td>
                                    <td>
                                        <input type="text" class="input_type_tble7" name="txtToDate" placeholder="To Date" style="font-size: 12px; text-align: left; width: 95px; color: black; height:15px;" readonly="" maxlength="10" id="txtToDate" runat="server" />
                                    </td>
                                     <td class="tktTdSub">Status
                                    </td>
                                    <td>
                               <asp:DropDownList ID="ddlStatus" runat="server" name="ddlStatus" Style=" width: 95px;height:20px;">
                                    </asp:DropDownList>
                                    </td>
                                    
                                   
                                </tr>
                            </table>
                        </div>
                  <div class="clear"></div>
                      
                    
                      </div>
                </div>
            </div>
            <div id="SubMenuTitle" style="width: 99%; display: none;"></div>
            <div id="MainContainer" runat="server" style="width: 100%; top: 16.6em; position: absolute; height: auto; min-height: 250px;">
            </div>
            <input id="btnTempLoadMenu" runat="server" type="button" style="display: none" />
            <input id="btnHidClear" runat="server" type="button" style="display: none" />
            <input id="hdnTktMenu" runat="server" type="hidden" />
        </ContentTemplate>
    </asp:UpdatePanel>


    

    

    <input id="hdnTitle" runat="server" type="hidden" value="" />
    <input id="hdnIDToSelect" runat="server" type="hidden" value="" />
     <input id="BTNSearchtkt" runat="server" style="display: none;" type="button" value="button" />
    <iframe id="DivMainPageCRM" style="width: 600px; height: 600px; border: 0px;"></iframe>
</asp:Content>
