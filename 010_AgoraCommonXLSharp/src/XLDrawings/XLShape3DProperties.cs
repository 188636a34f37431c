/*
 * Holds the 3D-effect settings of a drawing shape as plain values. Every property returns its
 * backing field, and only code in this assembly can set it. The setters do no checks, so any int,
 * double or colour is stored unchanged. The constructor is internal too, so outside callers only
 * receive instances that are built and filled elsewhere in the assembly. Any field left unset
 * keeps the initialiser default declared here.
 */
using System.Drawing;

namespace Agora.Common.XLSharp.XLDrawings {
    public class XLShape3DProperties {
        internal XLShape3DProperties() { }
		private double _specularAmount;
		/// <summary>
		/// Diffuse starts at 65536 while specular starts at zero, so a fresh instance reports two
		/// different amounts until they are overwritten.
		/// </summary>
		private double _diffuseAmount = 65536;
		private int _shininess = 5;
		private int _edgeThickness = 12700;
		private int _extrudeForward;
		private int _extrudeBackwards = 457200;
		private int _extrudePlane;
		/// <summary>
		/// Color.Empty has IsEmpty true and does not equal Color.FromArgb(0), so test IsEmpty to
		/// tell an unset extrusion or view colour from a real one.
		/// </summary>
		private Color _extrusionColour = Color.Empty;
		private Color _BwViewMods = Color.Empty;
		
		private bool _is3D;
		private bool _isMetallic;
		/// <summary>
		/// Starts false, matching ExtrusionColour starting as Color.Empty; the flag and the colour
		/// are stored separately and neither setter updates the other.
		/// </summary>
		private bool _isUseExtrusionColour;
		/// <summary>
		/// IsLightFace is the only flag in this class that starts true.
		/// </summary>
		private bool _isLightFace = true;


		public double SpecularAmount {
			get { return _specularAmount; }
			internal set { _specularAmount = value; }
		}

		public double DiffuseAmount {
			get { return _diffuseAmount; }
			internal set { _diffuseAmount = value; }
		}

		public int Shininess {
			get { return _shininess; }
			internal set { _shininess = value; }
		}

		public int EdgeThickness {
			get { return _edgeThickness; }
			internal set { _edgeThickness = value; }
		}

		public int ExtrudeForward {
			get { return _extrudeForward; }
			internal set { _extrudeForward = value; }
		}

		public int ExtrudeBackwards {
			get { return _extrudeBackwards; }
			internal set { _extrudeBackwards = value; }
		}

		public int ExtrudePlane {
			get { return _extrudePlane; }
			internal set { _extrudePlane = value; }
		}

		public Color ExtrusionColour {
			get { return _extrusionColour; }
			internal set { _extrusionColour = value; }
		}

		public Color BwViewMods {
			get { return _BwViewMods; }
			internal set { _BwViewMods = value; }
		}

		public bool Is3D {
			get { return _is3D; }
			internal set { _is3D = value; }
		}

		public bool IsMetallic {
			get { return _isMetallic; }
			internal set { _isMetallic = value; }
		}

		public bool IsUseExtrusionColour {
			get { return _isUseExtrusionColour; }
			internal set { _isUseExtrusionColour = value; }
		}

		public bool IsLightFace {
			get { return _isLightFace; }
			internal set { _isLightFace = value; }
		}
    }
}
