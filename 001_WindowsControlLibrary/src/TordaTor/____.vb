Namespace TordaTor



End Namespace
