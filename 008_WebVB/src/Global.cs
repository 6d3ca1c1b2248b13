/*
 * ASP.NET application class whose handlers for application start and end, session start and end,
 * each request's start and authentication, and unhandled errors all have empty bodies, so they add
 * no behaviour of their own. Its constructor only builds a component container through
 * InitializeComponent.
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

    public class Global : System.Web.HttpApplication
    {

        private System.ComponentModel.IContainer components;

        public Global()
        {
            this.InitializeComponent();
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        /// <summary>
        /// Runs once per application start, before any request reaches the page handlers.
        /// </summary>
        public void Application_Start(object sender, EventArgs e)
        {
        }

        public void Session_Start(object sender, EventArgs e)
        {
        }

        public void Application_BeginRequest(object sender, EventArgs e)
        {
        }

        public void Application_AuthenticateRequest(object sender, EventArgs e)
        {
        }

        public void Application_Error(object sender, EventArgs e)
        {
        }

        public void Session_End(object sender, EventArgs e)
        {
        }

        public void Application_End(object sender, EventArgs e)
        {
        }
    }
}
