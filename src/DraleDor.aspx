<%@ Page AutoEventWireup="false" CodeBehind="DraleDor.aspx.vb" Inherits="_DraleDor" Culture="en-US" %>
<!DOCTYPE html>
<html>
<head>
    <title>Budget Calculator</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>Budget Calculator</h1>
        <table>
            <tr><th colspan="2">Monthly expenses (owning and renting)</th></tr>
            <tr><td>Gas</td><td><asp:TextBox ID="Gas" runat="server" /></td></tr>
            <tr><td>Phone</td><td><asp:TextBox ID="Phone" runat="server" /></td></tr>
            <tr><td>Car payment</td><td><asp:TextBox ID="Car" runat="server" /></td></tr>
            <tr><td>Car insurance</td><td><asp:TextBox ID="CarIns" runat="server" /></td></tr>
            <tr><td>Cable</td><td><asp:TextBox ID="Cable" runat="server" /></td></tr>
            <tr><td>Credit cards</td><td><asp:TextBox ID="CCards" runat="server" /></td></tr>
            <tr><td>Food</td><td><asp:TextBox ID="Food" runat="server" /></td></tr>
            <tr><td>Personal</td><td><asp:TextBox ID="Personal" runat="server" /></td></tr>
            <tr><td>Miscellaneous</td><td><asp:TextBox ID="Misc" runat="server" /></td></tr>
            <tr><th colspan="2">Renting (monthly)</th></tr>
            <tr><td>Rent</td><td><asp:TextBox ID="Rent" runat="server" /></td></tr>
            <tr><td>Electric</td><td><asp:TextBox ID="RentElec" runat="server" /></td></tr>
            <tr><td>Heat</td><td><asp:TextBox ID="RentHeat" runat="server" /></td></tr>
            <tr><th colspan="2">Owning (monthly)</th></tr>
            <tr><td>Association fees</td><td><asp:TextBox ID="AssFees" runat="server" /></td></tr>
            <tr><td>Electric</td><td><asp:TextBox ID="HouseElec" runat="server" /></td></tr>
            <tr><td>Heat</td><td><asp:TextBox ID="HouseHeat" runat="server" /></td></tr>
            <tr><td>Home insurance</td><td><asp:TextBox ID="HomeIns" runat="server" /></td></tr>
            <tr><th colspan="2">The home</th></tr>
            <tr><td>Home price</td><td><asp:TextBox ID="HomePrice" runat="server" /></td></tr>
            <tr><td>Down payment</td><td><asp:TextBox ID="DownPayment" runat="server" /></td></tr>
            <tr><td>Interest rate (%)</td><td><asp:TextBox ID="InterestRate" runat="server" /></td></tr>
            <tr><td>Terms (years)</td><td><asp:TextBox ID="Terms" runat="server" /></td></tr>
            <tr><td>Property tax (per year)</td><td><asp:TextBox ID="PropertyTax" runat="server" /></td></tr>
            <tr><th colspan="2">Pay</th></tr>
            <tr><td>Salary (per year)</td><td><asp:TextBox ID="Salary" runat="server" /></td></tr>
            <tr><td>Paid</td><td>
                <asp:DropDownList ID="Paid" runat="server">
                    <asp:ListItem Value="52">Weekly</asp:ListItem>
                    <asp:ListItem Value="26">Every two weeks</asp:ListItem>
                    <asp:ListItem Value="24">Twice a month</asp:ListItem>
                    <asp:ListItem Value="12">Monthly</asp:ListItem>
                </asp:DropDownList></td></tr>
            <tr><th colspan="2">Deductions (per check)</th></tr>
            <tr><td>Federal tax</td><td><asp:TextBox ID="Ded_FedTax" runat="server" /></td></tr>
            <tr><td>Local tax</td><td><asp:TextBox ID="LocalTax" runat="server" /></td></tr>
            <tr><td>Medicare</td><td><asp:TextBox ID="Ded_Medicare" runat="server" /></td></tr>
            <tr><td>Social security</td><td><asp:TextBox ID="Ded_Social" runat="server" /></td></tr>
            <tr><td>Health</td><td><asp:TextBox ID="Ded_Health" runat="server" /></td></tr>
            <tr><td>401K</td><td><asp:TextBox ID="Ded_401K" runat="server" /></td></tr>
        </table>
        <asp:Button ID="Calculate" runat="server" Text="Calculate" />
        <div id="ads" runat="server"></div>
        <table>
            <tr><th>Owning</th><th>Renting</th></tr>
            <tr>
                <td><asp:Label ID="Results" runat="server" /></td>
                <td><asp:Label ID="ResultsRent" runat="server" /></td>
            </tr>
        </table>
    </form>
</body>
</html>
