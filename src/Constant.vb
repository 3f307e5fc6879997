''' <summary>
''' Holds shared constants: the download web API address and NA display text.
''' </summary>
Public Class Constant
    Public Const WEBAPI_DOWNLOAD = "http://www.downloads.example:60060/api/download"
    Public Const NA = "－"

End Class
