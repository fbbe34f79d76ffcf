<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ResultTypeRH.aspx.vb" Inherits="LabResult_ResultTypeRH" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>RH Type Result</title>
    <script src="../node_modules/jquery/dist/jquery.min.js"></script>
    <style>
        .Legend { padding: 2px 8px; font-weight: bold; color: #fff; }
        .vipStyle { background: #c90; }
        .vvipStyle { background: #b00; }
        .IP { background: #06c; }
        .OP { background: #090; }
        label { display: inline-block; min-width: 120px; }
        #divMessage { font-weight: bold; }
    </style>
    <script>
        function ShowError(title, message) { $(function () { $('#divMessage').css('color', 'red').text(title + ' : ' + message); }); }
        function ShowSuccess() { $(function () { $('#divMessage').css('color', 'green').text('Result saved'); }); }
        function AssignRH() { $(function () { $('#cmbRHtypes').val($('#hdnRHCode').val()).change(); }); }
        function closethewindow() { window.close(); }
        function PrintPreview(url) { window.open(url, '_blank'); }
    </script>
</head>
<body>
    <form id="frmResultTypeRH" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdateProgress ID="divLoadMessage" runat="server"><ProgressTemplate>Loading...</ProgressTemplate></asp:UpdateProgress>
        <asp:UpdatePanel ID="updMessage" runat="server"><ContentTemplate><div id="divMessage"></div></ContentTemplate></asp:UpdatePanel>
        <div>
            <label>Bill No</label><span id="DivBillNo" runat="server"></span>
            <label>Patient No</label><span id="DivPtId" runat="server"></span>
            <label>Name</label><span id="DivPtName" runat="server"></span>
            <label>Sex/Age</label><span id="DivPtAge" runat="server"></span>
            <span id="DivPtype" runat="server"></span>
        </div>
        <div>
            <label>Doctor</label><span id="DivDoctor" runat="server"></span>
            <span id="DivpatType" runat="server"></span>
            <label>Hospital</label><span id="DivHospitalClinic" runat="server"></span>
        </div>
        <div>
            <span id="DivworkList" runat="server"><label>Worklist No</label><span id="DivworkListNo" runat="server"></span></span>
            <span id="DivSample" runat="server"><label>Sample No</label><span id="DivSampleNo" runat="server"></span></span>
            <span id="DivElapse" runat="server"><label>Elapsed Time</label><span id="DivSampleTime" runat="server"></span></span>
        </div>
        <h3><asp:Label ID="LBLtest" runat="server" /></h3>
        <div>
            <label for="cmbRHtypes">RH Type</label>
            <select id="cmbRHtypes" onchange="$('#hdnRHCode').val(this.value); $('#hdnRHName').val(this.value ? $(this).find(':selected').text() : '');">
                <option value="">-- Select --</option>
                <option value="POS">Positive</option>
                <option value="NEG">Negative</option>
            </select>
        </div>
        <div><label for="txtRemarks">Remarks</label><textarea id="txtRemarks" runat="server" rows="3" cols="50"></textarea></div>
        <div><label for="txtEnteredBy">Lab Technician</label><input type="text" id="txtEnteredBy" runat="server" /></div>
        <div>
            <input type="checkbox" id="chkProvisionalResult" runat="server" /><label for="chkProvisionalResult">Provisional Result</label>
            <input type="checkbox" id="chkHideResult" runat="server" /><label for="chkHideResult">Hide Result</label>
        </div>
        <div>
            <input type="button" id="btnViewpreResult" runat="server" value="View Previous Results" />
            <input type="button" id="btnSave" runat="server" value="Save" onclick="if ($('#cmbRHtypes').val() == '') { ShowError('Warning', 'RH Type not specified'); } else { $('#btnTempSave').click(); }" />
            <input type="button" id="btnPrint" runat="server" value="Print" />
            <input type="button" id="btnclose" runat="server" value="Close" onclick="closethewindow();" />
            <input type="submit" id="btnTempSave" runat="server" style="display: none" />
        </div>
        <input type="hidden" id="hdnPatientNo" runat="server" /><input type="hidden" id="hdnBillBookNo" runat="server" />
        <input type="hidden" id="hdnBillNo" runat="server" /><input type="hidden" id="hdnSex" runat="server" />
        <input type="hidden" id="hdnDoctorCode" runat="server" /><input type="hidden" id="hdnHospitalCode" runat="server" />
        <input type="hidden" id="hdnDayAge" runat="server" /><input type="hidden" id="hdnMothAge" runat="server" />
        <input type="hidden" id="hdnYearAge" runat="server" /><input type="hidden" id="hdnRHName" runat="server" />
        <input type="hidden" id="hdnRHCode" runat="server" /><input type="hidden" id="hdnLabTechName" runat="server" />
        <input type="hidden" id="hdnLabTechCode" runat="server" /><input type="hidden" id="hdnOutletCode" runat="server" />
        <input type="hidden" id="hdnRequiredAction" runat="server" /><input type="hidden" id="hdnUserCode" runat="server" />
        <input type="hidden" id="hdnTestGroup" runat="server" /><input type="hidden" id="hdnTestCode" runat="server" />
        <input type="hidden" id="hdnExistingSerial" runat="server" />
    </form>
</body>
</html>
