/*
 * Parses the drawing group record. Four integers at the start of its contents hold the maximum
 * shape ID, the cluster ID count and the saved shape and drawing counts. A table of 8-byte cluster
 * entries follows, each turned into an EscherCluster. ToString prints the header values and then
 * each cluster, numbered from 1.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherDggRecord.
	/// </summary>
	internal class EscherDggRecord : EscherBaseRecord
	{
		private int _shapeIDMax;
		private int _clusterIDCount;
		private int _savedShapeCount;
		private int _savedDrawingCount;

		private System.Collections.Generic.List<EscherCluster> _clusters = new System.Collections.Generic.List<EscherCluster>();

		public EscherDggRecord(int length, int version, int offset, BiffRecord record)
			: base(XLEscherRecordTypes.Dgg, length, version, offset, record, false)
		{
			this._shapeIDMax = IntegerHelper.getInt4(record.Data, offset);
			this._clusterIDCount = IntegerHelper.getInt4(record.Data, offset + 4);
			this._savedShapeCount = IntegerHelper.getInt4(record.Data, offset + 8);
			this._savedDrawingCount = IntegerHelper.getInt4(record.Data, offset + 12);

			// Reads one cluster fewer than the count: a count of 3 gives two clusters, at
			// offset+16 and offset+24, while a count of 0 or 1 gives none.
			for (int i = 0; i < this._clusterIDCount - 1; i++)
			{
				this._clusters.Add(new EscherCluster(
					IntegerHelper.getInt4(record.Data, offset + 16 + (i * 8)),
					IntegerHelper.getInt4(record.Data, offset + 16 + (i * 8) + 4)
					));
			}
		}

		public int ClusterCount { get { return this._clusters.Count; } }
		/// <summary>
		/// The index is zero-based into the clusters read by the constructor; an index outside 0 to
		/// ClusterCount−1 makes the list throw.
		/// </summary>
		public EscherCluster GetCluserAt(int index)
		{
			return this._clusters[index];
		}

		public override string ToString()
		{
			string str = "Drawing Group Global Record Information\r\n";
			str += " Shape ID Max = " + this._shapeIDMax + "\r\n";
			str += " Cluster ID Count = " + this._clusterIDCount + "\r\n";
			str += " Saved Shape Count = " + this._savedShapeCount + "\r\n";
			str += " Saved Drawing Count = " + this._savedDrawingCount + "\r\n";
			for (int i = 0; i < this._clusters.Count; i++)
			{
				str += "  Cluster " + (i + 1) + " = " + this._clusters[i].ToString() + "\r\n";
			}
			return str;
		}
	}
}
