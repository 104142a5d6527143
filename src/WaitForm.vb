''' <summary>
''' Declares a public class with no fields, properties or methods of its own.
''' </summary>
Public Class WaitForm

End Class
