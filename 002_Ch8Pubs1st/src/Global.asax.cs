using System;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;

namespace Ch8Pubs_1st
{
	/// <summary>
	/// Summary description for Global.
	/// </summary>
	public class Global : System.Web.HttpApplication
	{
 		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// ASP.NET may create several Global instances, one per concurrent request pipeline, so
		/// per-instance fields are not shared application state.
		/// </summary>
		public Global()
		{
			// Must run in the constructor so the components container exists before any handler
			// runs.
			InitializeComponent();
		}

		/// <summary>
		/// ASP.NET binds these handlers by name, so renaming one silently stops it being called.
		/// </summary>
		public void Application_Start(Object sender, EventArgs e)
		{
		}
 
		public void Session_Start(Object sender, EventArgs e)
		{

		}

		public void Application_BeginRequest(Object sender, EventArgs e)
		{

		}

		public void Application_AuthenticateRequest(Object sender, EventArgs e)
		{

		}

		public void Application_Error(Object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Raised only for in-process session state.
		/// </summary>
		public void Session_End(Object sender, EventArgs e)
		{

		}

		public void Application_End(Object sender, EventArgs e)
		{

		}
			
		#region Web Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{    
			this.components = new System.ComponentModel.Container();
		}
		#endregion
	}
}
