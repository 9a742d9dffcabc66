// ObreRel.Civil3D.Helpers: ExportContainer imports this namespace; no line of the part uses a
// member of it, so it is declared and holds nothing.
namespace ObreRel.Civil3D.Helpers
{
}
