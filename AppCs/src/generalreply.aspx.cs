/*
 * Code-behind for a reply page whose two button handlers each send the browser to
 * GeneralForum.aspx.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI.WebControls;
using System.Data.SqlClient;
using System.Security;

public partial class GeneralReply : System.Web.UI.Page
{
    protected void Button1_Click(object sender, EventArgs e)
    {
        // Response.Redirect with only a URL also ends the current response, so nothing after it
        // runs for this request.
        Response.Redirect("GeneralForum.aspx");
    }
    protected void Button2_Click(object sender, EventArgs e)
    {
        Response.Redirect("GeneralForum.aspx");
    }

    protected void txtcomment_TextChanged(object sender, EventArgs e)
    {
    }
}
