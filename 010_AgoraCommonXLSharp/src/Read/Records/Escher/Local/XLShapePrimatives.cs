namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    /// <summary>
    /// The preset geometry of a drawing shape, held in the instance of its Sp record.
    /// </summary>
    public enum XLShapePrimatives
    {
        NotPrimitive = 0,
        Rectangle = 1,
        RoundRectangle = 2,
        Ellipse = 3,
        Diamond = 4,
        IsocelesTriangle = 5,
        RightTriangle = 6,
        Parallelogram = 7,
        Trapezoid = 8,
        Hexagon = 9,
        Octagon = 10,
        Plus = 11,
        Star = 12,
        Arrow = 13,
        ThickArrow = 14,
        HomePlate = 15,
        Cube = 16,
        Balloon = 17,
        Seal = 18,
        Arc = 19,
        Line = 20,
        Plaque = 21,
        Can = 22,
        Donut = 23,
        StraightConnector = 32,
        PictureFrame = 75,
        HostControl = 201,
        TextBox = 202
    }
}
