' Holds the record for one scanned image: the item it belongs to (CLID), its image id, its
' sequence number XH and its file path, plus flags for pending deletion and upload.
Namespace SouthCameraScan
Public Class ImageInfo
    ''' <summary>
    ''' 登记编号
    ''' </summary>
    Public Overloads Property DJBH As String

    Public Property CLID As String
    Public Property IMGID As String
    Public Property XH As Integer
    Public Property FilePath As String
    Public Property DeleteFlag As Boolean = False
    Public Property NeedUpLoad As Boolean = False

End Class
End Namespace
