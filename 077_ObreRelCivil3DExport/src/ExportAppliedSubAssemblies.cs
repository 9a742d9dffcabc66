/*
 * Holds the applied subassemblies captured for one element, together with the object ids they came
 * from, and serializes them through WriteBinString and WriteElementData. Write and Read must stay
 * in step: type string, element data, zero-object flag, then, only when that flag is false, the id
 * count with its ids and the subassembly count with its items. GetCalculatedLinks and AsString
 * work on whatever state Read or the caller has put into the list and ids.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

using ObreRel.Data.Vesper;

namespace ObreRel.Civil3D.Export
{
	/// <summary>
	/// Summary description for C3DAppliedSubassemblies.
	/// </summary>
	[Serializable]
	public class ExportAppliedSubAssemblies : ExportElement
	{
        /// <summary>
        /// Exposed directly by AppliedSubAssemblies; Read appends to it without clearing, so
        /// reading into a used instance adds to what is already there.
        /// </summary>
        private List<ExportAppliedSubAssembly> appliedSubAssemblies = new List<ExportAppliedSubAssembly>();

        public override ExportElementType ElementType
        {
            get { return ExportElementType.C3DAppliedSubAssemblies; }
        }

        /// <summary>
        /// When true, the serialized form ends right after this flag, so neither ids nor
        /// subassemblies are written or read.
        /// </summary>
        public bool IsZeroObject { get; set; }
        /// <summary>
        /// Null and an empty array both serialize as a count of 0, and Read assigns the property
        /// only for a positive count, so an empty array is not restored as such.
        /// </summary>
        public int[] ObjectIds { get; set; }

        public List<ExportAppliedSubAssembly> AppliedSubAssemblies
        {
            get { return appliedSubAssemblies; }
        }

        /// <summary>
        /// Concatenates each subassembly's matches in list order; with no subassemblies the result
        /// is an empty list, not null.
        /// </summary>
        public IList<ExportCalculatedLink> GetCalculatedLinks(string code, bool fromShapes)
        {
            List<ExportCalculatedLink> results = new List<ExportCalculatedLink>();

            for (int i = 0; i < appliedSubAssemblies.Count; i++)
            {
                IList<ExportCalculatedLink> localResults = appliedSubAssemblies[i].GetCalculatedLinks(code, fromShapes);
                if (localResults.Count > 0)
                {
                    results.AddRange(localResults);
                }
            }

            return results;
        }
        
        #region Overridden Methods

        public override void Write(BinaryWriter bw)
        {
            WriteBinString(bw, ElementType.ToString());

            WriteElementData(bw);

            bw.Write(IsZeroObject);

            // zero object checked for
            if (IsZeroObject) return;
            
            if (ObjectIds == null)
            {
                int count = 0;
                bw.Write(count);
            }
            else
            {
                bw.Write(ObjectIds.Length);
                for (int i = 0; i < ObjectIds.Length; i++)
                    bw.Write(ObjectIds[i]);
            }

            bw.Write(appliedSubAssemblies.Count);
            for (int i = 0; i < appliedSubAssemblies.Count; i++)
                appliedSubAssemblies[i].Write(bw);
        }

        public override void Read(BinaryReader br)
        {
            // The type name that Write emits first is read here and discarded.
            ReadBinString(br);
            
            ReadElementData(br);

            IsZeroObject = br.ReadBoolean();

            // zero object checked for
            if (IsZeroObject) return;
            
            int count = br.ReadInt32();
            if (count > 0)
            {
                ObjectIds = new int[count];
                for (int i = 0; i < count; i++)
                    ObjectIds[i] = br.ReadInt32();
            }

            int itemCount = br.ReadInt32();
            for (int i = 0; i < itemCount; i++)
            {
                ExportAppliedSubAssembly sa = new ExportAppliedSubAssembly();
                sa.Read(br);
                appliedSubAssemblies.Add(sa);
            }
        }

        public override string AsString()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append(base.AsString());

            if (IsZeroObject)
            {
                sb.Append("(!) ZERO OBJECT : CAPTURED BY EXCEPTION (C3D Uninitialized Variable)\n");
            }
            else
            {
                sb.AppendFormat("Applied Subassemblies Count            : {0}\n", appliedSubAssemblies.Count);

                // Null here is reported as ids not extracted; after Read this also covers a stored
                // count of 0.
                if (ObjectIds == null)
                {
                    sb.Append("Applied Subassemblies ObjectID's Count : (Available through API, not extracted!)\n");
                }
                else
                {
                    sb.AppendFormat("Applied Subassemblies ObjectID's Count : {0}\n", ObjectIds.Length);

                    sb.AppendFormat("\n--- Object ID's ---\n");
                    for (int i = 0; i < ObjectIds.Length; i++)
                    {
                        sb.AppendFormat("[{0}] : {1}\n", i, ObjectIds[i]);
                    }
                }
            }

            return sb.ToString();
        }
        
        #endregion

    }
}
