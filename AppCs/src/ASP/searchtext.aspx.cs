/*
 * Builds the page served at ~/Searches/SearchText.aspx: a head with a title, a stylesheet link, a
 * block of resource text and a script include, then a form holding a search text box, a Search
 * button, a Cancel button that closes the window, and two hidden inputs. FrameworkInitialize
 * drives the build. It points the page at the shared string resource, assembles the control tree,
 * registers file dependencies and turns on request validation. The constructor loads the string
 * resource and dependency list into static fields once, and every later instance reuses them. Each
 * builder stores its control in a field inherited from Searches_SearchText, so the base page can
 * reach the controls.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

namespace ASP
{
    [global::System.Runtime.CompilerServices.CompilerGlobalScope]
    public class searches_searchtext_aspx : global::Searches_SearchText
    {
        /// <summary>
        /// Returning false stops Page_Load-style handlers from being wired by method name, so any
        /// handler has to be attached explicitly.
        /// </summary>
        protected override bool SupportAutoEvents
        {
            get
            {
                return false;
            }
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.HtmlControls.HtmlTitle __BuildControl__control2()
        {
            global::System.Web.UI.HtmlControls.HtmlTitle ret = new global::System.Web.UI.HtmlControls.HtmlTitle();
            // Children go through IParserAccessor, the same way the page parser adds them, and
            // appear in the order they are added.
            object __parser = ret;
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("Search Text Entry"));
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.HtmlControls.HtmlLink __BuildControl__control3()
        {
            global::System.Web.UI.HtmlControls.HtmlLink ret = new global::System.Web.UI.HtmlControls.HtmlLink();
            ret.Attributes.Add("rel", "stylesheet");
            ret.Href = "../includes/style.css";
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.HtmlControls.HtmlHead __BuildControlHead1()
        {
            global::System.Web.UI.HtmlControls.HtmlHead ret = new global::System.Web.UI.HtmlControls.HtmlHead("head");
            // The head is stored before its children are added, so the inherited Head1 field
            // refers to the same control that is rendered.
            Head1 = ret;
            ret.ID = "Head1";
            global::System.Web.UI.HtmlControls.HtmlTitle __ctrl;
            global::System.Web.UI.HtmlControls.HtmlLink __ctrl1;
            object __parser = ret;
            __ctrl = this.__BuildControl__control2();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl);
            // The head renders the title, the stylesheet link, the resource text at offset 0 with
            // length 1614, and then the script include, in that order.
            __ctrl1 = this.__BuildControl__control3();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl1);
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(this.CreateResourceBasedLiteralControl(0, 1614, true));
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("<script type=\"text/javascript\" src=\"../JavaScripts/Lanmetec.js\"></script>"));
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.WebControls.TextBox __BuildControltxtSearchText()
        {
            global::System.Web.UI.WebControls.TextBox ret = new global::System.Web.UI.WebControls.TextBox();
            txtSearchText = ret;
            // The skin is applied before the explicit properties below, so Width, CssClass and
            // TabIndex override any skin values.
            ret.ApplyStyleSheetSkin(this);
            ret.ID = "txtSearchText";
            ret.Width = new global::System.Web.UI.WebControls.Unit(300, global::System.Web.UI.WebControls.UnitType.Pixel);
            ret.CssClass = "gTextField";
            // Each key press calls the client function KeyCheck with the key code taken from
            // window.event.
            ret.Attributes.Add("onKeyPress", "javascript:KeyCheck(window.event.keyCode);");
            // TabIndex 1 on the text box and 2 on the Search button put focus in the text box
            // first.
            ret.TabIndex = ((short)(1));
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.WebControls.Button __BuildControlbtnSearch()
        {
            global::System.Web.UI.WebControls.Button ret = new global::System.Web.UI.WebControls.Button();
            btnSearch = ret;
            ret.ApplyStyleSheetSkin(this);
            ret.ID = "btnSearch";
            ret.CssClass = "gButton";
            ret.Text = "Search";
            // If ValidData() returns false, the browser cancels the submit, so a server-side click
            // only happens after the client check passes.
            ret.OnClientClick = "return ValidData()";
            ret.TabIndex = ((short)(2));
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.HtmlControls.HtmlInputHidden __BuildControlhdnType()
        {
            global::System.Web.UI.HtmlControls.HtmlInputHidden ret = new global::System.Web.UI.HtmlControls.HtmlInputHidden();
            hdnType = ret;
            // The hidden inputs start without a value; whatever client script puts in them is
            // posted with the form.
            ret.Attributes.Add("type", "hidden");
            ret.ID = "hdnType";
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.HtmlControls.HtmlInputHidden __BuildControlhdnID()
        {
            global::System.Web.UI.HtmlControls.HtmlInputHidden ret = new global::System.Web.UI.HtmlControls.HtmlInputHidden();
            hdnID = ret;
            ret.Attributes.Add("type", "hidden");
            ret.ID = "hdnID";
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private global::System.Web.UI.HtmlControls.HtmlForm __BuildControlform1()
        {
            global::System.Web.UI.HtmlControls.HtmlForm ret = new global::System.Web.UI.HtmlControls.HtmlForm();
            form1 = ret;
            ret.ID = "form1";
            global::System.Web.UI.WebControls.TextBox __ctrl;
            global::System.Web.UI.WebControls.Button __ctrl1;
            global::System.Web.UI.HtmlControls.HtmlInputHidden __ctrl2;
            global::System.Web.UI.HtmlControls.HtmlInputHidden __ctrl3;
            object __parser = ret;
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n    <div style=" +
                        " \"text-align:center\">\r\n    <table style=\"height:130px;\" border=\"0\">\r\n      <tr" +
                        "><td align=\"center\" >\r\n        <table border=\"0\">\r\n           <tr><td clas" +
                        "s=\"gText\" >Search Text:&nbsp;&nbsp;</td><td align=\"center\"  >\r\n           "));
            // The second resource slice starts at 1614, where the head's slice ended, and covers
            // 332 characters between the text box and the Search button.
            __ctrl = this.__BuildControltxtSearchText();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl);
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(this.CreateResourceBasedLiteralControl(1614, 332, true));
            __ctrl1 = this.__BuildControlbtnSearch();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl1);
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("</td><td align=\"center\"><input type=\"button\"  class=\"gButton\" id=\"btnCancel\" " +
                        "name=\"btnCancel\" value=\"Cancel\" onclick=\"javascript:window.close();\" /></td></" +
                        "tr>\r\n        </table>\r\n    \r\n      </td></tr>\r\n    </table>\r\n        \r\n   " +
                        " </div>\r\n    "));
            // The hidden fields are added after the closing div but still inside the form, so
            // their values are part of each postback.
            __ctrl2 = this.__BuildControlhdnType();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl2);
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n    "));
            __ctrl3 = this.__BuildControlhdnID();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl3);
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n    "));
            return ret;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        private void __BuildControlTree(global::ASP.searches_searchtext_aspx __ctrl)
        {
            __ctrl.EnableEventValidation = false;
            // Culture is set up before any child control is created, so the controls are built
            // under the request's culture settings.
            this.InitializeCulture();
            global::System.Web.UI.HtmlControls.HtmlHead __ctrl1;
            global::System.Web.UI.HtmlControls.HtmlForm __ctrl2;
            object __parser = __ctrl;
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n\r\n<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"htt" +
                        "p://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd\">\r\n\r\n<html xmlns=\"http:/" +
                        "/www.w3.org/1999/xhtml\" >\r\n"));
            // The tree is assembled as the doctype and html opening, the head, the body opening,
            // the form, and then the closing tags.
            __ctrl1 = this.__BuildControlHead1();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl1);
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n<body>\r\n    "));
            __ctrl2 = this.__BuildControlform1();
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(__ctrl2);
            ((global::System.Web.UI.IParserAccessor)(__parser)).AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n</body>\r\n</html>\r\n"));
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        protected override void FrameworkInitialize()
        {
            base.FrameworkInitialize();
            // This has to run before __BuildControlTree, because both resource-based literals read
            // from __stringResource.
            this.SetStringResourcePointer(__stringResource, 0);
            this.__BuildControlTree(this);
            // The dependencies held in __fileDependencies are attached to this page, so a change
            // to either listed file is tracked against it.
            this.AddWrappedFileDependencies(__fileDependencies);
            // This marks the request collections for validation, and the check happens when those
            // values are read later.
            this.Request.ValidateInput();
        }

        // Attributes and static fields...
        private static bool __initialized;

        /// <summary>
        /// Holds the page's resource text, loaded by the first instance and shared by all of them.
        /// </summary>
        private static object __stringResource;

        /// <summary>
        /// Holds the wrapped list of the markup file and the code file the page depends on.
        /// </summary>
        private static object __fileDependencies;

        [global::System.Diagnostics.DebuggerNonUserCode()]
        public searches_searchtext_aspx()
        {
            string[] dependencies;
            this.AppRelativeVirtualPath = "~/Searches/SearchText.aspx";
            // Only the first instance fills the static fields, and later instances skip this
            // block.
            if ((global::ASP.searches_searchtext_aspx.__initialized == false))
            {
                global::ASP.searches_searchtext_aspx.__stringResource = this.ReadStringResource();
                dependencies = new string[2];
                dependencies[0] = "~/Searches/SearchText.aspx";
                dependencies[1] = "~/Searches/SearchText.aspx.vb";
                global::ASP.searches_searchtext_aspx.__fileDependencies = this.GetWrappedFileDependencies(dependencies);
                global::ASP.searches_searchtext_aspx.__initialized = true;
            }
            // ScriptTimeout is measured in seconds, so 30000000 is about 347 days (30000000 /
            // 86400), and it is set again on every construction.
            this.Server.ScriptTimeout = 30000000;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        public override int GetTypeHashCode()
        {
            // Returns a fixed value rather than one computed from the instance.
            return -1097500697;
        }

        [global::System.Diagnostics.DebuggerNonUserCode()]
        public override void ProcessRequest(global::System.Web.HttpContext context)
        {
            // Hands the request straight to the base page, which runs the normal page lifecycle.
            base.ProcessRequest(context);
        }
    }
}
