// Missing from the tree: PersistWindowState, which frmListing (075) and frmCosRegistration (074) call
// from namespace AlnoLix.Controls. Restores a form's bounds and state from the registry when it loads
// and writes them back when it closes.
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;

namespace AlnoLix.Controls
{
	public class PersistEventArgs : EventArgs
	{
		public PersistEventArgs(RegistryKey key)
		{
			Key = key;
		}

		/// <summary>The registry key the state was read from.</summary>
		public RegistryKey Key { get; private set; }
	}

	public delegate void PersistEventHandler(object sender, PersistEventArgs e);

	public class PersistWindowState
	{
		/// <summary>Raised on the form's Load once the saved state is restored.</summary>
		public event PersistEventHandler LoadStateEvent;

		private const string KeyRoot = @"Software\TORVODEX AG\WindowState\";
		private readonly Form m_Form;
		private readonly bool m_PersistState;

		public PersistWindowState(Form form) : this(form, true) { }

		/// <param name="persistState">false keeps the size and position only, not maximized/minimized.</param>
		public PersistWindowState(Form form, bool persistState)
		{
			m_Form = form;
			m_PersistState = persistState;
			form.Load += OnLoad;
			form.FormClosing += OnClosing;
		}

		/// <summary>True when a state of this form is saved in the registry.</summary>
		public bool IsSavedInRegistry
		{
			get
			{
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(KeyName))
					return key != null;
			}
		}

		private string KeyName
		{
			get { return KeyRoot + m_Form.GetType().FullName; }
		}

		private void OnLoad(object sender, EventArgs e)
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(KeyName))
			{
				if (key == null) return;
				m_Form.StartPosition = FormStartPosition.Manual;
				m_Form.Bounds = new Rectangle((int)key.GetValue("Left", m_Form.Left), (int)key.GetValue("Top", m_Form.Top),
					(int)key.GetValue("Width", m_Form.Width), (int)key.GetValue("Height", m_Form.Height));
				if (m_PersistState)
					m_Form.WindowState = (FormWindowState)(int)key.GetValue("WindowState", (int)FormWindowState.Normal);
				if (LoadStateEvent != null)
					LoadStateEvent(this, new PersistEventArgs(key));
			}
		}

		private void OnClosing(object sender, FormClosingEventArgs e)
		{
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(KeyName))
			{
				Rectangle b = m_Form.WindowState == FormWindowState.Normal ? m_Form.Bounds : m_Form.RestoreBounds;
				key.SetValue("Left", b.Left);
				key.SetValue("Top", b.Top);
				key.SetValue("Width", b.Width);
				key.SetValue("Height", b.Height);
				if (m_PersistState)
					key.SetValue("WindowState", (int)(m_Form.WindowState == FormWindowState.Minimized ? FormWindowState.Normal : m_Form.WindowState));
			}
		}
	}
}
