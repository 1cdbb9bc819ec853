Imports System.Runtime.InteropServices

''' <summary>
''' An ID-card reader: open the device, read a card into an IDCardInfo, close it. Failures
''' return False and are described by LastError.
''' </summary>
<ComVisible(True)> _
Public Interface IIDCardService
    ReadOnly Property LastError() As YWMessage
    Function OpenDevice() As Boolean
    Function CloseDevice() As Boolean
    Function ReadIDCardInfo(ByRef info As IDCardInfo) As Boolean
    Function ReadIDCardInfoExt(ByRef info As IDCardInfo) As Boolean
End Interface

''' <summary>
''' The fields of a resident ID card as the readers hand them on.
''' </summary>
<ComVisible(True)> _
Public Class IDCardInfo
    Public Name As String
    Public Gender As String
    Public Folk As String
    Public BirthDay As String
    Public Code As String
    Public Address As String
    Public Agency As String
    Public ExpireStart As String
    Public ExpireEnd As String
    Public PhotoPath As String
    Public PhotoB64 As String
    Public PhotoOfByte() As Byte
    Public PhotoOfImage As Image
    ''' <summary>Reader-specific record (e.g. SFZXX) kept beside the card fields.</summary>
    Public Data As Object

    Public Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' Empties every field before the next read; the photo bytes become an empty array, so the
    ''' readers fill them in again.
    ''' </summary>
    Public Sub Clear()
        Name = String.Empty
        Gender = String.Empty
        Folk = String.Empty
        BirthDay = String.Empty
        Code = String.Empty
        Address = String.Empty
        Agency = String.Empty
        ExpireStart = String.Empty
        ExpireEnd = String.Empty
        PhotoPath = String.Empty
        PhotoB64 = String.Empty
        PhotoOfByte = New Byte() {}
        If PhotoOfImage IsNot Nothing Then PhotoOfImage.Dispose()
        PhotoOfImage = Nothing
        Data = Nothing
    End Sub
End Class

''' <summary>
''' A card as decoded from the reader's text block; sex and nation are held as GB codes.
''' </summary>
Public Class IdentityCardInfo
    Public Name As String
    Public SexCode As String
    Public NationCode As String
    Public Birthday As Date
    Public Address As String
    Public CardId As String
    Public Organ As String
    Public StartDate As Date
    Public EndDate As Date

    Private Shared ReadOnly Nations() As String = {"汉", "蒙古", "回", "藏", "维吾尔", "苗", "彝", "壮", "布依", "朝鲜", _
        "满", "侗", "瑶", "白", "土家", "哈尼", "哈萨克", "傣", "黎", "傈僳", "佤", "畲", "高山", "拉祜", "水", "东乡", _
        "纳西", "景颇", "柯尔克孜", "土", "达斡尔", "仫佬", "羌", "布朗", "撒拉", "毛南", "仡佬", "锡伯", "阿昌", "普米", _
        "塔吉克", "怒", "乌孜别克", "俄罗斯", "鄂温克", "德昂", "保安", "裕固", "京", "塔塔尔", "独龙", "鄂伦春", "赫哲", _
        "门巴", "珞巴", "基诺"}

    ''' <summary>Nation name for the GB 3304 code (01 汉 … 56 基诺, 97 其他, 98 外国血统); unknown codes stay as they are.</summary>
    Public ReadOnly Property NationName() As String
        Get
            Dim iCode As Integer
            If Not Integer.TryParse(NationCode, iCode) Then Return NationCode
            If iCode >= 1 AndAlso iCode <= Nations.Length Then Return Nations(iCode - 1)
            If iCode = 97 Then Return "其他"
            If iCode = 98 Then Return "外国血统"
            Return NationCode
        End Get
    End Property

    ''' <summary>Sex name for the GB 2261 code (1 男, 2 女, 0 未知, 9 未说明).</summary>
    Public ReadOnly Property SexName() As String
        Get
            Select Case Trim(SexCode)
                Case "1" : Return "男"
                Case "2" : Return "女"
                Case "0" : Return "未知"
                Case "9" : Return "未说明"
                Case Else : Return SexCode
            End Select
        End Get
    End Property
End Class
