/*
 * Lays out a site-wide page shell: a head with a title and stylesheet, and a form holding a header
 * control, a navigation bar, a content area and a footer control, wrapped in table markup. The
 * base class keeps typed references to those controls and hooks empty Load and Unload handlers.
 * The ASP subclass builds the control tree in FrameworkInitialize, stores each built control
 * through the base properties, and registers a render delegate for the form. That delegate writes
 * the table markup around the four form children, picked by position. A string resource shared by
 * every instance is loaded once and supplies some of the static markup.
 */
#pragma warning disable 1591

/// <summary>
/// Summary description for masterpage
/// </summary>
public class MasterPage : global::System.Web.UI.MasterPage {
    
    /// <summary>
    /// PHeader control.
    /// </summary>
    [global::System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("PHeader")]
    private global::ASP.main_controls_header_ascx _PHeader;

    /// <summary>
    /// Navigationbar control.
    /// </summary>
    [global::System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("Navigationbar")]
    private global::ASP.main_controls_navigationbar_ascx _Navigationbar;

    /// <summary>
    /// ContentPlaceHolder1 control.
    /// </summary>
    [global::System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("ContentPlaceHolder1")]
    private global::System.Web.UI.WebControls.ContentPlaceHolder _ContentPlaceHolder1;

    /// <summary>
    /// PHeaders control.
    /// </summary>
    [global::System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("PHeaders")]
    private global::ASP.main_controls_footer_ascx _PHeaders;

    /// <summary>
    /// form1 control.
    /// </summary>
    [global::System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("form1")]
    private global::System.Web.UI.HtmlControls.HtmlForm _form1;

    /// <summary>
    /// Subscribes the two handlers to the base Load and Unload events. Both handlers have empty
    /// bodies, so nothing runs yet; code added to them runs on every request that uses this master.
    /// </summary>
    public MasterPage() {
        base.Load += new System.EventHandler(Page_Load);
        base.Unload += new System.EventHandler(MasterPage_Unload);
    }

