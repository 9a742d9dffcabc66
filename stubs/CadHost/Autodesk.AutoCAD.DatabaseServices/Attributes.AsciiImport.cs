// Stand-in for the CAD program's block attributes, text styles and block scale as the map add-on's
// ASCII import (050) uses them (Autodesk.AutoCAD.DatabaseServices: AttributeDefinition,
// AttributeReference, AttributeCollection, TextStyleTable, BlockReference.BlockUnit).
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBText
    {
        public ObjectId TextStyleId { get; set; }
    }

    /// <summary>An attribute's definition in a block: its tag, prompt and default text.</summary>
    [Serializable]
    public class AttributeDefinition : DBText
    {
        public AttributeDefinition() { }

        public AttributeDefinition(Point3d position, string text, string tag, string prompt, ObjectId style)
        {
            Position = position;
            TextString = text;
            Tag = tag;
            Prompt = prompt;
            TextStyleId = style;
        }

        public string Tag { get; set; }
        public string Prompt { get; set; }
    }

    /// <summary>An attribute's value on a block reference.</summary>
    [Serializable]
    public class AttributeReference : DBText
    {
        public string Tag { get; set; }

        /// <summary>Takes the layer, colour and text style of another entity.</summary>
        public void SetPropertiesFrom(Entity entity)
        {
            Color = entity.Color;
            ColorIndex = entity.ColorIndex;
            if (entity.Database != null || Database != null)
                Layer = entity.Layer;
            DBText text = entity as DBText;
            if (text != null)
                TextStyleId = text.TextStyleId;
        }
    }

    /// <summary>The attributes of a block reference, by id.</summary>
    [Serializable]
    public sealed class AttributeCollection : IEnumerable
    {
        private readonly BlockReference owner;
        private readonly List<long> handles = new List<long>();

        internal AttributeCollection(BlockReference owner) { this.owner = owner; }

        public int Count { get { return handles.Count; } }

        /// <summary>Adds the attribute to the reference's drawing and to the reference.</summary>
        public ObjectId AppendAttribute(AttributeReference attribute)
        {
            if (owner.Database == null)
                throw new Runtime.Exception(ErrorStatus.NullObjectId);
            ObjectId id = owner.Database.AddObject(attribute);
            handles.Add(id.Value);
            return id;
        }

        public IEnumerator GetEnumerator()
        {
            foreach (long handle in handles)
                yield return new ObjectId(owner.Database, handle);
        }
    }

    public sealed partial class BlockReference
    {
        private AttributeCollection attributes;

        public AttributeCollection AttributeCollection
        {
            get { return attributes ?? (attributes = new AttributeCollection(this)); }
        }

        /// <summary>The units of the block's definition, for scaling it into the drawing's.</summary>
        public UnitsValue BlockUnit { get; set; } = UnitsValue.Undefined;
    }

    [Serializable]
    public sealed class TextStyleTable : SymbolTable { }

    [Serializable]
    public sealed class TextStyleTableRecord : SymbolTableRecord { }

    public sealed partial class Database
    {
        private long textStyleTable;

        /// <summary>The text style table, made with its Standard style when first asked for.</summary>
        public ObjectId TextStyleTableId
        {
            get
            {
                if (textStyleTable == 0)
                {
                    TextStyleTable table = new TextStyleTable();
                    textStyleTable = AddObject(table).Value;
                    table.Add(new TextStyleTableRecord { Name = "Standard" });
                }
                return new ObjectId(this, textStyleTable);
            }
        }
    }
}
