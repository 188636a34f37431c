/*
 * Event data that holds the preferences child node an event reports, fixed at construction.
 */
using System;

namespace LansaRio.Common.Util.Preferences.Event {
	public class ChildNodeEventArgs : EventArgs {

		private readonly IPreferencesNode childNode;

		public ChildNodeEventArgs(IPreferencesNode changedChildNode) {
			this.childNode = changedChildNode;
		}

		public IPreferencesNode ChildNode {
			get { return this.childNode; }
		}
	}
}
