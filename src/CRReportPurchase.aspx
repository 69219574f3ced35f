<%@ Page AutoEventWireup="false" Inherits="Inventory_Report_CRReportPurchase" %>
<%@ Register Assembly="CrystalDecisions.Web" Namespace="CrystalDecisions.Web" TagPrefix="CR" %>
<!DOCTYPE html>
<html>
<head><title>Purchase Document</title></head>
<body>
    <form id="form1" runat="server">
        <CR:CrystalReportViewer ID="CrReport" runat="server" />
    </form>
</body>
</html>
