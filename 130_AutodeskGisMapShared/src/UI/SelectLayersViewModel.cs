/*
 * Builds the list of layer names offered for selection from the active drawing. The constructor
 * opens the layer table of the active document's database for read inside a transaction, drops
 * frozen and locked layers, and wraps the remaining names in a SelectionList. The class implements
 * INotifyPropertyChanged, but Layers is a plain auto-property that raises no change notification.
 */
using System.Linq;
using System.ComponentModel;

using Autodesk.AutoCAD.DatabaseServices;
using Acap = Autodesk.AutoCAD.ApplicationServices;

namespace Autodesk.Gis.Map.Shared.UI
{
    public class SelectLayersViewModel : INotifyPropertyChanged
    {
        #region Properties

        public SelectionList<string> Layers { get; set; }

        #endregion

        #region Constructor

        /// <summary>
        /// Requires an active document. The layers are read once, so layers added or changed later
        /// do not appear.
        /// </summary>
        public SelectLayersViewModel()
        {
            // Get the current document and edit
            Acap.Document acDoc = Acap.Application.DocumentManager.MdiActiveDocument;

            LayerTable letb;

            using (Transaction trans = acDoc.TransactionManager.StartTransaction())
            {
                // Returns the layer table for the current database
                letb = trans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
                                                                    as LayerTable;

                // These queries are deferred: each record is opened through trans only when the
                // names are enumerated, so SelectionList has to consume layerNames before the
                // using block disposes the transaction.
                var layerIds = from ObjectId ltrId in letb
                               // Get corresponding LayerTableRecord
                               let ltr = trans.GetObject(ltrId, OpenMode.ForRead) as LayerTableRecord
                               select new { ltrId, ltr };

                // ignore locked or frozon layers
                layerIds = from c in layerIds
                           where !c.ltr.IsFrozen && !c.ltr.IsLocked
                           select c;

                // get the layer names
                var layerNames = from c in layerIds
                                 select c.ltr.Name;

                Layers = new SelectionList<string>(layerNames);
            }
        }

        #endregion

        #region INotifyPropertyChanged Implementation

        private void OnPropertyChanged(string propertyName)
        {
            // Did I declare the event?
            if (PropertyChanged != null)
                // If so, raise it.
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        public event PropertyChangedEventHandler PropertyChanged;

        #endregion
    }
}
