using System;
using Torvodex.onVision.Application;

namespace Torvodex.Reporting.ApplicationStudio
{
	/// <summary>
	/// The Application Studio a host application embeds: the repository session its report viewers
	/// show reports of, and the onVision application that runs their report engines.
	/// </summary>
	public class ApplicationStudio : IApplicationStudio
	{
		private readonly Torvodex.onVision.InteropApplication.ApplicationClass application;
		private OVSession session;

		public ApplicationStudio(Torvodex.onVision.InteropApplication.ApplicationClass application)
		{
			if (application == null)
				throw new ArgumentNullException("application");
			this.application = application;
		}

		public bool Connected
		{
			get { return this.session != null && this.session.IsActive; }
		}

		public OVSession Session
		{
			get { return this.session; }
		}

		public Torvodex.onVision.InteropApplication.ApplicationClass COMApplication
		{
			get { return this.application; }
		}

		public event EventHandler<EventArgs> LoggedIn;

		public event EventHandler<EventArgs> LoggedOut;

		/// <summary>Takes a logged-in repository session; the viewers then register their engines.</summary>
		public void Login(OVSession session)
		{
			if (session == null || !session.IsActive)
				throw new AuthenticationFailedException();
			if (this.session != null)
				this.Logout();
			this.session = session;
			if (this.LoggedIn != null)
				this.LoggedIn(this, EventArgs.Empty);
		}

		/// <summary>Viewers drop their engines first, then the session is closed.</summary>
		public bool Logout()
		{
			if (this.session == null)
				return true;
			if (this.LoggedOut != null)
				this.LoggedOut(this, EventArgs.Empty);
			if (!this.session.Close())
				return false;
			this.session = null;
			return true;
		}
	}
}
