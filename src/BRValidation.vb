Namespace BRValidation
''' <summary>
''' Business-rule validation for the data classes; they create it, and none of its members is called yet.
''' </summary>
Public Class ClsBRValidation
End Class
End Namespace
