<%@ Page Language="C#" MasterPageFile="../MasterPage/MasterPage.master" AutoEventWireup="false" EnableEventValidation="false" CodeBehind="generalreply.aspx.cs" Inherits="GeneralReply" %>
<asp:Content ID="ContentID" ContentPlaceHolderID="ContentPlaceHolder1" runat="Server">
    <asp:Label ID="taglabel" runat="server" Text="General Forum - Reply" Width="236px"></asp:Label>
    <asp:Label ID="lbltitle" runat="server" Font-Names="Arial" Font-Size="X-Small">Label</asp:Label>
    <asp:Label ID="lblComment" runat="server" Font-Names="Arial" Font-Size="X-Small">Label</asp:Label>
    <asp:Label ID="lblname" runat="server" Font-Names="Arial" Font-Size="X-Small">Label</asp:Label>
    <asp:Label ID="lblDate" runat="server" Font-Names="Arial" Font-Size="X-Small">Label</asp:Label>
    <input id="MsgType_1" type="radio" name="MsgType" value="4" runat="server" />
    <input id="MsgType_2" type="radio" name="MsgType" value="1" runat="server" />
    <input id="MsgType_4" type="radio" name="MsgType" value="2" runat="server" />
    <input id="MsgType_3" type="radio" name="MsgType" value="3" runat="server" />
    <input id="MsgType_5" type="radio" name="MsgType" value="5" runat="server" />
    <asp:TextBox ID="txtSubject" runat="server" CssClass="gTextField" MaxLength="40" Width="498px"></asp:TextBox><br />
    <asp:RequiredFieldValidator ID="Requiredfieldvalidator5" runat="server" ControlToValidate="txtsubject" ErrorMessage="Subject Required" Font-Names="Arial" Font-Size="10pt"></asp:RequiredFieldValidator>
    <asp:TextBox ID="txtcomment" runat="server" Font-Names="Arial" Font-Size="10pt" Height="104px" TextMode="MultiLine" Width="500px" OnTextChanged="txtcomment_TextChanged"></asp:TextBox>
    <asp:RequiredFieldValidator ID="Requiredfieldvalidator6" runat="server" ControlToValidate="txtcomment" ErrorMessage="Comment required" Font-Size="10pt"></asp:RequiredFieldValidator>
    <asp:Button ID="btnSave" runat="server" CssClass="gButton" Text="Save" ToolTip="Click to save." OnClick="Button1_Click" />
    <asp:Button ID="Button1" runat="server" CssClass="gButton" Text="Cancel" CausesValidation="false" ToolTip="Return to Forum." OnClick="Button2_Click" />
</asp:Content>
