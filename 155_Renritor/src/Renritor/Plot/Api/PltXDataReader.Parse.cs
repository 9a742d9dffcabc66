using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;

namespace Renritor.Plot.Api
{
    public partial class PltXDataReader
    {
        /// <summary>
        /// Reads the name and value pairs PltXDataWriter wrote: the object's extended data under the
        /// plot's application name. An object without them is no plot object.
        /// </summary>
        private void ParseXData(DBObject dbObject)
        {
            m_parameterNameToValueMap = new Dictionary<string, string>();
            ResultBuffer buffer = dbObject.GetXDataForApplication(PltXDataWriter.XDataApplicationName);
            m_isTbPlot = null != buffer;
            if (null == buffer)
            {
                return;
            }
            // The application name leads; the name and value pairs follow it.
            TypedValue[] values = buffer.AsArray();
            for (int i = 1; i + 1 < values.Length; i += 2)
            {
                m_parameterNameToValueMap[Convert.ToString(values[i].Value)] = Convert.ToString(values[i + 1].Value);
            }
        }

        /// <summary>Adds the plot's application name to the drawing's registered applications.</summary>
        internal static void RegisterApplication(Database database)
        {
            using (Transaction transaction = database.TransactionManager.StartTransaction())
            {
                RegAppTable table = (RegAppTable)transaction.GetObject(database.RegAppTableId, OpenMode.ForRead);
                if (!table.Has(PltXDataWriter.XDataApplicationName))
                {
                    table.UpgradeOpen();
                    RegAppTableRecord record = new RegAppTableRecord();
                    record.Name = PltXDataWriter.XDataApplicationName;
                    table.Add(record);
                    transaction.AddNewlyCreatedDBObject(record, true);
                }
                transaction.Commit();
            }
        }
    }
}
