' Wraps a native ID card reader library in shared Boolean functions. Each public method calls one
' native entry point, treats a return code of exactly 1 as success, and reports any other code or
' any exception as False instead of throwing. The expected sequence is OpenPort, then VerifyCard,
' then ReadCard or ReadCardEx and the other read calls, then ClosePort. No port number or handle
' is stored here, and the later calls pass none. Text comes back in fixed-size byte buffers that
' GetString turns into strings, and the photo helpers work from the photo.bmp file in the
' application's folder.
Imports System.Runtime.InteropServices

Public Class IDCardReader
#Region "Declare"

    '---Api Functions for HuaDa

    '初使化通讯口
    Private Declare Function InitComm Lib "Sdtapi.dll" (ByVal iPort As Integer) As Integer

    '关闭通讯口
    Private Declare Function CloseComm Lib "Sdtapi.dll" () As Integer

    '认证
    Private Declare Function Authenticate Lib "Sdtapi.dll" () As Integer

    '读基本信息包信息
    Private Declare Function ReadBaseMsg Lib "Sdtapi.dll" (ByRef bMsg As Byte, ByRef iSizeOfMsg As Integer) As Integer

    '读基本信息包信息
    <DllImport("Sdtapi.dll", EntryPoint:="ReadBaseInfos", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function ReadBaseInfos(ByRef bName As Byte, ByRef bGender As Byte, ByRef bFolk As Byte, ByRef bBirthDay As Byte, ByRef bCode As Byte, ByRef bAddress As Byte, ByRef bAgency As Byte, ByRef bExpireStart As Byte, ByRef bExpireEnd As Byte) As Integer
    End Function

    '读基本信息和照片，照片文件存在指定文件夹
    <DllImport("Sdtapi.dll", EntryPoint:="ReadBaseInfosPhoto", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function ReadBaseInfosPhoto(ByRef bName As Byte, ByRef bGender As Byte, ByRef bFolk As Byte, ByRef bBirthDay As Byte, ByRef bCode As Byte, ByRef bAddress As Byte, ByRef bAgency As Byte, ByRef bExpireStart As Byte, ByRef bExpireEnd As Byte, ByVal directoryPath As String) As Integer
    End Function

    '读最新信息包信息，提取扩展信息，本人暂时没有用到，因为格式很多不能统一。
    <DllImport("Sdtapi.dll", EntryPoint:="ReadNewAppMsg", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function ReadNewAppMsg(ByRef bAddresses As Byte, ByRef iCount As Integer) As Integer
    End Function

    '读最新信息扩展信息
    <DllImport("Sdtapi.dll", EntryPoint:="ReadNewAppInfos", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function ReadNewAppInfos(ByRef bAddrFrt As Byte, ByRef bAddrSec As Byte, ByRef bAddrThd As Byte, ByRef bAddrFor As Byte, ByRef iCount As Integer) As Integer
    End Function

    '读卡ID
    <DllImport("Sdtapi.dll", EntryPoint:="ReadIINSNDN", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function ReadIINSNDN(ByRef bMsg As Byte) As Integer
    End Function

    '读取以字串形式存放的芯片序列号
    <DllImport("Sdtapi.dll", EntryPoint:="GetSAMIDToStr", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function GetSAMIDToStr(ByRef bMsg As Byte) As Integer
    End Function

    '读相片，用这个是考虑到图片质量不是很好，原本是102*126的图片，用软件处理成大小在5k-15kb，同时放大到358*441.
    <DllImport("WltRS.dll", EntryPoint:="GetBmp", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function GetBmp(ByVal iPort As Integer) As Integer
    End Function

#End Region

#Region "公开类"
    ''' <summary>
    ''' 判断读卡器设备，是否打开
    ''' </summary>
    ''' <returns>
    ''' <remarks>funs="方法1"</remarks>
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function OpenPort() As Boolean
        ' Tries ports 1001 through 1016 in order and stops at the first one whose InitComm returns
        ' 1. For example, if 1001 and 1002 fail and 1003 succeeds, the loop exits with lngTmp = 1
        ' and the result is True. If all 16 fail, lngTmp holds the code from port 1016 and the
        ' result is False. The port that worked is not kept.
        Dim lngTmp As Integer = 0
        Try
            Dim nPort As Integer = 1001
            Do While (nPort <= 1016)
                lngTmp = IDCardReader.InitComm(nPort)
                If (lngTmp = 1) Then
                    Exit Do
                End If
                nPort = nPort + 1
            Loop
        Catch ex As Exception
            ' An exception from the native call, such as the library failing to load, ends the
            ' scan at once and is reported as False.
            lngTmp = 0
            Return False
        End Try
        If (lngTmp <> 1) Then 'iRet不为1则视为操作失败.
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 身份证验证，是否刷对了
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Function：IdentifyCard
    ''' <para>注：Function：IdentifyCard已过时，请使用VerifyCard</para></remarks>
    Public Shared Function VerifyCard() As Boolean
        ' Calls Authenticate once; only a return of exactly 1 gives True, and any other code or an
        ' exception gives False.
        Dim lngTmp As Integer = 0
        Try
            lngTmp = IDCardReader.Authenticate() 'iRet为1则身份证验证成功. 
            If (lngTmp <> 1) Then
                Return False
            End If
        Catch ex As Exception
            lngTmp = 0
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 身份证基本信息读取
    ''' </summary>
    ''' <param name="strName">姓名</param>
    ''' <param name="strGender">性别</param>
    ''' <param name="strFolk">民族</param>
    ''' <param name="strBirthDay">生日</param>
    ''' <param name="strCode">身份证号</param>
    ''' <param name="strAddress">住址</param>
    ''' <param name="strAgency">签发部门</param>
    ''' <param name="strExpireStart">有效期起始日期</param>
    ''' <param name="strExpireEnd">有效起止日期</param>
    ''' <returns></returns>
    ''' <remarks>Function：GetBaseInfos
    ''' <para>注：Function：GetBaseInfos已过时，请使用ReadCard</para></remarks>
    Public Shared Function ReadCard(ByRef strName As String, ByRef strGender As String,
                                    ByRef strFolk As String, ByRef strBirthDay As String,
                                    ByRef strCode As String, ByRef strAddress As String,
                                    ByRef strAgency As String,
                                    ByRef strExpireStart As String,
                                    ByRef strExpireEnd As String) As Boolean
        Dim lngTmp As Integer = 0
        ' All outputs are reset to empty strings first, so on any failure the caller gets empty
        ' values rather than data left from an earlier card.
        strName = ""
        strGender = ""
        strFolk = ""
        strBirthDay = ""
        strCode = ""
        strAddress = ""
        strAgency = ""
        strExpireStart = ""
        strExpireEnd = ""
        Try
            ' Each buffer holds one byte more than its declared upper bound, e.g. bName(30) is 31
            ' bytes and bCode(18) is 19; the native call fills them in place.
            Dim bName(30) As Byte
            Dim bGender(2) As Byte
            Dim bFolk(9) As Byte
            Dim bBirthDay(8) As Byte
            Dim bCode(18) As Byte
            Dim bAddress(70) As Byte
            Dim bAgency(30) As Byte
            Dim bExpireStart(8) As Byte
            Dim bExpireEnd(8) As Byte

            ' Passing element 0 ByRef hands the native function the address of each buffer's first
            ' byte, which is how the arrays get filled; the argument order must match the native
            ' signature exactly.
            lngTmp = IDCardReader.ReadBaseInfos(bName(0), bGender(0), bFolk(0), bBirthDay(0), bCode(0), bAddress(0), bAgency(0), bExpireStart(0), bExpireEnd(0))

            If (lngTmp <> 1) Then
                Return False
            End If
            ' GetString strips the NUL padding and whitespace, so each field comes back without
            ' its fixed-width fill.
            strName = IDCardReader.GetString(bName)
            strGender = IDCardReader.GetString(bGender)
            strFolk = IDCardReader.GetString(bFolk)
            strBirthDay = IDCardReader.GetString(bBirthDay)
            strCode = IDCardReader.GetString(bCode)
            strAddress = IDCardReader.GetString(bAddress)
            strAgency = IDCardReader.GetString(bAgency)
            strExpireStart = IDCardReader.GetString(bExpireStart)
            strExpireEnd = IDCardReader.GetString(bExpireEnd)
        Catch ex As Exception
            lngTmp = 0
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 身份证基本信息读取
    ''' </summary>
    ''' <param name="strName">姓名</param>
    ''' <param name="strGender">性别</param>
    ''' <param name="strFolk">民族</param>
    ''' <param name="strBirthDay">生日</param>
    ''' <param name="strCode">身份证号</param>
    ''' <param name="strAddress">住址</param>
    ''' <param name="strAgency">签发部门</param>
    ''' <param name="strExpireStart">有效期起始日期</param>
    ''' <param name="strExpireEnd">有效起止日期</param>
    ''' <param name="strFileName">照片文件名</param>
    ''' <returns>无</returns>
    ''' <remarks></remarks>
    Public Shared Function ReadCardEx(ByRef strName As String, ByRef strGender As String,
                                      ByRef strFolk As String, ByRef strBirthDay As String,
                                      ByRef strCode As String, ByRef strAddress As String,
                                      ByRef strAgency As String,
                                      ByRef strExpireStart As String,
                                      ByRef strExpireEnd As String, ByVal strFileName As String) As Boolean
        Dim lngTmp As Integer = 0
        ' Same flow as ReadCard, but the native call also receives strFileName as the directory
        ' for the photo; outputs are reset first so a failure leaves them empty.
        strName = ""
        strGender = ""
        strFolk = ""
        strBirthDay = ""
        strCode = ""
        strAddress = ""
        strAgency = ""
        strExpireStart = ""
        strExpireEnd = ""
        Try
            Dim bName(30) As Byte
            Dim bGender(2) As Byte
            Dim bFolk(9) As Byte
            Dim bBirthDay(8) As Byte
            Dim bCode(18) As Byte
            Dim bAddress(70) As Byte
            Dim bAgency(30) As Byte
            Dim bExpireStart(8) As Byte
            Dim bExpireEnd(8) As Byte

            ' strFileName is marshalled as an ANSI string because of the CharSet on the
            ' declaration.
            lngTmp = IDCardReader.ReadBaseInfosPhoto(bName(0), bGender(0), bFolk(0), bBirthDay(0), bCode(0), bAddress(0), bAgency(0), bExpireStart(0), bExpireEnd(0), strFileName)

            If (lngTmp <> 1) Then
                Return False
            End If
            strName = IDCardReader.GetString(bName)
            strGender = IDCardReader.GetString(bGender)
            strFolk = IDCardReader.GetString(bFolk)
            strBirthDay = IDCardReader.GetString(bBirthDay)
            strCode = IDCardReader.GetString(bCode)
            strAddress = IDCardReader.GetString(bAddress)
            strAgency = IDCardReader.GetString(bAgency)
            strExpireStart = IDCardReader.GetString(bExpireStart)
            strExpireEnd = IDCardReader.GetString(bExpireEnd)
        Catch ex As Exception
            lngTmp = 0
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 读取4个当前地址，4条,读卡器支持的最大条数
    ''' </summary>
    ''' <param name="arrAddress"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReadAddresses(ByRef arrAddress As ArrayList) As Boolean
        ' A Nothing list is replaced with a new one and an existing list is emptied, so results
        ' never mix with earlier entries.
        If (arrAddress Is Nothing) Then
            arrAddress = New ArrayList
        Else
            arrAddress.Clear()
        End If
        Dim lngTmp As Integer = 0
        Dim iCount As Integer = 0
        ' Four 71-byte buffers, one per address slot; the native call also reports through iCount
        ' how many of them hold data.
        Dim addrFrt() As Byte = New Byte(70) {}
        Dim addrSec() As Byte = New Byte(70) {}
        Dim addrThd() As Byte = New Byte(70) {}
        Dim addrFor() As Byte = New Byte(70) {}
        Try
            lngTmp = IDCardReader.ReadNewAppInfos(addrFrt(0), addrSec(0), addrThd(0), addrFor(0), iCount)
            If (lngTmp <> 1) Then
                Return False
            End If
            ' iCount decides how many buffers are converted, in order; e.g. iCount = 2 adds the
            ' first and second address only. A count of 0, a negative count or any count above 4
            ' falls to Case Else.
            Select Case iCount
                Case 1
                    arrAddress.Add(IDCardReader.GetString(addrFrt))
                    Exit Select
                Case 2
                    arrAddress.Add(IDCardReader.GetString(addrFrt))
                    arrAddress.Add(IDCardReader.GetString(addrSec))
                    Exit Select
                Case 3
                    arrAddress.Add(IDCardReader.GetString(addrFrt))
                    arrAddress.Add(IDCardReader.GetString(addrSec))
                    arrAddress.Add(IDCardReader.GetString(addrThd))
                    Exit Select
                Case 4
                    arrAddress.Add(IDCardReader.GetString(addrFrt))
                    arrAddress.Add(IDCardReader.GetString(addrSec))
                    arrAddress.Add(IDCardReader.GetString(addrThd))
                    arrAddress.Add(IDCardReader.GetString(addrFor))
                    Exit Select
                Case Else
                    ' For an out-of-range count the caller's variable becomes Nothing rather than
                    ' an empty list, and False is returned.
                    arrAddress = Nothing
                    Return False
            End Select
        Catch ex As Exception
            lngTmp = 0
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' 读取卡ID，信息包含有卡ID、芯片序列号、FEID、卡内部数据校验码、卡件批号(合起来其实就是一个ID号)
    ''' </summary>
    ''' <param name="strIds"></param>
    ''' <returns></returns>
    ''' <remarks>Function：ReadCardSNNo</remarks>
    Public Shared Function ReadCardId(ByRef strIds() As String) As Boolean
        Dim lngTmp As Integer = 0
        Try
            ' strIds is replaced by a new three-element array before the read, so if the read then
            ' fails all three entries are Nothing.
            strIds = New String(2) {}
            Dim bMsg() As Byte = New Byte(30) {}

            lngTmp = IDCardReader.ReadIINSNDN(bMsg(0))
            If (lngTmp <> 1) Then
                Return False
            End If

            ' The 31-byte block is split by fixed offsets: bytes 0-1 form the first ID, bytes 3-6
            ' the second and bytes 7 onward the third; byte 2 is copied into none of them.
            Dim data1(1) As Byte
            data1(0) = bMsg(0)
            data1(1) = bMsg(1)
            strIds(0) = GetString(data1)

            Dim data2(3) As Byte
            For i As Integer = 3 To 6
                data2(i - 3) = bMsg(i)
            Next
            strIds(1) = GetString(data2)

            ' data3 gets bMsg.Length - 5 = 26 slots, but the loop copies only 24 bytes (indexes 7
            ' to 30), so its last two slots stay 0 and GetString drops them.
            Dim data3(bMsg.Length - 6) As Byte
            For i As Integer = 7 To bMsg.Length - 1
                data3(i - 7) = bMsg(i)
            Next
            strIds(2) = GetString(data3)
        Catch ex As Exception
            lngTmp = 0
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 读取串形式存放的序列号
    ''' </summary>
    ''' <returns>
    ''' </returns>
    ''' <remarks></remarks>
    Public Shared Function ReadCardNum(ByRef strNums As String) As Boolean
        Dim lngTmp As Integer = 0
        Try
            ' A 37-byte buffer receives the serial as text; strNums is assigned only on success,
            ' so on failure it keeps whatever value the caller passed in.
            Dim bMsg() As Byte = New Byte(36) {}
            lngTmp = IDCardReader.GetSAMIDToStr(bMsg(0))
            If (lngTmp <> 1) Then
                Return False
            End If
            strNums = GetString(bMsg)
        Catch ex As Exception
            lngTmp = 0
            Return False
        End Try
        Return True
    End Function

    Public Shared Function GetPhotoPath(ByRef strPath As String) As Boolean
        ' The path is always photo.bmp in the application's own folder, not the current directory;
        ' if the file is missing, the output is set to empty and False is returned.
        strPath = String.Format("{0}\photo.bmp", My.Application.Info.DirectoryPath)
        If (System.IO.File.Exists(strPath) = True) Then
            Return True
        Else
            strPath = ""
            Return False
        End If
    End Function

    ''' <summary>
    ''' 读取照片
    ''' </summary>
    ''' <param name="img"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReadPhoto(ByRef img As Image) As Boolean
        ' Loads photo.bmp via GetPhotoPath and copies it onto a new 24-bit canvas of 102x126
        ' pixels, so the returned image always has those dimensions whatever the file holds.
        ' Disposing the source bitmap releases the file it was loaded from.
        Dim imgOriginal As Bitmap = Nothing
        Dim imgRound As Bitmap = Nothing
        Try
            Dim strPath As String = ""
            If (GetPhotoPath(strPath) <> True) Then
                img = Nothing
                Return False
            End If
            '打开图片
            imgOriginal = New Bitmap(strPath)
            '创建画布
            imgRound = New Bitmap(102, 126, Imaging.PixelFormat.Format24bppRgb)
            '获取画布对象，主要是通过这个对象来对图片加工
            Dim g As Graphics = Graphics.FromImage(imgRound)
            '画图片
            g.DrawImage(imgOriginal, 0, 0)
            '销毁对象
            g.Dispose()
            imgOriginal.Dispose()
            '原图处理完成
            img = imgRound
        Catch ex As Exception
            ' On any failure the output is Nothing and False is returned.
            imgRound = Nothing
            img = Nothing
            Return False
        End Try
        Return True
    End Function

    Public Shared Function ReadPhotoExt(ByRef bData() As Byte) As Boolean
        ' The output is cleared first, so a failed call never leaves bytes from an earlier call in
        ' the caller's variable.
        bData = Nothing
        Dim strPath As String = ""
        If (GetPhotoPath(strPath) <> True) Then
            bData = Nothing
            Return False
        End If
        Try
            Dim objImage As New System.IO.FileInfo(strPath)
            If objImage.Exists = True Then
                Dim reader As System.IO.BinaryReader = New System.IO.BinaryReader(objImage.OpenRead())
                bData = reader.ReadBytes(CInt(objImage.Length))
                ' ReadBytes may return fewer bytes than requested; ReDim Preserve then sets the
                ' array to exactly the file length, padding with zeros. For example, a 38,000-byte
                ' file always yields 38,000 elements, and an empty file gives an empty array.
                ReDim Preserve bData(CInt(objImage.Length - 1))
                reader.Close()
            Else
                Return False
            End If
        Catch ex As Exception
            bData = Nothing
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' 断开阅读器当前串口。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ClosePort() As Boolean
        ' CloseComm takes no port number; a return of 1 is success, and any other code or an
        ' exception returns False.
        Dim lngTmp As Integer = 0
        Try
            lngTmp = IDCardReader.CloseComm()
            If (lngTmp <> 1) Then
                Return False
            End If
        Catch ex As Exception
            lngTmp = 0
            Return False
        End Try
        Return True
    End Function
#End Region

    ''' <summary>
    ''' 根据返回要求，把Byte[]转换成string返回。
    ''' </summary>
    ''' <param name="bData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetString(ByVal bData() As Byte) As String
        ' Nothing or an empty array yields an empty string.
        If (bData Is Nothing OrElse bData.Length = 0) Then
            Return ""
        End If
        Dim sb As New System.Text.StringBuilder
        Dim strTemp As String = ""
        Dim charTemp As Char = Chr(0)
        Dim nCharCount As Integer = 0

        ' Bytes are decoded with Encoding.Default, so a multi-byte character becomes a single char
        ' and nCharCount can be smaller than bData.Length.
        nCharCount = System.Text.Encoding.Default.GetCharCount(bData)
        Dim chArr(nCharCount - 1) As Char
        ' chArr is replaced by the array GetChars returns, whose length equals the nCharCount used
        ' as the loop bound.
        chArr = System.Text.Encoding.Default.GetChars(bData)

        ' Every NUL and every whitespace character is skipped, including spaces inside a value:
        ' the hex bytes 41 20 42 00 00 give AB, not A B.
        For item As Integer = 0 To nCharCount - 1
            charTemp = chArr(item)
            If (charTemp = Chr(0)) Then     '0x00,不转换.
                Continue For
            End If
            strTemp = charTemp.ToString.Trim()
            If (String.IsNullOrEmpty(strTemp)) Then
                Continue For
            End If
            sb.Append(strTemp)
        Next
        Return sb.ToString()
    End Function
End Class
