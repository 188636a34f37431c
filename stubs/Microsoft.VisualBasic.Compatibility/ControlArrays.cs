// Stand-in for the control arrays of Microsoft.VisualBasic.Compatibility.VB6 (PictureBoxArray,
// LabelArray, RadioButtonArray): a set of controls addressed by a Short index, as the upgraded
// VB6 forms of the engine build and use them.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public abstract class ControlArrayBase<T> : Component, ISupportInitialize where T : Control
    {
        private readonly Dictionary<short, T> _byIndex = new Dictionary<short, T>();

        protected ControlArrayBase() { }

        protected ControlArrayBase(IContainer container)
        {
            if (container != null) container.Add(this);
        }

        void ISupportInitialize.BeginInit() { }

        void ISupportInitialize.EndInit() { }

        /// <summary>Raised when any control of the array is clicked; the sender is that control.</summary>
        public event EventHandler Click;

        public T this[short Index]
        {
            get
            {
                T control;
                if (!_byIndex.TryGetValue(Index, out control))
                    throw new IndexOutOfRangeException("Control array element " + Index + " doesn't exist.");
                return control;
            }
        }

        public void SetIndex(T o, short Index)
        {
            if (o == null) throw new ArgumentNullException("o");
            short old = GetIndexOrMinus(o);
            if (old >= 0) _byIndex.Remove(old);
            else o.Click += OnControlClick;
            _byIndex[Index] = o;
        }

        public short GetIndex(T o)
        {
            short index = GetIndexOrMinus(o);
            if (index < 0) throw new ArgumentException("The control is not part of this control array.");
            return index;
        }

        private short GetIndexOrMinus(T o)
        {
            foreach (KeyValuePair<short, T> pair in _byIndex)
                if (ReferenceEquals(pair.Value, o)) return pair.Key;
            return -1;
        }

        /// <summary>
        /// Only Click is passed on from the member controls here, with the control as sender; the
        /// compatibility library's control arrays also raise the controls' other events, such as
        /// DoubleClick and MouseDown.
        /// </summary>
        private void OnControlClick(object sender, EventArgs e)
        {
            EventHandler handler = Click;
            if (handler != null) handler(sender, e);
        }
    }

    public class PictureBoxArray : ControlArrayBase<PictureBox>
    {
        public PictureBoxArray() { }
        public PictureBoxArray(IContainer Container) : base(Container) { }
    }

    public class LabelArray : ControlArrayBase<Label>
    {
        public LabelArray() { }
        public LabelArray(IContainer Container) : base(Container) { }
    }

    public class RadioButtonArray : ControlArrayBase<RadioButton>
    {
        public RadioButtonArray() { }
        public RadioButtonArray(IContainer Container) : base(Container) { }
    }
}
