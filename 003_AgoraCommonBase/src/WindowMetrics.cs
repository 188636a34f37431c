using System;
using System.Xml;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.Common.Base
{
    /// <summary>
    /// <para>Provides the abilty to persist a formState in an XML format</para>
    /// </summary>
    public class WindowMetrics
    {
        Point _location;
        Size _size;
        FormWindowState _windowState;

        public WindowMetrics() { }
        /// <summary>
        /// Creates a WindowMetrics object using an XmlReader.
        /// The reader must be past the Start&lt;Item&gt; and must read until &lt;/Item&gt;
        /// </summary>
        /// <param name="r"></param>
        public WindowMetrics(XmlTextReader r)
        {
            // Reads from the reader's current position until the closing Item or an unexpected
            // node.
            Restore(r);
        }


        public Point Location
        {
            get { return _location; }
            set { _location = value; }
        }
        public Size Size
        {
            get { return _size; }
            set { _size = value; }
        }
        public FormWindowState WindowState
        {
            get { return _windowState; }
            set { _windowState = value; }
        }

        /// <summary>
        /// Saves the details of the FormState as an XmlTextWriter Element "Item" to a parent node
        /// </summary>
        /// <param name="w">The XmlTextWriter that is at the Parent node</param>
        public void Persist(XmlTextWriter w)
        {
             
            w.WriteStartElement("Item");
            // Values are written with the current culture's formatting and read back with
            // Int32.Parse, so both must run under compatible cultures.
            w.WriteElementString("lx", _location.X.ToString());
            w.WriteElementString("ly", _location.Y.ToString());
            w.WriteElementString("sw", _size.Width.ToString());
            w.WriteElementString("sh", _size.Height.ToString());
            // The state is stored as its integer value, for example Maximized as 2.
            w.WriteElementString("ws", ((Int32)_windowState).ToString());
            w.WriteEndElement();
            
        }
        /// <summary>
        /// Reads the details of the FormState as an XmlTextReader Element "Item" from a parent node
        /// </summary>
        /// <param name="r">The XmlTextReader that is at the Parent node - read the parent first before Calling this Method</param>
        public void Restore(XmlTextReader r)
        {
            // Missing child elements leave the matching field at its existing value, zero for a
            // new object.
            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        switch (r.Name)
                        {
                            case "Item":
                                break;
                            case "lx":
                                // ReadString leaves the reader on the element's end tag, which
                                // the EndElement cases below skip.
                                _location.X = Int32.Parse(r.ReadString());
                                break;
                            case "ly":
                                _location.Y = Int32.Parse(r.ReadString());
                                break;
                            case "sw":
                                _size.Width = Int32.Parse(r.ReadString());
                                break;
                            case "sh":
                                _size.Height = Int32.Parse(r.ReadString());
                                break;
                            case "ws":
                                _windowState = (FormWindowState)Int32.Parse(r.ReadString());
                                break;
                            default :
                                // Stops at the first unknown element and leaves the reader on it
                                // for the caller.
                                return; //Not an element we expect :-)
                         }
                       break;
                    case XmlNodeType.EndElement :
                         switch (r.Name)
                        {
                            case "lx":
                                continue ;
                             case "ly":
                                continue;
                             case "sw":
                                continue;
                             case "sh":
                                continue;
                             case "ws":
                                continue;
                             case "Item":
                                // Stops at the closing Item and leaves the following entries
                                // for their own objects.
                                return;
                            default:
                                return; //Not an element we expect...
                         }
                    break ;

                }
            }
        }
    }
}
