// Namespaces the site's files import that no library provides (kept so those imports stand as written).
namespace Renritor.Genuine.Server
{
}

namespace Renritor.Genuine.Framework
{
}
