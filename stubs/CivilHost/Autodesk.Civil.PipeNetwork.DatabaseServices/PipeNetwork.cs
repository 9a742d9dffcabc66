// Stand-in for the civil add-on's pipe networks (Autodesk.Civil.PipeNetwork.DatabaseServices):
// parts of a network, their projections in profile views and interferences between networks.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Entity = Autodesk.Civil.DatabaseServices.Entity;

namespace Autodesk.Civil.PipeNetwork.DatabaseServices
{
    [Serializable]
    public sealed class Network : Autodesk.Civil.DatabaseServices.DBObject { }

    [Serializable]
    public class Part : Entity
    {
        public ObjectId NetworkId { get; set; }
    }

    [Serializable]
    public sealed class ProfileViewPart : Entity
    {
        public ObjectId ModelPartId { get; set; }
    }

    [Serializable]
    public sealed class Interference : Entity
    {
        public ObjectId Network1Id { get; set; }
        public ObjectId Network2Id { get; set; }
    }
}
