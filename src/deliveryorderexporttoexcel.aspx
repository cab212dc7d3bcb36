<%@ Page AutoEventWireup="false" CodeBehind="deliveryorderexporttoexcel.aspx.vb" Inherits="Inventory_DeliveryOrderExportToExcel" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>Delivery Order Export To Excel</title>
</head>
<body>
    <form id="form1" runat="server">
        <table>
            <tr>
                <td><asp:Label ID="lbCompany" runat="server" Text="Company" /></td>
                <td><asp:DropDownList ID="ddlCompany" runat="server" AutoPostBack="true" /></td>
                <td><asp:Label ID="lbFromDate" runat="server" Text="From Date" /></td>
                <td>
                    <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lbWhareHouse" runat="server" Text="Warehouse" /></td>
                <td><asp:DropDownList ID="ddlWhareHouse" runat="server" /></td>
                <td><asp:Label ID="lbToDate" runat="server" Text="To Date" /></td>
                <td>
                    <asp:DropDownList ID="RdoDues_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDues_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDues_DdlYear" runat="server" />
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lbStatus" runat="server" Text="Status" /></td>
                <td>
                    <asp:DropDownList ID="ddlDocumentStatus" runat="server">
                        <asp:ListItem Value="0" Text="--All--" />
                        <asp:ListItem Value="1" Text="Not Exported" />
                        <asp:ListItem Value="2" Text="Exported" />
                    </asp:DropDownList>
                </td>
                <td>Template</td>
                <td><asp:DropDownList ID="ddlTemplateName" runat="server" /></td>
            </tr>
        </table>
        <asp:Button ID="btnShowReport" runat="server" Text="Show Report" />
        <asp:Button ID="btnExportData" runat="server" Text="Export Data" />
        <asp:Label ID="lbMsg" runat="server" EnableViewState="false" />
        <div id="resultText" runat="server"></div>
    </form>
</body>
</html>
