using System;
using System.Collections.Generic;

namespace Torvodex.onVision.Panes.ContentPane
{
    /// <summary>
    /// The objects the content pane showed, in order: Back and Next step through them; the
    /// numbered Back/Next menu entries step by their distance from Back1/Next1.
    /// </summary>
    internal sealed class ContentHistory
    {
        private readonly List<object> items = new List<object>();
        private int position = -1;
        private bool moving;

        public bool CanBack { get { return position > 0; } }
        public bool CanNext { get { return position >= 0 && position < items.Count - 1; } }

        /// <summary>Records a newly shown object; the forward entries are dropped.</summary>
        public void Add(object item)
        {
            if (moving || item == null || (position >= 0 && Object.ReferenceEquals(items[position], item)))
            {
                return;
            }
            items.RemoveRange(position + 1, items.Count - position - 1);
            items.Add(item);
            position = items.Count - 1;
        }

        public object Back()
        {
            return MoveTo(position - 1);
        }

        public object Next()
        {
            return MoveTo(position + 1);
        }

        public object BackBy(MainCommands command)
        {
            return MoveTo(position - (command - MainCommands.Back1 + 1));
        }

        public object NextTo(MainCommands command)
        {
            return MoveTo(position + (command - MainCommands.Next1 + 1));
        }

        public bool UpdateBackCommand(MainCommands command, out string text)
        {
            return Describe(position - (command - MainCommands.Back1 + 1), out text);
        }

        public bool UpdateNextCommand(MainCommands command, out string text)
        {
            return Describe(position + (command - MainCommands.Next1 + 1), out text);
        }

        /// <summary>The object at that position, which becomes the current one; null outside the history.</summary>
        private object MoveTo(int index)
        {
            if (index < 0 || index >= items.Count)
            {
                return null;
            }
            position = index;
            return items[index];
        }

        private bool Describe(int index, out string text)
        {
            text = string.Empty;
            if (index < 0 || index >= items.Count)
            {
                return false;
            }
            text = ContentPane.NameOf(items[index]);
            return true;
        }

        /// <summary>While the pane opens an entry of the history itself, nothing new is recorded.</summary>
        public IDisposable Moving()
        {
            moving = true;
            return new Restore(this);
        }

        private sealed class Restore : IDisposable
        {
            private readonly ContentHistory history;

            public Restore(ContentHistory history)
            {
                this.history = history;
            }

            public void Dispose()
            {
                history.moving = false;
            }
        }
    }
}
