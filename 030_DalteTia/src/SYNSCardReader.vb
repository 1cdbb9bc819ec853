' Connects to an ID card reader through termb.dll, reads one card, and maps the result into an
' IDCardInfo, with SYNSCardServiceImpl exposing it as an IIDCardService. The calls must run in
' order: OpenPort finds a port that answers InitComm, ReadCard authenticates the card, reads it
' and parses the text and photo files it leaves on disk, and ClosePort releases the port. All
' reader state lives in Shared fields, so there is one connection per process. A failure leaves
' its reason in TipsInfo, and the service copies it into LastError.
Imports System.IO
Imports System.Drawing

''' <summary>
''' 惠桑卡接口类
''' </summary>
Public Class SYNSCardReader

#Region "声明部分"
    ''' <summary>
    ''' The code treats each termb.dll call as successful only when it returns 1.
    ''' </summary>
    Public Declare Function InitComm Lib "termb.dll" (ByVal Port As Integer) As Integer

    Public Declare Function CloseComm Lib "termb.dll" () As Integer

    Public Declare Function Authenticate Lib "termb.dll" () As Integer

    Public Declare Function Read_Content Lib "termb.dll" (ByVal Active As Integer) As Integer
#End Region

#Region "字段"
    ''' <summary>
    ''' Holds the latest status or error text, shared by all callers and read through TipsInfo.
    ''' </summary>
    Private Shared m_sInfo As String
    Private Shared m_PortId As Integer
#End Region

#Region "属性"
    Public Shared Property TipsInfo() As String
        Get
            Return SYNSCardReader.m_sInfo
        End Get
        Set(ByVal value As String)
            SYNSCardReader.m_sInfo = value
        End Set
    End Property

    Public Shared Property PortId() As Integer
        Get
            Return SYNSCardReader.m_PortId
        End Get
        Set(ByVal value As Integer)
            SYNSCardReader.m_PortId = value
        End Set
    End Property
#End Region

#Region "函数"

    ''' <summary>
    ''' Returns True on the first port where InitComm returns 1, and records that port in PortId.
    ''' </summary>
    Public Shared Function OpenPort() As Boolean
        Dim icr As Integer
        Dim condition As Boolean = False
        icr = 0
        Dim indexOf As Integer
        ' Ports 1001 to 1016 are tried before 1 to 16, so a reader answering in the higher range
        ' wins.
        For indexOf = 1001 To 1016
            icr = InitComm(indexOf)
            If icr = 1 Then
                m_PortId = indexOf
                condition = True
                Exit For
            End If
        Next
        If Not condition Then
            For i As Integer = 1 To 16
                icr = InitComm(i)
                If icr = 1 Then
                    m_sInfo = "机具连接：" & icr
                    PortId = i
                    condition = True
                    Exit For
                End If
            Next
        End If
        ' When every port fails, icr holds the last InitComm result, which is not 1, so the
        ' failure message is set.
        If icr <> 1 Then
            m_sInfo = "端口打开失败,请检测相应的端口或者重新连接读卡器!"
            Return False
        End If
        Return condition
    End Function

    ''' <summary>
    ''' Needs OpenPort to have succeeded. Any early return leaves info unchanged, and the parsing
    ''' below throws if the text file is shorter than the fixed layout.
    ''' </summary>
    Public Shared Function ReadCard(ByRef info As IDCardInfo) As Boolean
        Dim icr As Integer = 0
        icr = Authenticate()
        If icr <> 1 Then
            m_sInfo = icr.ToString() & "身份证验证失败,请重新放卡!"
            Return False
        End If
        Dim fs As FileInfo
        Dim fileStream As FileStream
        Dim TextByte() As Byte

        ' The output files are deleted first so that anything read afterwards comes from this
        ' Read_Content call and not an earlier card.
        fs = New FileInfo("wz.txt")
        If fs.Exists Then
            fs.Attributes = System.IO.FileAttributes.Normal
            fs.Delete()
        End If

        fs = New FileInfo("zp.bmp")
        If fs.Exists Then
            fs.Attributes = System.IO.FileAttributes.Normal
            fs.Delete()
        End If

        fs = New FileInfo("zp.wlt")
        If fs.Exists Then
            fs.Attributes = System.IO.FileAttributes.Normal
            fs.Delete()
        End If


        ' On a failed read the port is closed here, and the message reports CloseComm's return
        ' value, not Read_Content's.
        icr = Read_Content(1)
        If icr <> 1 Then
            icr = CloseComm()
            m_sInfo = "读身份证信息失败! 返回值:" & icr
            Return False
        End If

        fs = New FileInfo("wz.txt")
        fileStream = fs.OpenRead()
        ' The array is sized to the exact file length, so the byte offsets below index into the
        ' whole file.
        ReDim TextByte(fileStream.Length - 1)
        Dim str As String
        fileStream.Read(TextByte, 0, fileStream.Length)
        fileStream.Close()

        Dim itext As String

        ' The file holds UTF-16 text in fixed character columns, so each character offset is
        ' doubled to get a byte offset: name 0 to 14, sex 15, nation 16 to 17, birth date 18 to
        ' 25, address 26 to 60, number 61 to 78, issuer 79 to 93, and validity from 94 onward.
        Dim idcard As New IdentityCardInfo
        '解码
        str = System.Text.Encoding.Unicode.GetString(TextByte)
        '姓名
        idcard.Name = System.Text.Encoding.Unicode.GetString(TextByte, 0, 15 * 2).Trim()
        idcard.SexCode = System.Text.Encoding.Unicode.GetString(TextByte, 15 * 2, 1 * 2).Trim()
        idcard.NationCode = System.Text.Encoding.Unicode.GetString(TextByte, 16 * 2, 2 * 2).Trim()
        ' An 8-digit birth date such as 19900512 becomes 1990年05月12日 before Convert.ToDateTime
        ' parses it.
        itext = System.Text.Encoding.Unicode.GetString(TextByte, 18 * 2, 8 * 2).Trim()
        idcard.Birthday = Convert.ToDateTime(itext.Substring(0, 4) & "年" & itext.Substring(4, 2) & "月" & itext.Substring(6) & "日")
        idcard.Address = System.Text.Encoding.Unicode.GetString(TextByte, 26 * 2, 35 * 2).Trim()
        idcard.CardId = System.Text.Encoding.Unicode.GetString(TextByte, 61 * 2, 18 * 2).Trim()
        idcard.Organ = System.Text.Encoding.Unicode.GetString(TextByte, 79 * 2, 15 * 2).Trim()
        ' The remainder starts with an 8-digit start date, followed by either an 8-digit end date
        ' or the text 长期.
        itext = System.Text.Encoding.Unicode.GetString(TextByte, 94 * 2, TextByte.GetLength(0) - 94 * 2).Trim()
        idcard.StartDate = Convert.ToDateTime(itext.Substring(0, 4) & "年" & itext.Substring(4, 2) & "月" & itext.Substring(6, 2) & "日")
        itext = itext.Substring(8)
        If itext.Trim() <> "长期" Then
            idcard.EndDate = Convert.ToDateTime(itext.Substring(0, 4) & "年" & itext.Substring(4, 2) & "月" & itext.Substring(6, 2) & "日")
        Else
            ' A 长期 card is given DateTime.MaxValue, so ExpireEnd shows the short date of the last
            ' day of year 9999.
            idcard.EndDate = DateTime.MaxValue
        End If

        '转成三层
        info.Name = idcard.Name
        info.Code = idcard.CardId '身份证号码
        info.Folk = idcard.NationName
        info.Gender = idcard.SexName
        info.BirthDay = idcard.Birthday.ToShortDateString
        info.Address = idcard.Address
        info.Agency = idcard.Organ
        info.ExpireStart = idcard.StartDate.ToShortDateString
        info.ExpireEnd = idcard.EndDate.ToShortDateString

        '保证立即释放
        fs = New FileInfo("zp.bmp")
        If fs.Exists Then
            Dim iPhoto As Image

            iPhoto = Image.FromFile("zp.bmp")
            ' The clone keeps a copy that survives the Dispose below. Disposing the file-loaded
            ' image releases the lock Image.FromFile holds on zp.bmp.
            info.PhotoOfImage = iPhoto.Clone()

            '转成bytes
            Dim iStream As New MemoryStream
            ' The photo bytes are re-encoded as JPEG, so PhotoOfByte is not the raw bitmap file.
            iPhoto.Save(iStream, Imaging.ImageFormat.Jpeg)
            info.PhotoOfByte = iStream.ToArray
            iPhoto.Dispose()
            iPhoto = Nothing
        End If

        Return True
    End Function

    Public Shared Function ClosePort() As Boolean
        Dim iRet As Integer = 0
        iRet = CloseComm()
        If iRet <> 1 Then
            m_sInfo = "关闭失败!返回值:" & iRet
            Return False
        End If
        Return True
    End Function
