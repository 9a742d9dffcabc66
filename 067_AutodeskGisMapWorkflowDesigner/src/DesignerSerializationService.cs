/*
 * Bridges the designer's serialization requests to the ComponentSerializationService that the
 * service provider supplies, looking that service up again on every call. Serialize writes only
 * the Windows Forms controls from the given collection into a new SerializationStore and returns
 * that store as opaque data. Deserialize hands such a store back to the same service and returns
 * the components it recreates.
 */
using System;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Collections;

namespace Autodesk.Gis.Map.Workflow.Designer
{
    internal class DesignerSerializationService : IDesignerSerializationService
    {
        /// <summary>
        /// Source of the ComponentSerializationService for both methods, kept for the lifetime of
        /// the instance.
        /// </summary>
        private IServiceProvider serviceProvider;

        public DesignerSerializationService(IServiceProvider serviceProvider)
        {
            this.serviceProvider = serviceProvider;
        }

        #region IDesignerSerializationService Members
        /// <summary>
        /// Implement Deserialize using the ComponentSerializationService
        /// </summary>
        public System.Collections.ICollection Deserialize(object serializationData)
        {
            SerializationStore store = serializationData as SerializationStore;

            if (store != null)
            {
                ComponentSerializationService componentSerializationService =
                    serviceProvider.GetService(typeof(ComponentSerializationService)) as ComponentSerializationService;

                ICollection results = componentSerializationService.Deserialize(store);

                return results;
            }
            // Data that is not a SerializationStore, including null, yields an empty collection
            // instead of an error.
            return new object[] { };
        }

        /// <summary>
        /// Implement Serialization with the ComponentSerializationService
        /// </summary>
        public object Serialize(System.Collections.ICollection objects)
        {
            ComponentSerializationService componentSerializationService =
                serviceProvider.GetService(typeof(ComponentSerializationService)) as ComponentSerializationService;
            SerializationStore store = null;
            using (SerializationStore serializationStore = componentSerializationService.CreateStore())
            {
                foreach (object o in objects)
                {
                    // Objects that are not Windows Forms controls are skipped, so a collection
                    // containing none of them produces an empty store.
                    if (o is System.Windows.Forms.Control)
                    {
                        componentSerializationService.Serialize(serializationStore, o);
                    }
                }
                store = serializationStore;
            }

            return store;
        }

        #endregion
    }
}
