''' <summary>
''' Modal prompt for the file name of a secondary-camera photo (naming mode 4): the InputFileName
''' dialog in its own default instance, so each camera keeps its last name.
''' </summary>
Public Class InputFileNameSec
    Inherits InputFileName
End Class
