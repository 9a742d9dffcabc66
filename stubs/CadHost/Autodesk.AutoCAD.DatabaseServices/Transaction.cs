// Stand-in for the CAD program's transactions (Autodesk.AutoCAD.DatabaseServices.Transaction and
// TransactionManager): nested transactions whose abort undoes the objects they added and changed.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class TransactionManager : IDisposable
    {
        private readonly Database database;
        private readonly List<Transaction> open = new List<Transaction>();

        internal TransactionManager(Database database) { this.database = database; }

        public Transaction TopTransaction { get { return open.Count == 0 ? null : open[open.Count - 1]; } }

        public Transaction StartTransaction()
        {
            Transaction transaction = new Transaction(database, TopTransaction);
            open.Add(transaction);
            return transaction;
        }

        /// <summary>A transaction of its own, outside the nested stack: objects it opens are kept
        /// as they were so Abort can restore them.</summary>
        public OpenCloseTransaction StartOpenCloseTransaction() { return new OpenCloseTransaction(database); }

        /// <summary>The drawing's transaction manager stays usable after a plug-in disposes it.</summary>
        public void Dispose() { }

        /// <summary>
        /// The add flag is ignored. New objects reach the top transaction through Added when the
        /// database stores them, not through this call as in the CAD program.
        /// </summary>
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) { }

        /// <summary>
        /// With no transaction open this throws NullReferenceException, where the CAD program
        /// reports NoActiveTransactions.
        /// </summary>
        public DBObject GetObject(ObjectId id, OpenMode mode) { return TopTransaction.GetObject(id, mode); }

        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) { return TopTransaction.GetObject(id, mode, openErased); }

        internal void Added(long handle)
        {
            if (TopTransaction != null)
                TopTransaction.added.Add(handle);
        }

        internal void Ended(Transaction transaction) { open.Remove(transaction); }
    }

    public class Transaction : IDisposable
    {
        private readonly Database database;
        private readonly Transaction outer;
        // Copies of the objects as they were before this transaction first opened them for write.
        private readonly Dictionary<long, DBObject> before = new Dictionary<long, DBObject>();
        internal readonly List<long> added = new List<long>();
        private bool ended;

        internal Transaction(Database database, Transaction outer)
        {
            this.database = database;
            this.outer = outer;
        }

        public DBObject GetObject(ObjectId id, OpenMode mode) { return GetObject(id, mode, false); }

        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            return GetObject(id, mode, openErased);
        }

        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased)
        {
            if (id.IsNull)
                throw new Exception(ErrorStatus.NullObjectId);
            DBObject obj = id.Database.Lookup(id.Value);
            if (obj == null)
                throw new Exception(ErrorStatus.NullObjectId);
            if (obj.IsErased && !openErased)
                throw new Exception(ErrorStatus.WasErased);
            if (mode == OpenMode.ForWrite && id.Database == database && !before.ContainsKey(id.Value) && !added.Contains(id.Value))
                before[id.Value] = database.Copy(obj);
            return obj;
        }

        /// <summary>The stand-in's database records new objects when they are added to it.</summary>
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) { }

        public void Commit()
        {
            if (outer != null)
            {
                foreach (KeyValuePair<long, DBObject> pair in before)
                    if (!outer.before.ContainsKey(pair.Key) && !outer.added.Contains(pair.Key))
                        outer.before[pair.Key] = pair.Value;
                outer.added.AddRange(added);
            }
            End();
        }

        public void Abort()
        {
            foreach (KeyValuePair<long, DBObject> pair in before)
                database.Replace(pair.Key, pair.Value);
            foreach (long handle in added)
                database.Remove(handle);
            End();
        }

        private void End()
        {
            ended = true;
            database.TransactionManager.Ended(this);
        }

        public void Dispose()
        {
            if (!ended)
                Abort();
        }
    }

    public sealed class OpenCloseTransaction : Transaction
    {
        internal OpenCloseTransaction(Database database) : base(database, null) { }
    }
}
