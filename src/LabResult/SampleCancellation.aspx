<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="SampleCancellation.aspx.vb" Inherits="LabResult_SampleCancellation" Debug="true" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
    <link href="../Img/favicon.ico" rel="shortcut icon" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <script type="text/javascript" src="../jqueryui/js/jquery-1.9.0.js"></script>
    <script type="text/javascript" src="../jqueryui/js/jquery-ui-1.10.0.custom.js"></script>
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <script type="text/javascript" src="../jqueryui/js/jquery.dataTables.js"></script>
    <script type="text/javascript" src="../jqueryui/js/date.js"></script>
    <script type="text/javascript" src="../jqueryui/js/Consultation.js"></script>
    <link href="../css/basic.css" rel="stylesheet" type="text/css" media="screen" />
    <link type="text/css" rel="Stylesheet" href="../CSS/bluestyle.css" />
      <link href="../CSS/StyleForms.css" rel="stylesheet" type="text/css" />
      <script type="text/javascript">
    var temp = "0";
    var xmlHttp;
    var sensitivity;
    function setProfileMessage(msg) {
        var elm = document.getElementById('divMessage');
        elm.className = "divInfoBarMessage";
        elm.innerHTML = msg;
        elm.style.display = "block";
        elm.style.zIndex = "99";
        setMessageWindowPosition(elm);
    }
    </script>
    <style type="text/css">
        .actionBar{background-color: #fff;border:none; border-bottom:none;}
        .watermarked {
            color: #ccc;  
        }
        .divLoadStatus
        {
        font-size: 11px;
        }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="scripmanager1" runat="server">
        </asp:ScriptManager>
        <div id="SummaryDiv" style="height: 537px; width: 100%; box-sizing: border-box; padding: 5px; margin-top: 37px">

            <asp:UpdateProgress ID="UpdateProgress1" runat="server">
                <ProgressTemplate>
                    <div class="divLoadStatus" style="background-color: #f9edbe !important;">
                        Processing.. Please Wait...
                    </div>
                </ProgressTemplate>
            </asp:UpdateProgress>
               <div id="divMessage" class="divNormalMessage" style="display: none;width:500px">
        </div>
            <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <div style="width: 100%;border:0px solid #2853cc;background-color: #F4F8FF;box-sizing:border-box;height:525px">
                    <input id="hidSearchType" value="B" type="hidden" runat="server" />
                    <input id="hidBackDays" type="hidden" runat="server" />
                    <input id="hdnCancelReasonParam" type="hidden" runat="server" />
                    <input id="hidSampCollRequired" type="hidden" runat="server" />
                    <div style="width:100% ;box-sizing:border-box;padding:1%"  >
                        <table style="width: 100%">
                           <tr style="height: 40px;">
                                <td style=" width: 18%; text-align: left">
                                    <div id="divDate" style="" runat="server">
                                            From Date
                            <input type="text" id="txtFromDate" class="Mandatory" placeholder="dd/MM/yyyy" style="width: 30%;min-width:75px; box-sizing:border-box" runat="server" />
                                            To Date
                            <input type="text" id="txtToDate" class="Mandatory" placeholder="dd/MM/yyyy" style="width: 30%;min-width:75px; box-sizing:border-box" runat="server" />
                                        </div>
                                    </td>
                                    <td style="width:15%">
                                        <div style="">
                                            Type <select id="cmbCancelSearchType" runat="server" style="width:77%;box-sizing:border-box">
                                        </select>
                                        </div>
                                    </td>
                                    <td style="width:20%">
                                        <div style="">
                                            <label id="lblSearchType" runat="server">
                                            </label>
                                            <input id="txtSeachId" type="text" runat="server" />
                                    </div>
                                </td>
                                <td style="width:6%">
                                    <button id="BtnSearch" runat="server" class="NewButton" accesskey="R" title="search" style="width:100px; margin-top: 0px;">
                                                <u>S</u>earch [Alt+R]</button>
                                </td>
                            </tr>
                        </table>
                    </div>
                                    <div style="width:100% ;box-sizing:border-box;height:486px;padding:1%"" >

                      <div style="height: 100%;width: 100%;border:1px solid #547dee; box-sizing:border-box;overflow-y:auto">
                  <asp:Repeater ID="rptCancelGrid" runat="server">
                      <HeaderTemplate>
                                <table id="tblCancelGrid" class="gridView"  style="width:100%; max-height:100%">
                                    <thead style=" position: -webkit-sticky;
position: sticky;
top: 0px;">
                                        <tr>
                                        <th style="font-size:11px !important;width:2% !important;text-align:center">Sl. No</th>
                                        <th style="font-size:11px !important;width:10% !important;text-align:center">Bill No</th>
                                        <th style="font-size:11px !important;width:10% !important;text-align:center">Date</th>
                                        <th style="font-size:11px !important;width:10% !important;text-align:center">UHID</th>
                                        <th style="font-size:11px !important;width:10% !important;text-align:center">Patient Name</th>
                                        <th style="font-size:11px !important;width:10% !important;text-align:center">Item Code</th>
                                        <th style="font-size:11px !important;width:22% !important;text-align:center"> Name</th>
                                        <th style="font-size:11px !important;width:20% !important" >Select</th>
                                            <th style="width:20% !important;font-size:11px !important">Cancel Reason</th>
                                        </tr>
                                    </thead>
                                    <tbody style="overflow-y:auto">
                      </HeaderTemplate>
                      <ItemTemplate>
                                    <tr style="font-size:13px !important">
                                        <td style="width:2% !important;text-align:center;font-size:11px !important">
                                            <%# Container.ItemIndex + 1%>
                                            <input id="hidBmcSlno" type="hidden" value='<%# Container.DataItem("bmc_slno")%>' runat="server" />
                                            <input id="hidMainPdCode" type="hidden" value='<%# Container.DataItem("PD_CODE")%>' runat="server" />
                                            <input id="hidSubPdCode" type="hidden" value='<%# Container.DataItem("TSC_PDCODESUB")%>' runat="server" />
                                            <input id="hidSmcSlno" type="hidden" value='<%# Container.DataItem("SMC_SLNO")%>' runat="server" />
                                            <input id="hidPtNo" type="hidden" value='<%# Container.DataItem("pt_no")%>' runat="server" />
                                            <input id="hidProdesc" type="hidden" value='<%# Container.DataItem("pdc_desc")%>' runat="server" />
                                            <input id="hidBmcCnt" type="hidden" value='<%# Container.DataItem("BMC_CNT")%>' runat="server" />
                                            <input id="hidBillDate" type="hidden" value='<%# (New GenFunction()).GetDateString(CDate(Container.DataItem("BMD_DATE")), "dd/MM/yyyy hh:mm:ss tt")%>' runat="server" />
                                        </td>
                                        <td  style="width:10%;font-size:11px !important">
                                            <%# Container.DataItem("BM_NO")%>
                                        </td>
                                        <td  style="width:10%;font-size:11px !important">
                                            <%# (New GenFunction()).GetDateString(CDate(Container.DataItem("BMD_DATE")), "dd/MM/yyyy")%>
                                        </td>
                                        <td  style="width:10%;font-size:11px !important">
                                            <%# Container.DataItem("PT_NO")%>
                                        </td>
                                        <td  style="width:10%;font-size:11px !important">
                                            <asp:Label ID="SAC_ALIAS" runat="server" Text='<%# Eval("sac_alias").ToString().Replace(".", "") + "."%>'></asp:Label>
                                            <%# Container.DataItem("PTC_NAME")%>
                                        </td>
                                        <td  style="width:10%;font-size:11px !important">
                                            <%# Container.DataItem("SMC_SLNO")%>
                                            <img style='<%# IIf(Container.DataItem("TSC_TESTOUTSIDE") = "Y", "float:right;", "display:none;")%>'
                                                src="../LabResult/Img/OutSideTest.png" title="Outside Test Indication">
                                        </td>
                                        <td style="white-space: initial;width:22% !important;font-size:11px !important">
                                            <%# Container.DataItem("pdc_desc")%>
                                            <div style='<%# IIf(Container.DataItem("TSC_SMPACCEPTED") = "Y", "float: right;color: rgb(44, 99, 0);border: solid 1px;width: 3%;padding-left: 3px;background-color:rgba(182, 245, 81, 0.65);border-color: #8a4c00;", "display:none;")%>'>
                                                A
                                            </div>
                                        </td>
                                        <td style="text-align:right;padding-right:25px;width:10% !important;font-size:11px !important">
                                            <input id="ChkMark" type="checkbox" disabled='<%# IIf(Container.DataItem("TSC_SMPACCEPTED") = "Y", IIf(CheckAcceptedRights() = False, True, False), False)%>'
                                                   class='<%# IIf(Container.DataItem("TSC_SMPACCEPTED") = "Y", IIf(CheckAcceptedRights() = False, "", "chkAllContent"), "chkAllContent")%>' runat="server" />
                                        </td>
                                        <td style="width:20% !important;font-size:11px !important">
                                            <input type="text" id="txtCancelReason" runat="server" style="width:98%;box-sizing:border-box" class="Mandatory CancelReason" autocomplete="off" />
                                            <asp:DropDownList ID="ddlCancelreason" runat="server" class="Mandatory CancelReasonMaster" Style="width: 90%;box-sizing:border-box; margin-left: 1%">
                                            </asp:DropDownList>
                                        </td>
                                    </tr>
                                </ItemTemplate>
                                <FooterTemplate>
                                    </tbody>
                                    </table>
                                </FooterTemplate>
                            </asp:Repeater>
                            </div>
                        </div>
                        <div style="height:35px;background-color:#8f8f8f;display:flex;justify-content:right ;align-items:center">
                            <div style="height:20px;width:50px;float:left;margin-left: 10px">
                            </div>
                            <asp:Button ID="btnUpdate" runat="server" CssClass="NewButton" AccessKey="S" Text="Save [Alt+S]" ToolTip="Save [Alt+S]" Style="width: 100px;height:30px; font-size:12px !important" />

                                <button id="btnclose" runat="server" class="NewButton" accesskey="O" title="Close" style="width: 100px;height:30px;">
                                    Close [Alt+O]</button>
                                
                        </div>
                </div>
                </ContentTemplate>
                <Triggers>
                    <asp:AsyncPostBackTrigger ControlID="btnUpdate" EventName="Click" />
                </Triggers>
                </asp:UpdatePanel>
        </div>
    </form>
</body>
</html>
