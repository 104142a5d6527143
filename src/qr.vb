''' <summary>
''' Declares a public class that holds no members, state or behavior here.
''' </summary>
Public Class qr

End Class
