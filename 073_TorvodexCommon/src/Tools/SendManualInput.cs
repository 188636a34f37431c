// Missing from the tree: sends single keystrokes to the system's input (the TelteVo login control
// presses and releases Alt with it so that access keys are drawn). It calls user32, so it works
// only where Windows' user32 is present.
using System.Runtime.InteropServices;

namespace Torvodex.Common.Tools
{
	public class SendManualInput
	{
		private const uint KEYEVENTF_EXTENDEDKEY = 0x0001;
		private const uint KEYEVENTF_KEYUP = 0x0002;

		[DllImport("user32.dll")]
		private static extern void keybd_event(byte bVk, byte bScan, uint dwFlags, System.UIntPtr dwExtraInfo);

		/// <summary>Presses (keyDown) or releases the key with the virtual key code.</summary>
		public void SendKeystroke(byte virtualKey, byte scanCode, bool keyDown, bool extendedKey)
		{
			uint flags = (keyDown ? 0 : KEYEVENTF_KEYUP) | (extendedKey ? KEYEVENTF_EXTENDEDKEY : 0);
			keybd_event(virtualKey, scanCode, flags, System.UIntPtr.Zero);
		}
	}
}
