Namespace RTP


End Namespace
