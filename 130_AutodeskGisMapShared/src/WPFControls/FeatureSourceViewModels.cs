using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using Autodesk.Gis.Map.Platform.Internal;
using Autodesk.Gis.Map.Platform.Utils;
using OSGeo.MapGuide;

namespace Autodesk.Gis.Map.Shared.WPFControls
{
    /// <summary>
    /// Which feature sources the feature-source picker lists: those whose schemas hold feature
    /// classes, or (Shp) every source of the filtered providers, a data store new classes go into.
    /// </summary>
    public enum DesiredFSInfo
    {
        FeatureClass,
        Shp
    }

    /// <summary>A feature schema chosen in the picker.</summary>
    public class FeatureSchema
    {
        public string Name { get; set; }
    }

    /// <summary>A feature source of the map's library: its name, provider, resource id and schemas.</summary>
    public class FeatureSource
    {
        public string Name { get; set; }
        public string Provider { get; set; }
        public string ResourceId { get; set; }
        public List<FeatureSchema> Schemas { get; set; }
    }

    /// <summary>The feature sources the picker was loaded with.</summary>
    public class FeatureSourceModel
    {
        public List<FeatureSource> FeatureSources { get; } = new List<FeatureSource>();
    }

    /// <summary>A tree node that can be selected through its binding.</summary>
    public abstract class SelectableViewModel : INotifyPropertyChanged
    {
        private bool _isSelected;

        public event PropertyChangedEventHandler PropertyChanged;

        public string Name { get; set; }

        public bool IsSelected
        {
            get { return _isSelected; }
            set
            {
                _isSelected = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("IsSelected"));
            }
        }
    }

    public class FeatureSchemaViewModel : SelectableViewModel
    {
    }

    public class FeatureSourceViewModel : SelectableViewModel
    {
        public string Provider { get; set; }
        public string ResourceId { get; set; }
        public ObservableCollection<FeatureSchemaViewModel> ContainedViewModels { get; } = new ObservableCollection<FeatureSchemaViewModel>();
    }

    /// <summary>
    /// The picker's tree: the library's feature sources of the filtered providers (all providers
    /// when no filter is set), each with its schemas.
    /// </summary>
    public class FeatureSourceModelViewModel
    {
        public DesiredFSInfo DesiredFeatureSourceInfo { get; set; }
        public List<string> FilterProviders { get; set; } = new List<string>();
        public FeatureSourceModel FeatureSourceModel { get; private set; } = new FeatureSourceModel();
        public ObservableCollection<FeatureSourceViewModel> FeatureSourceViewModels { get; } = new ObservableCollection<FeatureSourceViewModel>();

        public void Load()
        {
            FeatureSourceModel = new FeatureSourceModel();
            FeatureSourceViewModels.Clear();
            foreach (string resId in Util.ResourceService.GetAllResources(MgResourceType.FeatureSource).Keys)
                Load(resId);
        }

        /// <summary>Adds one feature source; null when its provider is filtered out or it offers no schema.</summary>
        public FeatureSourceViewModel Load(string resId)
        {
            string provider = Util.FeatureService.GetProviderName(Util.ResourceService, resId);
            if (FilterProviders != null && FilterProviders.Count > 0 && !FilterProviders.Any(p => provider.Contains(p)))
                return null;
            var id = new MgResourceIdentifier(resId);
            var vm = new FeatureSourceViewModel { Name = id.Name, Provider = provider, ResourceId = resId };
            foreach (string schema in Util.FeatureService.GetSchemas(id))
                if (DesiredFeatureSourceInfo == DesiredFSInfo.Shp || Util.FeatureService.GetClasses(id, schema).Count > 0)
                    vm.ContainedViewModels.Add(new FeatureSchemaViewModel { Name = schema });
            if (vm.ContainedViewModels.Count == 0)
                return null;
            FeatureSourceModel.FeatureSources.Add(new FeatureSource
            {
                Name = vm.Name, Provider = provider, ResourceId = resId,
                Schemas = vm.ContainedViewModels.Select(s => new FeatureSchema { Name = s.Name }).ToList()
            });
            FeatureSourceViewModels.Add(vm);
            return vm;
        }

        public FeatureSourceViewModel GetFeatureSourceViewModel(string resId)
        {
            return FeatureSourceViewModels.FirstOrDefault(vm => vm.ResourceId == resId);
        }
    }
}
