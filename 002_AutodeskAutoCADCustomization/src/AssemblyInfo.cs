// The editor plug-in (003) uses the model's internal types.
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("AcCustomize")]