#End Region

End Class

''' <summary>
''' Wraps the shared SYNSCardReader as an IIDCardService and turns its Boolean results into
''' LastError messages.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class SYNSCardServiceImpl
    Implements IIDCardService

    ''' <summary>
    ''' 关闭设备
    ''' </summary>
    Public Function CloseDevice() As Boolean Implements IIDCardService.CloseDevice
        If Not SYNSCardReader.ClosePort() Then
            m_sLastError.Type = LogModule.消息类型.错误
            m_sLastError.Message = "设备关闭失败."
            Return False
        End If

        Return True
    End Function

    Private m_sLastError As LogModule.YWMessage

    Public ReadOnly Property LastError() As LogModule.YWMessage Implements IIDCardService.LastError
        Get
            Return m_sLastError
        End Get
    End Property

    Public Function OpenDevice() As Boolean Implements IIDCardService.OpenDevice
        Dim iFlag As Boolean
        iFlag = SYNSCardReader.OpenPort()
        If Not iFlag Then
            m_sLastError.Type = LogModule.消息类型.错误
            m_sLastError.Message = SYNSCardReader.TipsInfo
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' A failed read closes the device, but LastError is not updated. The reason stays in
    ''' SYNSCardReader.TipsInfo.
    ''' </summary>
    Public Function ReadIDCardInfo(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfo
        Dim iFlag As Boolean
        iFlag = SYNSCardReader.ReadCard(info)
        If Not iFlag Then
            Me.CloseDevice()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 读取身份证信息
    ''' </summary>
    Public Function ReadIDCardInfoExt(ByRef info As IDCardInfo) As Boolean Implements IIDCardService.ReadIDCardInfoExt
        Dim iFlag As Boolean
        '打开设备
        iFlag = Me.OpenDevice()
        If Not iFlag Then
            Return False
        End If

        '读取
        iFlag = Me.ReadIDCardInfo(info)
        ' Because ReadIDCardInfo has already closed the device, a failed read calls CloseDevice
        ' more than once, and the later close may then fail and overwrite LastError.
        If Not iFlag Then
            '读取敬爱的同时准备关闭. ReadIDCardInfo内会关闭
            Me.CloseDevice()
            Return False
        End If

        iFlag = Me.CloseDevice()
        If Not iFlag Then
            Return False
        End If

        Return True
    End Function
End Class
