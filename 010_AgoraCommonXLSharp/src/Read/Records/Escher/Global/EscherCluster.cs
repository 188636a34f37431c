/*
 * Holds one cluster entry built by EscherDggRecord from two integers: the drawing owning the shape
 * IDs and the count of IDs used so far. ToString puts both on one line.
 */
namespace Agora.Common.XLSharp.Read.Records.Escher.Global
{
	/// <summary>
	/// Summary description for EscherCluster.
	/// </summary>
	internal class EscherCluster
	{
		private int _dgOwningShapeIDs;
		private int _shapeIDsUsedSoFar;
		public EscherCluster(int dgOwningShapeIDs, int shapeIDsUsedSoFar)
		{
			this._dgOwningShapeIDs = dgOwningShapeIDs;
			this._shapeIDsUsedSoFar = shapeIDsUsedSoFar;
		}

		public int DrawingGroupOwningShapeIDs { get { return this._dgOwningShapeIDs; } }
		public int ShapeIDsUsedSoFar { get { return this._shapeIDsUsedSoFar; } }

		public override string ToString()
		{
			return "DG Owning Shape IDs = " + this._dgOwningShapeIDs + ", Shape IDs Used So Far = " + this._shapeIDsUsedSoFar;
		}
	}
}
