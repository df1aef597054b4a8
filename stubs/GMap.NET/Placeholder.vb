' Placeholder: replaced by the GMap.NET stand-in.
Namespace GMap.NET
    Friend Class Placeholder
    End Class
End Namespace
