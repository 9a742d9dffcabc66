// Stand-in for the CAD program's members the plot API's utilities and DWG block import call: symbol
// name validation, the paper space block and the Defpoints layer, typed symbol table enumerators,
// layout blocks, an entity's layer id, graphics flushing and inserting a drawing as a block.
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public static partial class SymbolUtilityServices
    {
        public const string BlockPaperSpaceName = "*Paper_Space";
        public const string LayerDefpointsName = "Defpoints";

        private const string InvalidSymbolCharacters = "<>/\\\":;?*|,=`";

        /// <summary>
        /// A symbol name is valid when it is not empty, at most 255 characters long, and holds none of
        /// &lt;&gt;/\":;?*|,=` (nor a leading or trailing space); InvalidInput otherwise.
        /// </summary>
        public static void ValidateSymbolName(string name, bool allowVerticalBar)
        {
            bool valid = !string.IsNullOrEmpty(name) && name.Length <= 255 && name.Trim() == name;
            if (valid)
                foreach (char c in name)
                    if (InvalidSymbolCharacters.IndexOf(c) >= 0 && !(allowVerticalBar && c == '|') || char.IsControl(c))
                        valid = false;
            if (!valid)
                throw new Exception(ErrorStatus.InvalidInput);
        }

        /// <summary>The paper space block, made when first asked for.</summary>
        public static ObjectId GetBlockPaperSpaceId(Database database)
        {
            BlockTable blocks = (BlockTable)database.Lookup(Database.BlockTableHandle);
            if (!blocks.Has(BlockPaperSpaceName))
                return blocks.Add(new BlockTableRecord { Name = BlockPaperSpaceName });
            return blocks[BlockPaperSpaceName];
        }

        /// <summary>The Defpoints layer, made when first asked for.</summary>
        public static ObjectId GetLayerDefpointsId(Database database)
        {
            LayerTable layers = (LayerTable)database.Lookup(Database.LayerTableHandle);
            if (!layers.Has(LayerDefpointsName))
                return layers.Add(new LayerTableRecord { Name = LayerDefpointsName });
            return layers[LayerDefpointsName];
        }
    }

    /// <summary>Goes through the records of a symbol table by id.</summary>
    public sealed class SymbolTableEnumerator : IEnumerator<ObjectId>
    {
        private readonly IEnumerator inner;

        internal SymbolTableEnumerator(IEnumerator inner)
        {
            this.inner = inner;
        }

        public ObjectId Current { get { return (ObjectId)inner.Current; } }

        object IEnumerator.Current { get { return Current; } }

        public bool MoveNext() { return inner.MoveNext(); }

        public void Reset() { inner.Reset(); }

        public void Dispose() { }
    }

    public sealed partial class BlockTable
    {
        public new SymbolTableEnumerator GetEnumerator() { return new SymbolTableEnumerator(base.GetEnumerator()); }
    }

    public sealed partial class LayerTable
    {
        public new SymbolTableEnumerator GetEnumerator() { return new SymbolTableEnumerator(base.GetEnumerator()); }
    }

    public sealed partial class BlockTableRecord
    {
        /// <summary>Model space and paper space blocks (names starting *Model_Space or *Paper_Space) are layout blocks.</summary>
        public bool IsLayout
        {
            get
            {
                return null != Name && (Name.StartsWith(ModelSpace, StringComparison.OrdinalIgnoreCase) ||
                    Name.StartsWith(SymbolUtilityServices.BlockPaperSpaceName, StringComparison.OrdinalIgnoreCase));
            }
        }
    }

    public sealed partial class Layout
    {
        /// <summary>The block the layout's entities are kept in; paper space where none was given.</summary>
        public ObjectId BlockTableRecordId
        {
            get { return blockTableRecordId.IsNull ? SymbolUtilityServices.GetBlockPaperSpaceId(Database) : blockTableRecordId; }
            set { blockTableRecordId = value; }
        }

        private ObjectId blockTableRecordId;
    }

    public abstract partial class Entity
    {
        /// <summary>The id of the layer the entity is on; setting it puts the entity on that layer.</summary>
        public ObjectId LayerId
        {
            get
            {
                Database database = Database ?? HostApplicationServices.WorkingDatabase;
                return ((LayerTable)database.Lookup(Database.LayerTableHandle))[Layer];
            }
            set
            {
                Layer = ((SymbolTableRecord)value.Database.Lookup(value.Value)).Name;
            }
        }
    }

    public sealed partial class Database
    {
        /// <summary>The layer "0".</summary>
        public ObjectId LayerZero
        {
            get { return ((LayerTable)Lookup(LayerTableHandle))["0"]; }
        }

        /// <summary>
        /// Makes a block definition of the name holding copies of the model space entities of the
        /// other drawing (drawn in its units); DuplicateRecordName where the name is taken.
        /// </summary>
        public ObjectId Insert(string blockName, Database dataBase, bool preserveSourceDatabase)
        {
            BlockTable blocks = (BlockTable)Lookup(BlockTableHandle);
            if (blocks.Has(blockName))
                throw new Exception(ErrorStatus.DuplicateRecordName);
            ObjectId blockId = blocks.Add(new BlockTableRecord { Name = blockName, Units = dataBase.Insunits });
            BlockTableRecord space = (BlockTableRecord)dataBase.Lookup(SymbolUtilityServices.GetBlockModelSpaceId(dataBase).Value);
            ObjectIdCollection ids = new ObjectIdCollection();
            foreach (ObjectId id in space)
                ids.Add(id);
            using (WatchAppendedLayers())
                dataBase.WblockCloneObjects(ids, blockId, new IdMapping(), DuplicateRecordCloning.Ignore, false);
            return blockId;
        }
    }

    public partial class TransactionManager
    {
        private bool graphicsFlush;

        /// <summary>Whether changes are shown as they are made; the console host shows nothing.</summary>
        public void EnableGraphicsFlush(bool doEnable) { graphicsFlush = doEnable; }

        public void FlushGraphics() { }
    }
}
