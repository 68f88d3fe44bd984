Namespace Mapx


End Namespace
