Namespace JT808Server
   
End Namespace
