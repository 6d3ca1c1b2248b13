/*
 * Web form that reads a whole number and a date typed by the user, passes them with a connection
 * string to an OperationJS object, and shows the DateTime it returns in a label. The constructor
 * hooks Init and Load, and Load clears both text boxes on the first request only, so on a postback
 * the typed values reach the button handler. The control properties let the page framework assign
 * controls, and the cmdGo setter moves the Click handler onto whichever button is assigned.
 */
namespace WebVB
{
    using System;
    using System.Web;
    using System.Web.Security;
    using System.Web.UI;
    using System.Web.UI.WebControls;
    using System.Web.UI.WebControls.WebParts;
    using System.Web.UI.HtmlControls;
    using Microsoft.VisualBasic;
    public class _default : System.Web.UI.Page
    {

        private System.Web.UI.WebControls.Label _labNombreA;

        private System.Web.UI.WebControls.Label _labDate;

        private System.Web.UI.WebControls.Button _cmdGo;

        private System.Web.UI.WebControls.TextBox _txtNombreA;

        private System.Web.UI.WebControls.TextBox _txtDate;

        protected virtual System.Web.UI.WebControls.TextBox txtNombreA
        {
            get
            {
                return this._txtNombreA;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtNombreA = value;
            }
        }

        protected virtual System.Web.UI.WebControls.Button cmdGo
        {
            get
            {
                return this._cmdGo;
            }
            // Synchronized locks on the page instance for the call, so two threads cannot
            // interleave the detach and attach below.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // Detaching from the old button first keeps a replaced button from still firing
                // cmdGo_Click, and assigning null leaves no handler attached.
                if ((this._cmdGo != null))
                {
                    this._cmdGo.Click -= new EventHandler(this.cmdGo_Click);
                }
                this._cmdGo = value;
                if ((this._cmdGo != null))
                {
                    this._cmdGo.Click += new EventHandler(this.cmdGo_Click);
                }
            }
        }

        protected virtual System.Web.UI.WebControls.TextBox txtDate
        {
            get
            {
                return this._txtDate;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._txtDate = value;
            }
        }

        protected virtual System.Web.UI.WebControls.Label labNombreA
        {
            get
            {
                return this._labNombreA;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._labNombreA = value;
            }
        }

        protected virtual System.Web.UI.WebControls.Label labDate
        {
            get
            {
                return this._labDate;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                this._labDate = value;
            }
        }

        public _default()
        {
            this.Init += new EventHandler(this.Page_Init);
            this.Load += new EventHandler(this.Page_Load);
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
        }

        private void Page_Init(object sender, EventArgs e)
        {
            this.InitializeComponent();
        }
        private void Page_Load(object sender, EventArgs e)
        {
            // The boxes are cleared only on the first request, so on a postback they keep the
            // values the user sent.
            if (!Page.IsPostBack)
            {
                this.txtNombreA.Text = string.Empty;
                this.txtDate.Text = string.Empty;
            }
        }
        private void cmdGo_Click(object sender, EventArgs e)
        {
            string strConn;
            DateTime wDate;
            // The current thread's culture sets both the number and the date format, so the same
            // text can parse differently under another culture or fail.
            System.IFormatProvider ofp = System.Threading.Thread.CurrentThread.CurrentCulture;
            // Any failure, whether bad number, bad date, connection or component error, lands in
            // the catch, and the label shows its message in place of the previous date.
            try {
                // int.Parse with default styles accepts only an optional sign and digits with
                // surrounding spaces, so an entry such as 1,234 or an empty box throws.
                int wNum = int.Parse(txtNombreA.Text, ofp);
                wDate = DateTime.Parse(txtDate.Text, ofp);

                // Targets a SQL Server on the same machine as the web server, database Commandes,
                // and logs in with the current Windows identity instead of a user name and
                // password.
                strConn = "Data Source=" + Server.MachineName + "; Initial Catalog=Commandes; Integrated Security=SSPI";
                ClasseJSharp.OperationJS Operation = new ClasseJSharp.OperationJS();
                wDate = Operation.Travail(wNum, wDate, strConn);
                labDate.Text = wDate.ToString();

            } catch (Exception ex) {
                // HtmlEncode makes any markup characters in the exception text display as plain
                // text rather than be rendered.
                labDate.Text = Server.HtmlEncode(ex.Message);
            }

        }

    }
}
