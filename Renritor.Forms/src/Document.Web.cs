using System;
using System.Collections.Generic;
using Renritor.Data;
using Renritor.Forms.FlyIns;
using Renritor.Settings;

namespace Renritor.Forms
{
    /// <summary>What an open document holds for the web client: its application, tool bars, fly-ins, settings and record dialogs.</summary>
    public partial class Document
    {
        private readonly Dictionary<Type, DocumentFlyIn> flyIns = new Dictionary<Type, DocumentFlyIn>();
        private readonly ToolBars toolBars = new ToolBars();
        private readonly ApplicationSettings settings = new ApplicationSettings();
        private readonly Dialogs dialogs = new Dialogs();

        /// <summary>The application the document is open in.</summary>
        public Application Application { get; internal set; }

        public ToolBars ToolBars
        {
            get { return toolBars; }
        }

        public ApplicationSettings Settings
        {
            get { return settings; }
        }

        /// <summary>The record dialogs of the document's feature classes.</summary>
        public Dialogs Dialogs
        {
            get { return dialogs; }
        }

        /// <summary>The document's fly-in of the type, made (and initialized) when first asked for.</summary>
        public DocumentFlyIn FlyIn(Type type)
        {
            DocumentFlyIn flyIn;
            if (!flyIns.TryGetValue(type, out flyIn))
            {
                flyIn = (DocumentFlyIn)Activator.CreateInstance(type);
                flyIns[type] = flyIn;
                flyIn.Initialize(this);
            }
            return flyIn;
        }

        private void UnloadFlyIns()
        {
            foreach (DocumentFlyIn flyIn in flyIns.Values)
            {
                flyIn.OnUnload(this, EventArgs.Empty);
                flyIn.Dispose();
            }
            flyIns.Clear();
        }

        /// <summary>Shows the record dialog of the feature class with the features; nothing where the class has none.</summary>
        public void OpenDialog(string featureClassName, long[] fids, bool modal)
        {
            RecordDialog dialog = dialogs[featureClassName];
            if (dialog != null)
                dialog.Create(this, fids).Show();
        }

        /// <summary>Shows the record dialog of the feature's class with the feature.</summary>
        public void OpenDialog(Feature feature)
        {
            OpenDialog(feature.FeatureClass.Name, new long[] { feature.FID }, true);
        }
    }

    /// <summary>A record dialog: the form it makes for features of its feature class.</summary>
    public class RecordDialog
    {
        private readonly Func<Document, long[], DocumentForm> create;

        public RecordDialog(string featureClassName, Func<Document, long[], DocumentForm> create)
        {
            FeatureClassName = featureClassName;
            this.create = create;
        }

        public string FeatureClassName { get; private set; }

        public DocumentForm Create(Document document, long[] fids)
        {
            return create(document, fids);
        }
    }

    /// <summary>The record dialogs of a document by feature class (name, any case); a class without one gives null.</summary>
    public class Dialogs
    {
        private readonly Dictionary<string, RecordDialog> dialogs = new Dictionary<string, RecordDialog>(StringComparer.OrdinalIgnoreCase);

        public void Add(RecordDialog dialog)
        {
            dialogs[dialog.FeatureClassName] = dialog;
        }

        [System.Runtime.CompilerServices.IndexerName("Dialog")]
        public RecordDialog this[string featureClassName]
        {
            get
            {
                RecordDialog dialog;
                return featureClassName != null && dialogs.TryGetValue(featureClassName, out dialog) ? dialog : null;
            }
        }

        [System.Runtime.CompilerServices.IndexerName("Dialog")]
        public RecordDialog this[FeatureClass featureClass]
        {
            get { return featureClass == null ? null : this[featureClass.Name]; }
        }

        public RecordDialog Item(FeatureClass featureClass)
        {
            return this[featureClass];
        }
    }
}
