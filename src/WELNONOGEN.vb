Namespace WELNONOGEN
''' <summary>
''' General helpers for the data classes; they create it, and none of its members is called yet.
''' </summary>
Public Class clsWELNONOGEN
End Class
End Namespace
