using System;
using Renritor.CoordinateSystem.API;
using Renritor.Data;
using Renritor.Graphic;

namespace Renritor.Map
{
    /// <summary>
    /// Moves coordinates between a data connection and the map it is shown in (towards the map, or back
    /// to the database). A data connection keeps no coordinate system of its own here: its data are in
    /// the map's system, so there is no transformation (<see cref="Transformation"/> null) and every
    /// value stays as it is. <see cref="Context"/> names what is converted, for the message of a failure.
    /// </summary>
    public sealed class CsTransformation : IDisposable
    {
        public CsTransformation(MapInterface mapInterface, TBConnection connection, bool toDatabase, bool showMessage)
        {
            MapInterface = mapInterface;
            Connection = connection;
            ToDatabase = toDatabase;
            ShowMessage = showMessage;
        }

        public MapInterface MapInterface { get; private set; }
        public TBConnection Connection { get; private set; }
        public bool ToDatabase { get; private set; }
        public bool ShowMessage { get; private set; }

        /// <summary>What is being converted, for the message of a failure.</summary>
        public string Context { get; set; }

        /// <summary>The systems and transformation between them; null where data and map share their system.</summary>
        public CsConversion Transformation { get; private set; }

        /// <summary>Whether values can be converted.</summary>
        public bool Valid
        {
            get { return Connection != null; }
        }

        public bool Handle(ref double x, ref double y)
        {
            return Valid;
        }

        public bool Handle(ref double minX, ref double minY, ref double maxX, ref double maxY)
        {
            return Valid;
        }

        public bool Handle(ref BoundingCube bounds, bool showMessage)
        {
            return Valid;
        }

        public bool Handle(ref Geometry geometry, bool showMessage)
        {
            return Valid;
        }

        public void Dispose()
        {
        }
    }

    /// <summary>A conversion from one coordinate system into another.</summary>
    public sealed class CsConversion
    {
        public CsConversion(ICoordinateSystem from, ICoordinateSystem to, ITransformation transformation)
        {
            From = from;
            To = to;
            Transformation = transformation;
        }

        public ICoordinateSystem From { get; private set; }
        public ICoordinateSystem To { get; private set; }
        public ITransformation Transformation { get; private set; }
    }
}
