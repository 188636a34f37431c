/*
 * Base for drawing-layer records. It stores the header values a factory passes in, the BIFF record
 * holding the bytes, and the offset where this record's contents begin. For a container it also
 * keeps a list of children, filled during construction by calls to
 * EscherRecordFactory.ReadEscherRecord at advancing offsets. Because this runs in the base
 * constructor, the children are read and linked to this parent before any derived constructor body
 * runs.
 */
using System;


namespace Agora.Common.XLSharp.Read.Records.Escher
{
	/// <summary>
	/// Summary description for EscherBaseRecord.
	/// </summary>
	public abstract class EscherBaseRecord
	{
		/// <summary>
		/// Added after each child's length to step from one child's start to the next.
		/// </summary>
		public const int EscherHeaderSize = 8;

		private XLEscherRecordTypes _type;
		private int _length;
		private int _offset;
		private int _version;
		private int _instance;
		private BiffRecord _record;
		private bool _hasChildren;
		private EscherBaseRecord _parent;
		private System.Collections.Generic.List<EscherBaseRecord> _children = new System.Collections.Generic.List<EscherBaseRecord>();

		public EscherBaseRecord(XLEscherRecordTypes type, int length, int version, int offset, BiffRecord record, bool hasChildren)
		{
			this._type = type;
			this._length = length;
			// The version word packs the version into its low 4 bits and the instance into bits 4
			// to 15; for example, 0x00F3 gives version 3 and instance 15.
			this._version = version & 0x0f;
			this._instance = (version & 0xfff0) >> 4;
			this._offset = offset;
			this._record = record;
			this._hasChildren = hasChildren;
			if (this._hasChildren == true)
			{
				//read all children
				this.ReadChildren();
			}
		}

		private void ReadChildren()
		{
			int i = 0;
			EscherBaseRecord child = null;
			// Stops at the end of this record's length, on any exception from the factory, or on a
			// null or negative-length child, keeping the children read before that point. A
			// zero-length child still moves i forward by 8, so the loop always advances.
			while(i < this.Length)
			{
				try
				{
					child = EscherRecordFactory.ReadEscherRecord(this.Record, i + this.Offset);
				}
				catch(Exception)
				{
					break;
				}

				if(child == null || child.Length < 0)
				{
					break;
				}
				this.Add(child);
				i += child.Length + EscherBaseRecord.EscherHeaderSize;
			}
		}

		public EscherBaseRecord Parent { get { return this._parent; } set { this._parent = value; } }
		/// <summary>
		/// Sets the child's Parent before listing it, so every child reachable through the indexer
		/// points back to this record.
		/// </summary>
		public void Add(EscherBaseRecord child)
		{
			child.Parent = this;
			this._children.Add(child);
		}
		public int Count { get { return this._children.Count; } }
		public EscherBaseRecord this[int index] { get { return this._children[index]; } }

		public BiffRecord Record { get { return this._record; } }
		public int Offset { get { return this._offset; } }
		public int Instance { get { return this._instance; } }
		public int Version { get { return this._version; } }
		public int Length { get { return this._length; } }
		public XLEscherRecordTypes Type { get { return this._type; } }

		public override string ToString()
		{
			string str = "Escher Record Type = " + this._type + "\r\n";
			str += "Version = " + this._version + "\r\n";
			str += "Instance = " + this._instance + "\r\n";
			str += "Length = " + this._length + "\r\n";
			if (this._hasChildren)
			{
				str += "Child Count = " + this.Count + "\r\n";
			}
			return str;
		}
	}
}