    protected virtual global::ASP.main_controls_header_ascx PHeader {
        get {
            return this._PHeader;
        }
        // Synchronized makes the setter lock on the instance while it assigns. The getter takes no
        // lock. The same pattern repeats for each control property below.
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._PHeader = value;
        }
    }
    
    protected virtual global::ASP.main_controls_navigationbar_ascx Navigationbar {
        get {
            return this._Navigationbar;
        }
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._Navigationbar = value;
        }
    }
    
    protected virtual global::System.Web.UI.WebControls.ContentPlaceHolder ContentPlaceHolder1 {
        get {
            return this._ContentPlaceHolder1;
        }
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._ContentPlaceHolder1 = value;
        }
    }
    
    protected virtual global::ASP.main_controls_footer_ascx PHeaders {
        get {
            return this._PHeaders;
        }
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._PHeaders = value;
        }
    }
    
    protected virtual global::System.Web.UI.HtmlControls.HtmlForm form1 {
        get {
            return this._form1;
        }
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._form1 = value;
        }
    }
    
    /// <summary>
    /// Casts the context profile to DefaultProfile. If the configured profile is another type, the
    /// cast throws InvalidCastException when this property is read.
    /// </summary>
    protected global::System.Web.Profile.DefaultProfile Profile {
        get {
            return ((global::System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }
    
    /// <summary>
    /// Casts the running application object to the ASP.global_asax type, so members of that class
    /// are reachable from this master page.
    /// </summary>
    protected global::ASP.global_asax ApplicationInstance {
        get {
            return ((global::ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }
    
protected void Page_Load (object sender, System.EventArgs e)  {

}
    
    protected void MasterPage_Unload (object sender, System.EventArgs e)  {

}
}

namespace ASP {
    
    
    /// <summary>
    /// Summary description for masterpage
    /// </summary>
    [global::System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()]
    public class masterpage_masterpage_master : global::MasterPage {
        
        /// <summary>
        /// Template control.
        /// </summary>
        private global::System.Web.UI.ITemplate __Template_ContentPlaceHolder1;
        
        /// <summary>
        /// Static fields for resource strings.
        /// </summary>
        private static global::System.Boolean __initialized;
        /// <summary>
        /// Static fields, so one copy is shared by all instances in the AppDomain. __initialized
        /// records whether __stringResource has already been read.
        /// </summary>
        private static object __stringResource;
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public masterpage_masterpage_master() {
            this.AppRelativeVirtualPath = "~/MasterPage/MasterPage.master";
            if ((global::ASP.masterpage_masterpage_master.__initialized == false)) {
                global::ASP.masterpage_masterpage_master.__stringResource = this.ReadStringResource();
                global::ASP.masterpage_masterpage_master.__initialized = true;
            }
            // The registered name is the lowercase form of the placeholder ID that
            // __BuildControlContentPlaceHolder1 later uses to look up ContentTemplates.
            this.ContentPlaceHolders.Add("contentplaceholder1");
        }
        
        /// <summary>
        /// TemplateInstance.Single means the template is instantiated once, so controls declared
        /// inside it can be reached as single instances instead of once per repetition.
        /// </summary>
        [global::System.Web.UI.TemplateContainer(typeof(global::System.Web.UI.MasterPage))]
        [global::System.Web.UI.TemplateInstanceAttribute(global::System.Web.UI.TemplateInstance.Single)]
        public virtual global::System.Web.UI.ITemplate Template_ContentPlaceHolder1 {
            get {
                return this.__Template_ContentPlaceHolder1;
            }
            set {
                this.__Template_ContentPlaceHolder1 = value;
            }
        }
        
        /// <summary>
        /// BuildControl__control3 builds the control title.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::System.Web.UI.HtmlControls.HtmlTitle __BuildControl__control3() {
            // Builds the title element and gives it one literal text child. The page title comes
            // only from that literal.
            global::System.Web.UI.HtmlControls.HtmlTitle @__ctrl;
            @__ctrl = new global::System.Web.UI.HtmlControls.HtmlTitle();
            System.Web.UI.IParserAccessor @__parser = ((global::System.Web.UI.IParserAccessor)(@__ctrl));

            @__parser.AddParsedSubObject(new global::System.Web.UI.LiteralControl("Lanmetec........"));
            return @__ctrl;
        }
        
        /// <summary>
        /// BuildControl__control4 builds the control link.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::System.Web.UI.HtmlControls.HtmlLink __BuildControl__control4() {
            global::System.Web.UI.HtmlControls.HtmlLink @__ctrl;
            // Builds a link element with rel set to stylesheet and a relative href, for placement
            // inside the head.
            @__ctrl = new global::System.Web.UI.HtmlControls.HtmlLink();
            ((global::System.Web.UI.IAttributeAccessor)(@__ctrl)).SetAttribute("rel", "stylesheet");
            @__ctrl.Href = "../includes/style.css";
            return @__ctrl;
        }
        
        /// <summary>
        /// BuildControl__control2 builds the control head.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::System.Web.UI.HtmlControls.HtmlHead __BuildControl__control2 () {
            global::System.Web.UI.HtmlControls.HtmlHead @__ctrl;
            // Builds the head with three children in order: the title, the stylesheet link, and a
            // literal taken from the start of the string resource.
            @__ctrl = new global::System.Web.UI.HtmlControls.HtmlHead("head");
            global::System.Web.UI.HtmlControls.HtmlTitle @__ctrl1 = this.__BuildControl__control3();
            global::System.Web.UI.HtmlControls.HtmlLink @__ctrl2;
            System.Web.UI.IParserAccessor @__parser = ((global::System.Web.UI.IParserAccessor)(@__ctrl));

            @__parser.AddParsedSubObject(@__ctrl1);
            @__ctrl2 = this.__BuildControl__control4();
            @__parser.AddParsedSubObject(@__ctrl2);
            // The literal's text is read from the string resource through the pointer that
            // FrameworkInitialize sets. If that pointer is not set first, this call has nothing to
            // read from.
            @__parser.AddParsedSubObject(this.CreateResourceBasedLiteralControl(0, 1681, true));
            return @__ctrl;
        }
        
        /// <summary>
        /// BuildControlPHeader builds the control main_controls_header_ascx.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::ASP.main_controls_header_ascx __BuildControlPHeader() {
            global::ASP.main_controls_header_ascx @__ctrl;
            @__ctrl = new global::ASP.main_controls_header_ascx();
            // Stores the control in the base property first, then initializes it against the
            // hosting page, then gives it its ID. The same sequence is used for the navigation bar
            // and the footer below.
            this.PHeader = @__ctrl;
            @__ctrl.InitializeAsUserControl(this.Page);
            // Statement processed: <UserControl:Header runat="server" id="PHeader" />
            @__ctrl.ID = "PHeader";
            return @__ctrl;
        }
        
        /// <summary>
        /// BuildControlNavigationbar builds the control main_controls_navigationbar_ascx.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::ASP.main_controls_navigationbar_ascx __BuildControlNavigationbar() {
            global::ASP.main_controls_navigationbar_ascx @__ctrl;
            @__ctrl = new global::ASP.main_controls_navigationbar_ascx();
            this.Navigationbar = @__ctrl;
            @__ctrl.InitializeAsUserControl(this.Page);
            // Statement processed: <UserControl:Navigationbar runat="server" id="Navigationbar" />
            @__ctrl.ID = "Navigationbar";
            return @__ctrl;
        }
        
        /// <summary>
        /// BuildControlContentPlaceHolder1 builds the control ContentPlaceHolder1.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::System.Web.UI.WebControls.ContentPlaceHolder __BuildControlContentPlaceHolder1() {
            global::System.Web.UI.WebControls.ContentPlaceHolder @__ctrl;
            @__ctrl = new global::System.Web.UI.WebControls.ContentPlaceHolder();
            this.ContentPlaceHolder1 = @__ctrl;
            @__ctrl.ID = "ContentPlaceHolder1";
            // ContentTemplates is null when no content page supplies templates. When it exists but
            // holds no entry for ContentPlaceHolder1, the lookup yields null.
            if ((this.ContentTemplates != null)) {
                this.__Template_ContentPlaceHolder1 = ((global::System.Web.UI.ITemplate)(this.ContentTemplates["ContentPlaceHolder1"]));
            }
            // If a content page supplied content for this placeholder, that content is
            // instantiated inside it. Otherwise the placeholder gets only a whitespace literal as
            // default content.
            if ((this.__Template_ContentPlaceHolder1 != null)) {
                this.__Template_ContentPlaceHolder1.InstantiateIn(@__ctrl);
            }
            else {
                System.Web.UI.IParserAccessor @__parser = ((global::System.Web.UI.IParserAccessor)(@__ctrl));

                @__parser.AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n           "));
            }
            return @__ctrl;
        }
        
        /// <summary>
        /// BuildControlPHeaders builds the control main_controls_footer_ascx.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::ASP.main_controls_footer_ascx __BuildControlPHeaders() {
            global::ASP.main_controls_footer_ascx @__ctrl;
            @__ctrl = new global::ASP.main_controls_footer_ascx();
            // The footer control type is stored in the property named PHeaders and given the ID
            // PHeaders.
            this.PHeaders = @__ctrl;
            @__ctrl.InitializeAsUserControl(this.Page);
            // Statement processed: <UserControl:footer runat="server" id="PHeaders" />
            @__ctrl.ID = "PHeaders";
            return @__ctrl;
        }
        
        /// <summary>
        /// BuildControlform1 builds the control form1.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private global::System.Web.UI.HtmlControls.HtmlForm __BuildControlform1 () {
            global::System.Web.UI.HtmlControls.HtmlForm @__ctrl;
            @__ctrl = new global::System.Web.UI.HtmlControls.HtmlForm();
            this.form1 = @__ctrl;
            @__ctrl.ID = "form1";
            // The order in which children are added fixes their indexes in the form's Controls
            // collection: header 0, navigation bar 1, placeholder 2, footer 3. __Renderform1 reads
            // the children by these indexes, so adding, removing or reordering children changes
            // which control renders at each position.
            global::ASP.main_controls_header_ascx @__ctrl1 = this.__BuildControlPHeader();
            global::ASP.main_controls_navigationbar_ascx @__ctrl2;
            global::System.Web.UI.WebControls.ContentPlaceHolder @__ctrl3;
            global::ASP.main_controls_footer_ascx @__ctrl4;
            System.Web.UI.IParserAccessor @__parser = ((global::System.Web.UI.IParserAccessor)(@__ctrl));

            @__parser.AddParsedSubObject(@__ctrl1);
            @__ctrl2 = this.__BuildControlNavigationbar();
            @__parser.AddParsedSubObject(@__ctrl2);
            @__ctrl3 = this.__BuildControlContentPlaceHolder1();
            @__parser.AddParsedSubObject(@__ctrl3);
            @__ctrl4 = this.__BuildControlPHeaders();
            @__parser.AddParsedSubObject(@__ctrl4);
            // Replaces the form's default child rendering with __Renderform1, so the children
            // appear only where that method writes them.
            @__ctrl.SetRenderMethodDelegate(new System.Web.UI.RenderMethod(this.__Renderform1));
            return @__ctrl;
        }
        
        /// <summary>
        /// Render Method __Renderform1.
        /// </summary>
        private void __Renderform1(System.Web.UI.HtmlTextWriter __w, System.Web.UI.Control parameterContainer) {
            // Writes the opening wrapper div and tables, then opens a header cell whose background
            // path depends on the current page.
            __w.Write("\r\n    <div>\r\n    <table style=\"width:100%;\">\r\n    <tr>\r\n    <td style=\"width:100%;\">\r\n" +
                    "    <!-- For Header Section -->\r\n      <table width=\"100%\" border=\"0\" cellspacing=\"0\" cellpadding=\"0\">\r\n" +
                    "          <tr>\r\n            \r\n         ");
            // InStr returns the 1-based position of the substring, or 0 if it is absent. Binary
            // comparison makes the match case-sensitive. The path is tested for any of five names.
            // For example, "~/home.aspx" contains "home.aspx", so the cell uses "./images".
            // "~/Admin/List.aspx" matches none, so it uses "../images". Because this is a
            // substring test, "~/Sub/MyDoc.aspx" also matches and gets "./images".
            string @__path = this.Page.AppRelativeVirtualPath;
            if (Microsoft.VisualBasic.Strings.InStr(@__path, "home.aspx", Microsoft.VisualBasic.CompareMethod.Binary) > 0
                    || Microsoft.VisualBasic.Strings.InStr(@__path, "NodalDisplay.aspx", Microsoft.VisualBasic.CompareMethod.Binary) > 0
                    || Microsoft.VisualBasic.Strings.InStr(@__path, "MyDoc.aspx", Microsoft.VisualBasic.CompareMethod.Binary) > 0
                    || Microsoft.VisualBasic.Strings.InStr(@__path, "MyAlert.aspx", Microsoft.VisualBasic.CompareMethod.Binary) > 0
                    || Microsoft.VisualBasic.Strings.InStr(@__path, "MyFevDocs.aspx", Microsoft.VisualBasic.CompareMethod.Binary) > 0) {
                __w.Write(" \r\n                <td style=\"background-image:url('./images/IPTopBg.gif');\" valign=\"top\">\r\n            ");
            }
            else {
                __w.Write("\r\n                <td style=\"background-image:url('../images/IPTopBg.gif');\" valign=\"top\">\r\n            ");
            }
            // This is an HTML comment written into the response. It shows in the page source but
            // has no effect on layout.
            __w.Write("\r\n            <!--\r\n            <td style=\"background-image:url('./images/IPTopBg.gif');\" valign=\"top\">\r\n" +
                    "            -->\r\n           ");
            // Index 0 is the header control, per the add order in __BuildControlform1.
            parameterContainer.Controls[0].RenderControl(__w);
            // Writes a stored slice of the string resource between the header and the navigation
            // bar.
            this.WriteUTF8ResourceString(__w, 1681, 381, true);
            parameterContainer.Controls[1].RenderControl(__w);
            // Closes the header cell and tables, then opens the main content cell.
            __w.Write("\r\n            </td> \r\n            </tr>\r\n          </table> \r\n    </td>\r\n" +
                    "    <td style=\"width:80%; height:100%; vertical-align:top; \" >\r\n        ");
            // Index 2 is the content placeholder, so the content page's output renders inside this
            // cell.
            parameterContainer.Controls[2].RenderControl(__w);
            // Writes another stored slice of the string resource, placed between the content
            // placeholder and the footer.
            this.WriteUTF8ResourceString(__w, 2062, 296, true);
            parameterContainer.Controls[3].RenderControl(__w);
            // Closes every table, row and div opened earlier in this method.
            __w.Write("\r\n            </td></tr>\r\n          </table> \r\n    </td></tr>\r\n    </table>\r\n      </div>\r\n" +
                    "    ");
        }
        
        /// <summary>
        /// Building an instance tree for ASP.MasterPage/MasterPage.master
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        private void __BuildControlTree(masterpage_masterpage_master __ctrl) {
            // Builds the page's top-level children in document order: the doctype and html opening
            // literal, the head, a body opening literal, the form, and a closing literal.
            global::System.Web.UI.HtmlControls.HtmlHead @__ctrl1;
            global::System.Web.UI.HtmlControls.HtmlForm @__ctrl2;
            System.Web.UI.IParserAccessor @__parser = ((global::System.Web.UI.IParserAccessor)(@__ctrl));

            @__parser.AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n\r\n\r\n<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Transitional//EN\" \"http://www.w3.org/" +
                        "TR/xhtml1/DTD/xhtml1-transitional.dtd\">\r\n\r\n<html xmlns=\"http://www.w3.org/1999/xhtml\" >\r" +
                        "\n"));
            @__ctrl1 = this.__BuildControl__control2();
            @__parser.AddParsedSubObject(@__ctrl1);
            @__parser.AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n<body>\r\n    "));
            @__ctrl2 = this.__BuildControlform1();
            @__parser.AddParsedSubObject(@__ctrl2);
            @__parser.AddParsedSubObject(new global::System.Web.UI.LiteralControl("\r\n</body>\r\n</html>\r\n"));
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        protected override void FrameworkInitialize() {
            // The base initialization runs first. The string resource pointer must be set before
            // the tree is built, because building the head and rendering the form both read markup
            // from that resource.
            base.FrameworkInitialize();
            this.SetStringResourcePointer(global::ASP.masterpage_masterpage_master.__stringResource, 0);
            this.__BuildControlTree(this);
        }
    }
}
#pragma warning restore 1591
