Namespace TerminalWorkSheet


End Namespace
