using System.Drawing;
using System.Drawing.Drawing2D;
using Torvodex.onVision.Forms.Colors;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors;
using Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition;

namespace Torvodex.onVision.Forms.Chart.Interfaces
{
    /// <summary>The shadow drawn below a chart shape.</summary>
    public interface IShadow
    {
        IColorTable ColorTable { get; set; }
        IInteriorDefinition Interior { get; }
        int Blur { get; set; }
        int Angle { get; set; }
        int Distance { get; set; }
        bool Show { get; set; }
        float Transparency { get; set; }
        ColorIndex Color { get; set; }
    }
}

namespace Torvodex.onVision.Forms.Chart.Interfaces.Definitions
{
    using Torvodex.onVision.Forms.Chart.Shapes;

    /// <summary>A chart shape: its value and the path it is drawn along.</summary>
    public interface IShape
    {
        double Value { get; }
        RectangleCorners PreferedCorners { get; }
        GraphicsPath GetRoundedPath(int radius, RectangleCorners corners);
    }
}

namespace Torvodex.onVision.Forms.Chart.Interfaces.Formats
{
    /// <summary>The layered interiors a shape is filled with.</summary>
    public interface IFill
    {
        System.Collections.Generic.List<IInteriorDefinition> Interiors { get; }
        IColorTable ColorTable { get; set; }
    }

    /// <summary>The outline of a shape.</summary>
    public interface IBorder
    {
        bool Enabled { get; set; }
        int Radius { get; set; }
        float Width { get; set; }
        IInteriorDefinition Interior { get; }
        Pen GetPen(Graphics graphics, GraphicsPath path);
        float GetWidthInPixels(Graphics graphics);
    }
}

namespace Torvodex.onVision.Forms.Chart.Interfaces.Renderers
{
    using Torvodex.onVision.Forms.Chart.Shapes;

    /// <summary>What a renderer knows about the chart a shape is drawn in.</summary>
    public interface IDrawShapeContext
    {
        RectangleCorners PreferedCorners { get; set; }
        double AxisCrossesAt { get; }
        double AxisCrossesAtPixelOffset { get; }
        bool VerticalDirection { get; }
    }
}

namespace Torvodex.onVision.Forms.Chart.Interfaces.Interiors
{
    using Torvodex.onVision.Forms.Chart.Interiors.Cutting;

    /// <summary>Cuts a shape so that an interior covers only part of it.</summary>
    public interface ICutting
    {
        bool Invert { get; set; }
        GraphicsPath GetCuttingPath(GraphicsPath shapePath);
        ICutting AsLinear();
        ICutting AsRadial();
        ICutting AsNone();
        ICutting Clone();
    }

    /// <summary>A cutting along a circle through three points.</summary>
    public interface IRadialCutting : ICutting
    {
        PointF Center { get; }
        float Radius { get; }
    }

    /// <summary>An object whose state can be kept in a memento and restored from it.</summary>
    public interface IMementable
    {
        Memento CreateMemento();
        void SetMemento(Memento memento);
    }
}

namespace Torvodex.onVision.Forms.Chart.Interfaces.Interiors.CuttingPoints
{
    /// <summary>A point of a cutting, placed on a shape of a given size.</summary>
    public interface ICuttingPoint
    {
        bool IsValid { get; }
        bool IsEmpty { get; }
        PointF GetScreenPoint(float width, float height, float left, float top);
    }
}

namespace Torvodex.onVision.Forms.Chart.Interfaces.Interiors.InteriorDefinition
{
    /// <summary>One fill layer of a shape.</summary>
    public interface IInteriorDefinition
    {
        bool Enabled { get; set; }
        ICutting Cutting { get; set; }
        IColorTable ColorTable { get; set; }
        Brush GetBrush(GraphicsPath shapePath);
        Pen GetPen(Graphics graphics, GraphicsPath shapePath);
    }

    /// <summary>A fill layer that blends its colours along an angle.</summary>
    public interface IGradientInterior : IInteriorDefinition
    {
        float Angle { get; set; }
        System.Collections.Generic.List<GradientColor> Colors { get; }
    }

    /// <summary>A gradient spreading from a centre point.</summary>
    public interface IGeometryGradientInterior : IGradientInterior
    {
        PointF CenterPosition { get; set; }
        PointF Scale { get; set; }
    }
}
